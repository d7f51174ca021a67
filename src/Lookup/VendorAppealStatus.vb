' Lookup entry for vendor appeal statuses; it declares no extra members.
Namespace Lookup
    <Serializable()>
    Public Class VendorAppealStatus
        Inherits LookupBase
    End Class
End Namespace
