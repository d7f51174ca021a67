' Names ten generic step kinds numbered 1 to 10. BatchProcessEnum reuses these verbs but not these
' numbers.
Namespace Lookup
<Serializable>
Public Enum BatchProcessSteps
    CreateFile = 1
    TransmitFile = 2
    ProcessFileReceiptMessage = 3
    RetrieveFile = 4
    ProcessFile = 5
    SelectFromDatabase = 6
    PerformCalculation = 7
    UpdateDatabase = 8
    ReadFromMessageQueue = 9
    ParseMessageQueueMessage = 10
End Enum
End Namespace
