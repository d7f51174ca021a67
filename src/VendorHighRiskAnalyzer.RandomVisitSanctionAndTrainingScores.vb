' Computes four per-vendor risk scores from FoodInstrumentSummary rows and flags vendors whose
' value passes a threshold. The four scores cover random selection, monitoring visit issues,
' sanctions and missed trainings. Each public function first zeroes its own score field on every
' vendor. Its private overload then turns the summaries into a dictionary keyed by VendorID, and
' the vendors are inner-joined to that dictionary. Each matched vendor gets the rounded value, and
' IsHighRisk is set through HasHighRisk. The functions share only the vendor objects they change,
' and IsHighRisk is only ever set to True here, so calling several of them in turn collects flags
' across factors.
Imports System.Data.Entity

Partial Public NotInheritable Class VendorHighRiskAnalyzer

    Private Const Zero As Decimal = 0

    ''' <summary>
    ''' Vendors with no matching summary row drop out of the join and keep the zero set below, so
    ''' this factor never flags them. Nothing or an empty list skips all work and is returned as is.
    ''' Otherwise the same list is returned with its items changed in place.
    ''' </summary>
    Public Shared Function CalculateRandomlySelectedScore(
        Vendors As List(Of VendorToVendorRiskAnalysis),
        ByVal Threshold As Decimal?, ByVal Weight As Decimal?,
        RandomVendors As IEnumerable(Of FoodInstrumentSummary)) As List(Of VendorToVendorRiskAnalysis)

        ' instance data

        If Vendors IsNot Nothing AndAlso Vendors.Count > 0 Then

            ' initialize result

            Vendors.ForEach(Sub(v) v.RandomlySelectedScore = Decimal.Zero)

            ' get events in sample that occurred randomly

            Dim scoreByVendor = CalculateRandomlySelectedScore(RandomVendors)

            ' calculate

            Dim res = (From v In Vendors
                       Join d In scoreByVendor On v.VendorID Equals d.Key
                       Select New With {.Vendor = v, .Value = d.Value}).ToList

            ' map calculated score to real

            res.ForEach(Sub(m) m.Vendor.RandomlySelectedScore = SafeRound(
                100D * m.Value))

            ' determine high risk vendors

            Dim highRiskVendors = (From v In res
                                   Where HasHighRisk(v.Value, Threshold, Weight)).ToList

            ' The threshold test takes the raw Part fraction, not the percentage stored above. For
            ' Part 0.25 the stored score is SafeRound of 25, but HasHighRisk sees 0.25.
            highRiskVendors.ForEach(Sub(v) v.Vendor.IsHighRisk = True)

        End If

        Return Vendors

    End Function

    ''' <summary>
    ''' Keys are VendorID and values are Part. A duplicate or Nothing VendorID in the input makes
    ''' ToDictionary throw, so each vendor may appear at most once.
    ''' </summary>
    Private Shared Function CalculateRandomlySelectedScore(RandomVendors As IEnumerable(Of FoodInstrumentSummary)) As IDictionary(Of Integer?, Double?)

        ' tt. events in sample that occur randomly

        Return (From m In RandomVendors).ToDictionary(Function(d) d.VendorID, Function(v) v.Part)

    End Function

    ''' <summary>
    ''' Same flow as the random-selection score, except that the stored value is the Weight column
    ''' rounded without scaling, so HasHighRisk and the stored score start from the same number.
    ''' </summary>
    Public Shared Function CalculateMonitoringVisitIssuesScore(
        Vendors As List(Of VendorToVendorRiskAnalysis),
        ByVal Threshold As Decimal?, ByVal Weight As Decimal?,
        MonitoringVisitIssues As IEnumerable(Of FoodInstrumentSummary)) As List(Of VendorToVendorRiskAnalysis)

        ' instance data

        If Vendors IsNot Nothing AndAlso Vendors.Count > 0 Then

            ' initialize result

            Vendors.ForEach(Sub(v) v.MonitoringVisitIssuesScore = Decimal.Zero)

            ' calculate

            Dim scoreByVendor = CalculateMonitoringVisitIssuesScore(MonitoringVisitIssues)
            Dim res = (From v In Vendors
                       Join d In scoreByVendor On v.VendorID Equals d.Key
                       Select New With {.Vendor = v, .Value = d.Value}).ToList

            ' map calculated value to real

            res.ForEach(Sub(m) m.Vendor.MonitoringVisitIssuesScore = SafeRound(
                m.Value))

            ' determine high risk vendors

            Dim highRiskVendors = (From v In res
                                   Where HasHighRisk(v.Value, Threshold, Weight)).ToList

            ' Only True is ever set, so a vendor flagged by an earlier factor call stays flagged
            ' even when this factor is below the threshold.
            highRiskVendors.ForEach(Sub(v) v.Vendor.IsHighRisk = True)

        End If

        Return Vendors

    End Function

    ''' <summary>
    ''' Maps VendorID to Weight, and duplicate or Nothing IDs throw as in the random-selection
    ''' overload.
    ''' </summary>
    Private Shared Function CalculateMonitoringVisitIssuesScore(MonitoringVisitIssues As IEnumerable(Of FoodInstrumentSummary)) As IDictionary(Of Integer?, Double?)

        ' get

        Return (From m In MonitoringVisitIssues).ToDictionary(Function(d) d.VendorID, Function(v) v.Weight)

    End Function

    ''' <summary>
    ''' Follows the monitoring-visit pattern and writes VendorWithSanctionsScore from each matched
    ''' vendor's Weight.
    ''' </summary>
    Public Shared Function CalculateVendorWithSanctionsScore(
        Vendors As List(Of VendorToVendorRiskAnalysis),
        ByVal Threshold As Decimal?, ByVal Weight As Decimal?,
        VendorWithSanctions As IEnumerable(Of FoodInstrumentSummary)) As List(Of VendorToVendorRiskAnalysis)

        ' instance data

        If Vendors IsNot Nothing AndAlso Vendors.Count > 0 Then

            ' initailize result

            Vendors.ForEach(Sub(v) v.VendorWithSanctionsScore = Decimal.Zero)

            ' calculate

            Dim scoreByVendor = CalculateVendorWithSanctionsScore(VendorWithSanctions)
            Dim res = (From v In Vendors
                       Join d In scoreByVendor On v.VendorID Equals d.Key
                       Select New With {.Vendor = v, .Value = d.Value}).ToList

            ' map calculated value to real

            res.ForEach(Sub(m) m.Vendor.VendorWithSanctionsScore = SafeRound(
                m.Value))

            ' determine high risk vendors

            Dim highRiskVendors = (From v In res
                                   Where HasHighRisk(v.Value, Threshold, Weight)).ToList

            highRiskVendors.ForEach(Sub(v) v.Vendor.IsHighRisk = True)

        End If

        Return Vendors

    End Function

    Private Shared Function CalculateVendorWithSanctionsScore(VendorWithSanctions As IEnumerable(Of FoodInstrumentSummary)) As IDictionary(Of Integer?, Double?)

        ' get

        Return (From m In VendorWithSanctions).ToDictionary(Function(d) d.VendorID, Function(v) v.Weight)

    End Function

    ''' <summary>
    ''' Follows the same pattern for MissedTrainingScore. The reset covers every vendor before the
    ''' join, so a vendor absent from MissedTrainings ends with zero.
    ''' </summary>
    Public Shared Function CalculateMissedTrainingsScore(
        Vendors As List(Of VendorToVendorRiskAnalysis),
        ByVal Threshold As Decimal?, ByVal Weight As Decimal?,
        MissedTrainings As IEnumerable(Of FoodInstrumentSummary)) As List(Of VendorToVendorRiskAnalysis)

        ' instance data

        If Vendors IsNot Nothing AndAlso Vendors.Count > 0 Then

            ' initialize result

            Vendors.ForEach(Sub(v) v.MissedTrainingScore = Decimal.Zero)

            ' calculate

            Dim scoreByVendor = CalculateMissedTrainingsScore(MissedTrainings)
            Dim res = (From v In Vendors
                       Join d In scoreByVendor On v.VendorID Equals d.Key
                       Select New With {.Vendor = v, .Value = d.Value}).ToList

            ' map calculated value to real

            res.ForEach(Sub(m) m.Vendor.MissedTrainingScore = SafeRound(
                m.Value))

            ' determine high risk vendors

            Dim highRiskVendors = (From v In res
                                   Where HasHighRisk(v.Value, Threshold, Weight)).ToList

            highRiskVendors.ForEach(Sub(v) v.Vendor.IsHighRisk = True)

        End If

        Return Vendors

    End Function

    ''' <summary>
    ''' Maps VendorID to Weight. The input must hold at most one row per non-Nothing VendorID, or
    ''' ToDictionary throws.
    ''' </summary>
    Private Shared Function CalculateMissedTrainingsScore(MissedTrainings As IEnumerable(Of FoodInstrumentSummary)) As IDictionary(Of Integer?, Double?)

        ' get

        Return (From m In MissedTrainings).ToDictionary(Function(d) d.VendorID, Function(v) v.Weight)

    End Function

End Class
