''' <summary>
''' Filter criteria for wait or call lists, filled from either WaitListCriteria or CallListCriteria,
''' with a birth date derived from the age fields. CreateCopy writes every settable property onto
''' another existing instance.
''' </summary>
Public Class WaitOrCallListCriteria
    Public Property PriorityLevelID As Integer?
    Public Property WICCategoryID As Integer?
    Public Property RiskScore As Integer?
    Public Property AgeInYear As Integer?
    Public Property AgeInMonth As Integer?
    Public Property AgeInDay As Integer?
    Public Property HighRisk As Boolean?
    Public Property StateAgencyID As Integer?
    Public Property LocalAgencyID As Integer?
    Public Property ClinicID As Integer?
    Public ReadOnly Property DateOfBirth As Date?
        Get
            ' Or evaluates all three HasValue checks, and any one age part being present is enough
            ' to compute a date.
            If AgeInYear.HasValue Or AgeInMonth.HasValue Or AgeInDay.HasValue Then
                ' Missing age parts count as zero. Example: 2 years and 3 months gives 2*365.23 +
                ' 3*30.42 = 821.72 days before TormevoDateTime, and .Date drops the time part.
                Return TormevoDateTime.AddDays(-(AgeInYear.GetValueOrDefault * 365.23 + AgeInMonth.GetValueOrDefault * 30.42 + AgeInDay.GetValueOrDefault)).Date
            Else
                ' With no age part set, the date is Nothing.
                Return Nothing
            End If
        End Get
    End Property

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Copies all ten stored values from the wait-list criteria; criteria must not be Nothing.
    ''' </summary>
    Public Sub New(criteria As WaitListCriteria)
        Me.PriorityLevelID = criteria.PriorityLevelID
        Me.WICCategoryID = criteria.WICCategoryID
        Me.RiskScore = criteria.RiskScore
        Me.AgeInYear = criteria.AgeInYear
        Me.AgeInMonth = criteria.AgeInMonth
        Me.AgeInDay = criteria.AgeInDay
        Me.HighRisk = criteria.HighRisk
        Me.StateAgencyID = criteria.StateAgencyID
        Me.LocalAgencyID = criteria.LocalAgencyID
        Me.ClinicID = criteria.ClinicID
    End Sub

    Public Sub New(criteria As CallListCriteria)
        Me.PriorityLevelID = criteria.PriorityLevelID
        ' Only a category above zero is copied, so zero or less leaves WICCategoryID as Nothing.
        ' This constructor does not set RiskScore or HighRisk, so both stay Nothing.
        If criteria.WICCategoryID > 0 Then
            Me.WICCategoryID = criteria.WICCategoryID
        End If
        Me.AgeInYear = criteria.AgeInYear
        Me.AgeInMonth = criteria.AgeInMonth
        Me.AgeInDay = criteria.AgeInDay
        Me.StateAgencyID = criteria.StateAgencyID
        Me.LocalAgencyID = criteria.LocalAgencyID
        Me.ClinicID = criteria.ClinicID
    End Sub

    ''' <summary>
    ''' ToThis must be an existing instance. Its ten stored values are overwritten, and its
    ''' DateOfBirth follows because it is computed from the age fields.
    ''' </summary>
    Public Sub CreateCopy(ByRef ToThis As WaitOrCallListCriteria)
        ToThis.PriorityLevelID = Me.PriorityLevelID
        ToThis.WICCategoryID = Me.WICCategoryID
        ToThis.RiskScore = Me.RiskScore
        ToThis.AgeInYear = Me.AgeInYear
        ToThis.AgeInMonth = Me.AgeInMonth
        ToThis.AgeInDay = Me.AgeInDay
        ToThis.HighRisk = Me.HighRisk
        ToThis.StateAgencyID = Me.StateAgencyID
        ToThis.LocalAgencyID = Me.LocalAgencyID
        ToThis.ClinicID = Me.ClinicID
    End Sub
End Class
