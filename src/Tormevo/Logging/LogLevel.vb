Namespace Global.Tormevo.Logging
    ''' <summary>
    ''' How serious a LogMessage is. Entry and timing messages are trace, failures are error.
    ''' </summary>
    Public Enum LogLevel
        trace = 0
        info = 1
        [error] = 2
    End Enum
End Namespace
