' Ties a scanned document to a child by ID; only the two ID properties are serialized, not the
' Child object.
Imports System.Runtime.Serialization

<DataContract()> _
Public Class ChildScannedDocument
    Inherits ScannedDocument

    Public Property Child As Child

    <DataMember()> _
    Public Property ScannedDocumentID As Integer
    <DataMember()> _
    Public Property ChildID As Integer

End Class
