' Extends LookupBase with an auto-implemented string Code marked as a data member.
Imports System.Runtime.Serialization

Namespace Lookup
    <Serializable(), DataContract()> Public Class FIRejectedReason
        Inherits LookupBase
        <DataMember()> Public Property Code() As String
    End Class
End Namespace
