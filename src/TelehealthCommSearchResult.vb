''' <summary>
''' One row returned by the by-location message and document searches in TelehealthPortalData;
''' IsDocument flags the rows that are documents.
''' </summary>
Public Class TelehealthCommSearchResult

    Public Property CreatedDate As Date
    Public Property Description As String
    Public Property FamilyID As Integer
    Public Property FamilyModel As Family
    Public Property ParentGuardianFullName As String
    Public Property IsDocument As Boolean
    Public Property CommID As Integer
    Public Property FromToString As String

End Class
