' Scanned document tied to a sanction; it adds a sanction ID and a scanned document ID to what
' ScannedDocument provides. Sanction.AddScannedDocument fills in SanctionID.
Imports System.Runtime.Serialization

<DataContract()> _
Public Class SanctionScannedDocument
    Inherits ScannedDocument

    <DataMember()> _
    Public Property SanctionID() As Integer
        Get
            Return _SanctionID
        End Get
        Set(ByVal value As Integer)
            _SanctionID = value
        End Set
    End Property
    Private _SanctionID As Integer

    <DataMember()> _
    Public Property ScannedDocumentID() As Integer
        Get
            Return _ScannedDocumentID
        End Get
        Set(ByVal value As Integer)
            _ScannedDocumentID = value
        End Set
    End Property
    Private _ScannedDocumentID As Integer
End Class
