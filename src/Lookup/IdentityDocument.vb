' Declares a data-contract lookup entry that holds the ID of its document type and a nullable
' flag, which stays Nothing until set.
Imports System.Runtime.Serialization

Namespace Lookup
<DataContract()>
<Serializable()> _
Public Class IdentityDocument
    Inherits LookupBase

    Public Sub New()
    End Sub

#Region "Properties"

    <DataMember()> _
    Public Property IdentityDocumentTypeID As Integer

    <DataMember()> _
    Public Property IsNoProof As Boolean?

#End Region

End Class
End Namespace
