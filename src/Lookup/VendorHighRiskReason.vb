' Lookup entry for vendor high-risk reasons; its Properties region is empty.
Namespace Lookup
    <Serializable()>
    Public Class VendorHighRiskReason
        Inherits LookupBase

#Region "Properties"

#End Region
    End Class
End Namespace
