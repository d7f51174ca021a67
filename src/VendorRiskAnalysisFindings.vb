''' <summary>
''' The finding a risk analysis check records for a vendor; [Nothing] means no finding.
''' </summary>
Public Enum VendorRiskAnalysisFindings
    [Nothing] = 0
    HighVarianceInFormulaPriceScore = 1
    LowVarianceComparedToMaximumScore = 2
    HighPercentAtSamePriceScore = 3
End Enum
