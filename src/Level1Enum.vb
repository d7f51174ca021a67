''' <summary>
''' Names WIC, NCFM, EBCIWIC and EBCIFM with values 1 to 4.
''' </summary>
Public Enum Level1Enum
    WIC = 1
    NCFM = 2
    EBCIWIC = 3
    EBCIFM = 4
End Enum
