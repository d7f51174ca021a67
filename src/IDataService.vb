''' <summary>
''' Exposes the logged-in user's integer ID as a read-only property.
''' </summary>
Public Interface IDataService

    ReadOnly Property LoggedInUserID() As Integer

End Interface
