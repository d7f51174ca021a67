' Scores each vendor from the food instrument and operation sales, then flags and weights those
' whose value passes the threshold, changing the passed list in place.
Partial Public NotInheritable Class VendorHighRiskAnalyzer



    Public Shared Function CalculateHighWICToTotalSalesRatioScore(Vendors As List(Of VendorToVendorRiskAnalysis),
                                                  Threshold As Decimal?, Weight As Decimal?,
                                                  FoodInstrumentSales As IEnumerable(Of FoodInstrumentSummary),
                                                  VendorOperationSales As IEnumerable(Of VendorOperation)) As List(Of VendorToVendorRiskAnalysis)

        If Vendors IsNot Nothing AndAlso Vendors.Count > 0 Then
            ' Resets every score first, so vendors missing from the computed results do not keep a
            ' value from an earlier run.
            Vendors.ForEach(Sub(v) v.HighWICToTotalSalesRatioScore = Zero)
            Dim HighWICToTotalSalesRatioScoreForVendors = CalculateHighWICToTotalSalesRatioScore(FoodInstrumentSales, VendorOperationSales)
            ' This is an inner join on VendorID, so unmatched vendors get no score, flag or
            ' weight.
            Dim foodInstrumentTotalsByVendor = (From v In Vendors
                                                Join row In HighWICToTotalSalesRatioScoreForVendors On v.VendorID Equals row.Key
                                                Select New With {
                                                    .Vendor = v,
                                                    .Value = row.Value
                                                }).ToList
            ' The stored score is scaled to a percentage: a value of 0.42 becomes 42 before
            ' rounding.
            foodInstrumentTotalsByVendor.ForEach(Sub(a) a.Vendor.HighWICToTotalSalesRatioScore = SafeRound(CType(100D * a.Value, Decimal?)))
            Dim vendorsWithFoodBenefits = (From av In foodInstrumentTotalsByVendor
                                     Where HighRiskScoreGreaterThanThreshold(av.Value, Threshold)).ToList
            vendorsWithFoodBenefits.ForEach(Sub(a) a.Vendor.HighWICToTotalSalesRatioScoreFlag = True)
            vendorsWithFoodBenefits.ForEach(Sub(a) ApplyWeight(a.Vendor, Weight))
        End If

        ' A null or empty list is returned unchanged.
        Return Vendors

    End Function

End Class
