''' <summary>
''' Data holder carrying a smaller set of the same fields: submitter key, entity code, name, and one
''' primary qualifier and ID pair.
''' </summary>
Public Class BT270Source
    Public Property ID As Integer
    Public Property BT270SubmitterID As Integer
    Public Property EntityCode As String
    Public Property NameLastOrOrganization As String
    Public Property PrimaryIDQualifier As String
    Public Property PrimaryID As String
End Class
