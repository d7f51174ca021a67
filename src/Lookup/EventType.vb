' Lookup entry for event types; it adds no members of its own.
Namespace Lookup
    <Serializable()> _
    Public Class EventType
        Inherits LookupBase

    End Class
End Namespace
