''' <summary>
''' Result of creating a CndsPerson: success flag, message, created record, raw response and revert
''' flag.
''' </summary>
Public Class CreateCndsPersonResponse

  Public Property IsSuccess As Boolean
  Public Property Message As String
  Public Property CreatedPerson As CndsPerson
  Public Property CompleteResponse As String
  Public Property RevertChanges As Boolean

End Class
