Imports System.Runtime.CompilerServices

Namespace Global.Tormevo.Logging
    ''' <summary>
    ''' One log entry. The With... methods fill it and return the same message, so calls can be
    ''' chained: New LogMessage().WithAutoMethodName().WithException(ex).
    ''' </summary>
    Public Class LogMessage
        Public Property Description As String
        Public Property Level As LogLevel = LogLevel.info
        Public Property MethodName As String
        Public Property Context As String
        Public Property Exception As Exception

        ''' <summary>
        ''' A trace entry saying that methodName was entered, for example "GetService: Entry()".
        ''' </summary>
        Public Function WithMethodEntryText(ByVal entryText As String, ByVal methodName As String) As LogMessage
            Me.MethodName = methodName
            Me.Description = methodName & ": " & entryText
            Me.Level = LogLevel.trace
            Return Me
        End Function

        ''' <summary>
        ''' Sets MethodName; with no argument it is the name of the calling method.
        ''' </summary>
        Public Function WithAutoMethodName(<CallerMemberName> Optional ByVal methodName As String = Nothing) As LogMessage
            Me.MethodName = methodName
            Return Me
        End Function

        ''' <summary>
        ''' An error entry for ex. The description becomes the messages of ex and its inner
        ''' exceptions unless one was set before.
        ''' </summary>
        Public Function WithException(ByVal ex As Exception) As LogMessage
            Me.Exception = ex
            Me.Level = LogLevel.error
            If String.IsNullOrEmpty(Me.Description) AndAlso ex IsNot Nothing Then
                Dim messages As New List(Of String)
                Dim inner As Exception = ex
                While inner IsNot Nothing
                    messages.Add(inner.Message)
                    inner = inner.InnerException
                End While
                Me.Description = String.Join(" ", messages)
            End If
            Return Me
        End Function
    End Class
End Namespace
