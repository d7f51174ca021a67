''' <summary>
''' Three price factor levels, numbered from High at 1 to Low at 3.
''' </summary>
Public Enum InventoryAuditPriceFactorLevelEnum
    High = 1
    Average = 2
    Low = 3
End Enum
