''' <summary>
''' Errors the card change file processor logs. The values are batch process error IDs:
''' NoMatchFound is 13, invalid data in the XML file.
''' </summary>
Public Enum BatchError
    InsufficientVendorCashAvailable = Lookup.BatchProcessErrorEnum.ErrorwritingtoDatabase
    InvalidFileHeader = Lookup.BatchProcessErrorEnum.EmptyFile
    NoMatchFound = Lookup.BatchProcessErrorEnum.InvalidDataEncounteredinXMLFile
End Enum
