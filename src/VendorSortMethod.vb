''' <summary>
''' Sort keys for vendor lists: WicID 0, VendorID 1, Name 2.
''' </summary>
Public Enum VendorSortMethod
    WicID
    VendorID
    Name
End Enum
