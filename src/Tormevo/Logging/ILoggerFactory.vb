Namespace Global.Tormevo.Logging
    Public Interface ILoggerFactory
        ''' <summary>
        ''' The logger for entries written by the given type.
        ''' </summary>
        Function Resolve(ByVal type As Type) As ILogger
    End Interface
End Namespace
