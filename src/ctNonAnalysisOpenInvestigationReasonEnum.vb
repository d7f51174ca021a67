''' <summary>
''' Three investigation-opening reasons numbered 1 to 3, with eWICLiveBuy as 3.
''' </summary>
Public Enum ctNonAnalysisOpenInvestigationReasonEnum
    HighRisk = 1
    OtherIndicatorX
    eWICLiveBuy
End Enum
