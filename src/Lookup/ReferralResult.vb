' Its own IsActive hides LookupBase.IsActive and starts False, separate from the base flag.
Namespace Lookup
<Serializable()> _
Public Class ReferralResult
    Inherits LookupBase
    Public Sub New()
    End Sub


#Region "Properties"

    Public Property IsActive As Boolean

#End Region

End Class
End Namespace
