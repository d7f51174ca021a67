' Lookup entry for preferred methods of contact; it adds no members.
Namespace Lookup
    <Serializable()> _
    Public Class PreferredMethodOfContact
        Inherits LookupBase
    End Class
End Namespace
