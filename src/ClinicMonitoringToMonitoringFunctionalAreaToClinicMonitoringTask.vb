' Holds one task record within a clinic monitoring functional area, with its findings, scheduling
' and completion flags, follow-up dates and text, and two nullable status IDs, as a data contract
' that can pass between service and client. Each DataMember property is a plain pass-through to
' its backing field with no validation, so any value is stored as given, including Nothing for
' strings and nullable fields. FollowUpActionDetailsPartial derives a short display form of the
' follow-up text, and CopyValuesTo pushes this instance's values onto another instance field by
' field.
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports Tormevo

''' <summary>
''' Carries both Serializable and DataContract, so field-based serializers see every private field
''' while DataContractSerializer sees only the DataMember properties.
''' </summary>
<Serializable()> _
<DataContract()> _
Public Class ClinicMonitoringToMonitoringFunctionalAreaToClinicMonitoringTask
    Inherits ModelBase

    Private _ClinicMonitoringToMonitoringFunctionalAreaID As Integer
    <DataMember()>
    Public Property ClinicMonitoringToMonitoringFunctionalAreaID As Integer
        Get
            Return _ClinicMonitoringToMonitoringFunctionalAreaID
        End Get
        Set(value As Integer)
            _ClinicMonitoringToMonitoringFunctionalAreaID = value
        End Set
    End Property

    Private _ClinicMonitoringTaskID As Integer
    <DataMember()>
    Public Property ClinicMonitoringTaskID As Integer
        Get
            Return _ClinicMonitoringTaskID
        End Get
        Set(value As Integer)
            _ClinicMonitoringTaskID = value
        End Set
    End Property

    Private _TaskFindings As String
    <DataMember()>
    Public Property TaskFindings As String
        Get
            Return _TaskFindings
        End Get
        Set(value As String)
            _TaskFindings = value
        End Set
    End Property

    Private _IsScheduled As Boolean
    <DataMember()>
    Public Property IsScheduled As Boolean
        Get
            Return _IsScheduled
        End Get
        Set(value As Boolean)
            _IsScheduled = value
        End Set
    End Property

    Private _IsCompleted As Boolean
    <DataMember()>
    Public Property IsCompleted As Boolean
        Get
            Return _IsCompleted
        End Get
        Set(value As Boolean)
            _IsCompleted = value
        End Set
    End Property

    ''' <summary>
    ''' Nullable(Of Date), so Nothing means no date rather than Date.MinValue; no rule here ties the
    ''' follow-up dates to each other or to IsCompleted.
    ''' </summary>
    Private _FollowUpDueDate As Nullable(Of Date)
    <DataMember()>
    Public Property FollowUpDueDate As Nullable(Of Date)
        Get
            Return _FollowUpDueDate
        End Get
        Set(value As Nullable(Of Date))
            _FollowUpDueDate = value
        End Set
    End Property

    Private _FollowUpCompletedDate As Nullable(Of Date)
    <DataMember()>
    Public Property FollowUpCompletedDate As Nullable(Of Date)
        Get
            Return _FollowUpCompletedDate
        End Get
        Set(value As Nullable(Of Date))
            _FollowUpCompletedDate = value
        End Set
    End Property

    Private _FollowUpActionDetails As String
    <DataMember()>
    Public Property FollowUpActionDetails As String
        Get
            Return _FollowUpActionDetails
        End Get
        Set(value As String)
            _FollowUpActionDetails = value
        End Set
    End Property

    Private _FollowUpCorrectiveActions As String
    <DataMember()>
    Public Property FollowUpCorrectiveActions As String
        Get
            Return _FollowUpCorrectiveActions
        End Get
        Set(value As String)
            _FollowUpCorrectiveActions = value
        End Set
    End Property

    Private _ctClinicMonitoringFollowUpStatusID As Nullable(Of Integer)
    <DataMember()>
    Public Property ctClinicMonitoringFollowUpStatusID As Nullable(Of Integer)
        Get
            Return _ctClinicMonitoringFollowUpStatusID
        End Get
        Set(value As Nullable(Of Integer))
            _ctClinicMonitoringFollowUpStatusID = value
        End Set
    End Property

    Private _lkClinicMonitoringTaskAssessmentStatusID As Nullable(Of Integer)
    <DataMember()>
    Public Property lkClinicMonitoringTaskAssessmentStatusID As Nullable(Of Integer)
        Get
            Return _lkClinicMonitoringTaskAssessmentStatusID
        End Get
        Set(value As Nullable(Of Integer))
            _lkClinicMonitoringTaskAssessmentStatusID = value
        End Set
    End Property

    ''' <summary>
    ''' Held apart from FollowUpCompletedDate and IsCompleted; setting one of them does not change
    ''' the others.
    ''' </summary>
    Private _CompletedDate As Nullable(Of DateTime)
    <DataMember()>
    Public Property CompletedDate As Nullable(Of DateTime)
        Get
            Return _CompletedDate
        End Get
        Set(value As Nullable(Of DateTime))
            _CompletedDate = value
        End Set
    End Property

    Private _ClosedByAppUserID As Nullable(Of Integer)
    <DataMember()>
    Public Property ClosedByAppUserID As Nullable(Of Integer)
        Get
            Return _ClosedByAppUserID
        End Get
        Set(value As Nullable(Of Integer))
            _ClosedByAppUserID = value
        End Set
    End Property

    ''' <summary>
    ''' Not a DataMember, so DataContractSerializer leaves it out; it is recomputed from
    ''' FollowUpActionDetails on every read and never stored.
    ''' </summary>
    Public ReadOnly Property FollowUpActionDetailsPartial As String
        Get
            If Not FollowUpActionDetails Is Nothing Then
                ' The outer check catches Nothing and this one catches empty text, so both yield
                ' Nothing rather than an empty string.
                If String.IsNullOrEmpty(FollowUpActionDetails) Then
                    Return Nothing
                Else
                    ' Strictly greater than 80: an 80-character value is returned whole, while a
                    ' 100-character value becomes its first 80 characters plus "...", 83
                    ' characters in all.
                    If Len(FollowUpActionDetails) > 80 Then
                        Return Left(FollowUpActionDetails, 80) + "..."
                    Else
                        Return FollowUpActionDetails
                    End If
                End If
            Else
                Return Nothing
            End If
        End Get
    End Property

    Private m_IsFollowUpAction As Boolean
    <DataMember()>
    Public Property IsFollowUpAction As Boolean
        Get
            Return m_IsFollowUpAction
        End Get
        Set(value As Boolean)
            m_IsFollowUpAction = value
        End Set
    End Property

    ''' <summary>
    ''' Assigns the inherited ID and the task, findings, flag, follow-up and status values onto
    ''' Target through its property setters. CompletedDate and ClosedByAppUserID are not among them,
    ''' so Target keeps whatever it already held for those two. Target must not be Nothing, or the
    ''' first member access inside With throws NullReferenceException. ByRef does not change the
    ''' result, because the reference itself is never reassigned.
    ''' </summary>
    Public Overloads Sub CopyValuesTo(ByRef Target As ClinicMonitoringToMonitoringFunctionalAreaToClinicMonitoringTask)
        With Target
            .ID = Me.ID
            .ClinicMonitoringToMonitoringFunctionalAreaID = Me.ClinicMonitoringToMonitoringFunctionalAreaID
            .ClinicMonitoringTaskID = Me.ClinicMonitoringTaskID
            .TaskFindings = Me.TaskFindings
            .IsCompleted = Me.IsCompleted
            .FollowUpDueDate = Me.FollowUpDueDate
            .FollowUpCompletedDate = Me.FollowUpCompletedDate
            .FollowUpActionDetails = Me.FollowUpActionDetails
            .FollowUpCorrectiveActions = Me.FollowUpCorrectiveActions
            .IsScheduled = Me.IsScheduled
            .IsFollowUpAction = Me.IsFollowUpAction
            .ctClinicMonitoringFollowUpStatusID = Me.ctClinicMonitoringFollowUpStatusID
            .lkClinicMonitoringTaskAssessmentStatusID = Me.lkClinicMonitoringTaskAssessmentStatusID
        End With

    End Sub

End Class
