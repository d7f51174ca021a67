Imports System.Data.Entity
Imports Tormevo.Framework.Core
Imports Tormevo.Logging.Logger

Partial Public NotInheritable Class VendorHighRiskAnalyzer

#Region "Price difference scoring methods"

    ''' <summary>
    ''' Calculate the risk score for the risk characteristic "Low variance in price".
    ''' </summary>
    Private Sub GradeLowVarianceInPriceWithinMARPeerGroup()
        ' No default is set first, so a vendor without a matching key keeps its existing score.
        Dim lowVarianceCounts As Dictionary(Of Integer?, Double?) = Me.GradeForLowVarianceInVendorMARPeerGroup()
        Me.VendorToVendorRiskAnalysisCollection.
        Join(lowVarianceCounts, Function(v) v.VendorID, Function(d) d.Key, Function(v, d) New With {.Vendor = v, .Value = d.Value}
        ).
        ForEach(Sub(m)
                    m.Vendor.LowVarianceInPriceScore = SafeRound(100D * m.Value)
                End Sub)
    End Sub

    ''' <summary>
    ''' Calculate the risk score for the risk characteristic "Low variance in price compared to FOD with highest allowed price in MIS setup".
    ''' </summary>
    Private Sub GradeLowVarianceComparedToMARMaxAmount()
        ' As above, unmatched vendors are left unchanged.
        Dim lowVarianceCounts As Dictionary(Of Integer?, Double?) = Me.GradeForLowVarianceInMARRange()
        Me.VendorToVendorRiskAnalysisCollection.
        Join(lowVarianceCounts, Function(v) v.VendorID, Function(d) d.Key, Function(v, d) New With {.Vendor = v, .Value = d.Value}
        ).
        ForEach(Sub(m)
                    m.Vendor.LowVarianceComparedToMaximumScore = SafeRound(100D * m.Value)
                End Sub)
    End Sub

    ''' <summary>
    ''' Calculate the risk score for the risk characteristic "Value-for-money often set at same price".
    ''' </summary>
    Private Sub GradeValueForMoneyAtSamePrice()
        Dim valueForMoneyAtSamePriceCounts As Dictionary(Of Integer?, Double?) = Me.GradeForValueForMoneyAtSamePrice()

        ' The reset to 0 comes before the join because the join only reaches vendors present in
        ' the dictionary. Without it, absent vendors would keep a stale score.
        Me.VendorToVendorRiskAnalysisCollection.
        ForEach(Sub(m)
                    m.HighPercentAtSamePriceScore = 0
                End Sub)

        Me.VendorToVendorRiskAnalysisCollection.
        Join(valueForMoneyAtSamePriceCounts, Function(v) v.VendorID, Function(d) d.Key, Function(v, d) New With {.Vendor = v, .Value = d.Value}
        ).
        ForEach(Sub(m)
                    m.Vendor.HighPercentAtSamePriceScore = SafeRound(100D * m.Value)
                End Sub)
    End Sub

    ''' <summary>
    ''' Calculate the risk score for the risk characteristic "High variance in price in the formula compared to FOD with highest allowed price in MIS setup".
    ''' </summary>
    Private Sub GradeHighVarianceInFormulaPrice()

        ' Total number of MAR items the food item fell into in terms of price
        Dim highPercentInVarianceCounts As Dictionary(Of Integer?, Double?) = (From ps In Me.PeerGroupSetCollection
                         Join c1 In Me.CountBySetCollection On c1.SetID Equals ps.SetID
                         Select VendorID = ps.VendorID, Part = c1.Count, Total = c1.MAR_Count
                     ).Where(Function(fi) fi.Part <> 0 AndAlso fi.Total <> 0
        ).ToDictionary(Function(m) m.VendorID, Function(m) CType(CDbl(m.Part) / CDbl(m.Total), Double?))

        ' Vendors whose count or MAR count is zero are filtered out above and keep whatever score
        ' they already had. For example, 3 of 12 gives 0.25, which scores 25.
        Me.VendorToVendorRiskAnalysisCollection.
        Join(highPercentInVarianceCounts, Function(v) v.VendorID, Function(d) d.Key, Function(v, d) New With {.Vendor = v, .Value = d.Value}
        ).
        ForEach(Sub(m)
                    m.Vendor.HighVarianceInFormulaPriceScore = SafeRound(100D * m.Value)
                End Sub)
    End Sub

    ''' <summary>
    ''' Calculate the risk score for the risk characteristic "High average price compared to MAR".
    ''' </summary>
    Private Sub GradeHighAveragePriceInPeerGroup()

        ' ToDictionary throws on a repeated VendorID, so each vendor must map to one set. For
        ' example, an average price of 6 against a MAR amount of 5 gives 1.2, which scores 120.
        Dim priceVariances As Dictionary(Of Integer?, Double?) = (From ps In Me.PeerGroupSetCollection
                         Join c1 In Me.CountBySetCollection On c1.SetID Equals ps.SetID
                         Select VendorID = ps.VendorID, Part = c1.AveragePrice, Total = c1.MAR_Amount
        ).ToDictionary(Function(m) m.VendorID, Function(m) m.Part / m.Total)

        ' The default here is 100, not 0, so a vendor missing from priceVariances keeps the full
        ' score.
        Me.VendorToVendorRiskAnalysisCollection.
        ForEach(Sub(m)
                    m.HighAveragePriceInPeerGroupScore = 100
                End Sub)

        Me.VendorToVendorRiskAnalysisCollection.
        Join(priceVariances, Function(v) v.VendorID, Function(d) d.Key, Function(v, d) New With {.Vendor = v, .Value = d.Value}
        ).
        ForEach(Sub(m)
                    m.Vendor.HighAveragePriceInPeerGroupScore = SafeRound(100D * m.Value)
                End Sub)
    End Sub

    ''' <summary>
    ''' Calculate the risk score for the risk characteristic "Calculated average price is higher than MAR, on average".
    ''' </summary>
    Private Sub GradeHighAveragePriceComparedToMAR()
        Dim highAvgPriceCounts As Dictionary(Of Integer?, Double?) = Me.GradeForFoodInstrumentsWithHighAveragePrice()

        Me.VendorToVendorRiskAnalysisCollection.
        ForEach(Sub(m)
                    m.HighAveragePriceComparedToMARScore = 0
                End Sub)

        Me.VendorToVendorRiskAnalysisCollection.
        Join(highAvgPriceCounts, Function(v) v.VendorID, Function(d) d.Key, Function(v, d) New With {.Vendor = v, .Value = d.Value}
        ).
        ForEach(Sub(m)
                    m.Vendor.HighAveragePriceComparedToMARScore = SafeRound(100D * m.Value)
                End Sub)
    End Sub

    ''' <summary>
    ''' Calculate the risk score for the risk characteristic "Calculated average price is higher than WIC list of redeemed prices".
    ''' </summary>
    Private Sub GradeRedeemedPriceHigherThanListPrice()
        Dim higherThanListPriceCounts As Dictionary(Of Integer?, Double?) = Me.GradeForFoodInstrumentPricesHigherThanListedPriceInWIC()

        ' Set every vendor to a default value
        Me.VendorToVendorRiskAnalysisCollection.
        ForEach(Sub(m)
                    m.RedeemedPriceHigherThanListPriceScore = 0
                End Sub)

        Me.VendorToVendorRiskAnalysisCollection.
        Join(higherThanListPriceCounts, Function(v) v.VendorID, Function(d) d.Key, Function(v, d) New With {.Vendor = v, .Value = d.Value}
        ).
        ForEach(Sub(m)
                    m.Vendor.RedeemedPriceHigherThanListPriceScore = SafeRound(100D * m.Value)
                End Sub)
    End Sub

    ''' <summary>
    ''' Calculate the risk score for the risk characteristic "Significant portion of WIC checks where calculated average price is higher than expected".
    ''' </summary>
    Private Sub GradeHighPercentOfHighPricedChecks()
        ' This uses the same source as GradeHighAveragePriceComparedToMAR, so both scores come
        ' from the same ratios.
        Dim highAvgPriceCounts As Dictionary(Of Integer?, Double?) = Me.GradeForFoodInstrumentsWithHighAveragePrice()

        Me.VendorToVendorRiskAnalysisCollection.
        ForEach(Sub(m)
                    m.HighPercentOfHighPricedChecksScore = 0
                End Sub)

        Me.VendorToVendorRiskAnalysisCollection.
        Join(highAvgPriceCounts, Function(v) v.VendorID, Function(d) d.Key, Function(v, d) New With {.Vendor = v, .Value = d.Value}
        ).
        ForEach(Sub(m)
                    m.Vendor.HighPercentOfHighPricedChecksScore = SafeRound(100D * m.Value)
                End Sub)
    End Sub

    ''' <summary>
    ''' Calculate the risk score for the risk characteristic "High volume of WIC business".
    ''' </summary>
    Private Sub GradeHighVolumeOfWICBusiness()

        Dim itemCounts = (From ps In Me.PeerGroupSetCollection
                          Join c1 In Me.CountBySetCollection On c1.SetID Equals ps.SetID
                          Where Not c1.IsFruitVeg
                          Select VendorID = ps.VendorID, Total = CType(c1.Count, Double?))

        ' This is the house-priced subset of the rows counted in itemCounts, with the same fruit and
        ' vegetable exclusion, so both sides of the ratio cover the same item kinds.
        Dim housePricedCounts = (From ps In Me.PeerGroupSetCollection
                                 Join c1 In Me.CountBySetCollection On c1.SetID Equals ps.SetID
                                 Where c1.IsHousePriced AndAlso Not c1.IsFruitVeg
                                 Select VendorID = ps.VendorID, Part = CType(c1.Count, Double?))

        ' GroupJoin followed by SelectMany over DefaultIfEmpty is a left outer join, so a vendor
        ' with no house-priced rows still gets an entry, with ratio 0. Rows with a zero Total are
        ' dropped to avoid dividing by zero. ToDictionary throws if a VendorID appears twice, so
        ' the join must yield one row per vendor.
        Dim volumeRatios As Dictionary(Of Integer?, Double?) = itemCounts.
        GroupJoin(housePricedCounts, Function(fi) fi.VendorID, Function(housePriced) housePriced.VendorID, Function(fi, g) New With {fi, g}
        ).
        SelectMany(Function(fi) fi.g.DefaultIfEmpty(),
                     Function(fi, i) New With {
                                        fi.fi, fi.g, .e = i
                                      }
        ).
        Where(Function(fi) fi.fi.Total <> 0
        ).
        ToDictionary(Function(fi) fi.fi.VendorID, Function(fi) If(fi.e Is Nothing, 0, fi.e.Part / fi.fi.Total))

        Me.VendorToVendorRiskAnalysisCollection.
        ForEach(Sub(m)
                    m.HighVolumeOfWICBusinessScore = 0
                End Sub)

        Me.VendorToVendorRiskAnalysisCollection.
        Join(volumeRatios, Function(v) v.VendorID, Function(d) d.Key, Function(v, d) New With {.Vendor = v, .Value = d.Value}
        ).
        ForEach(Sub(m)
                    ' The score is the ratio as a percentage, so a ratio of 0.25 scores
                    ' 25 and a ratio of exactly 1 scores 100.
                    m.Vendor.HighVolumeOfWICBusinessScore = SafeRound(100D * m.Value)
                End Sub)

    End Sub

#End Region

End Class
