''' <summary>
''' Codes that the EBT batch file processors log for a run. The values are batch process error IDs.
''' </summary>
Public Class BatchProcessing

    ''' <summary>
    ''' NONE is 0, the default of BatchProcessError, so a run that sets no error logs success. No
    ''' error ID names a failed archive or a failed category file, so both log as unknown.
    ''' </summary>
    Public Enum BatchProcessError
        NONE = Lookup.BatchProcessErrorEnum.Success
        ARCHIVEFILEERROR = Lookup.BatchProcessErrorEnum.UnknownErrorType
        CATSUBCATFILEERROR = Lookup.BatchProcessErrorEnum.UnknownErrorType
        NODATAFOUND = Lookup.BatchProcessErrorEnum.NoDatatoProcess
        SENDFILEERROR = Lookup.BatchProcessErrorEnum.TransmissionError
    End Enum

End Class
