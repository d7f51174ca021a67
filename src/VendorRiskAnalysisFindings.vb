''' <summary>
''' The finding a risk analysis check records for a vendor.
''' </summary>
Public Enum VendorRiskAnalysisFindings
    HighVarianceInFormulaPriceScore = 1
    LowVarianceComparedToMaximumScore = 2
    HighPercentAtSamePriceScore = 3
End Enum
