''' <summary>
''' Model holding one attachment string in a private backing field, with no validation or other
''' behavior.
''' </summary>
Public Class CommunicationAttachment
    Inherits ModelBase

    Public Property Attachment As String
        Get
            Return m_Attachment
        End Get
        Set(value As String)
            m_Attachment = value
        End Set
    End Property
    Private m_Attachment As String
End Class
