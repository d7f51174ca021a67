''' <summary>
''' Errors the redemption file processor logs. The values are batch process error IDs.
''' </summary>
Public Enum TormevoBatchProcessErrorEnum
    SystemError = Lookup.BatchProcessErrorEnum.UnknownErrorType
    SQLInsertError = Lookup.BatchProcessErrorEnum.ErrorwritingtoDatabase
    ValidationError = Lookup.BatchProcessErrorEnum.InvalidDataEncounteredinXMLFile
End Enum
