' Lookup entry for sanction statuses; it declares no extra members.
Imports System.Runtime.Serialization

Namespace Lookup
    <Serializable()> _
    <DataContract()> _
    Public Class SanctionStatus
        Inherits LookupBase
    End Class
End Namespace
