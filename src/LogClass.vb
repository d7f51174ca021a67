''' <summary>
''' Plain record with an ID, class and display names, a LogTypeID, and creation and modification
''' audit fields.
''' </summary>
Public Class LogClass
  Public Property ID As Integer
  Public Property ClassName As String
  Public Property DisplayName As String
  Public Property LogTypeID As Integer
  Public Property CreatedDate As DateTime
  Public Property CreatedByAppUserID As Integer
  Public Property LastModifiedDate As DateTime
  Public Property LastModifiedByAppUserID As Integer

End Class
