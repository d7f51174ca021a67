' Declares a lookup entry, marked for data contracts, with only LookupBase's fields.
Imports System.Runtime.Serialization

Namespace Lookup
<DataContract()>
<Serializable()>
Public Class ExceptionReason
    Inherits LookupBase

    Public Sub New()
    End Sub

End Class
End Namespace
