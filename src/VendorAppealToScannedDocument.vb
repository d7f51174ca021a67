' Links a scanned document to a vendor appeal by ID and by object reference, on top of the
' ScannedDocument fields.
Imports System.Runtime.Serialization

<DataContract>
Public Class VendorAppealToScannedDocument
    Inherits ScannedDocument

    Private m_ScannedDocumentID As Integer
    Private m_VendorAppeal As VendorAppeal

    <DataMember>
    Public Property ScannedDocumentID As Integer
        Get
            Return m_ScannedDocumentID
        End Get
        Set(value As Integer)
            m_ScannedDocumentID = value
        End Set
    End Property
    <DataMember>
    Public Property VendorAppealID As Integer
    ''' <summary>
    ''' A plain field with no fixup; VendorAppeal.AddScannedDocument sets it together with
    ''' VendorAppealID.
    ''' </summary>
    Public Property VendorAppeal As VendorAppeal
        Get
            Return m_VendorAppeal
        End Get
        Set(value As VendorAppeal)
            m_VendorAppeal = value
        End Set
    End Property
    Public Property Dummy As Boolean

End Class
