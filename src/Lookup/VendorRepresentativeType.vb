' Lookup entry for vendor representative types; it adds nothing to LookupBase.
Namespace Lookup
    <Serializable()> _
    Public Class VendorRepresentativeType
        Inherits LookupBase

    End Class
End Namespace
