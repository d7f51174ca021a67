Imports System.Configuration
Imports System.Globalization
Imports System.IO

Namespace Global.Tormevo.Logging
    ''' <summary>
    ''' Writes each entry as one line to System.Diagnostics.Trace and, when the appSettings key
    ''' LogFilePath names a file, appends it to that file as well. The line holds the time,
    ''' level, source type, context, method and description; an exception follows it in full.
    ''' </summary>
    Public Class Logger
        Implements ILogger

        Private Shared ReadOnly s_FileLock As New Object
        Private ReadOnly m_Source As String

        Public Sub New(ByVal source As Type)
            m_Source = If(source Is Nothing, String.Empty, source.FullName)
        End Sub

        Public Sub Log(ByVal message As LogMessage) Implements ILogger.Log
            Write(String.Join(" | ", message.Level.ToString(), m_Source, message.Context, message.MethodName, message.Description), message.Exception)
        End Sub

        ''' <summary>
        ''' Writes one entry, stamped with the current time, to Trace and to the LogFilePath file.
        ''' </summary>
        Friend Shared Sub Write(ByVal text As String, ByVal ex As Exception)
            Dim line As String = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture) & " | " & text
            If ex IsNot Nothing Then line &= Environment.NewLine & ex.ToString()
            Trace.WriteLine(line)
            Dim path As String = ConfigurationManager.AppSettings("LogFilePath")
            If Not String.IsNullOrEmpty(path) Then
                SyncLock s_FileLock
                    File.AppendAllText(path, line & Environment.NewLine)
                End SyncLock
            End If
        End Sub
    End Class
End Namespace
