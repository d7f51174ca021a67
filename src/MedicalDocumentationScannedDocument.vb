' Ties a scanned document to medical documentation by ID; the MedicalDocumentation object itself
' is not serialized.
Imports System.Runtime.Serialization

<DataContract()>
Public Class MedicalDocumentationScannedDocument
    Inherits ScannedDocument

    <DataMember()>
    Public Property ScannedDocumentID As Integer

    <DataMember()>
    Public Property MedicalDocumentationID As Integer

    Public Property MedicalDocumentation As MedicalDocumentation
End Class
