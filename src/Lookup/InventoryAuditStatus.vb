' Lookup entry for inventory audit statuses; it adds no members.
Namespace Lookup
    <Serializable()>
    Public Class InventoryAuditStatus
        Inherits LookupBase

    End Class
End Namespace
