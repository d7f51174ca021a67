' Holds one vendor's record of a training event as serializable data members, plus a Status
' derived from the Attended, Registered and AttendanceRequired flags and the event date compared
' with today.
Imports System.Runtime.Serialization
Imports Tormevo.Framework

Public Class VendorTrainingHistorySearchResult
    Inherits ModelBase

    <DataMember()> _
    Public Property TrainingEventDate As Date

    <DataMember()> _
    Public Property TrainingEventTitle As String

    <DataMember()> _
    Public Property TrainingEventType As String

    <DataMember()> _
    Public Property Trainer As String

    <DataMember()> _
    Public Property VendorWICID As String

    <DataMember()> _
    Public Property VendorName As String

    <DataMember()> _
    Public Property VendorLocalAgency As String

    <DataMember()> _
    Public Property VendorCorporation As String

    <DataMember()> _
    Public Property Attended As Boolean

    <DataMember()> _
    Public Property Registered As Boolean

    <DataMember()> _
    Public Property AttendanceRequired As Boolean

    Public ReadOnly Property Status As String
        Get
            ' Attendance outranks every other flag, so an attended past event is Completed, never
            ' Missed.
            If Me.Attended Then
                Return VendorTrainingHistoryStatus.Completed.StringValue
            Else
                ' Only a registration for today or later counts; a registered event now past falls
                ' through to the Missed or Invited check.
                If Me.Registered = True AndAlso Me.Attended = False AndAlso Me.TrainingEventDate >= TormevoDate.Today.Date Then
                    Return VendorTrainingHistoryStatus.Registered.StringValue
                Else
                    ' Example: required, unattended, dated yesterday gives Missed; if not
                    ' required, or dated today, it gives Invited.
                    If Me.AttendanceRequired = True AndAlso Me.Attended = False AndAlso Me.TrainingEventDate < TormevoDate.Today.Date Then
                        Return VendorTrainingHistoryStatus.Missed.StringValue
                    Else
                        Return VendorTrainingHistoryStatus.Invited.StringValue
                    End If
                End If
            End If
        End Get
    End Property
End Class
