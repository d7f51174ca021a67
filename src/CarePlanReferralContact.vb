' Carries one care plan referral contact: the organization, when it was notified, and the referral
' result.
Imports System.Runtime.Serialization

Public Class CarePlanReferralContact


    <DataMember()>
    Public Property OrganizationID As Integer
    <DataMember()>
    Public Property OrganizationName As String
    <DataMember()>
    Public Property NotificationDate As DateTime
    <DataMember()>
    Public Property ReferralResultName As String

End Class
