' Computes a caseload figure for one fiscal year and an optional local agency and clinic, either
' by running a stored algorithm's stack or by a built-in custom rule. The constructor picks the
' mode. IDs in CustomAlgorithmIDs become custom algorithms; every other ID copies its definition
' from the stored Algorithm and gets EvaluateCaseloadPlaceholder as its PlaceholderEvaluator.
' Execute must be called before any evaluation, since it stores the year, agency and clinic that
' the placeholders read and clears the cached prior year. EvaluateCaseloadPlaceholder turns a
' placeholder ID into a participation average, a maximum or a caseload assignment over a date
' window counted from the year's start.
Imports Tormevo.Framework
Imports Tormevo.Model.Lookup

Public Class CaseloadAlgorithm
    Inherits Algorithm

    ''' <summary>
    ''' Holds a value only for algorithms built from CustomAlgorithmIDs; when it has one, Execute
    ''' and the Count properties ignore the algorithm stack and use the fixed custom rules.
    ''' </summary>
    Private Property CustomAlgorithmID As Integer?
    ''' <summary>
    ''' Algorithm IDs that are computed by ExecuteCustomCalculation instead of being loaded from
    ''' storage; the only entry is the sentinel Integer.MinValue, and each read builds a new
    ''' one-element array.
    ''' </summary>
    Public Shared ReadOnly Property CustomAlgorithmIDs As Integer()
        Get
            Return {Integer.MinValue}
        End Get
    End Property


    ''' <summary>
    ''' Reports 1 when the algorithm uses at least one agency-level placeholder and 0 otherwise, so
    ''' it is a flag rather than a count.
    ''' </summary>
    Public ReadOnly Property CountOfAgencyPlaceholders As Integer
        Get
            If Not CustomAlgorithmID.HasValue Then

                ' Only stack entries that refer to a placeholder contribute, each cast to the
                ' Caseload enum so it can be compared with the agency placeholder set.
                Dim placeholders = (From o In AlgorithmStack
                                    Where o.ctAlgorithmPlaceholderID.HasValue
                                    Select CType(o.ctAlgorithmPlaceholderID.Value, AlgorithmPlaceholder.Caseload))
                ' Duplicates do not raise the result: a stack with two agency placeholders yields
                ' 1, and an empty stack yields 0.
                Return If(AlgorithmPlaceholder.CaseloadAgencyPlaceholders.Intersect(placeholders).Any, 1, 0)

            Else

                ' Custom algorithms have no stack, so the answer is fixed per ID; an ID without a
                ' case leaves the getter with its default of 0.
                Select Case CustomAlgorithmID.Value
                    Case Integer.MinValue
                        Return 1
                End Select

            End If
        End Get
    End Property
    Public ReadOnly Property CountOfClinicPlaceholders As Integer
        Get
            If Not CustomAlgorithmID.HasValue Then

                Dim placeholders = (From o In AlgorithmStack
                        Where o.ctAlgorithmPlaceholderID.HasValue
                        Select CType(o.ctAlgorithmPlaceholderID.Value, AlgorithmPlaceholder.Caseload))
                ' This is the same test as the agency count but against the clinic placeholder
                ' set, so one stack can score 1 on both properties.
                Return If(AlgorithmPlaceholder.CaseloadClinicPlaceholders.Intersect(placeholders).Any, 1, 0)

            Else

                Select Case CustomAlgorithmID.Value
                    Case Integer.MinValue
                        Return 0
                End Select

            End If
        End Get
    End Property
    ''' <summary>
    ''' Backing field for PriorYear; Nothing means the lookup has not run yet or found no year.
    ''' </summary>
    Private m_PriorYear As FiscalYear
    ''' <summary>
    ''' This is the fiscal year of the same type that contains the day before Year starts. It is
    ''' looked up on first use and kept until Execute sets Year again.
    ''' </summary>
    Private ReadOnly Property PriorYear As FiscalYear
        Get
            If m_PriorYear Is Nothing Then
                ' Passes the calendar year of the day before Year starts. A year that begins on
                ' the first day of a calendar year therefore resolves to the previous calendar
                ' year. A lookup that returns Nothing is repeated on the next access.
                m_PriorYear = FiscalYear.GetFiscalYear(Year.StartDate.AddDays(-1).Year, CType(Year.YearTypeID, YearTypeEnum))
            End If
            Return m_PriorYear
        End Get
    End Property

    ''' <summary>
    ''' An ordinary ID copies domain, name, display text and stack from the stored algorithm. A
    ''' custom ID gets a fixed domain, a name from the CustomAlgorithms enum and no stack.
    ''' </summary>
    Public Sub New(algorithmID As Integer)
        If Not CustomAlgorithmIDs.Contains(algorithmID) Then
            Dim sourceAlgorithm = Algorithm.GetByID(algorithmID)
            ctAlgorithmDomainID = sourceAlgorithm.ctAlgorithmDomainID
            Name = sourceAlgorithm.Name
            AlgorithmDisplay = sourceAlgorithm.AlgorithmDisplay
            AlgorithmStack = sourceAlgorithm.AlgorithmStack
            ' Only this branch sets PlaceholderEvaluator; ExecuteCustomCalculation calls
            ' EvaluateCaseloadPlaceholder directly instead.
            PlaceholderEvaluator = AddressOf EvaluateCaseloadPlaceholder
        ElseIf CustomAlgorithmIDs.Contains(algorithmID) Then
            CustomAlgorithmID = algorithmID
            ctAlgorithmDomainID = 3
            Name = CType(algorithmID, CustomAlgorithms).StringValue
            AlgorithmDisplay = Name
        End If
    End Sub

    ''' <summary>
    ''' Context for one evaluation, written only by Execute. Most placeholder cases read Year
    ''' unconditionally, so evaluating before Execute fails on a missing year.
    ''' </summary>
    Private Property Year As FiscalYear
    Private Property LocalAgencyID As Integer?
    Private Property ClinicID As Integer?

    ''' <summary>
    ''' Stores the evaluation context, then runs either the inherited stack calculation or the
    ''' custom rule. One instance can be executed again for other years, agencies or clinics.
    ''' </summary>
    Public Function Execute(fiscalYearID As Integer, localAgencyID As Integer?, clinicID As Integer?) As Decimal
        Year = FiscalYear.GetByID(fiscalYearID)
        ' Clearing the cache makes PriorYear follow the new Year; without it, a reused instance
        ' would keep an earlier call's prior year.
        m_PriorYear = Nothing
        Me.LocalAgencyID = localAgencyID
        Me.ClinicID = clinicID

        If Not CustomAlgorithmID.HasValue Then
            Return PerformCalculation()
        ElseIf CustomAlgorithmIDs.Contains(CustomAlgorithmID.Value) Then
            Return ExecuteCustomCalculation()
        End If
        ' Reached only if CustomAlgorithmID holds an ID outside CustomAlgorithmIDs, and the
        ' constructor never stores one.
        Return 0
    End Function

    ''' <summary>
    ''' Applies the fixed rule for a custom ID by evaluating placeholders 48 and 30 directly. A
    ''' missing value from either placeholder, or a zero from placeholder 48, makes the result 0.
    ''' </summary>
    Protected Function ExecuteCustomCalculation() As Decimal
        Select Case CustomAlgorithmID.Value
            Case Integer.MinValue
                ' If current year is unknown or 0 then return 0.
                Dim current_year = EvaluateCaseloadPlaceholder(48)
                ' Checking HasValue first lets OrElse skip comparing Nothing, and rejecting 0
                ' keeps the division below from throwing.
                If Not current_year.HasValue OrElse current_year = 0 Then
                    Return 0
                End If

                ' If prior year is unknown then return 0.
                Dim prior_year = EvaluateCaseloadPlaceholder(30)
                If Not prior_year.HasValue Then
                    Return 0
                End If

                ' Calculate prior year / current year to compare thresholds.
                Dim year_result = prior_year / current_year

                ' If less than the low threshold then use prior_year.
                If year_result < SystemConfiguration.Current.NCCaseloadCalculationLowThreshold Then
                    ' Example with thresholds of 0.9 and 1.1 and a current value of 1000: a prior
                    ' value of 850 gives 0.85 and returns 850, 1200 gives 1.2 and returns 1200,
                    ' and 950 gives 0.95 and returns 1000.
                    Return prior_year
                End If

                ' If greater than the high threshold then return prior_year.
                If year_result > SystemConfiguration.Current.NCCaseloadCalculationHighThreshold Then
                    Return prior_year
                End If

                ' Otherwise use current year result
                Return current_year
        End Select

        ' Custom IDs without a case above return 0.
        Return 0
    End Function

    ''' <summary>
    ''' Maps a placeholder ID to a value for the stored context. A case whose agency, clinic or
    ''' prior year is missing falls through to Return Nothing, which gives an unknown value rather
    ''' than 0.
    ''' </summary>
    Protected Function EvaluateCaseloadPlaceholder(placeholderID As Integer) As Decimal?
        ' The cast does not check that the number is a defined Caseload member, so undefined
        ' numbers and members without a case reach Case Else.
        Dim placeholder = CType(placeholderID, AlgorithmPlaceholder.Caseload)
        Select Case placeholder

            ' Current-year cases span Year's own StartDate to EndDate. The other windows count
            ' back from StartDate and end the day before their next boundary, so adjacent windows
            ' do not share a day.
            Case AlgorithmPlaceholder.Caseload.AgencyCurrentYearAvgParticipation
                Dim startDate = Year.StartDate
                Dim endDate = Year.EndDate
                If LocalAgencyID.HasValue Then
                    Return Participation.GetLocalAgencyAverageParticipationCountClosedMonths(LocalAgencyID.Value, startDate, endDate)
                End If

            Case AlgorithmPlaceholder.Caseload.AgencyCurrentYearMaxParticipation
                Dim startDate = Year.StartDate
                Dim endDate = Year.EndDate
                If LocalAgencyID.HasValue Then
                    Return Participation.GetLocalAgencyMaxParticipationCountClosedMonths(LocalAgencyID.Value, startDate, endDate)
                End If

            Case AlgorithmPlaceholder.Caseload.AgencyCurrentYearCaseloadAssignment
                If LocalAgencyID.HasValue Then
                    Return CaseloadLocalAgency.GetCaseloadAssignment(LocalAgencyID.Value, Year.ID)
                End If

            ' For a year starting on the first of month M, this covers months M-3 through M-1, the
            ' three months just before the year.
            Case AlgorithmPlaceholder.Caseload.AgencyMostRecentAvg4QParticipation
                Dim startDate = Year.StartDate.AddMonths(-3)
                Dim endDate = Year.StartDate.AddDays(-1)
                If LocalAgencyID.HasValue Then
                    Return Participation.GetLocalAgencyAverageParticipationCountClosedMonths(LocalAgencyID.Value, startDate, endDate)
                End If

            ' This extends the previous window one month into the year, to months M-3 through M,
            ' four months in all.
            Case AlgorithmPlaceholder.Caseload.AgencyMostRecentAvg4Q1MParticipation
                Dim startDate = Year.StartDate.AddMonths(-3)
                Dim endDate = Year.StartDate.AddMonths(1).AddDays(-1)
                If LocalAgencyID.HasValue Then
                    Return Participation.GetLocalAgencyAverageParticipationCountClosedMonths(LocalAgencyID.Value, startDate, endDate)
                End If

            ' Starts a full year back and ends six months before StartDate, spanning months M-12
            ' through M-7.
            Case AlgorithmPlaceholder.Caseload.AgencyMostRecentAvg1HParticipation
                Dim startDate = Year.StartDate.AddYears(-1)
                Dim endDate = Year.StartDate.AddMonths(-6).AddDays(-1)
                If LocalAgencyID.HasValue Then
                    Return Participation.GetLocalAgencyAverageParticipationCountClosedMonths(LocalAgencyID.Value, startDate, endDate)
                End If

            Case AlgorithmPlaceholder.Caseload.AgencyMostRecentAvg2HParticipation
                Dim startDate = Year.StartDate.AddMonths(-6)
                Dim endDate = Year.StartDate.AddDays(-1)
                If LocalAgencyID.HasValue Then
                    Return Participation.GetLocalAgencyAverageParticipationCountClosedMonths(LocalAgencyID.Value, startDate, endDate)
                End If

            Case AlgorithmPlaceholder.Caseload.AgencyMostRecentAvg2QParticipation
                Dim startDate = Year.StartDate.AddMonths(-9)
                Dim endDate = Year.StartDate.AddMonths(-6).AddDays(-1)
                If LocalAgencyID.HasValue Then
                    Return Participation.GetLocalAgencyAverageParticipationCountClosedMonths(LocalAgencyID.Value, startDate, endDate)
                End If

            Case AlgorithmPlaceholder.Caseload.AgencyMostRecentMax4Q1MParticipation
                Dim startDate = Year.StartDate.AddMonths(-3)
                Dim endDate = Year.StartDate.AddMonths(1).AddDays(-1)
                If LocalAgencyID.HasValue Then
                    Return Participation.GetLocalAgencyMaxParticipationCountClosedMonths(LocalAgencyID.Value, startDate, endDate)
                End If

            Case AlgorithmPlaceholder.Caseload.AgencyMostRecentMax1HParticipation
                Dim startDate = Year.StartDate.AddYears(-1)
                Dim endDate = Year.StartDate.AddMonths(-6).AddDays(-1)
                If LocalAgencyID.HasValue Then
                    Return Participation.GetLocalAgencyMaxParticipationCountClosedMonths(LocalAgencyID.Value, startDate, endDate)
                End If

            Case AlgorithmPlaceholder.Caseload.AgencyMostRecentMax4QParticipation
                Dim startDate = Year.StartDate.AddMonths(-3)
                Dim endDate = Year.StartDate.AddDays(-1)
                If LocalAgencyID.HasValue Then
                    Return Participation.GetLocalAgencyMaxParticipationCountClosedMonths(LocalAgencyID.Value, startDate, endDate)
                End If

            Case AlgorithmPlaceholder.Caseload.AgencyMostRecentMax2HParticipation
                Dim startDate = Year.StartDate.AddMonths(-6)
                Dim endDate = Year.StartDate.AddDays(-1)
                If LocalAgencyID.HasValue Then
                    Return Participation.GetLocalAgencyMaxParticipationCountClosedMonths(LocalAgencyID.Value, startDate, endDate)
                End If

            Case AlgorithmPlaceholder.Caseload.AgencyMostRecentMax2QParticipation
                Dim startDate = Year.StartDate.AddMonths(-9)
                Dim endDate = Year.StartDate.AddMonths(-6).AddDays(-1)
                If LocalAgencyID.HasValue Then
                    Return Participation.GetLocalAgencyMaxParticipationCountClosedMonths(LocalAgencyID.Value, startDate, endDate)
                End If

            Case AlgorithmPlaceholder.Caseload.AgencyPriorYearAvgParticipation
                Dim startDate = Year.StartDate.AddYears(-1)
                Dim endDate = Year.StartDate.AddDays(-1)
                If LocalAgencyID.HasValue Then
                    Return Participation.GetLocalAgencyAverageParticipationCountClosedMonths(LocalAgencyID.Value, startDate, endDate)
                End If

            Case AlgorithmPlaceholder.Caseload.Agency2YearAgoAvgParticipation
                Dim startDate = Year.StartDate.AddYears(-2)
                Dim endDate = Year.StartDate.AddYears(-1).AddDays(-1)
                If LocalAgencyID.HasValue Then
                    Return Participation.GetLocalAgencyAverageParticipationCountClosedMonths(LocalAgencyID.Value, startDate, endDate)
                End If

            Case AlgorithmPlaceholder.Caseload.Agency3YearAgoAvgParticipation
                Dim startDate = Year.StartDate.AddYears(-3)
                Dim endDate = Year.StartDate.AddYears(-2).AddDays(-1)
                If LocalAgencyID.HasValue Then
                    Return Participation.GetLocalAgencyAverageParticipationCountClosedMonths(LocalAgencyID.Value, startDate, endDate)
                End If

            Case AlgorithmPlaceholder.Caseload.ClinicPriorYearAvgParticipation
                Dim startDate = Year.StartDate.AddYears(-1)
                Dim endDate = Year.StartDate.AddDays(-1)
                If ClinicID.HasValue Then
                    Return Participation.GetClinicAverageParticipationCountClosedMonths(ClinicID.Value, startDate, endDate)
                End If

            Case AlgorithmPlaceholder.Caseload.Clinic2YearAgoAvgParticipation
                Dim startDate = Year.StartDate.AddYears(-2)
                Dim endDate = Year.StartDate.AddYears(-1).AddDays(-1)
                If ClinicID.HasValue Then
                    Return Participation.GetClinicAverageParticipationCountClosedMonths(ClinicID.Value, startDate, endDate)
                End If

            Case AlgorithmPlaceholder.Caseload.Clinic3YearAgoAvgParticipation
                If ClinicID.HasValue Then
                    Dim startDate = Year.StartDate.AddYears(-3)
                    Dim endDate = Year.StartDate.AddYears(-2).AddDays(-1)
                    Return Participation.GetClinicAverageParticipationCountClosedMonths(ClinicID.Value, startDate, endDate)
                End If

            ' Unlike the offset-based prior-year cases, this uses the stored StartDate and EndDate
            ' of PriorYear rather than an offset from Year.StartDate.
            Case AlgorithmPlaceholder.Caseload.ClinicPriorYearMaxParticipation
                If ClinicID.HasValue Then
                    Return Participation.GetClinicMaxParticipationCountClosedMonths(ClinicID.Value, PriorYear.StartDate, PriorYear.EndDate)
                End If

            Case AlgorithmPlaceholder.Caseload.ClinicPriorYearCaseloadAssignment
                If ClinicID.HasValue Then
                    Return CaseloadClinic.GetCaseloadAssignment(ClinicID.Value, PriorYear.ID)
                End If

            Case AlgorithmPlaceholder.Caseload.AgencyMostRecentAvg2QPregnantParticipation
                If LocalAgencyID.HasValue Then
                    Dim startDate = Year.StartDate.AddMonths(-9)
                    Dim endDate = Year.StartDate.AddMonths(-6).AddDays(-1)
                    Return Participation.GetLocalAgencyAverageParticipationCountClosedMonthsByCategory(LocalAgencyID.Value, WicCategory.P, startDate, endDate)
                End If

            Case AlgorithmPlaceholder.Caseload.AgencyMostRecentAvg4QPregnantParticipation
                If LocalAgencyID.HasValue Then
                    Dim startDate = Year.StartDate.AddMonths(-3)
                    Dim endDate = Year.StartDate.AddDays(-1)
                    Return Participation.GetLocalAgencyAverageParticipationCountClosedMonthsByCategory(LocalAgencyID.Value, WicCategory.P, startDate, endDate)
                End If

            ' For a year starting in month M, this spans months M-12 through M-4.
            Case AlgorithmPlaceholder.Caseload.AgencyMostRecentAvg1To3QPregnantParticipation
                If LocalAgencyID.HasValue Then
                    Dim startDate = Year.StartDate.AddYears(-1)
                    ' This covers nine months beginning one year before the start.
                    Dim endDate = startDate.AddMonths(9).AddDays(-1)
                    Return Participation.GetLocalAgencyAverageParticipationCountClosedMonthsByCategory(LocalAgencyID.Value, WicCategory.P, startDate, endDate)
                End If

            Case AlgorithmPlaceholder.Caseload.AgencyPriorYearCaseloadAssignment
                ' And does not short-circuit, so PriorYear is looked up even when no agency is
                ' set.
                If LocalAgencyID.HasValue And PriorYear IsNot Nothing Then
                    Return CaseloadLocalAgency.GetCaseloadAssignment(LocalAgencyID.Value, PriorYear.ID)
                End If
            Case AlgorithmPlaceholder.Caseload.ClinicCurrentYearMaxParticipation
                If ClinicID.HasValue Then
                    Return Participation.GetClinicMaxParticipationCountClosedMonths(ClinicID.Value, Year.StartDate, Year.EndDate)
                End If
            Case AlgorithmPlaceholder.Caseload.StateCurrentYearMaxParticipationByLocalAgency
                Dim startDate = Year.StartDate
                Dim endDate = Year.EndDate
                If LocalAgencyID.HasValue Then
                    Return Participation.GetStateAgencyMaxParticipationCountByLocalAgencyClosedMonths(LocalAgencyID.Value, startDate, endDate)
                End If
            Case AlgorithmPlaceholder.Caseload.StatePriorYearMaxParticipationByLocalAgency
                Dim startDate = Year.StartDate.AddYears(-1)
                Dim endDate = Year.StartDate.AddDays(-1)
                If LocalAgencyID.HasValue Then
                    Return Participation.GetStateAgencyMaxParticipationCountByLocalAgencyClosedMonths(LocalAgencyID.Value, startDate, endDate)
                End If
            Case Else
                ' Rejects any placeholder not handled above, naming it by its enum name, or by its
                ' number when it is not a defined member.
                Throw New ArgumentException("No such caseload placeholder: " & placeholder.ToString)
        End Select
        ' ExecuteCustomCalculation treats this missing value as unknown and returns 0.
        Return Nothing
    End Function

End Class
