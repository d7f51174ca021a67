' Lookup entry that adds an auto-implemented integer IssueTypeCategory to LookupBase.
Imports System.Runtime.Serialization

Namespace Lookup
<Serializable()>
Public Class CustomerServiceIssueType
    Inherits LookupBase

#Region "Properties"

    <DataMember()>
    Public Property IssueTypeCategory As Integer

#End Region

End Class
End Namespace
