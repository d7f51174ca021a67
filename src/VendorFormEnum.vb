' Lists vendor forms starting at 1, each with a StringEnumValue label, so
' VendorPortalNonDiscrimination is 7.
Imports Tormevo.Framework.Attributes
Public Enum VendorFormEnum
    <StringEnumValue("Monitoring Visit")>
    MonitoringVisit = 1
    <StringEnumValue("Price Survey - All Items")>
    PriceSurveyAllItems
    <StringEnumValue("Price Survey - Required Items Only")>
    PriceSurveyRequiredItemsOnly
    <StringEnumValue("Vendor Portal Application - Submitted")>
    VendorPortalApplicationSubmitted
    <StringEnumValue("WIC Minimum Inventory Requirements")>
    WICMinimumInventoryRequirements
    ''' <summary>
    ''' This label and the next use an en dash, not the hyphen of the earlier labels, so a
    ''' comparison of label text treats them as different characters.
    ''' </summary>
    <StringEnumValue("Vendor Portal Application – Updated")>
    VendorPortalApplicationUpdated
    <StringEnumValue("Vendor Portal Application – USDA Non-Discrim")>
    VendorPortalNonDiscrimination

End Enum
