' Lookup entry for grant types; it declares no members of its own.
Namespace Lookup
<Serializable()>
Public Class GrantType
    Inherits LookupBase

End Class
End Namespace
