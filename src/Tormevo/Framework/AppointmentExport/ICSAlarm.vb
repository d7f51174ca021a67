Namespace Global.Tormevo.Framework.AppointmentExport
    ''' <summary>
    ''' A display VALARM that goes off TriggerBeforeInMinutes before the event starts.
    ''' </summary>
    Public Class ICSAlarm
        Public Property Description As String
        Public Property TriggerBeforeInMinutes As Integer

        Friend Function ContentLines() As List(Of String)
            Return New List(Of String) From {
                "BEGIN:VALARM",
                "ACTION:DISPLAY",
                "TRIGGER:-PT" & TriggerBeforeInMinutes.ToString() & "M",
                "DESCRIPTION:" & ICSCalendar.EscapeText(Description),
                "END:VALARM"}
        End Function
    End Class
End Namespace
