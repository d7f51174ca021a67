''' <summary>
''' Enum for the status in the form of an ENUM
''' </summary>
Public Enum SelectedVendorAuthorizationPrintoutEnum
    ''' <summary>
    ''' None is 0, so an uninitialised property of this type reads as None.
    ''' </summary>
    None
    Past
    Present
    Future
End Enum
