''' <summary>
''' Plain record for one logged exception entry, with no behavior; every property is a settable
''' field of that entry.
''' </summary>
Public Class AppExceptionLogger
    Public Property Id As Integer
    Public Property CreatedOn As DateTime
    Public Property Level As String
    Public Property Message As String
    Public Property StackTrace As String
    Public Property Exception As String
    Public Property Logger As String
    Public Property MethodName As String
End Class
