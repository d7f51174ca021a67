''' <summary>
''' Plain property bag that pairs an ID, first and last name and a phone number with one vendor's ID
''' and name.
''' </summary>
Public Class DuplicateOwner
    Public Property ID As Integer
    Public Property FirstName As String
    Public Property LastName As String
    Public Property PhoneNumber As String
    Public Property VendorID As Integer
    Public Property VendorName As String
End Class
