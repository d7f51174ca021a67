' Lookup entry for violation review period definitions; it declares no members.
Namespace Lookup
    <Serializable()>
    Public Class ViolationReviewPeriodDefinition
        Inherits LookupBase
    End Class
End Namespace
