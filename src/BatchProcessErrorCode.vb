''' <summary>
''' Errors the UPC/PLU/NTE file processor logs. The values are batch process error IDs.
''' </summary>
Public Enum BatchProcessErrorCode
    GenerationError = Lookup.BatchProcessErrorEnum.InvalidDataEncounteredinDatabase
    GenerationNoRecordsError = Lookup.BatchProcessErrorEnum.NoDatatoProcess
End Enum
