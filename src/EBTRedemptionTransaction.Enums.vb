Partial Public Class EBTRedemptionTransaction

    ''' <summary>
    ''' ctEBTRedemptionTransactionType IDs that a redemption file row is stored under. Purchase is
    ''' the lookup's Purchase; the voucher and refund types follow its four reversal and hold
    ''' types.
    ''' </summary>
    Public Enum EBTRedemptionTransactionType
        Purchase = Lookup.EBTRedemptionTransactionTypeEnum.Purchase
        Vauher = 5
        Refund = 6
    End Enum

End Class
