' Scores vendors by how much of their food-instrument weight is manual. The public method resets
' every vendor's score and gets per-vendor shares from the private overload. It then writes each
' share as a rounded percentage, and multiplies that score by Weight for vendors whose percentage
' exceeds Threshold. The vendor objects in the passed list are changed in place, and that same
' list is returned.
Partial Public NotInheritable Class VendorHighRiskAnalyzer

#Region "25. HighPercentOfManualFoodInstrumentsScore"

    Public Shared Function CalculateHighPercentOfManualFoodInstrumentsScore(
                            Vendors As List(Of VendorToVendorRiskAnalysis),
                            Threshold As Decimal?,
                            Weight As Decimal?,
                            VendorSummary As IEnumerable(Of FoodInstrumentSummary),
                            ManualFoodInstruments As IEnumerable(Of FoodInstrumentSummary)) As List(Of VendorToVendorRiskAnalysis)

        ' A Nothing or empty list is returned as it is, and the overload is never called.
        If Vendors IsNot Nothing AndAlso Vendors.Count > 0 Then
            ' This reset matters because vendors missing from the share dictionary drop out of the
            ' join below and keep this Zero value.
            Vendors.ForEach(Sub(m) m.HighPercentOfManualFoodInstrumentsScore = Zero)

            Dim PercentOfManualFoodInstruments = CalculateHighPercentOfManualFoodInstrumentsScore(VendorSummary, ManualFoodInstruments)

            Dim Result = (From v In Vendors
                          Join p In PercentOfManualFoodInstruments On v.VendorID Equals p.Key
                          Select New With {
                            .Vendor = v,
                            .Value = p.Value
                          }).ToList()

            ' A share of 0.25 is stored here as 25, and the weighting step below multiplies this
            ' rounded score, not the raw share.
            Result.ForEach(Sub(m) m.Vendor.HighPercentOfManualFoodInstrumentsScore = SafeRound(CType(100D * m.Value, Decimal?)))

            ' Threshold is compared with the share as a percentage, like the score. A
            ' Nothing threshold matches no vendor, so no score is weighted.
            Dim WithThreshold = (From r In Result
                                 Where 100D * r.Value > Threshold
              ).ToList()

            ' For example, a score of 25 with Weight 2 becomes 50 when 25 is above Threshold.
            WithThreshold.ForEach(Sub(f) f.Vendor.HighPercentOfManualFoodInstrumentsScore = SafeRound(f.Vendor.HighPercentOfManualFoodInstrumentsScore * Weight))
        End If

        Return Vendors
    End Function

    Private Shared Function CalculateHighPercentOfManualFoodInstrumentsScore(
                                VendorSummary As IEnumerable(Of FoodInstrumentSummary),
                                ManualFoodInstruments As IEnumerable(Of FoodInstrumentSummary)) As IDictionary(Of Integer?, Double?)

        ' Only rows with a weight above zero count toward a vendor's total, so a vendor with no
        ' such row has no total and gets no share.
        Dim TotalNumberOfFoodInstruments = (From fi In VendorSummary
                                            Where fi.Weight > 0R
                                            Group By VendorID = fi.VendorID Into g = Group
                                            Select VendorID, Total = g.Sum(Function(m) m.Weight)).ToList()

        ' Both sides sum weights. For example, a manual weight of 10 over a total weight of 40
        ' gives 0.25, which becomes a score of 25.
        Dim TotalNumberOfManualFoodInstruments = (From fi In ManualFoodInstruments
                                                  Where fi.Weight IsNot Nothing
                                                  Group By VendorID = fi.VendorID Into g = Group
                                                  Select VendorID, Part = g.Sum(Function(m) m.Weight)).ToList()

        ' Each side already holds one row per VendorID, so each group has one pair and the sum is
        ' that single ratio; vendors with no manual row drop out of this inner join.
        Dim PercentOfManualInstruments = (From t1 In TotalNumberOfFoodInstruments
                                          Join t2 In TotalNumberOfManualFoodInstruments On t1.VendorID Equals t2.VendorID
                                          Group By VendorID = t1.VendorID Into g = Group
                                          Select VendorID,
                                             Part = g.Sum(Function(m) m.t2.Part / m.t1.Total)).ToList()

        Return PercentOfManualInstruments.ToDictionary(Function(m) m.VendorID, Function(m) m.Part)

    End Function

#End Region

End Class
