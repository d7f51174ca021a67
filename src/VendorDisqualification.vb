' Models a vendor disqualification tied to an optional investigation and violation, with its
' length in months, dates, and appeal and notification flags. VendorID and the Vendor navigation
' property keep each other and the vendor's VendorDisqualifications collection consistent. Save
' stores the record through the vendor data service. For qualifying records it then starts a
' background update of the vendor in the EBT system without waiting for it. Other shared functions
' fetch violations or disqualifications by vendor, ID or investigation.
Option Explicit On
Option Strict On

Imports System.Runtime.Serialization
Imports Tormevo.Services

Public Class VendorDisqualification
    Inherits ModelBase

    Private _settingFK As Boolean = False
    Private _VendorID As Integer

#Region "Properties"

    Public Overridable Property VendorID As Integer
        Get
            Return _VendorID
        End Get
        Set(ByVal value As Integer)
            Try
                _settingFK = True
                ' Assigning a different ID drops a Vendor whose ID does not match. That assignment
                ' runs FixupVendor, which removes this record from the old vendor's collection,
                ' and only then is the new ID stored.
                If Not Object.Equals(_VendorID, value) Then
                    If Me.Vendor IsNot Nothing AndAlso Not Object.Equals(Me.Vendor.ID, value) Then
                        Me.Vendor = Nothing
                    End If
                    _VendorID = value
                End If
            Finally
                _settingFK = False
            End Try
        End Set
    End Property

    <DataMember()>
    Public Overridable Property InvestigationID As Integer?

    <DataMember()>
    Public Overridable Property VendorViolationID As Integer?

    <DataMember()>
    Public Overridable Property NumberOfMonth As Integer

    <DataMember()>
    Public Overridable Property EffectiveDate As Date?

    <DataMember()>
    Public Overridable Property OriginalEffectiveDate As Date?

    <DataMember()>
    Public Overridable Property ReapplyDate As Date?

    <DataMember()>
    Public Overridable Property IsAppealExhausted As Boolean

    <DataMember()>
    Public Overridable Property FinalNotificationComplete As Boolean

    <DataMember()>
    Public Overridable Property ExtensionReason As String

    <DataMember()>
    Public Property CommentThreadID As Integer?

#End Region

#Region "Navigation Properties"

    Private m_Vendor As Vendor
    Public Overridable Property Vendor() As Vendor
        Get
            Return m_Vendor
        End Get
        Set(ByVal value As Vendor)
            ' Only a change of reference reaches FixupVendor; setting the same vendor again does
            ' nothing.
            If Not Object.ReferenceEquals(m_Vendor, value) Then
                Dim _PreviousVendor = m_Vendor
                m_Vendor = value
                FixupVendor(_PreviousVendor)
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Moves this record from the old vendor's VendorDisqualifications to the new one's and copies
    ''' the vendor's ID. That copy goes through the VendorID setter, which keeps the vendor because
    ''' its ID now matches, so the two setters do not undo each other. Example: moving from vendor 5
    ''' to vendor 9 removes the record from 5's list, adds it to 9's and sets VendorID to 9.
    ''' </summary>
    Private Sub FixupVendor(ByVal previousValue As Vendor)

        If previousValue IsNot Nothing Then
            If previousValue.VendorDisqualifications.Contains(Me) Then previousValue.VendorDisqualifications.Remove(Me)
        End If

        If Me.Vendor IsNot Nothing Then
            If Not Me.Vendor.VendorDisqualifications.Contains(Me) Then Me.Vendor.VendorDisqualifications.Add(Me)
            If Not Object.Equals(Me.VendorID, Me.Vendor.ID) Then Me.VendorID = Me.Vendor.ID
        End If

    End Sub

#Region "Methods"

    Private Sub AddorUpdateVendorInEBTAsynchronously(IsDisconnected As Boolean)
        'When the vendor has changed we need to reflect that immediately in the EBT Tax Payer system, but we shouldn't affect the users work flow.
        'Vendor also needs vendor Disqualified while user doing change VendorDisqualification information
        'For that reason we start flow and does not care about user work flow

        If ID > 0 AndAlso FinalNotificationComplete AndAlso EffectiveDate.HasValue AndAlso EffectiveDate.Value < TormevoDate.Today.AddDays(1) Then
            ' Started only for a saved record whose final notification is complete and whose
            ' effective date is before TormevoDate.Today plus one day. The task is not awaited, so
            ' the caller continues at once, and the lambda reads VendorID from this instance when
            ' it runs.
            System.Threading.Tasks.Task.Factory.StartNew(Sub()

                                                             Dim request As New Model.EBTUpdateVendorRequest With {.VendorID = Me.VendorID, .IsDisconnected = IsDisconnected, .AllowInactive = True}
                                                             Dim _Dataservice As IVendorDataService = DataServicesFactory.GetVendorDataservice()
                                                             _Dataservice.CreateOrUpdateVendorInEBT(request)

                                                         End Sub)
        End If

    End Sub

    Public Shared Function Save(VendorDisqualification As VendorDisqualification, IsDisconnected As Boolean) As VendorDisqualification
        Dim _VendorDataService = DataServicesFactory.GetVendorDataservice
        Dim DisqualifiedVendor = _VendorDataService.InsertOrUpdateVendorDisqualification(VendorDisqualification)
        ' Runs on the instance the service returns, so the ID check sees the stored record's ID
        ' rather than the argument's.
        DisqualifiedVendor.AddorUpdateVendorInEBTAsynchronously(IsDisconnected)
        Return DisqualifiedVendor
    End Function

    Public Shared Function GetVendorViolations(VendorID As Integer) As List(Of VendorViolation)
        Dim _VendorDataService = DataServicesFactory.GetVendorDataservice
        Return _VendorDataService.GetVendorViolations(VendorID)
    End Function

    Public Shared Function GetLatestDisqualification(VendorID As Integer) As VendorDisqualification
        Dim _VendorDataService = DataServicesFactory.GetVendorDataservice
        Return _VendorDataService.GetLastestDisqualification(VendorID)
    End Function

    Public Shared Function GetDisqualification(DisqualificationID As Integer) As VendorDisqualification
        Dim _VendorDataService = DataServicesFactory.GetVendorDataservice
        Return _VendorDataService.GetDisqualification(DisqualificationID)
    End Function


    Public Shared Function GetDisqualificationByInvestigation(InvestigationID As Integer) As VendorDisqualification
        Dim _VendorDataService = DataServicesFactory.GetVendorDataservice
        Return _VendorDataService.GetDisqualificationByInvestigation(InvestigationID)
    End Function


#End Region
End Class
