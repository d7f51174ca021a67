' Lookup type that adds no members of its own to LookupBase.
Namespace Lookup
    <Serializable()> Public Class ApplicationInEligibilityReason
        Inherits LookupBase

    End Class
End Namespace
