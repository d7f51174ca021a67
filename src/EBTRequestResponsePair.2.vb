' Pairs one EBT request of the chosen request type with its response; both start as Nothing.
Partial Public Class EBTRequestResponsePair(Of T As EBTRequest)
  Public Property Request As T
  Public Property Response As EBTResponse

  Public Sub New()
    Request = Nothing
    Response = Nothing
  End Sub
End Class
