Imports System.Text

Namespace Global.Tormevo.Framework.AppointmentExport
    ''' <summary>
    ''' An iCalendar (RFC 5545) calendar holding one event. ToString gives the .ics text:
    ''' VCALENDAR around the VEVENT, lines ended by CRLF and folded at 75 octets.
    ''' </summary>
    Public Class ICSCalendar
        Public Property CalEvent As ICSEvent

        Public Overrides Function ToString() As String
            Dim lines As New List(Of String) From {"BEGIN:VCALENDAR", "VERSION:2.0", "PRODID:-//Tormevo//Appointment Export//EN", "CALSCALE:GREGORIAN", "METHOD:PUBLISH"}
            If CalEvent IsNot Nothing Then lines.AddRange(CalEvent.ContentLines())
            lines.Add("END:VCALENDAR")
            Dim text As New StringBuilder()
            For Each line As String In lines
                text.Append(Fold(line)).Append(vbCrLf)
            Next
            Return text.ToString()
        End Function

        ''' <summary>
        ''' Text value escaping: backslash, semicolon and comma get a backslash, a line break
        ''' becomes \n.
        ''' </summary>
        Friend Shared Function EscapeText(ByVal value As String) As String
            Return If(value, String.Empty).Replace("\", "\\").Replace(";", "\;").Replace(",", "\,").Replace(vbCrLf, "\n").Replace(vbLf, "\n").Replace(vbCr, "\n")
        End Function

        ''' <summary>
        ''' Splits a content line longer than 75 octets (UTF-8) into parts, each continued on a new
        ''' line that starts with a space.
        ''' </summary>
        Private Shared Function Fold(ByVal line As String) As String
            Dim result As New StringBuilder()
            Dim octets As Integer = 0
            For i As Integer = 0 To line.Length - 1
                Dim c As Char = line(i)
                ' A surrogate pair is one 4-octet character and is never split.
                Dim size As Integer = If(Char.IsHighSurrogate(c), 4, If(Char.IsLowSurrogate(c), 0, Encoding.UTF8.GetByteCount({c})))
                If size > 0 AndAlso octets + size > 75 Then
                    result.Append(vbCrLf).Append(" "c)
                    octets = 1
                End If
                result.Append(c)
                octets += size
            Next
            Return result.ToString()
        End Function
    End Class
End Namespace
