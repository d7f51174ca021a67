''' <summary>
''' Holds one message text tied, through a nullable EB ID, to at most one BT271EB row.
''' </summary>
Public Class BT271Message
    Public Property BT271MessageID() As Integer
    Public Property BT271EBID() As System.Nullable(Of Integer)
    Public Property Message() As String
    Public Property Mod_DateTime() As Date

    Public Overridable Property BT271EB() As BT271EB

End Class
