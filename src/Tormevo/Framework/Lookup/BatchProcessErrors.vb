Namespace Global.Tormevo.Framework.Lookup
    ''' <summary>
    ''' Errors a batch file generation logs, numbered as Tormevo.Model.Lookup.BatchProcessErrorEnum:
    ''' Data is bad data met in the database, NoData is nothing to process.
    ''' </summary>
    Public Enum BatchProcessErrors
        Data = 4
        NoData = 7
    End Enum
End Namespace
