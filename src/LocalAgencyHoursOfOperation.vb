' Represents one day's opening hours for a local agency and keeps both sides of the agency link in
' step. Assigning LocalAgency moves this record between the agencies' HoursOfOperations lists and
' copies the new agency's ID. Changing LocalAgencyID to a different agency's ID drops the loaded
' agency. Day turns the stored day number into a weekday name.
Imports System.Runtime.Serialization

<Serializable()> _
<DataContract()> _
Public Class LocalAgencyHoursOfOperation
    Inherits NullableTimespanModelBase

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Copies the day, the times and the agency ID, but not Closed or the LocalAgency reference.
    ''' The copy therefore starts with Closed False and in no agency's HoursOfOperations. CopyFrom
    ''' must not be Nothing.
    ''' </summary>
    Public Sub New(CopyFrom As LocalAgencyHoursOfOperation)
        Me.DayOfWeek = CopyFrom.DayOfWeek
        Me.EndTime = CopyFrom.EndTime
        Me.StartTime = CopyFrom.StartTime
        Me.LocalAgencyID = CopyFrom.LocalAgencyID
    End Sub

    <DataMember()> _
    Public Overridable Property LocalAgencyID As Integer
        Get
            Return _LocalAgencyID
        End Get
        Set(value As Integer)
            If Not Object.Equals(Me._LocalAgencyID, value) Then
                If Me.LocalAgency IsNot Nothing AndAlso Not Object.Equals(Me.LocalAgency.ID, value) Then
                    Me.LocalAgency = Nothing
                End If
                ' This the dependent and we should be able to shove a null in here if we want to.
                Me._LocalAgencyID = value

            End If
        End Set
    End Property
    Private _LocalAgencyID As Integer

    <DataMember()> _
    Public Overridable Property DayOfWeek As Short

    Public ReadOnly Property Day As String
        Get
            ' Uses the System.DayOfWeek numbering, with Sunday as 0. Any other value, such as 7 or
            ' -1, gives an empty string.
            Select Case Me.DayOfWeek
                Case 0
                    Return "Sunday"
                Case 1
                    Return "Monday"
                Case 2
                    Return "Tuesday"
                Case 3
                    Return "Wednesday"
                Case 4
                    Return "Thursday"
                Case 5
                    Return "Friday"
                Case 6
                    Return "Saturday"
                Case Else
                    Return String.Empty
            End Select
        End Get
    End Property
    <DataMember()> _
    Public Overridable Property Closed As Boolean

    <DataMember()> _
    Public Overridable Property LocalAgency As LocalAgency
        Get
            Return Me._LocalAgency
        End Get
        Set(value As LocalAgency)
            ' FixupLocalAgency then moves this record to the new agency's HoursOfOperations
            ' and takes its ID.
            If Not (Object.ReferenceEquals(Me._LocalAgency, value)) Then
                Dim _previousValue As LocalAgency = Me._LocalAgency
                Me._LocalAgency = value
                FixupLocalAgency(_previousValue)
            End If
        End Set
    End Property
    Private _LocalAgency As LocalAgency

    Private Sub FixupLocalAgency(previousValue As LocalAgency)
        ' The Contains checks keep the record from being added twice and from being removed where
        ' it is absent. The field already holds the new agency, so when LocalAgencyID is updated
        ' below, its setter finds matching IDs and does not clear the agency.
        If previousValue IsNot Nothing AndAlso previousValue.HoursOfOperations.Contains(Me) Then
            previousValue.HoursOfOperations.Remove(Me)
        End If

        If Me.LocalAgency IsNot Nothing Then
            If Not Me.LocalAgency.HoursOfOperations.Contains(Me) Then
                Me.LocalAgency.HoursOfOperations.Add(Me)
            End If

            If Not Object.Equals(Me.LocalAgencyID, Me.LocalAgency.ID) Then
                Me.LocalAgencyID = Me.LocalAgency.ID
            End If
        End If
    End Sub

End Class
