' Lookup entry for pending list removed reasons; it adds nothing beyond LookupBase.
Namespace Lookup
    <Serializable()>
    Public Class PendingListRemovedReason
        Inherits LookupBase

    End Class
End Namespace
