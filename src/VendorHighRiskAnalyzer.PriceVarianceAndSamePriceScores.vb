' Turns per-vendor price statistics into percentage risk scores on VendorToVendorRiskAnalysis
' objects, and raises a finding for vendors whose score is non-zero. Each public method follows
' the same path. A private overload of the same name builds a VendorID-to-ratio dictionary, and an
' inner join attaches each ratio to its vendor. The ratio is multiplied by 100, passed through
' SafeRound and stored in the vendor's score property, then EvaluateRiskAnalisys gets the caller's
' threshold, weight and matching finding. Vendors with no dictionary entry are skipped by the
' join, and the same list that came in is returned, changed in place.
Partial Public NotInheritable Class VendorHighRiskAnalyzer


#Region "Low/High variance in price analysis"

    ''' <summary>
    ''' Yields each vendor's weight-averaged coefficient of variation. For two rows with
    ''' StDevP/Average of 0.1 and 0.2 and weights 1 and 3, the result is (0.1 + 0.6) / 4 = 0.175.
    ''' Rows with a zero average are dropped before grouping so the division cannot be by zero.
    ''' </summary>
    Private Shared Function CalculateLowVarianceInPriceScore(FoodInstrumentVendorSummary As IEnumerable(Of FoodInstrumentSummary)) As IDictionary(Of Integer?, Double?)

        ' calculating weighted sum of relative standard deviations per vendorID
        Dim relativeStdDevPerVendor = From v In FoodInstrumentVendorSummary
                                      Where v.PartAverage <> 0
                                      Group v By v.VendorID Into g = Group
                                      Select VendorID,
                                             Part = g.Sum(Function(m) (m.PartStDevP / m.PartAverage) * m.Weight),
                                             Total = g.Sum(Function(m) m.Weight)


        ' A vendor whose weights sum to zero is left out rather than divided by zero; grouping
        ' already makes each VendorID key unique.
        Return relativeStdDevPerVendor.
            Where(Function(m) m.Total <> 0).
            ToDictionary(Function(m) m.VendorID, Function(m) m.Part / m.Total)

    End Function

    Public Shared Function CalculateLowVarianceComparedToMaxPriceScore(Vendors As List(Of VendorToVendorRiskAnalysis), Threshold As Decimal?, Weight As Decimal?, FoodInstrumentTypeSummary As IEnumerable(Of FoodInstrumentSummary)) As List(Of VendorToVendorRiskAnalysis)

        ' A null or empty list is returned as is, without building the dictionary.
        If Not Vendors Is Nothing AndAlso Vendors.Count > 0 Then

            Dim NotInMaxPriceRelativeStdDevPerVendor = CalculateLowVarianceComparedToMaxPriceScore(FoodInstrumentTypeSummary)

            Dim LowVarianceComparedToMaxPriceScore = (From v In Vendors
                                                      Join rel In NotInMaxPriceRelativeStdDevPerVendor
                                                      On v.VendorID Equals rel.Key
                                                      Select Vendor = v, rel.Value).ToList

            ' A ratio of 0.175 is stored as SafeRound(17.5).
            LowVarianceComparedToMaxPriceScore.ForEach(Sub(v) v.Vendor.LowVarianceComparedToMaximumScore = SafeRound(100D * v.Value))

            ' This filter tests the unrounded ratio, while the other two checks test the score
            ' stored after SafeRound.
            With (From v In LowVarianceComparedToMaxPriceScore Where v.Value <> Zero)
                .ToList.ForEach(Sub(v) v.Vendor.EvaluateRiskAnalisys(Threshold, Weight, VendorRiskAnalysisFindings.LowVarianceComparedToMaximumScore))
            End With

        End If

        Return Vendors

    End Function

    ''' <summary>
    ''' Uses the precomputed Part value as the ratio; ToDictionary throws if the summary holds the
    ''' same VendorID twice.
    ''' </summary>
    Private Shared Function CalculateLowVarianceComparedToMaxPriceScore(FoodInstrumentTypeSummary As IEnumerable(Of FoodInstrumentSummary)) As IDictionary(Of Integer?, Double?)

        Return FoodInstrumentTypeSummary.
            ToDictionary(Function(m) m.VendorID, Function(m) m.Part)

    End Function

#End Region


#Region "High percent at the same price"

    Public Shared Function CalculateHighPercentAtSamePriceScore(Vendors As List(Of VendorToVendorRiskAnalysis), Threshold As Decimal?, Weight As Decimal?, FoodInstruments As IQueryable(Of FoodInstrument)) As List(Of VendorToVendorRiskAnalysis)

        If Not Vendors Is Nothing AndAlso Vendors.Count > 0 Then

            ' Initializing if necessary
            Vendors.ForEach(Sub(m) m.HighPercentAtSamePriceScore = 0D)

            ' Because every vendor was zeroed just above, one with no entry in this dictionary
            ' ends with a score of 0 rather than a value from an earlier call.
            Dim SamePricePerVendor = CalculateHighPercentAtSamePriceScore(FoodInstruments)

            Dim HighPercentAtSamePriceScore = (From v In Vendors
                                               Join rel In SamePricePerVendor
                                               On v.VendorID Equals rel.Key
                                               Select Vendor = v, rel.Value).ToList

            HighPercentAtSamePriceScore.ForEach(Sub(v) v.Vendor.HighPercentAtSamePriceScore = SafeRound(100D * v.Value))

            ' Filtering on the stored score means a ratio that SafeRound turns into zero raises no
            ' finding.
            With (From v In HighPercentAtSamePriceScore Where v.Vendor.HighPercentAtSamePriceScore <> Zero)
                .ToList.ForEach(Sub(v) v.Vendor.EvaluateRiskAnalisys(Threshold, Weight, VendorRiskAnalysisFindings.HighPercentAtSamePriceScore))
            End With

        End If

        Return Vendors

    End Function

#End Region


#Region "High variance in formula price"

    Public Shared Function CalculateHighVarianceInFormulaPriceScore(Vendors As List(Of VendorToVendorRiskAnalysis), Threshold As Decimal?, Weight As Decimal?, FoodInstruments As IQueryable(Of FoodInstrument)) As List(Of VendorToVendorRiskAnalysis)

        If Not Vendors Is Nothing AndAlso Vendors.Count > 0 Then

            ' Nothing is reset here, so a vendor missing from the join keeps whatever
            ' HighVarianceInFormulaPriceScore it already held.
            Dim FormulaPriceVariancePerVendor = CalculateHighVarianceInFormulaPriceScore(FoodInstruments)

            Dim HighVarianceInFormulaPriceScore = (From v In Vendors
                                                   Join rel In FormulaPriceVariancePerVendor
                                                   On v.VendorID Equals rel.Key
                                                   Select Vendor = v, rel.Value).ToList

            HighVarianceInFormulaPriceScore.ForEach(Sub(v) v.Vendor.HighVarianceInFormulaPriceScore = SafeRound(100D * v.Value))

            With (From v In HighVarianceInFormulaPriceScore Where v.Vendor.HighVarianceInFormulaPriceScore <> Zero)
                ' Each check names its own finding, which is also the score the vendor evaluates.
                .ToList.ForEach(Sub(v) v.Vendor.EvaluateRiskAnalisys(Threshold, Weight, VendorRiskAnalysisFindings.HighVarianceInFormulaPriceScore))
            End With

        End If

        ' The caller's list is returned, so calls can be chained over the same vendors.
        Return Vendors

    End Function

#End Region

End Class
