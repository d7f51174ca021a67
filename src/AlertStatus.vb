''' <summary>
''' Which alerts of a family or vendor to fetch.
''' </summary>
Public Enum AlertStatus
    ACTIVE = 1
    INACTIVE = 2
    ACTIVEORINACTIVE = 3
End Enum
