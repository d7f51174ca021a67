Namespace Global.Tormevo.Logging
    ''' <summary>
    ''' An exception record. Guid is set when the record is made, so a caller can keep it and
    ''' find the entry that Save writes (Logger.Write: Trace, and the LogFilePath file).
    ''' </summary>
    Public Class ExceptionLog
        Private m_Guid As System.Guid = System.Guid.NewGuid()
        Private m_Message As String
        Private m_NavModule As NavModules
        Private m_Exception As Exception

        Public Sub New(ByVal message As String, ByVal ex As Exception)
            Me.New(message, NavModules.None, ex)
        End Sub

        Public Sub New(ByVal message As String, ByVal navModule As NavModules, ByVal ex As Exception)
            m_Message = message
            m_NavModule = navModule
            m_Exception = ex
        End Sub

        Public ReadOnly Property Guid As System.Guid
            Get
                Return m_Guid
            End Get
        End Property

        Public Sub Save()
            Logger.Write(String.Join(" | ", LogLevel.error.ToString(), "ExceptionLog " & m_Guid.ToString(), m_NavModule.ToString(), m_Message), m_Exception)
        End Sub
    End Class
End Namespace
