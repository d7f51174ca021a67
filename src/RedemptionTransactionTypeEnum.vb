''' <summary>
''' Transaction types of the rows of an EBT redemption batch file.
''' </summary>
Public Enum RedemptionTransactionTypeEnum
    EBTPurchase = 1
    EBTVoucher = 2
    Refund = 3
End Enum
