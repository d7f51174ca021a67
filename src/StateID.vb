''' <summary>
''' Fixed state ids, distinct from the FIPS numbers in StateFIPSCodeEnum.
''' </summary>
Public Enum StateID
    VA = 14
    WV = 16
    NC = 17
    AL = 21

End Enum
