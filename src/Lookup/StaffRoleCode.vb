' Lookup entry for staff role codes; it declares no members of its own.
Namespace Lookup
    <Serializable()> _
    Public Class StaffRoleCode
        Inherits LookupBase

    End Class
End Namespace
