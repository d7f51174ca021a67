' Lookup entry for violation types; it adds no members of its own.
Namespace Lookup
<Serializable()>
Public Class ViolationType
    Inherits LookupBase

End Class
End Namespace
