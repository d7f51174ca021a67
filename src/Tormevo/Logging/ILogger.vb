Namespace Global.Tormevo.Logging
    Public Interface ILogger
        ''' <summary>
        ''' Logger implements this as one line to Trace and the LogFilePath file.
        ''' </summary>
        Sub Log(ByVal message As LogMessage)
    End Interface
End Namespace
