''' <summary>
''' Requires implementers to expose two read-write integer IDs, VendorRelatedID and VendorID.
''' </summary>
Public Interface IVendorTask
    Property VendorRelatedID As Integer
    Property VendorID As Integer
End Interface
