''' <summary>
''' Holds min/max ranges and yes/no flags for a peer group, linked both to its PeerGroup and to a
''' PeerGroupCriteriaSetting, and lazily loads the store types tied to it. Each link is kept as a
''' reference plus an ID. Setting a reference adds this criterion to the target's
''' PeerGroupCriterias, removes it from the previous target's list, and copies the ID. Setting an ID
''' that differs from the attached object's ID drops the reference. The _settingFK flag marks when
''' such a drop comes from an ID setter, so the settings fixup does not blank the ID being assigned.
''' </summary>
Public Class PeerGroupCriteria
    Inherits Tormevo.Model.ModelBase

    ''' <summary>
    ''' True only while PeerGroupID or PeerGroupCriteriaSettingsID is being set; within this class
    ''' only FixupPeerGroupCriteriaSetting reads it. The Finally blocks reset it to False even when
    ''' the setter throws.
    ''' </summary>
    Private _settingFK As Boolean = False
    ''' <summary>
    ''' Cache behind StoreTypes; Nothing means not yet loaded or created.
    ''' </summary>
    Private m_StoreTypes As IList(Of Integer?)

    Private _PeerGroupID As Integer
    Private _EffectiveDate As Date?
    Private _EndDate As Date?
    ''' <summary>
    ''' Each Min/Max pair below is stored as given: Nothing is kept, and no setter in this class
    ''' compares the minimum with the maximum.
    ''' </summary>
    Private _PopulationCenterMinRange As Integer?
    Private _PopulationCenterMaxRange As Integer?
    Private _GeographicAreaID As Integer?
    Private _SalesVolumeMinRange As Integer?
    Private _SalesVolumeMaxRange As Integer?
    Private _WICSalesMinRange As Integer?
    Private _WICSalesMaxRange As Integer?
    Private _NumberOfRegistersMinRange As Integer?
    Private _NumberOfRegistersMaxRange As Integer?
    Private _NumberOfFulltimeEmployeesMinRange As Integer?
    Private _NumberOfFulltimeEmployeesMaxRange As Integer?
    Private _NumberOfParttimeEmployeesMinRange As Integer?
    Private _NumberOfParttimeEmployeesMaxRange As Integer?
    Private _SquareFootageMinRange As Integer?
    Private _SquareFootageMaxRange As Integer?
    Private _HasScanners As Boolean?
    Private _HasWICScanners As Boolean?
    Private _Above50Percent As Boolean?
    Private _UniqueParticipantsServedMinRange As Integer?
    Private _UniqueParticipantsServedMaxRange As Integer?
    Private _SNAPSalesMinRange As Integer?
    Private _SNAPSalesMaxRange As Integer?
    Private _PreviouslyAuthorized As Boolean?
    Private _ThirtyPercentCommonOwnership As Boolean?
    Private _PeerGroupCriteriaSettingsID As Integer?
    Private _PeerGroup As PeerGroup
    Private _PeerGroupCriteriaSetting As PeerGroupCriteriaSetting

    Public Overridable Property PeerGroupID As Integer
        Get
            Return _PeerGroupID
        End Get
        Set(value As Integer)
            Try
                _settingFK = True
                ' Example: the attached PeerGroup has ID 5 and value is 7. The reference is
                ' dropped through the PeerGroup setter, whose fixup removes this criterion from
                ' group 5's collection, and then 7 is stored. An equal value skips everything.
                If Not Object.Equals(_PeerGroupID, value) Then
                    If Me.PeerGroup IsNot Nothing AndAlso Not Object.Equals(Me.PeerGroup.ID, value) Then
                        Me.PeerGroup = Nothing
                    End If
                    _PeerGroupID = value
                End If
            Finally
                _settingFK = False
            End Try
        End Set
    End Property

    Public Overridable Property EffectiveDate As Date?
        Get
            Return _EffectiveDate
        End Get
        Set(value As Date?)
            _EffectiveDate = value
        End Set
    End Property

    Public Overridable Property EndDate As Date?
        Get
            Return _EndDate
        End Get
        Set(value As Date?)
            _EndDate = value
        End Set
    End Property

    Public Overridable Property PopulationCenterMinRange As Integer?
        Get
            Return _PopulationCenterMinRange
        End Get
        Set(value As Integer?)
            _PopulationCenterMinRange = value
        End Set
    End Property

    Public Overridable Property PopulationCenterMaxRange As Integer?
        Get
            Return _PopulationCenterMaxRange
        End Get
        Set(value As Integer?)
            _PopulationCenterMaxRange = value
        End Set
    End Property

    Public Overridable Property GeographicAreaID As Integer?
        Get
            Return _GeographicAreaID
        End Get
        Set(value As Integer?)
            _GeographicAreaID = value
        End Set
    End Property

    Public Overridable Property SalesVolumeMinRange As Integer?
        Get
            Return _SalesVolumeMinRange
        End Get
        Set(value As Integer?)
            _SalesVolumeMinRange = value
        End Set
    End Property

    Public Overridable Property SalesVolumeMaxRange As Integer?
        Get
            Return _SalesVolumeMaxRange
        End Get
        Set(value As Integer?)
            _SalesVolumeMaxRange = value
        End Set
    End Property

    Public Overridable Property WICSalesMinRange As Integer?
        Get
            Return _WICSalesMinRange
        End Get
        Set(value As Integer?)
            _WICSalesMinRange = value
        End Set
    End Property

    Public Overridable Property WICSalesMaxRange As Integer?
        Get
            Return _WICSalesMaxRange
        End Get
        Set(value As Integer?)
            _WICSalesMaxRange = value
        End Set
    End Property

    Public Overridable Property NumberOfRegistersMinRange As Integer?
        Get
            Return _NumberOfRegistersMinRange
        End Get
        Set(value As Integer?)
            _NumberOfRegistersMinRange = value
        End Set
    End Property

    Public Overridable Property NumberOfRegistersMaxRange As Integer?
        Get
            Return _NumberOfRegistersMaxRange
        End Get
        Set(value As Integer?)
            _NumberOfRegistersMaxRange = value
        End Set
    End Property

    Public Overridable Property NumberOfFulltimeEmployeesMinRange As Integer?
        Get
            Return _NumberOfFulltimeEmployeesMinRange
        End Get
        Set(value As Integer?)
            _NumberOfFulltimeEmployeesMinRange = value
        End Set
    End Property

    Public Overridable Property NumberOfFulltimeEmployeesMaxRange As Integer?
        Get
            Return _NumberOfFulltimeEmployeesMaxRange
        End Get
        Set(value As Integer?)
            _NumberOfFulltimeEmployeesMaxRange = value
        End Set
    End Property

    Public Overridable Property NumberOfParttimeEmployeesMinRange As Integer?
        Get
            Return _NumberOfParttimeEmployeesMinRange
        End Get
        Set(value As Integer?)
            _NumberOfParttimeEmployeesMinRange = value
        End Set
    End Property

    Public Overridable Property NumberOfParttimeEmployeesMaxRange As Integer?
        Get
            Return _NumberOfParttimeEmployeesMaxRange
        End Get
        Set(value As Integer?)
            _NumberOfParttimeEmployeesMaxRange = value
        End Set
    End Property

    Public Overridable Property SquareFootageMinRange As Integer?
        Get
            Return _SquareFootageMinRange
        End Get
        Set(value As Integer?)
            _SquareFootageMinRange = value
        End Set
    End Property

    Public Overridable Property SquareFootageMaxRange As Integer?
        Get
            Return _SquareFootageMaxRange
        End Get
        Set(value As Integer?)
            _SquareFootageMaxRange = value
        End Set
    End Property

    Public Overridable Property HasScanners As Boolean?
        Get
            Return _HasScanners
        End Get
        Set(value As Boolean?)
            _HasScanners = value
        End Set
    End Property

    Public Overridable Property HasWICScanners As Boolean?
        Get
            Return _HasWICScanners
        End Get
        Set(value As Boolean?)
            _HasWICScanners = value
        End Set
    End Property

    Public Overridable Property Above50Percent As Boolean?
        Get
            Return _Above50Percent
        End Get
        Set(value As Boolean?)
            _Above50Percent = value
        End Set
    End Property

    Public Overridable Property UniqueParticipantsServedMinRange As Integer?
        Get
            Return _UniqueParticipantsServedMinRange
        End Get
        Set(value As Integer?)
            _UniqueParticipantsServedMinRange = value
        End Set
    End Property

    Public Overridable Property UniqueParticipantsServedMaxRange As Integer?
        Get
            Return _UniqueParticipantsServedMaxRange
        End Get
        Set(value As Integer?)
            _UniqueParticipantsServedMaxRange = value
        End Set
    End Property

    Public Overridable Property SNAPSalesMinRange As Integer?
        Get
            Return _SNAPSalesMinRange
        End Get
        Set(value As Integer?)
            _SNAPSalesMinRange = value
        End Set
    End Property

    Public Overridable Property SNAPSalesMaxRange As Integer?
        Get
            Return _SNAPSalesMaxRange
        End Get
        Set(value As Integer?)
            _SNAPSalesMaxRange = value
        End Set
    End Property

    Public Overridable Property PreviouslyAuthorized As Boolean?
        Get
            Return _PreviouslyAuthorized
        End Get
        Set(value As Boolean?)
            _PreviouslyAuthorized = value
        End Set
    End Property

    Public Overridable Property ThirtyPercentCommonOwnership As Boolean?
        Get
            Return _ThirtyPercentCommonOwnership
        End Get
        Set(value As Boolean?)
            _ThirtyPercentCommonOwnership = value
        End Set
    End Property

    Public Property StoreTypes As IList(Of Integer?)
        Get
            ' A criterion with a nonzero ID loads its store types from the vendor data service
            ' into a new list on first read; one with ID 0 gets an empty list. Either result is
            ' cached, so an empty list created while ID was 0 is still returned after an ID is
            ' assigned, until the setter stores Nothing again.
            If m_StoreTypes Is Nothing AndAlso Me.ID <> 0 Then
                m_StoreTypes = New List(Of Integer?)(DataServicesFactory.GetVendorDataservice.GetStoreTypesForPeerGroupCriteria(Me.ID))
            ElseIf m_StoreTypes Is Nothing Then
                m_StoreTypes = New List(Of Integer?)()
            End If
            Return m_StoreTypes
        End Get
        Set(value As IList(Of Integer?))
            ' Stores the caller's list itself; assigning Nothing makes the next read load or
            ' create a list again.
            m_StoreTypes = value
        End Set
    End Property

    Public Overridable Property PeerGroupCriteriaSettingsID As Integer?
        Get
            Return _PeerGroupCriteriaSettingsID
        End Get
        Set(value As Integer?)
            Try
                ' Example: a setting with ID 4 is attached and value is 7. The flag is raised
                ' first, so when clearing the reference runs FixupPeerGroupCriteriaSetting, its
                ' final branch skips writing Nothing back into this property, and then 7 is
                ' stored.
                _settingFK = True
                If Not Object.Equals(_PeerGroupCriteriaSettingsID, value) Then
                    If Me.PeerGroupCriteriaSetting IsNot Nothing AndAlso Not Object.Equals(Me.PeerGroupCriteriaSetting.ID, value) Then
                        Me.PeerGroupCriteriaSetting = Nothing
                    End If
                    _PeerGroupCriteriaSettingsID = value
                End If
            Finally
                _settingFK = False
            End Try
        End Set
    End Property

    Public Overridable Property PeerGroup As PeerGroup
        Get
            Return _PeerGroup
        End Get
        Set(value As PeerGroup)
            ' Reference equality makes reassigning the same group a no-op, which is what ends the
            ' loop between this setter and PeerGroup's collection handler.
            If Not ReferenceEquals(_PeerGroup, value) Then
                Dim previousValue As PeerGroup = _PeerGroup
                _PeerGroup = value
                FixupPeerGroup(previousValue)
            End If
        End Set
    End Property

    Public Overridable Property PeerGroupCriteriaSetting As PeerGroupCriteriaSetting
        Get
            Return _PeerGroupCriteriaSetting
        End Get
        Set(value As PeerGroupCriteriaSetting)
            ' As with PeerGroup, reassigning the same setting does nothing, so the fixup runs once
            ' per real change.
            If Not ReferenceEquals(_PeerGroupCriteriaSetting, value) Then
                Dim previousValue As PeerGroupCriteriaSetting = _PeerGroupCriteriaSetting
                _PeerGroupCriteriaSetting = value
                FixupPeerGroupCriteriaSetting(previousValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Moving from group A to B: A's PeerGroupCriterias drops this criterion, and A's handler
    ''' leaves the reference alone because it now points to B. B's collection then gains it once,
    ''' and PeerGroupID becomes B.ID. Reading PeerGroupCriterias creates the group's collection if
    ''' it had none yet. Clearing the reference leaves PeerGroupID unchanged.
    ''' </summary>
    Private Sub FixupPeerGroup(previousValue As PeerGroup)
        If previousValue IsNot Nothing AndAlso previousValue.PeerGroupCriterias.Contains(Me) Then
            previousValue.PeerGroupCriterias.Remove(Me)
        End If

        If Me.PeerGroup IsNot Nothing Then
            ' When this fixup runs because the criterion was added to the group's collection
            ' directly, it is already there, so no second add happens.
            If Not Me.PeerGroup.PeerGroupCriterias.Contains(Me) Then
                Me.PeerGroup.PeerGroupCriterias.Add(Me)
            End If
            ' Going through the PeerGroupID setter is harmless here: the attached group's ID
            ' equals the new value, so the reference is kept.
            If Not Object.Equals(Me.PeerGroupID, Me.PeerGroup.ID) Then
                Me.PeerGroupID = Me.PeerGroup.ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors FixupPeerGroup for the settings link, with one difference: clearing the reference
    ''' also sets PeerGroupCriteriaSettingsID to Nothing, unless the clear came from that ID setter
    ''' itself.
    ''' </summary>
    Private Sub FixupPeerGroupCriteriaSetting(previousValue As PeerGroupCriteriaSetting)
        If previousValue IsNot Nothing AndAlso previousValue.PeerGroupCriterias.Contains(Me) Then
            previousValue.PeerGroupCriterias.Remove(Me)
        End If

        If Me.PeerGroupCriteriaSetting IsNot Nothing Then
            If Not Me.PeerGroupCriteriaSetting.PeerGroupCriterias.Contains(Me) Then
                Me.PeerGroupCriteriaSetting.PeerGroupCriterias.Add(Me)
            End If
            ' The setting is already attached, so the ID setter sees a matching ID and keeps the
            ' reference while syncing the nullable ID.
            If Not Object.Equals(Me.PeerGroupCriteriaSettingsID, Me.PeerGroupCriteriaSetting.ID) Then
                Me.PeerGroupCriteriaSettingsID = Me.PeerGroupCriteriaSetting.ID
            End If
        ElseIf Not _settingFK Then
            ' This nested write goes through the ID setter; with no setting attached, it simply
            ' stores Nothing.
            Me.PeerGroupCriteriaSettingsID = Nothing
        End If
    End Sub

End Class
