' Lists outcome codes for batch steps: Success is 0 and each failure kind runs from 1 to 17.
' Because Success is 0, a variable of this type that is never assigned reads as Success.
Namespace Lookup
<Serializable>
Public Enum BatchProcessErrorEnum
    Success = 0
    UnknownErrorType = 1
    UnabletoconnecttoDatabase = 2
    UnabletowritetotheBankingfileserver = 3
    InvalidDataEncounteredinDatabase = 4
    UnabletoconnecttoFTPHost = 5
    ErrorwritingtoDatabase = 6
    NoDatatoProcess = 7
    UnabletowritetotheCSCFileServer = 8
    TransmissionError = 9
    Nofiletoprocess = 10
    ErrorGeneratingFITypes = 11
    EmptyFile = 12
    InvalidDataEncounteredinXMLFile = 13
    UnabletoconnecttoServer = 14
    AlreadyCurrentlyExecuting = 15
    HasAlreadySuccessfullyProcessedFile = 16
    ErrorExecutingSQLStatement = 17
End Enum
End Namespace
