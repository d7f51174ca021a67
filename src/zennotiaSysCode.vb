''' <summary>
''' Holds one keyed system setting with both an integer and a string value, plus keys for the
''' creating and modifying users.
''' </summary>
Public Class zennotiaSysCode
    Public Property ID As Integer
    Public Property CodeKey As String
    Public Property IntegerValue As Integer
    Public Property StringValue As String
    Public Property Mod_User_fk As Integer
    Public Property Mod_DateTime As Date
    Public Property CreateUser_fk As Integer
End Class
