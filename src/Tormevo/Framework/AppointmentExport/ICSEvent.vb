Imports System.Globalization

Namespace Global.Tormevo.Framework.AppointmentExport
    ''' <summary>
    ''' One VEVENT. The event's day is the date of DateTimeStamp; StartTime and EndTime are times
    ''' of that day, written as local (floating) times. DTSTAMP is DateTimeStamp in UTC.
    ''' </summary>
    Public Class ICSEvent
        Private ReadOnly m_UID As String = Guid.NewGuid().ToString() & "@tormevo"

        Public Property DateTimeStamp As DateTime
        Public Property StartTime As TimeSpan
        Public Property EndTime As TimeSpan
        Public Property Location As String
        Public Property Summary As String
        Public Property Attendees As List(Of ICSAttendee)
        Public Property Alarm As ICSAlarm

        Friend Function ContentLines() As List(Of String)
            ' For example, a StartTime of 9:30 gives DTSTART ending in T093000 with no Z, so
            ' calendars read it as a floating local time, while DTSTAMP is converted to UTC and
            ' ends in Z. An EndTime of 24 hours or more rolls over to the next day through
            ' Date.Add.
            Dim lines As New List(Of String) From {
                "BEGIN:VEVENT",
                "UID:" & m_UID,
                "DTSTAMP:" & DateTimeStamp.ToUniversalTime().ToString("yyyyMMdd'T'HHmmss'Z'", CultureInfo.InvariantCulture),
                "DTSTART:" & DateTimeStamp.Date.Add(StartTime).ToString("yyyyMMdd'T'HHmmss", CultureInfo.InvariantCulture),
                "DTEND:" & DateTimeStamp.Date.Add(EndTime).ToString("yyyyMMdd'T'HHmmss", CultureInfo.InvariantCulture),
                "SUMMARY:" & ICSCalendar.EscapeText(Summary)}
            ' SUMMARY is always written, even when empty, but LOCATION is left out when it is
            ' empty.
            If Not String.IsNullOrEmpty(Location) Then lines.Add("LOCATION:" & ICSCalendar.EscapeText(Location))
            If Attendees IsNot Nothing Then
                lines.AddRange(Attendees.Select(Function(a) a.ContentLine()))
            End If
            ' The VALARM lines come before END:VEVENT because RFC 5545 nests an alarm inside its
            ' event.
            If Alarm IsNot Nothing Then lines.AddRange(Alarm.ContentLines())
            lines.Add("END:VEVENT")
            Return lines
        End Function
    End Class
End Namespace
