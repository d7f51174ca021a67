Namespace Global.Tormevo.Utility.Enumerations
    ''' <summary>
    ''' The discrepancy type code of an EBT redemption (EBTRedemptionDiscrepancy.RedemptionDiscrepancyId).
    ''' </summary>
    Public Enum EBTRedemptionDiscrepancyType
        ExceededIssuance = 1
        PurchaseNotWithinFDTSandLDTS = 2
        VendorOutSideOfOperatingHours = 3
        CardValueAfterCardDeactivation = 4
        NTEExceeded = 5
    End Enum
End Namespace
