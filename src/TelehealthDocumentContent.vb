''' <summary>
''' Raw document bytes, with the collection of TelehealthDocument records that point to this
''' content.
''' </summary>
Public Class TelehealthDocumentContent
    Inherits ModelBase
    Public Property DocumentContent As Byte()
    Public Overridable Property TelehealthDocuments As ICollection(Of TelehealthDocument) =
    New HashSet(Of TelehealthDocument)
End Class
