' Scores vendors on two risk factors, check errors and recorded investigations. For each factor,
' every vendor's score is reset to zero, a per-vendor value is computed from food instrument
' summaries, and that value is joined back to the vendors by VendorID and rounded into the score.
' Vendors whose positive value passes the risk test then go through ApplyWeight. Vendors with no
' matching data keep a score of zero.
Option Strict Off
Imports Tormevo.Utilities.Interfaces
Imports System.Data.Entity
Imports Tormevo.Utilities.Logging
Imports Tormevo.Entities.Interfaces.HighRiskAnalysis
Imports Tormevo.Utilities
Imports Tormevo.Tools

Partial Public NotInheritable Class VendorHighRiskAnalyzer

    Public Shared Function CalculateExcessiveNumberOfCheckErrorsScore(ByVal Vendors As List(Of VendorToVendorRiskAnalysis), ByVal Threshold As Decimal?, ByVal Weight As Decimal?, ByVal FIVendorSummary As IEnumerable(Of FoodInstrumentSummary), ByVal FIExceptionSummary As IEnumerable(Of FoodInstrumentSummary)) As List(Of VendorToVendorRiskAnalysis)

        If Vendors IsNot Nothing AndAlso Vendors.Count > 0 Then

            ' Resetting first means that vendors dropped by the join below still end at zero
            ' rather than keeping an old score.
            Vendors.ForEach(Sub(Vendor) Vendor.ExcessiveNumberOfCheckErrorsScore = Decimal.Zero)

            Dim PercentDict = CalculateExcessiveNumberOfCheckErrorsScore(FIVendorSummary, FIExceptionSummary)

            Dim Scores = (From Vendor In Vendors Join kv In PercentDict On Vendor.VendorID Equals kv.Key Select Vendor, kv.Value).ToList

            ' The value is a fraction, so 0.125 becomes SafeRound(12.5).
            Scores.ForEach(Sub(kv) kv.Vendor.ExcessiveNumberOfCheckErrorsScore = SafeRound(100D * kv.Value))

            Dim PositiveScores = Scores.Where(Function(x) x.Value > Zero).ToList
            PositiveScores.ForEach(Sub(kv)

                                       ' HasHighRisk receives the unscaled fraction, not the
                                       ' percentage score.
                                       If HasHighRisk(kv.Value, Threshold, Weight) Then ApplyWeight(kv.Vendor, Weight)

                                   End Sub)

        End If

        Return Vendors

    End Function

    Private Shared Function CalculateExcessiveNumberOfCheckErrorsScore(ByVal FIVendorSummary As IEnumerable(Of FoodInstrumentSummary), ByVal FIExceptionSummary As IEnumerable(Of FoodInstrumentSummary)) As IDictionary(Of Integer?, Double?)

        ' This is an inner join, so a vendor with 2 summary rows and 3 exception rows yields 6
        ' pairs. Each summary weight is then counted 3 times in Total, and each exception weight 2
        ' times in Part.
        Dim vendorExceptionPairs = FIVendorSummary.Join(FIExceptionSummary, Function(fi) fi.VendorID, Function(fies) fies.VendorID, Function(fi, fies) New With {fi, fies})
        Dim pairsByVendor = vendorExceptionPairs.GroupBy(Function(a) a.fi.VendorID, Function(a) New With {a.fi, a.fies}, Function(VendorID, g) New With {VendorID, g})
        Dim weightsByVendor = pairsByVendor.Select(Function(m) New With {m.VendorID, .Part = m.g.Sum(Function(a) a.fies.Weight), .Total = m.g.Sum(Function(a) a.fi.Weight)})
        ' Zero totals are dropped to avoid dividing by zero. Vendors with no exception rows never
        ' reached this point.
        Dim nonZeroTotals = weightsByVendor.Where(Function(m) m.Total <> 0)
        ' Grouping makes the keys unique. However, a group whose VendorID is Nothing would make
        ' ToDictionary throw.
        Return nonZeroTotals.ToDictionary(Function(m) m.VendorID, Function(m) m.Part / m.Total)

    End Function

    Public Shared Function CalculateRecordedInvestigationsScore(ByVal Vendors As List(Of VendorToVendorRiskAnalysis), ByVal Threshold As Decimal?, ByVal Weight As Decimal?, ByVal VendorViolations As IEnumerable(Of FoodInstrumentSummary)) As List(Of VendorToVendorRiskAnalysis)

        If Vendors IsNot Nothing AndAlso Vendors.Count > 0 Then

            Vendors.ForEach(Sub(Vendor) Vendor.RecordedInvestigationsScore = Decimal.Zero)

            Dim scoreByVendor = CalculateRecordedInvestigationsScore(VendorViolations)

            Dim Scores = (From Vendor In Vendors Join KV In scoreByVendor On Vendor.VendorID Equals KV.Key Select Vendor, KV.Value).ToList

            Scores.ForEach(Sub(kv) kv.Vendor.RecordedInvestigationsScore = SafeRound(kv.Value))

            Dim PositiveScores = Scores.Where(Function(x) x.Value > 0).ToList
            PositiveScores.ForEach(Sub(kv)

                                       ' Unlike the check-error score, the rounded score is
                                       ' compared with Threshold directly. A null Threshold yields
                                       ' False, and Weight must be positive.
                                       If Weight.GetValueOrDefault > 0 AndAlso If(kv.Vendor.RecordedInvestigationsScore >= Threshold, False) Then ApplyWeight(kv.Vendor, Weight)

                                   End Sub)

        End If

        Return Vendors

    End Function

    Private Shared Function CalculateRecordedInvestigationsScore(ByVal VendorViolations As IEnumerable(Of FoodInstrumentSummary)) As IDictionary(Of Integer?, Double?)
        ' A duplicate or null VendorID makes ToDictionary throw. The summary weight is used as the
        ' score without scaling.
        Return VendorViolations.ToDictionary(Function(m) m.VendorID, Function(m) m.Weight)
    End Function

End Class
