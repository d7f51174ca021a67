Imports System.IO
Imports System.Text
Imports System.Configuration

''' <summary>
''' Every entry point checks IsEnabled first, so turning tracing on needs a change only in
''' IsEnabled.
''' </summary>
Public Class Report798Logger

    Private Shared _logLocker As New Object

    ''' <summary>
    ''' Always False, so nothing here writes to disk.
    ''' </summary>
    Private Shared Function IsEnabled() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Write start log to file with start time
    ''' </summary>
    ''' <param name="source">source of calling activity</param>
    ''' <remarks></remarks>
    Public Shared Sub LogStart(ByVal source As String)
        If IsEnabled() AndAlso Not String.IsNullOrWhiteSpace(source) Then
            Log(String.Format("{0} started", source))
        End If
    End Sub

    ''' <summary>
    ''' Write a log entry indicating a calculation has started
    ''' </summary>
    ''' <param name="closedMonths"></param>
    ''' <param name="participationMonth"></param>
    ''' <param name="source"></param>
    ''' <remarks></remarks>
    Public Shared Sub LogCalculationStart(ByVal closedMonths As IDictionary(Of Integer, MonthEndClose), ByVal participationMonth As ParticipationMonth, ByVal source As String)
        ' A null dictionary, a null month or a blank source skips the entry without raising an
        ' error.
        If IsEnabled() AndAlso closedMonths IsNot Nothing AndAlso participationMonth IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(source) Then
            ' The month counts as Closed only when its ID is a key in closedMonths. The format
            ' prints the short month name and four-digit year. New Date throws if Month is
            ' outside 1 to 12.
            If closedMonths.ContainsKey(participationMonth.ID) Then
                Log(String.Format("{1} for {0:MMM} {0:yyyy} (Closed) calculation started", New Date(participationMonth.Year, participationMonth.Month, 1), source))
            Else
                Log(String.Format("{1} for {0:MMM} {0:yyyy} (Open) calculation started", New Date(participationMonth.Year, participationMonth.Month, 1), source))
            End If

        End If
    End Sub

    ''' <summary>
    ''' Write end log to file with end time
    ''' </summary>
    ''' <param name="source">source of calling activity</param>
    ''' <remarks></remarks>
    Public Shared Sub LogEnd(ByVal source As String)
        If IsEnabled() AndAlso Not String.IsNullOrWhiteSpace(source) Then
            Log(String.Format("{0} ended", source))
        End If
    End Sub

    ''' <summary>
    ''' Write a log entry indicating a calculation has completed
    ''' </summary>
    ''' <param name="closedMonths"></param>
    ''' <param name="participationMonth"></param>
    ''' <param name="source"></param>
    ''' <remarks></remarks>
    Public Shared Sub LogCalculationEnd(ByVal closedMonths As IDictionary(Of Integer, MonthEndClose), ByVal participationMonth As ParticipationMonth, ByVal source As String)
        If IsEnabled() AndAlso closedMonths IsNot Nothing AndAlso participationMonth IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(source) Then
            If closedMonths.ContainsKey(participationMonth.ID) Then
                Log(String.Format("{1} for {0:MMM} {0:yyyy} (Closed) calculation ended", New Date(participationMonth.Year, participationMonth.Month, 1), source))
            Else
                Log(String.Format("{1} for {0:MMM} {0:yyyy} (Open) calculation ended", New Date(participationMonth.Year, participationMonth.Month, 1), source))
            End If

        End If
    End Sub

    Private Shared Sub Log(source As String)
        If IsEnabled() AndAlso Not String.IsNullOrWhiteSpace(source) Then
            Dim stringBuilder As New StringBuilder
            ' The line break comes first, so each entry starts on its own line and a new file
            ' begins with a blank line.
            stringBuilder.AppendLine()
            ' "hh" is a 12-hour clock with no AM/PM marker, so 01:00 and 13:00 print alike.
            stringBuilder.AppendFormat("{0}: {1}", TormevoDateTime.Now.ToString("hh:mm:ss.fff"), source)
            LogToFile(stringBuilder)
        End If

    End Sub

    Private Shared Sub Log(source As String, message As String)
        If IsEnabled() AndAlso Not String.IsNullOrWhiteSpace(source) AndAlso Not String.IsNullOrWhiteSpace(message) Then
            Dim stringBuilder As New StringBuilder
            stringBuilder.AppendLine()
            stringBuilder.AppendFormat("{0}: {1} - {2}", TormevoDateTime.Now.ToString("hh:mm:ss.fff"), source, message)
            LogToFile(stringBuilder)
        End If
    End Sub

    ''' <summary>
    ''' write the log content to file
    ''' </summary>
    ''' <param name="content">content to be written to log file </param>
    ''' <remarks></remarks>
    Private Shared Sub LogToFile(ByVal content As StringBuilder)
        If IsEnabled() Then
            ' A missing UploadedDirectory setting makes Path.Combine throw. That error and any
            ' write failure are swallowed here.
            Try
                ' The lock keeps appends from concurrent threads from interleaving in the
                ' shared file.
                SyncLock _logLocker
                    If content IsNot Nothing AndAlso content.Length > 0 Then
                        ' The file name holds today's date, so each calendar day gets a new
                        ' file.
                        Dim fileName As String = Path.Combine(ConfigurationManager.AppSettings("UploadedDirectory"), String.Format("FNS798_Trace_{0}.log", TormevoDate.Today.ToString("yyyy_MM_dd")))
                        IO.File.AppendAllText(fileName, content.ToString)
                    End If
                End SyncLock
            Catch ex As Exception
                'won't break logic for error in logging 
            End Try
        End If
    End Sub
End Class
