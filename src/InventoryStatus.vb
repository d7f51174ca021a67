' Inventory item states numbered 1 to 5, each with a display string from StringEnumValue.
Imports Tormevo.Framework.Attributes
Public Enum InventoryStatus
    <StringEnumValue("On Hand")> OnHand = 1
    <StringEnumValue("Issued")> Issued = 2
    <StringEnumValue("Maintenance")> Maintenance = 3
    <StringEnumValue("Reserved")> Reserved = 4
    <StringEnumValue("Issued (Reserved)")> IssuedAndReserved = 5
End Enum
