' Lookup entry for new applicant price acceptance methods; it adds no members.
Namespace Lookup
    <Serializable()>
    Public Class NewApplicantPriceAcceptanceMethod
        Inherits LookupBase
    End Class
End Namespace
