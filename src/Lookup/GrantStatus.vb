' Lookup entry for grant statuses; it adds nothing to LookupBase.
Namespace Lookup
    <Serializable()>
    Public Class GrantStatus
        Inherits LookupBase

    End Class
End Namespace
