''' <summary>
''' Named lookup of document types; both related collections start as empty HashSets, so a new
''' instance never holds Nothing there.
''' </summary>
Public Class ctTelehealthDocumentType
    Inherits ModelBase
    Public Property Name As String

    Public Overridable Property TelehealthDocuments As ICollection(Of TelehealthDocument) =
    New HashSet(Of TelehealthDocument)
    Public Overridable Property ctTeleHealthDocsByAppts As ICollection(Of ctTeleHealthDocsByAppt) =
    New HashSet(Of ctTeleHealthDocsByAppt)
End Class
