Namespace Global.Tormevo.Framework.AppointmentExport
    ''' <summary>
    ''' One ATTENDEE line: the name as CN, the role as ROLE and the address as a mailto URI.
    ''' </summary>
    Public Class ICSAttendee
        Public Property MailId As String
        Public Property Name As String
        Public Property Role As Tormevo.Model.AppointmentAttendeeRole

        ''' <summary>
        ''' ROLE follows the role's member name: one naming the organizer or chair gives CHAIR,
        ''' an optional one OPT-PARTICIPANT, a non-participant NON-PARTICIPANT, any other
        ''' REQ-PARTICIPANT.
        ''' </summary>
        Friend Function ContentLine() As String
            Dim roleName As String = Role.ToString().ToUpperInvariant()
            Dim icsRole As String = "REQ-PARTICIPANT"
            If roleName.Contains("ORGANIZER") OrElse roleName.Contains("CHAIR") Then
                icsRole = "CHAIR"
            ElseIf roleName.Contains("NON") Then
                icsRole = "NON-PARTICIPANT"
            ElseIf roleName.Contains("OPTIONAL") Then
                icsRole = "OPT-PARTICIPANT"
            End If
            Dim line As String = "ATTENDEE"
            If Not String.IsNullOrEmpty(Name) Then line &= ";CN=""" & Name.Replace("""", "'") & """"
            Return line & ";ROLE=" & icsRole & ":mailto:" & If(MailId, String.Empty)
        End Function
    End Class
End Namespace
