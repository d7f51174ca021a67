' Adds IsSystemDefined. Its own IsActive hides LookupBase.IsActive and starts False, separate from
' the base flag.
Namespace Lookup
<Serializable()> _
Public Class ReferralType
    Inherits LookupBase

    Public Sub New()
    End Sub

#Region "Properties"

    Public Property IsActive As Boolean

    Public Property IsSystemDefined As Boolean


#End Region


End Class
End Namespace
