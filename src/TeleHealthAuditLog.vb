' Model recording a user name, an optional user ID and a last login time.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Public Class TeleHealthAuditLog
    Inherits ModelBase
    Public Property UserId As Integer?
    Public Property UserName As String
    Public Property LastLoginDateTime As DateTime

End Class
