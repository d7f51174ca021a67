''' <summary>
''' Food instrument status IDs that the inventory audit groups as redeemed or voided.
''' </summary>
Public Class FoodInstrumentStatus

    Public Enum ID
        Redeemed = 1
        RedeemedOffline = 2
        RedemptionReversed = 3
        Void = 4
        Expired = 5
    End Enum

End Class
