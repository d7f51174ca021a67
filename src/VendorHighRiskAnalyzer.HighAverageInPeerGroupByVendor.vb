' Scores each vendor by how many averages in its peer group sit strictly above each of its own
' food instrument averages, as a fraction of the group's rows, then averages those fractions per
' vendor weighted by each row's Weight. The rows are counted per distinct average, totalled per
' peer group and compared row by row before being grouped by VendorID.
Partial Public NotInheritable Class VendorHighRiskAnalyzer

#Region "Analysis Values"

    Private Shared Function CalculateHighAverageInPeerGroupScore(ByVal VendorSummary As IEnumerable(Of FoodInstrumentSummary)) As IDictionary(Of Integer?, Double?)
        ' Calculate for each peer group, how many of the food instruments have an average on the high side

        Dim FoodInstrumentWeights = (
            From vs In VendorSummary
            Select vs.PeerGroupID, vs.VendorID, Part = vs.PartAverage, vs.Weight
        ).ToList

        ' Weight here is a count of rows, not a sum of Weight, so averages 1, 2, 2 and 5 give
        ' counts 1, 2 and 1.
        Dim FoodInstrumentTotals = (
            From t1 In FoodInstrumentWeights
            Group By t1.PeerGroupID, t1.Part Into g = Group
            Select PeerGroupID, Part, Weight = CType(g.Count, Double?)
        ).ToList

        ' Each total equals the peer group's row count, 4 in the example.
        Dim PeerGroupTotals = (
            From t2 In FoodInstrumentTotals
            Group By t2.PeerGroupID Into g = Group
            Select PeerGroupID, Total = g.Sum(Function(m) m.Weight)
        ).ToList

        ' Adds up the counts of strictly higher averages in the same peer group, so average 2 gets
        ' 1 (only the 5), and the next step turns that into 1/4.
        Dim VendorPartWeights =
            From t1 In FoodInstrumentWeights
            Group Join t2 In FoodInstrumentTotals On t1.PeerGroupID Equals t2.PeerGroupID Into g = Group
            Select t1.PeerGroupID, t1.VendorID, t1.Weight, Part = g.Sum(Function(m) If(m.Part > t1.Part, m.Weight, 0.0))

        ' Rows with Weight 1 and 3 and fractions 0.25 and 0.75 give (0.25 + 2.25) / 4 = 0.625; a
        ' vendor whose rows all fail the filter gets no entry.
        Dim VendorScores = (
            From fi In VendorPartWeights
            Join t3 In PeerGroupTotals On fi.PeerGroupID Equals t3.PeerGroupID
            Where t3.Total > 0 AndAlso fi.Weight > 0
            Group By fi.VendorID Into g = Group
            Select VendorID, Part = g.Sum(Function(m) m.fi.Part / m.t3.Total * m.fi.Weight) / g.Sum(Function(m) m.fi.Weight)
        ).ToList

        ' Transfer the result to a dictionary
        Return VendorScores.ToDictionary(Function(m) m.VendorID, Function(m) m.Part)
    End Function

#End Region

End Class
