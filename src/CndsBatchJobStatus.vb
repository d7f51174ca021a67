''' <summary>
''' CNDS transaction status IDs that the batch job writes to each field of a transaction.
''' </summary>
Public Enum CndsBatchJobStatus
    SuccessfulUpdate = 1
End Enum
