''' <summary>
''' Holds an outcome: success flag, message, complete response text, return and reason codes.
''' </summary>
Public Class MergeCndsPersonResponse

    Public Property IsSuccess As Boolean
    Public Property Message As String
    Public Property CompleteResponse As String

    Public Property ReturnCode As String
    Public Property ReasonCode As String

End Class
