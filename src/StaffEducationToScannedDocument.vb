' Links a scanned document to a staff education record. It inherits everything from
' ScannedDocument and adds the two serialized integer keys, ScannedDocumentID and
' StaffEducationID, that pair them.
Imports System.Runtime.Serialization

<DataContract()> _
Public Class StaffEducationToScannedDocument
    Inherits ScannedDocument

    <DataMember()> _
    Public Property ScannedDocumentID As Integer
        Get
            Return _ScannedDocumentID
        End Get
        Set(value As Integer)
            _ScannedDocumentID = value
        End Set
    End Property
    Private _ScannedDocumentID As Integer

    <DataMember()> _
    Public Property StaffEducationID As Integer
        Get
            Return _StaffEducationID
        End Get
        Set(value As Integer)
            _StaffEducationID = value
        End Set
    End Property
    Private _StaffEducationID As Integer

End Class
