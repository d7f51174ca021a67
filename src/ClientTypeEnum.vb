''' <summary>
''' Whether a client machine works against the server or on checked-out data.
''' </summary>
Public Enum ClientTypeEnum
    Online = 1
    Offline = 2
End Enum
