' Extends LookupBase and overrides ToString to return the inherited Name.
Namespace Lookup
    <Serializable()> Public Class VendorAuthorizationStatus
        Inherits LookupBase
        Public Overrides Function ToString() As String
            Return Name
        End Function

    End Class
End Namespace
