''' <summary>
''' Search result row pairing an optional redeemed date with a decimal total quantity.
''' </summary>
Public Class InventoryAuditDetailSearchResult
    Inherits ModelBase
    Public Property RedeemedDate As Date?

    Public Property TotalQuantity As Decimal
End Class
