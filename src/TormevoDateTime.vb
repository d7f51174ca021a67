' Gives full date-and-time readings of the server clock from TormevoServerDateAndTime.ServerTime,
' keeping the time of day in every Add method, unlike TormevoDate. A second part converts stored
' times to the client's local time. ConvertFromEBT reads an hour offset from SystemConfiguration,
' and LocalizeTime applies it. OffsetAdjustment adds one extra hour during daylight saving time,
' and the result is then treated as UTC and converted to local.
Imports System.ServiceModel
Imports Tormevo.Logging
Imports Tormevo.Services

Public Structure TormevoDateTime
    ''' <summary>
    ''' Marked Local, so ToLocalTime leaves it unchanged and ToUniversalTime converts it from the
    ''' machine's zone.
    ''' </summary>
    Public Shared ReadOnly Property Now() As Date
        Get
            Return Date.SpecifyKind(TormevoServerDateAndTime.ServerTime, DateTimeKind.Local)
        End Get
    End Property

    Public Shared ReadOnly Property Month As Integer
        Get
            Return TormevoServerDateAndTime.ServerTime.Month
        End Get
    End Property
    Public Shared ReadOnly Property Year As Integer
        Get
            Return TormevoServerDateAndTime.ServerTime.Year
        End Get
    End Property
    Public Shared ReadOnly Property Hour As Integer
        Get
            Return TormevoServerDateAndTime.ServerTime.Hour
        End Get
    End Property
    Public Shared ReadOnly Property Day As Integer
        Get
            Return TormevoServerDateAndTime.ServerTime.Day
        End Get
    End Property
    Public Shared ReadOnly Property Minute As Integer
        Get
            Return TormevoServerDateAndTime.ServerTime.Minute
        End Get
    End Property
    Public Shared ReadOnly Property Second As Integer
        Get
            Return TormevoServerDateAndTime.ServerTime.Second
        End Get
    End Property
    Public Shared ReadOnly Property DayOfWeek As DayOfWeek
        Get
            Return TormevoServerDateAndTime.ServerTime.DayOfWeek
        End Get
    End Property
    Public Shared ReadOnly Property DayOfYear As Integer
        Get
            Return TormevoServerDateAndTime.ServerTime.DayOfYear
        End Get
    End Property
    Public Shared ReadOnly Property Millisecond As Integer
        Get
            Return TormevoServerDateAndTime.ServerTime.Millisecond
        End Get
    End Property
    Public Shared ReadOnly Property Ticks As Long
        Get
            Return TormevoServerDateAndTime.ServerTime.Ticks
        End Get
    End Property
    Public Shared ReadOnly Property MinValue As Date
        Get
            Return Date.MinValue
        End Get
    End Property

    ''' <summary>
    ''' These shift the full server time, so AddHours(2) at 14:30 gives 16:30; unlike
    ''' TormevoDate.AddDays, nothing is clamped, so the library's overflow exception reaches the
    ''' caller.
    ''' </summary>
    Public Shared Function AddSeconds(value As Double) As Date
        Return TormevoServerDateAndTime.ServerTime.AddSeconds(value)
    End Function
    Public Shared Function AddHours(value As Double) As Date
        Return TormevoServerDateAndTime.ServerTime.AddHours(value)
    End Function
    Public Shared Function AddDays(value As Double) As Date
        Return TormevoServerDateAndTime.ServerTime.AddDays(value)
    End Function
    Public Shared Function AddMonths(value As Integer) As Date
        Return TormevoServerDateAndTime.ServerTime.AddMonths(value)
    End Function
    Public Shared Function AddYears(value As Integer) As Date
        Return TormevoServerDateAndTime.ServerTime.AddYears(value)
    End Function

    Public Shared Function TimeOfDay() As TimeSpan
        Return TormevoServerDateAndTime.ServerTime.TimeOfDay
    End Function
    Public Shared Overloads Function ToString() As String
        Return TormevoServerDateAndTime.ServerTime.ToString()
    End Function
    Public Shared Overloads Function ToString(format As String) As String
        Return TormevoServerDateAndTime.ServerTime.ToString(format)
    End Function
    Public Shared Overloads Function ToString(provider As IFormatProvider) As String
        Return TormevoServerDateAndTime.ServerTime.ToString(provider)
    End Function
    Public Shared Overloads Function ToString(format As String, provider As IFormatProvider) As String
        Return TormevoServerDateAndTime.ServerTime.ToString(format, provider)
    End Function
    Public Shared Function ToLongDateString() As String
        Return TormevoServerDateAndTime.ServerTime.ToLongDateString()
    End Function
    Public Shared Function ToShortDateString() As String
        Return TormevoServerDateAndTime.ServerTime.ToShortDateString()
    End Function
    ''' <summary>
    ''' The result is at midnight because it is built from the year and month only.
    ''' </summary>
    Public Shared Function GetLastDayOfMonth() As Date
        Dim serverNow As Date = TormevoServerDateAndTime.ServerTime
        Return New Date(serverNow.Year, serverNow.Month, 1).AddMonths(1).AddDays(-1)
    End Function
    Public Shared Function DayAtMidnight() As Date
        ' The date part is midnight of the current server day.
        Return TormevoServerDateAndTime.ServerTime.Date
    End Function

    ''the below functions are for converting eb times
    Private Shared Function OffsetAdjustment(value As Date, Offset As Integer) As Integer
        ' Negates the offset, adding one hour first when the value is in daylight saving time
        ' under the machine's zone rules: with Offset 8, a standard-time value gives -8 and a
        ' daylight one -9.
        Return -1 * If(value.IsDaylightSavingTime(), 1 + Offset, Offset)
    End Function

    Private Shared Function LocalizeTime(value As Date, Offset As Integer) As Date

        Dim _date As Date = value

        ' Only Unspecified values get the configured shift; Utc values are just converted to
        ' local, and Local values are returned unchanged.
        If value.Kind = DateTimeKind.Unspecified Then
            ' With Offset 0, OffsetAdjustment is skipped, so no daylight hour is applied and the
            ' value is read directly as UTC.
            If Offset = 0 Then
                _date = DateTime.SpecifyKind(_date, DateTimeKind.Utc).ToLocalTime
            Else
                ' For example, Offset 8 and an unmarked standard-time 10:00 gives 02:00, which is
                ' marked Utc and then converted to the machine's local zone.
                _date = DateTime.SpecifyKind(value.AddHours(OffsetAdjustment(value, Offset)), DateTimeKind.Utc).ToLocalTime()
            End If
        ElseIf value.Kind = DateTimeKind.Utc Then
            _date = value.ToLocalTime()
        End If

        Return _date

    End Function

    'explicit conversion of date for user friendliness from eb PST to client's local time.
    Public Shared Function ConvertFromEBT(value As Date?) As Date?
        ' Nothing passes through unchanged; a present value is routed to the Date overload.
        Return If(Not value.HasValue, value, ConvertFromEBT(value.Value))
    End Function

    Public Shared Function ConvertFromEBT(value As Date) As Date
        ' An unset EBTDateTimeOffset defaults to 0, so the value is then treated as plain UTC.
        Return LocalizeTime(value, SystemConfiguration.Current.EBTDateTimeOffset.GetValueOrDefault(0))
    End Function

End Structure
