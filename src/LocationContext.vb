''' <summary>
''' Indicates in which internal data structure records are being stored.
''' </summary>
Public Enum LocationContext
    ''' <summary>
    ''' None is 0 and the default; the rest follow as 1 to 3.
    ''' </summary>
    None
    StateAgency
    LocalAgency
    Clinic
End Enum
