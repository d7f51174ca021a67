Namespace Global.Tormevo.Net.Services.EBT.BalanceInquiry
    ''' <summary>
    ''' EBT card status, as CardholderSearchResult.GetCardStatusType names the IDs.
    ''' </summary>
    Public Enum CardStatusType
        Active = 1
        Inactive = 2
    End Enum
End Namespace
