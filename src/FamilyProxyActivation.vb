' Models one proxy's activation period for a family, carrying active and inactive dates, a proxy
' slot flag and an inactivation reason, and persists itself through the family data service. The
' inactivation reason is looked up lazily from the configuration lookups by its ID, and assigning
' a reason keeps that ID in step. IsActive is worked out from InactiveDate against today's date.
Imports System.Runtime.Serialization
<DataContract()>
Partial Public Class FamilyProxyActivation
    Inherits ModelBase

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Writes the auto-property backing fields directly; FamilyID and ProxyID stay 0 until they are
    ''' set separately.
    ''' </summary>
    Public Sub New(activedate As Date?, proxy As Proxy, isproxy1 As Boolean)
        _ActiveDate = activedate
        _Proxy = proxy
        _IsProxy1 = isproxy1
    End Sub

    <DataMember()>
    Public Property FamilyID As Integer

    <DataMember()>
    Public Property ProxyID As Integer

    <DataMember()>
    Public Property ActiveDate As Date?

    <DataMember()>
    Public Property InactiveDate As Date?

    <DataMember()>
    Public Property UpdatedInactiveDate As Date?

    <DataMember()>
    Public Property lkReasonInactivatedID As Integer?

    <DataMember()>
    Public Property IsProxy1 As Boolean

    <DataMember()>
    Public Property Proxy As Proxy

    Private m_ReasonInactivated As Lookup.ReasonInactivated
    Public Property ReasonInactivated As Lookup.ReasonInactivated
        Get
            ' The nullable ID's value is converted to Boolean here, so an ID of 0 skips the lookup
            ' and returns whatever was cached before.
            If lkReasonInactivatedID.HasValue AndAlso lkReasonInactivatedID.Value Then
                ' Single throws if the configuration holds no reason with this ID, or more than
                ' one. The result is cached, so changing only lkReasonInactivatedID afterwards
                ' does not refresh it.
                If m_ReasonInactivated Is Nothing AndAlso lkReasonInactivatedID.HasValue Then
                    ' Fill m_ReasonInactivated from the Configuration Singleton
                    m_ReasonInactivated = (From x In Configuration.Current.ProxyReasonsInactivated Where x.ID = lkReasonInactivatedID).Single
                End If
            End If
            Return m_ReasonInactivated
        End Get
        Set(value As Lookup.ReasonInactivated)
            m_ReasonInactivated = value
            ' Clearing the reason also clears the ID to null, so the two never disagree after a
            ' set.
            _lkReasonInactivatedID = If(m_ReasonInactivated Is Nothing, CType(Nothing, Integer?), m_ReasonInactivated.ID)
        End Set
    End Property

    Public ReadOnly Property IsActive As Boolean
        Get
            ' Active when there is no InactiveDate or the date is today or later; an InactiveDate
            ' of yesterday gives False and one of today gives True.
            Return Not (InactiveDate.HasValue AndAlso (Not InactiveDate.HasValue OrElse InactiveDate < TormevoDate.Today.Date))
        End Get
    End Property

    Public Function AddFamilyProxyActivation() As Integer
        Return DataServicesFactory.GetFamilyDataservice.AddFamilyProxyActivation(Me)
    End Function

    Public Function UpdateFamilyProxyActivation() As Boolean
        Return DataServicesFactory.GetFamilyDataservice.UpdateFamilyProxyActivation(Me)
    End Function

    Public Function UpdateInactiveDate() As Boolean
        ' Sends the inherited ID, and today's date in place of InactiveDate when InactiveDate is
        ' null.
        Return DataServicesFactory.GetFamilyDataservice.UpdateFamilyProxyInactiveDate(ID, If(InactiveDate, TormevoDate.Today.Date))
    End Function
End Class
