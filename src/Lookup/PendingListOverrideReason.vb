' Lookup entry for pending list override reasons; it adds no members.
Namespace Lookup
    <Serializable()> _
    Public Class PendingListOverrideReason
        Inherits LookupBase

    End Class
End Namespace
