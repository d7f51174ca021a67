''' <summary>
''' Outcome of one record update, marked serializable; Success starts True, so a new instance
''' reports success until it is set False.
''' </summary>
<Serializable()> _
Public Class UpdateRecordStatusMessage
    Public Sub New()
        Success = True
    End Sub
    Public Property Success As Boolean
    Public Property RecordId As Integer
    Public Property ForignRecordId As Integer
    Public Property StatusMessage As String
    Public Property StatusMessageDetails As String
End Class
