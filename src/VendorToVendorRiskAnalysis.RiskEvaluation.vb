Partial Public Class VendorToVendorRiskAnalysis

	''' <summary>
	''' Weighs a price check for this vendor. Finding names the check and its score: when that
	''' score (a percent) reaches Threshold (a whole-number percent), or for the low variance against
	''' the maximum price stays at or below it, the check's Weight is added
	''' to TotalHighRiskAssessment, the vendor is marked high risk and the finding is named in
	''' ExceptionDetails. A missing threshold or score, or no finding, changes nothing.
	''' </summary>
	Public Sub EvaluateRiskAnalisys(Threshold As Decimal?, Weight As Decimal?, Finding As VendorRiskAnalysisFindings)
		Dim Score As Decimal?
		Select Case Finding
			Case VendorRiskAnalysisFindings.LowVarianceComparedToMaximumScore : Score = LowVarianceComparedToMaximumScore
			Case VendorRiskAnalysisFindings.HighPercentAtSamePriceScore : Score = HighPercentAtSamePriceScore
			Case VendorRiskAnalysisFindings.HighVarianceInFormulaPriceScore : Score = HighVarianceInFormulaPriceScore
		End Select
		If Not If(If(Finding = VendorRiskAnalysisFindings.LowVarianceComparedToMaximumScore, Score <= Threshold, Score >= Threshold), False) Then Return
		TotalHighRiskAssessment += Weight.GetValueOrDefault
		IsHighRisk = True
		ExceptionDetails = If(String.IsNullOrEmpty(ExceptionDetails), "", ExceptionDetails & ", ") & Finding.ToString
	End Sub

End Class
