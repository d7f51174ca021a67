''' <summary>
''' Holds fixed message texts for EBT redemption problems, such as redemptions exceeding issuance,
''' out-of-timeframe purchases, unauthorized vendors, purchases after card deactivation and
''' exceeding the NTE amount.
''' </summary>
Public Class EBTRedemptionTransactionException
    Public Const BenefitActivityRedemptionCountMismatch As String = "EBT Benefit Redemption Quantity exceed Tormevo Issuance Quantity"
    Public Const PuchaseOutofTimeframe As String = "Benefits were transacted out of allowed timeframe "
    Public Const PuchaseInUnauthorizedVendors As String = "Purchases happened in unauthorized vendors"
    Public Const PuchasesAfterEBTCardDeactivated As String = "Purchases happened after EBT Card is deactivated."
    Public Const ExceedsNTEAmount As String = "Exceeds NTE amount."
End Class
