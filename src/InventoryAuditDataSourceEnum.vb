''' <summary>
''' Two audit data sources, Redemption and PriceSurvey, numbered 1 and 2.
''' </summary>
Public Enum InventoryAuditDataSourceEnum
    Redemption = 1
    PriceSurvey = 2
End Enum
