Partial Public NotInheritable Class VendorHighRiskAnalyzer

#Region "Analysis Values"

    Private Shared Function CalculateHighAverageInPeerGroupScore(ByVal VendorSummary As IEnumerable(Of FoodInstrumentSummary)) As IDictionary(Of Integer?, Double?)
        ' Calculate for each peer group, how many of the food instruments have an average on the high side

        Dim FoodInstrumentWeights = (
            From vs In VendorSummary
            Select vs.PeerGroupID, vs.VendorID, Part = vs.PartAverage, vs.Weight
        ).ToList

        ' Weight here is the count of instruments sharing an exact average in a peer group, not a
        ' sum of their weights.
        Dim FoodInstrumentTotals = (
            From t1 In FoodInstrumentWeights
            Group By t1.PeerGroupID, t1.Part Into g = Group
            Select PeerGroupID, Part, Weight = CType(g.Count, Double?)
        ).ToList

        Dim PeerGroupTotals = (
            From t2 In FoodInstrumentTotals
            Group By t2.PeerGroupID Into g = Group
            Select PeerGroupID, Total = g.Sum(Function(m) m.Weight)
        ).ToList

        ' Only strictly higher averages count, so ties and null averages add 0. Example: peer
        ' averages 10, 20, 20, 30 give a single 20 instrument a count of 1.
        Dim VendorPartWeights =
            From t1 In FoodInstrumentWeights
            Join t2 In FoodInstrumentTotals On t1.PeerGroupID Equals t2.PeerGroupID
            Group By t1.PeerGroupID, t1.VendorID Into g = Group
            Select PeerGroupID, VendorID, Part = g.Sum(Function(m) If(m.t2.Part > m.t1.Part, m.t2.Weight, 0.0))

        ' Vendors with no positive-weight instrument in a nonempty peer group get no entry.
        ' Example: count 1 of 4, weight 2, gives 1/4*2/2 = 0.25.
        Dim VendorScores = (
            From fi In VendorPartWeights
            Join t1 In FoodInstrumentWeights On fi.PeerGroupID Equals t1.PeerGroupID And fi.VendorID Equals t1.VendorID
            Join t3 In PeerGroupTotals On t1.PeerGroupID Equals t3.PeerGroupID
            Where t3.Total > 0 AndAlso t1.Weight > 0
            Group By fi.VendorID Into g = Group
            Select VendorID, Part = g.Sum(Function(m) m.fi.Part / m.t3.Total * m.t1.Weight) / g.Sum(Function(m) m.t1.Weight)
        ).ToList

        ' Transfer the result to a dictionary
        Return VendorScores.ToDictionary(Function(m) m.VendorID, Function(m) m.Part)
    End Function

#End Region

End Class
