' Scores each vendor by how its latest-year Part grew over the prior year, as a percentile among
' all vendors. Prior-year rows are matched on vendor and peer group, and the score is the share of
' vendors whose increase is at or below its own.
Partial Public NotInheritable Class VendorHighRiskAnalyzer
    Private Shared Function CalculateHighIncreaseInVolumeOverTimeScore(ByVal FoodInstrumentYears As IEnumerable(Of FoodInstrumentSummary)) As IDictionary(Of Int32?, Double?)
        ' Only rows from this year are scored; earlier years just supply the prior-year values.
        Dim maxYear = FoodInstrumentYears.Max(Function(m) m.Year)

        ' A left join: a latest-year row with no matching prior-year row counts the prior Part as
        ' 0, so its whole Part is the increase.
        Dim incrementInVolumeOverTimeScore =
            (From fi In FoodInstrumentYears
             Group Join fi2 In FoodInstrumentYears
                 On fi.Year - 1 Equals fi2.Year And fi.PeerGroupID Equals fi2.PeerGroupID And fi.VendorID Equals fi2.VendorID Into fi2l = Group
             From fi3 In fi2l.DefaultIfEmpty()
             Where fi.Year = maxYear
             Group fi, fi3 By fi.VendorID Into g = Group
             Select VendorID,
                 Part = g.Sum(Function(m) m.fi.Part) - g.Sum(Function(m) If(m.fi3 Is Nothing, 0, m.fi3.Part)),
                 Weight = g.Sum(Function(m) m.fi.Weight)).ToList()

        ' Counts the vendors for each distinct increase, so totalWeight is the vendor count.
        Dim incrementWithTotalGrouped = (From t1 In incrementInVolumeOverTimeScore
                                         Group t1 By t1.Part Into g = Group
                                         Select Part, Weight = CType(g.Count(), Double?)).ToList()

        Dim totalWeight As Double? = incrementWithTotalGrouped.Sum(Function(m) m.Weight)

        ' Example: increases 5, 10, 10 and 20 give a vendor at 10 the score (1+2)/4 = 0.75, and
        ' the vendor at 20 scores 1.
        Dim vendorsWithScore = (From t1 In incrementInVolumeOverTimeScore
                                From t2 In incrementWithTotalGrouped.Where(Function(cw) cw.Part <= t1.Part)
                                Group t1, t2 By t1.VendorID Into g = Group
                                Select VendorID, Part = g.Sum(Function(m) m.t2.Weight) / totalWeight).ToList()

        Return vendorsWithScore.ToDictionary(Function(m) m.VendorID, Function(m) m.Part)
    End Function

End Class
