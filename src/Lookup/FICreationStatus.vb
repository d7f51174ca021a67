' Declares a lookup entry with an optional integer bit mask, which stays Nothing until set.
Imports System.Runtime.Serialization

Namespace Lookup
<DataContract()>
<Serializable()> _
Public Class FICreationStatus
    Inherits LookupBase

    Public Sub New()
    End Sub

    <DataMember()> _
    Public Property BitMask As System.Nullable(Of Integer)

End Class
End Namespace
