' Wraps an EBT system reply: the action name, the error code, a message looked up for that code
' and, optionally, details taken from an exception. The exception object is kept in a
' non-serialized field, so only its type name, message and combined stack traces travel with a
' serialized copy. GetDebugString combines a request summary, chosen by the request's runtime
' type, with the response and exception text. Shared helpers classify responses as success,
' failure or exception, and save exception logs keyed by a failure log ID.
Imports System.Text

<Serializable> _
<Runtime.Serialization.DataContract()> _
Public Class EBTResponseMessage
    <Runtime.Serialization.DataMember()> _
    Public Property ActionName As String

    <Runtime.Serialization.DataMember()> _
    Public Property ErrorCode As String

    <Runtime.Serialization.DataMember()> _
    Public Property ErrorMessage As String

    <Runtime.Serialization.DataMember()> _
    Public Property ExceptionTypeName As String

    <Runtime.Serialization.DataMember()> _
    Public Property ExceptionMessage As String

    <Runtime.Serialization.DataMember()> _
    Public Property ExceptionStackTrace As String

    <NonSerialized()> _
    Private m_Exception As Exception

    Public Sub New(ByVal source As String,
                   ByVal code As String)
        Me.ActionName = source
        Me.ErrorCode = code
        ' ErrorMessage is computed once here. Changing ErrorCode later does not refresh it.
        Me.ErrorMessage = GetErrorMessage(code)
    End Sub

    Public Sub New(ByVal source As String,
                   ByVal code As String,
                   ByVal exception As Exception)
        Me.ActionName = source
        Me.ErrorCode = code
        Me.ErrorMessage = GetErrorMessage(code)
        AddException(exception)
    End Sub

    Public Function Exception() As Exception
        Return m_Exception
    End Function

    Private Sub AddException(ByVal exception As Exception)
        ' A Nothing exception leaves all exception properties unset, so IsException stays False.
        If exception IsNot Nothing Then
            m_Exception = exception
            ExceptionTypeName = exception.GetType().FullName
            ExceptionMessage = exception.Message

            'Loops through the entire Exception message and stack trace.
            Dim tempEx As Exception = exception
            Dim stack As New StringBuilder
            Dim count As Integer = 1

            ' The outer exception's message is already in ExceptionMessage, so its trace goes in
            ' without a header. Each inner exception then gets a numbered header. For an exception
            ' with one inner exception, the result is the outer trace, then "Message 1: " plus the
            ' inner message, then the inner trace. A Nothing trace still appends a line break, so
            ' the next exception gets its header.
            Do
                If stack.Length > 0 Then
                    stack.AppendLine(String.Format("Message {0}: ", count) + tempEx.Message)

                    count += 1
                End If

                stack.AppendLine(tempEx.StackTrace)
                tempEx = tempEx.InnerException
            Loop While (tempEx IsNot Nothing)

            ExceptionStackTrace = stack.ToString()
        End If
    End Sub

    ''' <summary>
    ''' The request summary is skipped when the request is Nothing or its summary is blank. The
    ''' exception block appears only when ExceptionTypeName is set.
    ''' </summary>
    Public Function GetDebugString(request As Object) As String
        Dim sb As New StringBuilder

        'REQUEST
        If request IsNot Nothing Then
            Dim requestString As String = GetRequestString(request)

            If Not String.IsNullOrWhiteSpace(requestString) Then
                sb.AppendLine(String.Format("Request Summary: {0}", requestString))
            End If
        End If

        'RESPONSE
        sb.AppendLine(String.Format("Action Name: {0}", Me.ActionName))
        sb.AppendLine(String.Format("Response Code: {0}", Me.ErrorCode))
        sb.AppendLine(String.Format("Response Summary: {0}", Me.ErrorMessage))

        'EXCEPTION
        If Not String.IsNullOrWhiteSpace(Me.ExceptionTypeName) Then
            sb.AppendLine(String.Format("Exception Type Name: {0}", Me.ExceptionTypeName))
            sb.AppendLine(String.Format("Exception Message: {0}", Me.ExceptionMessage))
            sb.AppendLine(String.Format("Stack Trace: {0}", Me.ExceptionStackTrace))
        End If

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' EBTCardReplacementRequest inherits EBTCardIssuanceRequest, so it must be tested first.
    ''' Otherwise it would receive the issuance summary. Unrecognized types fall through to an empty
    ''' string.
    ''' </summary>
    Public Function GetRequestString(ByVal request As Object) As String
        If request IsNot Nothing Then
            If TypeOf request Is EBTUpdateEBARequest Then
                Return EBTUpdateEBARequestExtensions.GetRequestString(CType(request, EBTUpdateEBARequest))
            ElseIf TypeOf request Is EBTAdjustBenefitsRequest Then
                Return EBTAdjustBenefitsRequestExtensions.GetRequestString(CType(request, EBTAdjustBenefitsRequest))
            ElseIf TypeOf request Is EBTCardReplacementRequest Then
                Return EBTCardReplacementRequestExtensions.GetRequestString(CType(request, EBTCardReplacementRequest))
            ElseIf TypeOf request Is EBTUpdateCardStatusRequest Then
                Return EBTUpdateCardStatusRequestExtensions.GetRequestString(CType(request, EBTUpdateCardStatusRequest))
            ElseIf TypeOf request Is EBTCardStatusChangeRequest Then
                Return EBTCardStatusChangeRequestExtensions.GetRequestString(CType(request, EBTCardStatusChangeRequest))
            ElseIf TypeOf request Is EBTCardIssuanceRequest Then
                Return EBTCardIssuanceRequestExtensions.GetRequestString(CType(request, EBTCardIssuanceRequest))
            ElseIf TypeOf request Is EBTUnlockPINRequest Then
                Return EBTUnlockPINRequestExtensions.GetRequestString(CType(request, EBTUnlockPINRequest))
            ElseIf TypeOf request Is EBTRequestDescription Then
                Return CType(request, EBTRequestDescription).RequestString
            End If
        End If

        Return String.Empty
    End Function

    Public Shared Function GetErrorCodeID(ByVal ErrorCode As String) As Integer
        Return Lookup.EBTErrorCode.GetErrorCodeID(ErrorCode)
    End Function

    ''' <summary>
    ''' Nothing and whitespace codes get distinct messages. Lookup exceptions are swallowed, and a
    ''' blank or failed lookup falls back to the generic invalid-code text, so the result is never
    ''' empty.
    ''' </summary>
    Public Shared Function GetErrorMessage(ByVal ErrorCode As String) As String
        Dim msg As String = Nothing

        If ErrorCode Is Nothing Then
            msg = "The Error Code returned was null."
        ElseIf String.IsNullOrWhiteSpace(ErrorCode) Then
            msg = "The Error Code returned was blank."
        Else
            Try
                msg = Lookup.EBTErrorCode.GetErrorCodeName(ErrorCode)
            Catch ex As Exception
            End Try
        End If

        If String.IsNullOrWhiteSpace(msg) Then
            msg = "The EBT System responded with an invalid code that does not conform with the interface control document.  Please contact the EBT System provider in order to resolve this issue."
        End If

        Return msg
    End Function

    Public Function IsSuccess() As Boolean
        ' Only the exact string "0000" counts as success. For example, "0" or " 0000" fails.
        If String.IsNullOrWhiteSpace(Me.ErrorCode) Then Return False

        Return Me.ErrorCode = "0000"
    End Function

    Public Shared Function IsSuccess(ByVal response As EBTResponseMessage) As Boolean
        Return (response IsNot Nothing) AndAlso response.IsSuccess()
    End Function

    Public Shared Function IsFailure(ByVal response As EBTResponseMessage) As Boolean
        ' This is the exact negation of the shared IsSuccess, so a Nothing response counts as a
        ' failure.
        Return (response Is Nothing) OrElse Not response.IsSuccess()
    End Function

    Public Shared Function IsException(ByVal response As EBTResponseMessage) As Boolean
        Return (response IsNot Nothing) AndAlso (Not String.IsNullOrWhiteSpace(response.ExceptionTypeName))
    End Function

    Public Shared Sub LogException(ByVal exceptionList As SortedList(Of Integer, Guid), ByVal FailureLogID As Integer, ByVal response As EBTResponseMessage)
        If EBTResponseMessage.IsException(response) Then
            LogException(exceptionList, FailureLogID, response.Exception())
        End If
    End Sub

    Public Shared Sub LogException(ByVal exceptionList As SortedList(Of Integer, Guid), ByVal FailureLogID As Integer, ByVal exception As Exception)
        ' With no list, nothing is saved. Any error is swallowed, including a Nothing exception or
        ' an Add with a FailureLogID already in the SortedList. In the duplicate-key case the log
        ' has already been saved, but its Guid is not recorded.
        If exceptionList IsNot Nothing Then
            Try
                Dim exceptionLog As New Logging.ExceptionLog(exception.Message, exception)
                exceptionLog.Save()
                exceptionList.Add(FailureLogID, exceptionLog.Guid)
            Catch
            End Try
        End If
    End Sub
End Class
