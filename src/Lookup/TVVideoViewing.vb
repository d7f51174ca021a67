' Declares a lookup entry that adds one string code, marked as a data member.
Imports System.Runtime.Serialization

Namespace Lookup
<Serializable()> _
Public Class TVVideoViewing
    Inherits LookupBase

    Public Sub New()
    End Sub

    <DataMember()> _
    Public Property CDCCode As String

End Class
End Namespace
