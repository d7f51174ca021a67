Namespace Global.Tormevo.Logging
    Public Class LoggerFactory
        Implements ILoggerFactory

        Public Function Resolve(ByVal type As Type) As ILogger Implements ILoggerFactory.Resolve
            ' Each call makes a new Logger that stamps entries with type's full name, or empty for
            ' Nothing.
            Return New Logger(type)
        End Function
    End Class
End Namespace
