Namespace Lookup
    ''' <summary>
    ''' Provides a method of "Hearing About WIC" for Referrals
    ''' </summary>
    <Serializable()> _
    Public Class HearAboutWICReferralSource
        Inherits LookupBase

    End Class
End Namespace
