' Exposes the server's clock through shared members with no instance state. TormevoDate wraps
' ServerTime with date-only helpers, and the TormevoServerDateAndTime module produces ServerTime
' by adding a cached offset to the local clock. The offset is measured lazily by fetching the
' server time through the login data service and subtracting Date.Now. It is measured again
' whenever Windows reports a system clock change, so later reads need no further service call.
Imports System.ServiceModel
Imports Tormevo.Logging
Imports Tormevo.Services

''' <summary>
''' Date-oriented counterpart of TormevoDateTime. Today and the Add methods drop the time of
''' day; the other properties and the ToString methods still carry the full server time.
''' </summary>
Public Structure TormevoDate
    Public Shared ReadOnly Property Today As Date
        Get
            ' Midnight of the server day, marked Utc even though it comes from the local-based
            ' server clock. TormevoDateTime.Now is marked Local. Calling ToLocalTime on
            ' this value would shift it.
            Return Date.SpecifyKind(TormevoServerDateAndTime.ServerTime.Date, DateTimeKind.Utc)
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
    ''' These start from midnight of the server day, unlike TormevoDateTime.AddSeconds, so
    ''' AddHours(2) gives two o'clock today whatever the current time.
    ''' </summary>
    Public Shared Function AddSeconds(value As Double) As Date
        Return TormevoServerDateAndTime.ServerTime.Date.AddSeconds(value)
    End Function
    Public Shared Function AddHours(value As Double) As Date
        Return TormevoServerDateAndTime.ServerTime.Date.AddHours(value)
    End Function
    ''' <summary>
    ''' When value reaches or exceeds the days left before Date.MaxValue, the result is
    ''' Date.MaxValue instead of the library's overflow exception; only positive overflow is
    ''' guarded. Otherwise the full server time is shifted and then truncated, so AddDays(0.5) at
    ''' 18:00 lands at midnight of the next day.
    ''' </summary>
    Public Shared Function AddDays(value As Double) As Date

        Dim Serv As Date = TormevoServerDateAndTime.ServerTime
        Dim max As Date = Date.MaxValue
        With max.Subtract(Serv)
            If .TotalDays <= value Then Return Date.MaxValue
        End With

        Return Serv.AddDays(value).Date
    End Function
    ''' <summary>
    ''' Shifts the full server time and then drops the time of day; the day is clamped to the target
    ''' month's length.
    ''' </summary>
    Public Shared Function AddMonths(value As Integer) As Date
        Return TormevoServerDateAndTime.ServerTime.AddMonths(value).date
    End Function
    Public Shared Function AddYears(value As Integer) As Date
        Return TormevoServerDateAndTime.ServerTime.AddYears(value).date
    End Function

    Public Shared Function TimeOfDay() As TimeSpan
        Return TormevoServerDateAndTime.ServerTime.TimeOfDay
    End Function
    ''' <summary>
    ''' Declared Shared with Overloads because no instance exists; these format the full server
    ''' time, including the time of day.
    ''' </summary>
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
    ''' Takes the first of the current server month, moves to the first of the next month and steps
    ''' back one day, giving the 28th to 31st at midnight.
    ''' </summary>
    Public Shared Function GetLastDayOfMonth() As Date
        Dim serverNow As Date = TormevoServerDateAndTime.ServerTime
        Return New Date(serverNow.Year, serverNow.Month, 1).AddMonths(1).AddDays(-1)
    End Function
    Public Shared Function DayAtMidnight() As Date
        Return TormevoServerDateAndTime.ServerTime.Date
    End Function

End Structure

Public Module TormevoServerDateAndTime
    Private _TimeDifference As TimeSpan?
    Private _ServerTime As Date

    ''' <summary>
    ''' Runs once before the module is first used. Removing the handler before adding it keeps a
    ''' single subscription. A failure is logged, not thrown, so ServerTime still works but is not
    ''' refreshed after clock changes.
    ''' </summary>
    Sub New()
        Try
            RemoveHandler Microsoft.Win32.SystemEvents.TimeChanged, AddressOf OnTimeChanged
            AddHandler Microsoft.Win32.SystemEvents.TimeChanged, AddressOf OnTimeChanged
        Catch ex As Exception
            Dim logEx As New Tormevo.Logging.ExceptionLog("TormevoDateAndTime", ex)
            logEx.Save()
        End Try
    End Sub


    ''' <summary>
    ''' A Ticks value of zero means the server time has never been fetched. A server reading of
    ''' 10:05 against a local 10:00 stores +5 minutes. If the fetch throws, the offset stays unset
    ''' and the next call tries again.
    ''' </summary>
    Private Function GetTimeDifference() As TimeSpan?
        If Not _TimeDifference.HasValue Then
            If _ServerTime.Ticks = 0 Then
                GetServerTime()
            End If
            _TimeDifference = _ServerTime.Subtract(Date.Now)
        End If
        Return _TimeDifference
    End Function

    Private Function GetServerTime() As Date

        ' ToLocalTime treats a Utc or Unspecified result as UTC and leaves a Local one unchanged,
        ' which lets the stored value be compared with Date.Now.
        _ServerTime = DataServicesFactory.GetLoginDataservice().GetServerTime.ToLocalTime()
        Return _ServerTime

    End Function

    ReadOnly Property ServerTime As Date
        Get
            ' Adds the stored offset to the current local clock, so with +5 minutes a local 11:00
            ' reads 11:05.
            Return If(GetTimeDifference().HasValue,
                              Date.Now.Add(_TimeDifference.Value),
                              Date.Now)
        End Get
    End Property

    ''' <summary>
    ''' After the local clock moves, the old offset no longer matches, so the server time is fetched
    ''' again and the offset is measured against the new local time.
    ''' </summary>
    Private Sub OnTimeChanged(ByVal sender As Object, ByVal e As EventArgs)
        GetServerTime()
        _TimeDifference = _ServerTime.Subtract(Now)
    End Sub

End Module
