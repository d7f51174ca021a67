' Scores vendors in place from per-vendor values derived from the summaries, then weights those
' whose value passes the threshold.
Imports System.Data.Entity
Imports Tormevo.Common.WebServices

Partial Public NotInheritable Class VendorHighRiskAnalyzer


    Public Shared Function CalculateHighAverageInPeerGroupScore(Vendors As List(Of VendorToVendorRiskAnalysis), Threshold As Decimal?, Weight As Decimal?, VendorSummary As IEnumerable(Of FoodInstrumentSummary)) As List(Of VendorToVendorRiskAnalysis)

        ' A null or empty list is returned unchanged, with no scoring.
        If Vendors IsNot Nothing AndAlso Vendors.Count > 0 Then
            ' Vendors with no matching key keep this default of 100, because the join below is an
            ' inner join.
            Vendors.ForEach(Sub(v) v.HighAveragePriceInPeerGroupScore = 100)
            Dim highestAverageDollarAmountRedeemedByPeerGroup = VendorHighRiskAnalyzer.CalculateHighAverageInPeerGroupScore(VendorSummary)

            Dim vendorScoreMap = (From v In Vendors Join average In highestAverageDollarAmountRedeemedByPeerGroup On v.VendorID Equals average.Key
                                  Select New With {.Vendor = v, .Value = average.Value}).ToList()

            ' Scales the value to a percentage, so 0.85 becomes 85 before rounding.
            vendorScoreMap.ForEach(Sub(x) x.Vendor.HighAveragePriceInPeerGroupScore = VendorHighRiskAnalyzer.SafeRound(CType((100D * x.Value), Decimal?)))

            ' ExceedsThreshold takes the unscaled value and compares it as a percentage.
            Dim itemsAboveThreshold = vendorScoreMap.Where(Function(x) ExceedsThreshold(x.Value, Threshold)).ToList()
            ' Only joined vendors can receive the weight.
            itemsAboveThreshold.ForEach(Sub(x) ApplyWeight(x.Vendor, Weight))

        End If

        ' Returns the same list instance that was passed in.
        Return Vendors
    End Function


End Class
