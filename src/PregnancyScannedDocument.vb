' Extends a scanned document with a link to one pregnancy, held as PregnancyID and, optionally, as
' the Pregnancy object itself.
Imports System.Runtime.Serialization

<DataContract()> _
Public Class PregnancyScannedDocument
    Inherits ScannedDocument

    <DataMember()> _
    Public Property ScannedDocumentID As Integer
        Get
            Return m_ScannedDocumentID
        End Get
        Set(value As Integer)
            m_ScannedDocumentID = value
        End Set
    End Property
    Private m_ScannedDocumentID As Integer

    <DataMember()> _
    Public Property PregnancyID As Integer
        Get
            Return m_PregnancyID
        End Get
        Set(value As Integer)
            m_PregnancyID = value
        End Set
    End Property
    Private m_PregnancyID As Integer

    ''' <summary>
    ''' Not a data member, so it is not serialized, and setting it does not update PregnancyID.
    ''' </summary>
    Public Property Pregnancy As Pregnancy
        Get
            Return m_Pregnancy
        End Get
        Set(value As Pregnancy)
            m_Pregnancy = value
        End Set
    End Property

    Private m_Pregnancy As Pregnancy

End Class
