''' <summary> Types of files </summary>
Public Enum TormevoFileType As Byte
    ''' <summary>
    ''' Backed by Byte, so new values must stay between 1 and 255. The default 0 is not a file
    ''' type.
    ''' </summary>
    Signature = 1
    ScannedDocument = 2
    InventoryAuditReport = 3
End Enum
