''' <summary>
''' Pairs an inventory transfer request ID and its product-mode text with the request object itself.
''' </summary>
Public Class InventoryTransferRequestResult

    Public Property InventoryTransferRequestID As Integer
    Public Property SingleOrMultipleProduct As String

    Public Property InventoryTransferRequest As InventoryTransferRequest

End Class
