' Computes per-vendor risk scores as percentages and stores them on the vendor analysis records.
' Each public method zeroes its score on every vendor, gets per-vendor ratios from a same-named
' overload, and overwrites the score only for vendors found in that result. A score at or above
' Threshold is then multiplied by Weight.
Partial Public NotInheritable Class VendorHighRiskAnalyzer

    ''' <summary>
    ''' Each vendor row is paired with every MAR row of the same VendorID. The largest MAR weight is
    ''' divided by the summed vendor weights, and a missing MAR weight counts as 0. For example,
    ''' vendor weights 2 and 3 with one MAR weight 1 give 1 / 5 = 0.2.
    ''' </summary>
    Private Shared Function CalculateRedeemedPriceHigherThanListPriceScore(FoodInstrumentVendorSummary As IEnumerable(Of FoodInstrumentSummary), FoodInstrumentMARSummary As IEnumerable(Of FoodInstrumentSummary)) As IDictionary(Of Integer?, Double?)
        Return (From v In FoodInstrumentVendorSummary
                Join mar In FoodInstrumentMARSummary On v.VendorID Equals mar.VendorID
                Where v.Weight > 0
                Group By VendorID = v.VendorID Into g = Group
                Select VendorID, Part = g.Max(Function(m) m.mar.Weight), Total = g.Sum(Function(m) m.v.Weight)
                ).Where(Function(m) m.Total <> 0) _
                 .ToDictionary(Function(m) m.VendorID, Function(m) m.Part.GetValueOrDefault() / m.Total)
    End Function

    Public Shared Function CalculateHighPercentOfHighPricedChecksScore(Vendors As List(Of VendorToVendorRiskAnalysis), Threshold As Decimal?, Weight As Decimal?, FoodInstruments As IQueryable(Of FoodInstrument), NTEValue As Decimal?) As List(Of VendorToVendorRiskAnalysis)
        If Vendors IsNot Nothing AndAlso Vendors.Count > 0 Then
            Vendors.ForEach(Sub(m) m.HighPercentOfHighPricedChecksScore = Zero)

            Dim score = CalculateHighPercentOfHighPricedChecksScore(FoodInstruments, NTEValue)

            Dim vendorScores = (From v In Vendors
                                 Join d In score On v.VendorID Equals d.Key
                                 Select New With {.Vendor = v, .Value = d.Value}).ToList()

            ' A ratio of 0.37 becomes SafeRound(37.0). With Threshold 30 and Weight 2, it ends as
            ' 74.
            vendorScores.ForEach(Sub(m) m.Vendor.HighPercentOfHighPricedChecksScore = SafeRound(100.0 * m.Value))
            ' A Nothing Threshold makes the comparison Nothing, so no score is weighted.
            vendorScores.Where(Function(m) m.Vendor.HighPercentOfHighPricedChecksScore >= Threshold).ToList().ForEach(Sub(m) m.Vendor.HighPercentOfHighPricedChecksScore *= Weight)
        End If

        Return Vendors
    End Function


    Public Shared Function CalculateHighVolumeOfWICBusinessScore(Vendors As List(Of VendorToVendorRiskAnalysis), Threshold As Decimal?, Weight As Decimal?, FoodInstruments As IQueryable(Of FoodInstrument)) As List(Of VendorToVendorRiskAnalysis)
        If Vendors IsNot Nothing AndAlso Vendors.Count > 0 Then
            Vendors.ForEach(Sub(m) m.HighVolumeOfWICBusinessScore = Zero)

            Dim score = CalculateHighVolumeOfWICBusinessScore(FoodInstruments)

            Dim vendorScores = (From v In Vendors
                                 Join d In score On v.VendorID Equals d.Key
                                 Select New With {.Vendor = v, .Value = d.Value}).ToList()

            ' Subtracting 100 keeps only the part above 100%: a ratio of 1.25 scores 25, and 0.8
            ' scores -20.
            vendorScores.ForEach(Sub(m) m.Vendor.HighVolumeOfWICBusinessScore = SafeRound(100.0 * m.Value - 100.0))
            vendorScores.Where(Function(m) m.Vendor.HighVolumeOfWICBusinessScore >= Threshold).ToList().ForEach(Sub(m) m.Vendor.HighVolumeOfWICBusinessScore *= Weight)
        End If

        Return Vendors
    End Function

End Class
