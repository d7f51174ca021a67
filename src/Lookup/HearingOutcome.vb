' Lookup entry for hearing outcomes; it adds no members to LookupBase.
Namespace Lookup
    <Serializable()>
    Public Class HearingOutcome
        Inherits LookupBase

    End Class
End Namespace
