''' <summary>
''' Plain record for a log type: an ID, a name, and creation and modification audit fields.
''' </summary>
Public Class ctLogType
  Public Property ID As Integer
  Public Property Name As String
  Public Property CreatedDate As DateTime
  Public Property CreatedByAppUserID As Integer
  Public Property LastModifiedDate As DateTime
  Public Property LastModifiedByAppUserID As Integer
End Class
