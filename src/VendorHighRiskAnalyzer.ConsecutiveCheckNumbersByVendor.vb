Imports Tormevo.Common.CustomFunctions

Partial Public NotInheritable Class VendorHighRiskAnalyzer

    Private Shared Function CalculateConsecutiveCheckNumbersScore(ByVal VendorSummary As IEnumerable(Of FoodInstrumentSummary), ByVal ConsecutiveChecksFoodInstruments As IEnumerable(Of FoodInstrumentSummary)) As IDictionary(Of Integer?, Double?)
        ' Pairs every positive-weight summary row with every consecutive-check row of the same
        ' vendor, so 2 and 3 rows give 6 pairs. Vendors missing from either input get no entry.
        Dim ConsecutiveChecksPerVendor = From fi In VendorSummary
                                         Join vs In ConsecutiveChecksFoodInstruments
                                                  On fi.VendorID Equals vs.VendorID
                                         Where fi.Weight > 0
                                         Group By vs.VendorID
                                                  Into g = Group
        ' Denominator is above 0, since every pair kept has fi.Weight > 0.
        Dim ConsecutiveChecksFractionPerVendor = (From c In ConsecutiveChecksPerVendor
                                                  Select c.VendorID,
                                                         Part = ConsecutiveChecksFoodInstruments.Where(Function(m) m.VendorID.Equals(c.VendorID)).Sum(Function(m) m.Weight) /  'Total Vendor Weight
                                                                VendorSummary.Where(Function(m) m.VendorID.Equals(c.VendorID) AndAlso m.Weight > 0).Sum(Function(m) m.Weight)).ToList() 'divided by Total Vendor Transactions
        ' Weight counts the vendors sharing an identical Part.
        Dim IntermediateWeights = (From t1 In ConsecutiveChecksFractionPerVendor 'to be normalized
                                   Group t1 By t1.Part Into g = Group
                                   Select New With {
                                          Key .Part = Part,
                                          Key .Weight = CType(g.Count, Double?)
                                   }).ToList()
        ' The score is the vendor's Part weighted by the t2 weights over the sum of those
        ' weights, which is the vendor's own Part, however many vendors there are. Example:
        ' Parts 0.5, 0.5 and 0.2 give 0.5 for a 0.5 vendor.
        Dim ConsecutiveChecksWeights = (From t1 In ConsecutiveChecksFractionPerVendor
                                        From t2 In IntermediateWeights
                                        Group By t1.VendorID Into g = Group
                                        Select VendorID,
                                               Part = g.Sum(Function(m) m.t1.Part * m.t2.Weight).DivideUnless0( 'Risky vendor must have many Consecutive Checks transactions
                                                          g.Select(Function(m) m.t2.Weight).Sum()
                                               )).ToList() 'divided by Total Vendor Transactions
        ' VendorID is unique after grouping, so no duplicate keys.
        Return ConsecutiveChecksWeights.ToDictionary(Function(m) m.VendorID, Function(m) m.Part)
    End Function
End Class
