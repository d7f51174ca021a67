' Declares a lookup entry that adds one Boolean data member, IsSystemDefined, which is False by
' default.
Imports System.Runtime.Serialization

Namespace Lookup
<Serializable()> _
Public Class PhoneType
    Inherits LookupBase

    Public Sub New()
    End Sub

    <DataMember()> _
    Public Property IsSystemDefined As Boolean

End Class
End Namespace
