Partial Public NotInheritable Class VendorHighRiskAnalyzer
#Region "B. Volume of WIC Business"
    ''' <summary>
    ''' The data source Is the file that the state provides to us that analyzes vendors.
    ''' In the data there are multiple years (2014-2018 typically). Only the most recent year data available in the data Is used,
    ''' but the peer group methodology should remain the same on any year of data.
    ''' </summary>
    Private Shared Function CalculateVolumeOfWICBusinessScore(FoodInstrumentYears As IEnumerable(Of FoodInstrumentSummary)) As IDictionary(Of Integer?, Double?)
        'Step 1: Find Most Recent Year In The State And Districts
        Dim MaxYear = FoodInstrumentYears.Max(Function(m) m.Year)
        ' Only the latest year's rows feed the counts below, so peer-group weights and totals
        ' reflect that year alone.
        Dim DataQ = FoodInstrumentYears.Where(Function(a) a.Year = MaxYear).ToList()
        'Step 2: Create Part Vendors Lists
        Dim VendorList = DataQ.Select(Function(vs) New With {.PeerGroupID = vs.PeerGroupID, .VendorID = vs.VendorID, .Part = vs.Part, .Weight = vs.Weight}).ToList()
        'Step 3: Count The Part Vendors Of Each Part Value In Each District As The Weight
        Dim Step3 = (From v In VendorList
                     Group By v.PeerGroupID, v.Part Into g = Group
                     Select PeerGroupID, Part, Weight = CType(g.Count(), Double?)).ToList()
        'Step 4: Find The Total Weight Of Each District
        Dim Step4 = (From s In Step3
                     Group By s.PeerGroupID Into g = Group
                     Select PeerGroupID, Total = g.Sum(Function(m) m.Weight)).ToList()
        'Step 5: Sum For Each Vendor The Weight Of The Part Values Above Its Own In The District
        'Step 6: Find the Volume Score For Each Vendor By Dividing With The Total Weight Of The District
        Dim res = (From fi In (From v In VendorList
                               Join s In Step3 On v.PeerGroupID Equals s.PeerGroupID
                               Group By v.PeerGroupID, v.VendorID Into g = Group
                               Select PeerGroupID, VendorID, Part = g.Sum(Function(m) If(m.s.Part > m.v.Part, m.s.Weight, 0)))
                   Join vd In VendorList On fi.PeerGroupID Equals vd.PeerGroupID And fi.VendorID Equals vd.VendorID
                   Join t In Step4 On vd.PeerGroupID Equals t.PeerGroupID
                   Where t.Total > 0 AndAlso vd.Weight > 0
                   Group By fi.VendorID Into g = Group
                   Select VendorID, Part = g.Sum(Function(m) (m.fi.Part / m.t.Total) * m.vd.Weight) / g.Sum(Function(m) m.vd.Weight)
                   ).ToList()
        ' Keys are unique because the result is grouped by VendorID. Vendors whose group total is
        ' zero or whose own weight is not positive are left out rather than scored zero. Example:
        ' parts 1,1,2,3 in one group give part weights 2,1,1 and a total of 4, so a part-1 vendor
        ' scores (1+1)/4 = 0.5. A vendor in several groups gets the average of its group scores,
        ' weighted by its own Weight.
        Return res.ToDictionary(Function(m) m.VendorID, Function(m) m.Part)
    End Function

#End Region

End Class
