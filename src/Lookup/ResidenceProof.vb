' Declares a data-contract lookup entry that adds a nullable proof flag, which stays Nothing until
' set.
Imports System.Runtime.Serialization

Namespace Lookup
<DataContract()>
<Serializable()> _
Public Class ResidenceProof
    Inherits LookupBase

    Public Sub New()
    End Sub

#Region "Properties"

    <DataMember()> _
    Public Property IsNoProof As Boolean?

#End Region

End Class
End Namespace
