' Holds one day's opening hours for a vendor operation or organization, with start and end stored
' as minutes after midnight, and formats them as display text. The VendorOperation setter keeps
' the parent's HoursOfOperations list and VendorOperationID consistent. The ID setters drop a
' loaded parent whose ID no longer matches. Save sends the object to the vendor data service.
Imports System.Runtime.Serialization

<DataContract()> _
Public Class HoursOfOperation
    Inherits ModelBase
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Copies the schedule fields and parent IDs but not ID or the VendorOperation and Organization
    ''' objects, so ID stays at its default. A Nothing argument throws.
    ''' </summary>
    Public Sub New(CopyFrom As HoursOfOperation)
        Me.DayOfWeek = CopyFrom.DayOfWeek
        Me.EndTime = CopyFrom.EndTime
        Me.StartTime = CopyFrom.StartTime
        Me.TwentyFourHour = CopyFrom.TwentyFourHour
        Me.VendorOperationID = CopyFrom.VendorOperationID
        Me.OrganizationID = CopyFrom.OrganizationID
        Me.Closed = CopyFrom.Closed

    End Sub
    <DataMember()>
    Public Overridable Property VendorOperationID As Integer?
        Get
            Return _VendorOperationID
        End Get
        Set
            ' Changing the ID drops a loaded VendorOperation with a different ID.
            ' FixupVendorOperation sets this to the parent's own ID, so that path keeps the
            ' parent.
            If Not Equals(_VendorOperationID, value) Then
                If VendorOperation IsNot Nothing AndAlso Not Equals(VendorOperation.ID, value) Then
                    VendorOperation = Nothing
                End If
                _VendorOperationID = value
            End If
        End Set
    End Property
    Private _VendorOperationID As Integer?

    <DataMember()>
    Public Overridable Property DayOfWeek As Short
    <DataMember()>
    Public Overridable Property StartTime As Short?
    <DataMember()>
    Public Overridable Property EndTime As Short?
    <DataMember()>
    Public Overridable Property TwentyFourHour As Boolean
    <DataMember()>
    Public Overridable Property Closed As Boolean


    <DataMember>
    Public Overridable Property OrganizationID As Integer?
        Get
            Return _OrganizationID
        End Get
        Set
            If Not Equals(_OrganizationID, value) Then
                If Organization IsNot Nothing AndAlso Not Equals(Organization.ID, value) Then
                    Organization = Nothing
                End If
                _OrganizationID = value
            End If
        End Set
    End Property
    Private _OrganizationID As Integer?

    <DataMember>
    Public Overridable Property VendorOperation() As VendorOperation
        Get
            Return _VendorOperation
        End Get

        Set
            If Not Object.ReferenceEquals(_VendorOperation, value) Then
                Dim previousValue As VendorOperation = _VendorOperation
                _VendorOperation = value
                FixupVendorOperation(previousValue)
            End If
        End Set
    End Property

    Private _VendorOperation As VendorOperation

    Private Sub FixupVendorOperation(previousValue As VendorOperation)
        ' Moves this row out of the old parent's list and into the new one, checking Contains
        ' first so the list does not get it twice. Assigning Nothing only removes it and leaves
        ' VendorOperationID as it was.
        If (previousValue IsNot Nothing) AndAlso previousValue.HoursOfOperations.Contains(Me) Then
            previousValue.HoursOfOperations.Remove(Me)
        End If

        If VendorOperation IsNot Nothing Then
            If Not VendorOperation.HoursOfOperations.Contains(Me) Then
                VendorOperation.HoursOfOperations.Add(Me)
            End If

            If Not Equals(VendorOperationID, VendorOperation.ID) Then
                VendorOperationID = VendorOperation.ID
            End If
        End If
    End Sub

    <DataMember>
    Public Overridable Property Organization() As Organization
        Get
            Return _Organization
        End Get

        Set
            ' Only the reference is stored here; OrganizationID is not updated and no parent list
            ' is touched.
            If Not Object.ReferenceEquals(_Organization, value) Then
                Dim previousValue As Organization = _Organization
                _Organization = value
            End If
        End Set
    End Property

    Private _Organization As Organization

    Public Sub Save()

        DataServicesFactory.GetVendorDataservice().InsertOrUpdateHoursOfOperation(Me)

    End Sub

    Public Function GetTimeSpanString() As String

        Dim str As String = String.Empty

        ' Precedence: nothing set gives an empty string, Closed wins over TwentyFourHour, and only
        ' then are the times formatted.
        If Not StartTime.HasValue AndAlso Not EndTime.HasValue AndAlso Not Closed AndAlso Not TwentyFourHour Then
            str = String.Empty
        ElseIf Closed Then
            str = "Closed"

        ElseIf TwentyFourHour Then
            str = "24 Hours"
        Else

            Dim startTimeString As String = FormatHoursOfOperationString(StartTime)
            Dim endtimeString As String = FormatHoursOfOperationString(EndTime)

            ' StartTime 540 and EndTime 1050 give "09:00 AM - 05:30 PM". A missing side leaves its
            ' half blank, as in "09:00 AM - ".
            If Not String.IsNullOrWhiteSpace(startTimeString) AndAlso Not String.IsNullOrWhiteSpace(endtimeString) Then
                str = $"{startTimeString} - {endtimeString}"
            ElseIf Not String.IsNullOrWhiteSpace(startTimeString) Then
                str = $"{startTimeString} - "
            ElseIf Not String.IsNullOrWhiteSpace(endtimeString) Then
                str = $" - {endtimeString}"
            Else
                str = String.Empty
            End If
        End If


        Return str

    End Function

    Private Shared Function FormatHoursOfOperationString(Time As Short?) As String

        Dim retString As String = String.Empty

        If Time.HasValue Then
            Dim minutesValue As Integer = If(Time, 0)
            ' Minutes are split into hours and minutes on day zero, so 1050 becomes 17:30, shown
            ' as 05:30 PM with the current culture's AM/PM designator. A value of 1500 passes
            ' midnight and shows as 01:00 AM, and a negative value makes Add throw.
            retString = New DateTime(0).Add(New TimeSpan(minutesValue \ 60, minutesValue Mod 60, 0)).ToString("hh:mm tt")
        End If

        Return retString

    End Function

End Class
