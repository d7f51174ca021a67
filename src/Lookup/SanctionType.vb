' Lookup entry for sanction types; it adds no members.
Imports System.Runtime.Serialization

Namespace Lookup
    <Serializable()> _
    <DataContract()> _
    Public Class SanctionType
        Inherits LookupBase

    End Class
End Namespace
