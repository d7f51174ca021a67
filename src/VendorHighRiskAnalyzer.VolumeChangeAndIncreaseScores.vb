' Scores vendors on volume change between quarters and on volume increase over time. Each public
' function sets a default score, looks up a per-vendor value by VendorID, stores 100 times that
' value rounded, and weights the vendors whose value exceeds the threshold. The private overload
' sums each vendor's Part per quarter and compares it with the previous quarter.
Option Explicit On
Option Strict On

Imports System.Data.Entity

Partial Public NotInheritable Class VendorHighRiskAnalyzer

    Public Shared Function CalculateInappropriateVolumeChangeScore(ByVal Vendors As List(Of VendorToVendorRiskAnalysis), ByVal Threshold As Decimal?, ByVal Weight As Decimal?, ByVal FoodInstrumentQuarters As IEnumerable(Of FoodInstrumentSummary)) As List(Of VendorToVendorRiskAnalysis)

        If Vendors IsNot Nothing AndAlso Vendors.Count > 0 Then

            ' Vendors with no computed change keep this 0.
            Vendors.ForEach(Sub(m) m.InappropiateVolumeChangeScore = 0D)

            Dim Scores = CalculateInappropriateVolumeChangeScore(FoodInstrumentQuarters)

            Dim Matches = (From v In Vendors
                           Join d In Scores On v.VendorID Equals d.Key
                           Select Vendor = v, d.Value).ToList()

            ' A value of 0.2 is stored as 20 before rounding.
            Matches.ForEach(Sub(m) m.Vendor.InappropiateVolumeChangeScore = SafeRound(CType(100D * m.Value, Decimal?)))

            ' ExceedsThreshold takes the unscaled fraction and compares it as a percentage.
            Dim HighRisk = Matches.Where(Function(m) ExceedsThreshold(m.Value, Threshold)).ToList()
            HighRisk.ForEach(Sub(m) ApplyWeight(m.Vendor, Weight))

        End If

        ' Returns the same list it was given, changed in place; Nothing or an empty list comes
        ' back untouched.
        Return Vendors

    End Function

    Private Shared Function CalculateInappropriateVolumeChangeScore(ByVal FoodInstrumentQuarters As IEnumerable(Of FoodInstrumentSummary)) As IDictionary(Of Integer?, Double?)

        ' Grouping by vendor and quarter leaves one summed Part per pair, so the self-join below
        ' pairs at most one previous quarter.
        Dim Group = (From fiq In FoodInstrumentQuarters
                     Group By fiq.VendorID, fiq.YearQuarter
                     Into g = Group
                     Select VendorID, YearQuarter, Part = g.Sum(Function(m) m.Part)).ToList()

        ' =(D3-C3)/C3

        Dim Changes = (From NM In Group
                       Join lq In Group On NM.VendorID Equals lq.VendorID And NM.YearQuarter - 0.25 Equals lq.YearQuarter
                       Select NM.YearQuarter, NM.VendorID,
                       Value = If(lq.Part = 0, 1, (NM.Part - lq.Part) / lq.Part)).ToList()

        ' Quarters step by 0.25, so a Part of 120 against 100 gives 0.2, and a previous Part of 0
        ' gives 1.
        Dim MaxYearQuarter = Changes.Max(Function(m) m.YearQuarter)

        ' Keeping only the latest quarter leaves one entry per vendor, so ToDictionary sees no
        ' duplicate keys.
        Changes = (From Change In Changes
                   Where Change.YearQuarter >= MaxYearQuarter).ToList()

        Return Changes.ToDictionary(Function(m) m.VendorID, Function(m) m.Value)

    End Function

    Public Shared Function CalculateHighIncreaseInVolumeOverTimeScore(ByVal Vendors As List(Of VendorToVendorRiskAnalysis), ByVal Threshold As Decimal?, ByVal Weight As Decimal?, ByVal FoodInstrumentYears As IEnumerable(Of FoodInstrumentSummary)) As List(Of VendorToVendorRiskAnalysis)

        If Vendors IsNot Nothing AndAlso Vendors.Count > 0 Then

            ' Vendors missing from the scores keep 100, not 0.
            Vendors.ForEach(Sub(m) m.HighIncreaseInVolumeOverTimeScore = 100D)

            Dim Scores = CalculateHighIncreaseInVolumeOverTimeScore(FoodInstrumentYears)

            Dim Matches = (From v In Vendors
                           Join d In Scores On v.VendorID Equals d.Key
                           Select Vendor = v, d.Value).ToList()

            Matches.ForEach(Sub(m) m.Vendor.HighIncreaseInVolumeOverTimeScore = SafeRound(CType(100D * m.Value, Decimal?)))

            Dim HighRisk = Matches.Where(Function(m) ExceedsThreshold(m.Value, Threshold)).ToList()
            HighRisk.ForEach(Sub(m) ApplyWeight(m.Vendor, Weight))

        End If

        Return Vendors

    End Function

End Class
