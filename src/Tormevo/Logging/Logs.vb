Namespace Global.Tormevo.Logging
    Public Class Logs
        ''' <summary>
        ''' Records an exception that was caught only to keep a background job running.
        ''' </summary>
        Public Class TormevoUnhandledException
            Public Shared Sub Log(ByVal ex As Exception, ByVal navModule As NavModules)
                Call (New ExceptionLog(ex.Message, navModule, ex)).Save()
            End Sub
        End Class
    End Class
End Namespace
