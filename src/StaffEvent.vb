' Holds one staff or training event as a serializable data object, with its scalar fields, lookup
' references, child collections and vendor links, and hands all loading and saving to the
' appointment data service from DataServicesFactory. Each foreign-key ID setter drops its matching
' navigation object when the two no longer agree. The Fixup collections keep back-references on
' linked items in step with this event. The Get… helpers load a full event, then keep only the
' lists a caller asks for. The save methods fill in database IDs afterwards or briefly take the
' child lists off the event.
Imports System.Runtime.Serialization
Imports Tormevo.Model.DataServices
Imports System.Collections.Generic
Imports Tormevo.Model.Lookup
Imports System.Linq

<DataContract()> Partial Public Class StaffEvent
    Inherits EventBase

    ''' <summary>
    ''' New events start with StaffEventStatusID 1, RescheduleAssetsAndStaffs False and an empty
    ''' vendor representative list, so the status lookup can resolve without further setup.
    ''' </summary>
    Public Sub New()
        StaffEventStatusID = 1
        RescheduleAssetsAndStaffs = False
        _VendorRepresentatives = New List(Of VendorRepresentative)
        _settingFK = False
    End Sub

#Region "Scalar"
    ''' <summary>
    ''' May be Nothing after ClearLists, but the getter replaces Nothing with an empty list, so
    ''' callers of the property never see Nothing.
    ''' </summary>
    Private _ScannedDocuments As IList(Of StaffEventToScannedDocument)
    ' ScannedDocuments
    <DataMemberAttribute()> Public Property ScannedDocuments As IList(Of StaffEventToScannedDocument)
        Get
            If (_ScannedDocuments Is Nothing) Then
                _ScannedDocuments = New List(Of StaffEventToScannedDocument)
            End If
            Return _ScannedDocuments
        End Get
        Private Set(value As IList(Of StaffEventToScannedDocument))
            If (value Is Nothing) Then
                _ScannedDocuments = Nothing
            Else
                ' The setter copies the incoming list with ToList, so later changes to the
                ' caller's list are not seen here; passing Nothing leaves the getter to create a
                ' new empty list on next read.
                _ScannedDocuments = value.ToList()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Raised to True only while a foreign-key ID setter runs, and reset in each setter's Finally
    ''' block so it never stays True after an exception.
    ''' </summary>
    Private _settingFK As Boolean
    Private _ClinicID As System.Nullable(Of Int32)
    ' Foreign keys
    <DataMember()> _
    Public Overridable Property ClinicID() As System.Nullable(Of Int32)
        Get
            Return _ClinicID
        End Get
        Set
            Try
                _settingFK = True
                ' Object.Equals treats two Nothing values as equal, so setting the same ID again,
                ' or Nothing over Nothing, changes nothing.
                If Not Object.Equals(_ClinicID, value) Then
                    ' Drops a loaded Clinic whose ID differs from the new key so the two cannot
                    ' disagree: with Clinic.ID 5, setting ClinicID to 7 clears Clinic and stores
                    ' 7, while setting it to 5 keeps Clinic.
                    If Me.Clinic IsNot Nothing AndAlso Not Object.Equals(Me.Clinic.ID, value) Then
                        Me.Clinic = Nothing
                    End If
                    _ClinicID = value
                End If
            Finally
                _settingFK = False
            End Try
        End Set
    End Property

    Private _Title As String
    <DataMember()> _
    Public Property Title() As String
        Get
            Return _Title
        End Get
        Set
            _Title = Value
        End Set
    End Property

    Private _Description As String
    <DataMember()> _
    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set
            _Description = Value
        End Set
    End Property

    Private _Capacity As Int32
    <DataMember()> _
    Public Property Capacity() As Int32
        Get
            Return _Capacity
        End Get
        Set
            _Capacity = Value
        End Set
    End Property

    Private _OverbookingCapacity As Int32
    <DataMember()> _
    Public Property OverbookingCapacity() As Int32
        Get
            Return _OverbookingCapacity
        End Get
        Set
            _OverbookingCapacity = Value
        End Set
    End Property

    Private _LocationText As String
    <DataMember()> _
    Public Property LocationText() As String
        Get
            Return _LocationText
        End Get
        Set
            _LocationText = Value
        End Set
    End Property

    Private _Directions As String
    <DataMember()> _
    Public Property Directions() As String
        Get
            Return _Directions
        End Get
        Set
            _Directions = Value
        End Set
    End Property

    Private _IsOpenEvent As System.Nullable(Of Boolean)
    <DataMember()> _
    Public Property IsOpenEvent() As System.Nullable(Of Boolean)
        Get
            Return _IsOpenEvent
        End Get
        Set
            _IsOpenEvent = Value
        End Set
    End Property

    Private _StaffEventStatusID As Int32
    <DataMember()> _
    Public Property StaffEventStatusID() As Int32
        Get
            Return _StaffEventStatusID
        End Get
        Set
            _StaffEventStatusID = Value
        End Set
    End Property

    Private _StaffTrainingTypeID As System.Nullable(Of Int32)
    <DataMember()> _
    Public Property StaffTrainingTypeID() As System.Nullable(Of Int32)
        Get
            Return _StaffTrainingTypeID
        End Get
        Set
            _StaffTrainingTypeID = Value
        End Set
    End Property

    Private _ClosedRegistrationDate As System.Nullable(Of Date)
    <DataMember()> _
    Public Property ClosedRegistrationDate() As System.Nullable(Of Date)
        Get
            Return _ClosedRegistrationDate
        End Get
        Set
            _ClosedRegistrationDate = Value
        End Set
    End Property

    Private m_StaffEventStatus As Lookup.StaffEventStatus
    Public Property StaffEventStatus() As Lookup.StaffEventStatus
        Get
            ' Resolves the lookup lazily from Configuration.Current and caches it; an ID of 0 is
            ' treated as having no status.
            If (m_StaffEventStatus Is Nothing AndAlso StaffEventStatusID <> 0) Then
                ' Single throws if the configured statuses contain no entry, or more than one
                ' entry, with this ID.
                m_StaffEventStatus = Configuration.Current.StaffEventStatuses.Single(Function(_Item) _Item.ID = StaffEventStatusID)
            End If
            Return Me.m_StaffEventStatus
        End Get
        Set(ByVal value As Lookup.StaffEventStatus)
            m_StaffEventStatus = value
            ' Assigning Nothing leaves StaffEventStatusID unchanged, so the next read looks the
            ' status up again from that ID.
            If m_StaffEventStatus IsNot Nothing Then
                StaffEventStatusID = m_StaffEventStatus.ID
            End If
        End Set
    End Property

    Private _ctEventTypeID As Integer
    <DataMember()> _
    Public Overridable Property ctEventTypeID As Integer
        Get
            Return _ctEventTypeID
        End Get
        Set
            Try
                _settingFK = True
                ' Same key-and-navigation rule as ClinicID: a loaded ctEventType with another ID
                ' is dropped when the key changes.
                If Not Object.Equals(_ctEventTypeID, value) Then
                    If Me.ctEventType IsNot Nothing AndAlso Not Object.Equals(Me.ctEventType.ID, value) Then
                        Me.ctEventType = Nothing
                    End If
                    _ctEventTypeID = value
                End If
            Finally
                _settingFK = False
            End Try
        End Set
    End Property

    Private _ctTrainingEventTypeID As System.Nullable(Of Integer)
    <DataMember()> _
    Public Overridable Property ctTrainingEventTypeID As System.Nullable(Of Integer)
        Get
            Return _ctTrainingEventTypeID
        End Get
        Set
            Try
                _settingFK = True
                ' Comparing the nullable keys with Object.Equals lets a change from Nothing to a
                ' value, or back, count as a change.
                If Not Object.Equals(_ctTrainingEventTypeID, value) Then
                    If Me.ctTrainingEventType IsNot Nothing AndAlso Not Object.Equals(Me.ctTrainingEventType.ID, value) Then
                        Me.ctTrainingEventType = Nothing
                    End If
                    _ctTrainingEventTypeID = value
                End If
            Finally
                _settingFK = False
            End Try
        End Set
    End Property

    Private _LocalAgencyID As System.Nullable(Of Int32)
    ' Foreign keys
    <DataMember()> _
    Public Overridable Property LocalAgencyID() As System.Nullable(Of Int32)
        Get
            Return _LocalAgencyID
        End Get
        Set
            Try
                _settingFK = True
                ' LocalAgencyID and StateAgencyID follow the same rule, clearing LocalAgency or
                ' StateAgency when its ID no longer matches the new key.
                If Not Object.Equals(_LocalAgencyID, value) Then
                    If Me.LocalAgency IsNot Nothing AndAlso Not Object.Equals(Me.LocalAgency.ID, value) Then
                        Me.LocalAgency = Nothing
                    End If
                    _LocalAgencyID = value
                End If
            Finally
                _settingFK = False
            End Try
        End Set
    End Property

    Private _StateAgencyID As System.Nullable(Of Int32)
    <DataMember()> _
    Public Overridable Property StateAgencyID() As System.Nullable(Of Int32)
        Get
            Return _StateAgencyID
        End Get
        Set
            Try
                _settingFK = True
                If Not Object.Equals(_StateAgencyID, value) Then
                    If Me.StateAgency IsNot Nothing AndAlso Not Object.Equals(Me.StateAgency.ID, value) Then
                        Me.StateAgency = Nothing
                    End If
                    _StateAgencyID = value
                End If
            Finally
                _settingFK = False
            End Try
        End Set
    End Property

    Private _RescheduleAssetsAndStaffs As Boolean
    <DataMember()> _
    Public Property RescheduleAssetsAndStaffs As Boolean
        Get
            Return _RescheduleAssetsAndStaffs
        End Get
        Set
            _RescheduleAssetsAndStaffs = Value
        End Set
    End Property

    Private _Clinic As Clinic
    <DataMember()> _
    Public Overridable Property Clinic() As Clinic
        Get
            Return _Clinic
        End Get
        Set
            ' Replaces only the reference; ClinicID is not updated from the new Clinic, so set the
            ' ID separately when the key must match.
            If Not ReferenceEquals(_Clinic, value) Then
                Dim previousValue As Clinic = _Clinic
                _Clinic = value
            End If
        End Set
    End Property

    Private m_StaffEventAssets As List(Of StaffEventAsset)
    <DataMember()> _
    Public Property StaffEventAssets() As List(Of StaffEventAsset)
        Get
            ' StaffEventAssets, StaffEventStaffs, StaffEventToRoles and
            ' VendorTrainingEventHistories are all created empty on first read, so setting one to
            ' Nothing just resets it to an empty list.
            If m_StaffEventAssets Is Nothing Then
                m_StaffEventAssets = New List(Of StaffEventAsset)
            End If
            Return Me.m_StaffEventAssets
        End Get
        Set(ByVal value As List(Of StaffEventAsset))
            m_StaffEventAssets = value
        End Set
    End Property

    Private m_StaffEventStaffs As List(Of StaffEventStaff)
    <DataMember()> _
    Public Property StaffEventStaffs() As List(Of StaffEventStaff)
        Get
            If (m_StaffEventStaffs Is Nothing) Then
                m_StaffEventStaffs = New List(Of StaffEventStaff)
            End If
            Return m_StaffEventStaffs
        End Get
        Set(ByVal value As List(Of StaffEventStaff))
            m_StaffEventStaffs = value
        End Set
    End Property

    Private m_StaffEventToRoles As List(Of StaffEventToRole)
    <DataMember()> _
    Public Property StaffEventToRoles() As List(Of StaffEventToRole)
        Get
            If (m_StaffEventToRoles Is Nothing) Then
                m_StaffEventToRoles = New List(Of StaffEventToRole)
            End If
            Return m_StaffEventToRoles
        End Get
        Set(ByVal value As List(Of StaffEventToRole))
            m_StaffEventToRoles = value
        End Set
    End Property

    Private m_VendorTrainingEventHistories As List(Of VendorTrainingEventHistory)
    <DataMember()> _
    Public Overridable Property VendorTrainingEventHistories() As List(Of VendorTrainingEventHistory)
        Get
            If (m_VendorTrainingEventHistories Is Nothing) Then
                m_VendorTrainingEventHistories = New List(Of VendorTrainingEventHistory)
            End If
            Return m_VendorTrainingEventHistories
        End Get
        Set(ByVal value As List(Of VendorTrainingEventHistory))
            m_VendorTrainingEventHistories = value
        End Set
    End Property

#End Region

#Region "Navigation"
    Private _Vendors As ICollection(Of Vendor)
    Public Overridable Property Vendors As ICollection(Of Vendor)
        Get
            If _Vendors Is Nothing Then
                ' A lazily created FixupCollection is wired to FixupVendors, so adding or removing
                ' a Vendor here updates that vendor's StaffEvents.
                Dim newCollection = New FixupCollection(Of Vendor)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupVendors
                _Vendors = newCollection
            End If
            Return _Vendors
        End Get
        Set(value As ICollection(Of Vendor))
            ' The handler moves from the old collection to the new one only when each is a
            ' FixupCollection; assigning a plain List, as GetTrainingEvent2 does, leaves that list
            ' without syncing.
            If Not ReferenceEquals(_Vendors, value) Then
                Dim previousValue = TryCast(_Vendors, FixupCollection(Of Vendor))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupVendors
                End If
                _Vendors = value
                Dim newValue = TryCast(value, FixupCollection(Of Vendor))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupVendors
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Plain list with no change handler, so adding representatives here does not touch their
    ''' StaffEvents.
    ''' </summary>
    Private _VendorRepresentatives As List(Of VendorRepresentative)
    Public Overridable Property VendorRepresentatives As List(Of VendorRepresentative)
        Get
            If _VendorRepresentatives Is Nothing Then
                _VendorRepresentatives = New List(Of VendorRepresentative)
            End If
            Return _VendorRepresentatives
        End Get
        Set(value As List(Of VendorRepresentative))
            _VendorRepresentatives = value
        End Set
    End Property
    Private _StaffEventToVendors As IList(Of StaffEventToVendor)
    Public Overridable Property StaffEventToVendors As IList(Of StaffEventToVendor)
        Get
            If _StaffEventToVendors Is Nothing Then
                ' Wired to FixupStaffEventToVendors so each link item added gets its StaffEvent
                ' set to this event.
                Dim newCollection = New FixupCollection(Of StaffEventToVendor)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupStaffEventToVendors
                _StaffEventToVendors = newCollection
            End If
            Return _StaffEventToVendors
        End Get
        Set(value As IList(Of StaffEventToVendor))
            ' Same handler swap as Vendors; a plain List assigned here, as in the save and load
            ' helpers, gets no back-reference fixup.
            If Not ReferenceEquals(_StaffEventToVendors, value) Then
                Dim previousValue = TryCast(_StaffEventToVendors, FixupCollection(Of StaffEventToVendor))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupStaffEventToVendors
                End If
                _StaffEventToVendors = value
                Dim newValue = TryCast(value, FixupCollection(Of StaffEventToVendor))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupStaffEventToVendors
                End If
            End If
        End Set
    End Property
    Private _StaffEventToVendorRepresentatives As IList(Of StaffEventToVendorRepresentative)
    Public Overridable Property StaffEventToVendorRepresentatives As IList(Of StaffEventToVendorRepresentative)
        Get
            If _StaffEventToVendorRepresentatives Is Nothing Then
                ' Same lazy creation and handler wiring as StaffEventToVendors, with
                ' FixupStaffEventToVendorRepresentatives as the handler.
                Dim newCollection = New FixupCollection(Of StaffEventToVendorRepresentative)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupStaffEventToVendorRepresentatives
                _StaffEventToVendorRepresentatives = newCollection
            End If
            Return _StaffEventToVendorRepresentatives
        End Get
        Set(value As IList(Of StaffEventToVendorRepresentative))
            If Not ReferenceEquals(_StaffEventToVendorRepresentatives, value) Then
                Dim previousValue = TryCast(_StaffEventToVendorRepresentatives, FixupCollection(Of StaffEventToVendorRepresentative))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupStaffEventToVendorRepresentatives
                End If
                _StaffEventToVendorRepresentatives = value
                Dim newValue = TryCast(value, FixupCollection(Of StaffEventToVendorRepresentative))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupStaffEventToVendorRepresentatives
                End If
            End If
        End Set
    End Property

    ' Navigation properties

    Private _AppUser As WICStaff
    Public Overridable Property AppUser As WICStaff
        Get
            Return _AppUser
        End Get
        Set(value As WICStaff)
            ' AppUser, AppUser1, LocalAgency and StateAgency setters only swap the reference and
            ' set no key field.
            If Not ReferenceEquals(_AppUser, value) Then
                Dim previousValue As WICStaff = _AppUser

                _AppUser = value

            End If
        End Set
    End Property

    Private _AppUser1 As WICStaff
    Public Overridable Property AppUser1 As WICStaff
        Get
            Return _AppUser1
        End Get
        Set(value As WICStaff)
            If Not ReferenceEquals(_AppUser1, value) Then
                Dim previousValue As WICStaff = _AppUser1

                _AppUser1 = value

            End If
        End Set
    End Property

    Private _ctEventType As Lookup.EventType
    Public Overridable Property ctEventType As Lookup.EventType
        Get
            ' Looks up the configured event type by ID and caches it; FirstOrDefault yields
            ' Nothing when no match exists, and the lookup is then tried again on every read.
            If _ctEventType Is Nothing AndAlso _ctEventTypeID <> 0 Then
                _ctEventType = Tormevo.Model.Configuration.Current.EventTypes.Where(Function(_Item) _Item.ID = _ctEventTypeID).FirstOrDefault
            End If
            Return _ctEventType
        End Get
        Set(value As Lookup.EventType)
            If Not ReferenceEquals(_ctEventType, value) Then
                Dim previousValue As Lookup.EventType = _ctEventType

                _ctEventType = value

            End If
        End Set
    End Property

    Private _ctTrainingEventType As Lookup.TrainingEventType
    Public Overridable Property ctTrainingEventType As Lookup.TrainingEventType
        Get
            ' With a Nothing key, the comparison with 0 yields Nothing, which If treats as False,
            ' so no lookup runs until a key is set.
            If _ctTrainingEventType Is Nothing AndAlso _ctTrainingEventTypeID <> 0 Then
                _ctTrainingEventType = Tormevo.Model.Configuration.Current.TrainingEventTypes.Where(Function(_Item) _Item.ID = _ctTrainingEventTypeID).FirstOrDefault
            End If
            Return _ctTrainingEventType
        End Get
        Set(value As Lookup.TrainingEventType)
            If Not ReferenceEquals(_ctTrainingEventType, value) Then
                Dim previousValue As Lookup.TrainingEventType = _ctTrainingEventType

                _ctTrainingEventType = value

            End If
        End Set
    End Property

    Private _LocalAgency As LocalAgency
    Public Overridable Property LocalAgency As LocalAgency
        Get
            Return _LocalAgency
        End Get
        Set(value As LocalAgency)
            If Not ReferenceEquals(_LocalAgency, value) Then
                Dim previousValue As LocalAgency = _LocalAgency

                _LocalAgency = value

            End If
        End Set
    End Property

    Private _StateAgency As StateAgency
    Public Overridable Property StateAgency As StateAgency
        Get
            Return _StateAgency
        End Get
        Set(value As StateAgency)
            If Not ReferenceEquals(_StateAgency, value) Then
                Dim previousValue As StateAgency = _StateAgency

                _StateAgency = value

            End If
        End Set
    End Property

#End Region

#Region "Fixups"
    ''' <summary>
    ''' Mirrors changes to the Vendors collection onto each vendor's StaffEvents list, so both sides
    ''' list the same pairs.
    ''' </summary>
    Private Sub FixupVendors(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As Vendor In e.NewItems
                ' The Contains checks stop this event from being added twice, or removed when it
                ' is not there.
                If Not item.StaffEvents.Contains(Me) Then
                    item.StaffEvents.Add(Me)
                End If
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As Vendor In e.OldItems
                If item.StaffEvents.Contains(Me) Then
                    item.StaffEvents.Remove(Me)
                End If
            Next
        End If
    End Sub
    Private Sub FixupVendorRepresentatives(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As VendorRepresentative In e.NewItems
                If Not item.StaffEvents.Contains(Me) Then
                    item.StaffEvents.Add(Me)
                End If
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As VendorRepresentative In e.OldItems
                If item.StaffEvents.Contains(Me) Then
                    item.StaffEvents.Remove(Me)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Points each added link at this event. On removal, it clears the back-reference only if it
    ''' still points here, so a link already moved to another event keeps its new owner.
    ''' </summary>
    Private Sub FixupStaffEventToVendors(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As StaffEventToVendor In e.NewItems
                item.StaffEvent = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As StaffEventToVendor In e.OldItems
                If ReferenceEquals(item.StaffEvent, Me) Then
                    item.StaffEvent = Nothing
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same back-reference handling as FixupStaffEventToVendors, for representative link items.
    ''' </summary>
    Private Sub FixupStaffEventToVendorRepresentatives(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As StaffEventToVendorRepresentative In e.NewItems
                item.StaffEvent = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As StaffEventToVendorRepresentative In e.OldItems
                If ReferenceEquals(item.StaffEvent, Me) Then
                    item.StaffEvent = Nothing
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same back-reference handling for training-history items: set on add, cleared on remove only
    ''' while still owned by this event.
    ''' </summary>
    Private Sub FixupVendorTrainingEventHistories(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As VendorTrainingEventHistory In e.NewItems
                item.StaffEvent = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As VendorTrainingEventHistory In e.OldItems
                If ReferenceEquals(item.StaffEvent, Me) Then
                    item.StaffEvent = Nothing
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Empties every child and link list, for example so a helper can keep one list and send back a
    ''' lighter event.
    ''' </summary>
    Public Sub ClearLists()
        ' Goes through the private setter and stores Nothing; the getter then returns a fresh
        ' empty list.
        Me.ScannedDocuments = Nothing
        Me.StaffEventAssets = Nothing
        Me.StaffEventStaffs = Nothing
        Me.StaffEventToRoles = Nothing
        Me.StaffEventToVendors = Nothing
        Me.StaffEventToVendorRepresentatives = Nothing
        ' Assigning Nothing removes the FixupVendors handler from any existing FixupCollection;
        ' the next read creates a new wired collection.
        Me.Vendors = Nothing
        Me.VendorRepresentatives = Nothing
        Me.VendorTrainingEventHistories = Nothing
    End Sub

#End Region

    ''' <summary>
    ''' Saves the event and its assets, staff and role rows through the data service, which returns
    ''' the event ID and fills three lists with the new child IDs.
    ''' </summary>
    Public Function AddOrUpdateStaffEvent() As Integer
        Dim newSEAIDs As New List(Of Integer)
        Dim newSESIDs As New List(Of Integer)
        Dim newSETRIDs As New List(Of Integer)
        ID = DataServicesFactory.GetAppointmentDataService.AddOrUpdateStaffEvent(Me, newSEAIDs, newSESIDs, newSETRIDs)
        ' A returned ID of 0 leaves the child rows untouched.
        If ID <> 0 Then
            If newSEAIDs.Count <> 0 Then
                ' Maps IDs by position, relying on one ID per child in list order: with three
                ' assets and newSEAIDs [11, 12, 13], asset 0 gets ID 11 and every asset gets this
                ' event's ID as StaffEventID.
                For i As Integer = 0 To StaffEventAssets.Count - 1
                    StaffEventAssets(i).ID = newSEAIDs(i)
                    StaffEventAssets(i).StaffEventID = ID
                Next
            End If
            If newSESIDs.Count <> 0 Then
                For i As Integer = 0 To StaffEventStaffs.Count - 1
                    StaffEventStaffs(i).ID = newSESIDs(i)
                    StaffEventStaffs(i).StaffEventID = ID
                Next
            End If
            If newSETRIDs.Count <> 0 Then
                For i As Integer = 0 To StaffEventToRoles.Count - 1
                    StaffEventToRoles(i).ID = newSETRIDs(i)
                    StaffEventToRoles(i).StaffEventID = ID
                Next
            End If
        End If
        Return ID
    End Function

    Public Function AddOrUpdateStaffEventScannedDocument(ScannedDocumnent As StaffEventToScannedDocument) As Integer
        Return DataServicesFactory.GetAppointmentDataService.AddOrUpdateStaffEventScannedDocument(ScannedDocumnent)
    End Function

    ''' <summary>
    ''' Saves a training event by sending the event without its child lists and passing staff,
    ''' vendor links, representative links and assets to the service as separate arguments.
    ''' </summary>
    Public Function AddOrUpdateTrainingEvent() As Integer
        Dim newSESIDs As New List(Of Integer)
        Dim newSEAIDs As New List(Of Integer)
        ' ToList takes copies first, so clearing the live collections below does not empty what is
        ' sent and later restored.
        Dim SETVS As List(Of StaffEventToVendor) = Me.StaffEventToVendors.ToList
        Dim SETVRS As List(Of StaffEventToVendorRepresentative) = Me.StaffEventToVendorRepresentatives.ToList
        Dim SESTAS As List(Of StaffEventStaff) = Me.StaffEventStaffs.ToList
        Dim SEASS As List(Of StaffEventAsset) = Me.StaffEventAssets.ToList
        Dim VRs As New List(Of VendorRepresentative)
        Dim VTEHs As New List(Of VendorTrainingEventHistory)
        Dim sVTehs As List(Of VendorTrainingEventHistory) = Me.VendorTrainingEventHistories

        ' They are put back after the service call, even if it throws.
        Me.StaffEventStaffs.Clear()
        Me.StaffEventAssets.Clear()
        Me.StaffEventToVendors.Clear()
        Me.StaffEventToVendorRepresentatives.Clear()
        ' Each representative is sent with an empty VendorToVendorRepresentatives list; these
        ' mappings are not restored after the call.
        For Each VR As VendorRepresentative In VendorRepresentatives
            VR.VendorToVendorRepresentatives = New List(Of VendorToVendorRepresentative)
            VRs.Add(VR)
        Next
        VendorRepresentatives = VRs
        Try
            ' Only the ID of the returned event is kept; unlike AddOrUpdateStaffEvent, no child
            ' IDs are written back.
            ID = DataServicesFactory.GetAppointmentDataService.AddOrUpdateTrainingEvent(Me, SESTAS, SETVS, SETVRS, SEASS).ID
        Finally
            ' The copies put back are plain Lists, so StaffEventToVendors and
            ' StaffEventToVendorRepresentatives lose their fixup handlers after a save.
            Me.StaffEventStaffs = SESTAS
            Me.StaffEventAssets = SEASS
            Me.StaffEventToVendors = SETVS
            Me.StaffEventToVendorRepresentatives = SETVRS
        End Try

        Return ID
    End Function

    ''' <summary>
    ''' Shared form of the instance save, for callers that hold the event in a variable.
    ''' </summary>
    Public Shared Function AddOrUpdateTrainingEvent(CalEvent As StaffEvent) As Integer
        Return CalEvent.AddOrUpdateTrainingEvent
    End Function

    Public Shared Function GetTrainingEvent(StaffEventID As Integer) As StaffEvent
        Dim SE As StaffEvent = DataServicesFactory.GetAppointmentDataService.GetTrainingEvent(StaffEventID)
        Return SE
    End Function
    ''' <summary>
    ''' Loads an event with the service filling the vendor, representative, link and staff lists
    ''' through out-parameters. These lists are then attached as plain Lists with no fixup handlers.
    ''' </summary>
    Public Shared Function GetTrainingEvent2(StaffEventID As Integer) As StaffEvent
        Dim SE As StaffEvent
        Dim VRs As New List(Of VendorRepresentative)
        Dim Vs As New List(Of Vendor)
        Dim SETVs As New List(Of StaffEventToVendor)
        Dim SETVRs As New List(Of StaffEventToVendorRepresentative)
        Dim SESTs As New List(Of StaffEventStaff)

        SE = DataServicesFactory.GetAppointmentDataService.GetTrainingEventWithData(StaffEventID, Vs, VRs, SETVs, SETVRs, SESTs)
        ' A Nothing result from the service makes these assignments throw.
        With SE
            .Vendors = Vs
            .VendorRepresentatives = VRs
            .StaffEventToVendors = SETVs
            .StaffEventToVendorRepresentatives = SETVRs
            .StaffEventStaffs = SESTs
        End With
        Return SE
    End Function
    ''' <summary>
    ''' Ignores the current instance and loads the event by ID, returning it with only its scanned
    ''' documents kept.
    ''' </summary>
    Public Function GetTrainingEventScannedDocuments(StaffEventID As Integer) As StaffEvent
        Dim SD As IList(Of StaffEventToScannedDocument)
        Dim SE As StaffEvent = GetTrainingEvent2(StaffEventID)
        If SE IsNot Nothing Then
            SD = SE.ScannedDocuments
            ' ScannedDocuments is saved before ClearLists because ClearLists would drop it;
            ' putting it back goes through the copying setter.
            SE.ClearLists()
            SE.ScannedDocuments = SD
        End If
        Return SE
    End Function
    Public Function GetTrainingEventVendorAttendees(StaffEventID As Integer) As StaffEvent
        Dim SE As StaffEvent = GetTrainingEvent2(StaffEventID)
        If SE IsNot Nothing Then
            ' Histories are loaded by a separate service call and attached after ClearLists,
            ' together with the saved scanned documents.
            Dim VTEHs As List(Of VendorTrainingEventHistory) = DataServicesFactory.GetAppointmentDataService.GetVendorTrainingEventHistoryForEvent(StaffEventID)
            Dim sDocs As IList(Of StaffEventToScannedDocument) = SE.ScannedDocuments
            SE.ClearLists()
            SE.VendorTrainingEventHistories = VTEHs
            SE.ScannedDocuments = sDocs
        End If
        Return SE
    End Function

    ''' <summary>
    ''' This adds through the ScannedDocuments getter, which creates the list if it is missing.
    ''' The document takes the event's
    ''' current ID, so add it once the event has been saved.
    ''' </summary>
    Public Overridable Sub AddScannedDocument(scannedDoc As StaffEventToScannedDocument)
        scannedDoc.StaffEventID = ID
        ScannedDocuments.Add(scannedDoc)
    End Sub

    Public Sub RemoveScannedDocument(scannedDoc As StaffEventToScannedDocument)
        ' Reading ScannedDocuments for Contains creates the list if it is Nothing, so the direct
        ' field access after it cannot hit Nothing.
        If scannedDoc IsNot Nothing AndAlso ScannedDocuments.Contains(scannedDoc) Then
            _ScannedDocuments.Remove(scannedDoc)
        End If
    End Sub

    ''' <summary>
    ''' Returns the representatives linked to any given vendor ID, each added once because the inner
    ''' loop exits on the first match. A representative linked to vendors 2 and 4, filtered by 4,
    ''' appears once. Calling with no IDs gives an empty array and an empty result.
    ''' </summary>
    Public Function FilterVendorRepresentatives(ParamArray VendorIDs As Integer()) As List(Of VendorRepresentative)
        Dim VRs As New List(Of VendorRepresentative)
        If VendorRepresentatives IsNot Nothing AndAlso VendorIDs IsNot Nothing Then
            For Each VR As VendorRepresentative In VendorRepresentatives
                If VR.VendorToVendorRepresentatives IsNot Nothing Then
                    ' As a side effect, loads a missing Phone for every representative that has
                    ' mappings, including ones that do not match the filter.
                    If IsNothing(VR.Phone) AndAlso VR.PhoneID > 0 Then
                        VR.Phone = (Phone.GetPhone(VR.PhoneID))
                    End If
                    For Each VVR As VendorToVendorRepresentative In VR.VendorToVendorRepresentatives
                        If VendorIDs.Contains(VVR.VendorID) Then
                            VRs.Add(VR)
                            Exit For
                        End If
                    Next
                End If
            Next
        End If
        Return VRs
    End Function

    Public Shared Function GetTrainingEventWithVendorAttendees(StaffEventID As Integer, VendorID As Integer) As StaffEvent
        Dim SE As StaffEvent = GetTrainingEvent2(StaffEventID)
        ' Filtering must happen before ClearLists, which clears the representatives being
        ' filtered; the result is then the only list left on the event.
        Dim VRs As List(Of VendorRepresentative) = SE.FilterVendorRepresentatives(VendorID)
        SE.ClearLists()
        SE.VendorRepresentatives = VRs
        Return SE
    End Function

    Public Shared Function GetFutureVendorTrainingEventsByVendorID(VendorID As Integer) As List(Of VendorTrainingEventDisplay)
        Return DataServicesFactory.GetAppointmentDataService.GetFutureVendorTrainingEventsByVendorID(VendorID)
    End Function

    Public Shared Function GetPastVendorTrainingEventsByVendorID(VendorID As Integer) As List(Of StaffEvent)
        Return DataServicesFactory.GetAppointmentDataService.GetPastVendorTrainingEventsByVendorID(VendorID)
    End Function

    Public Shared Function GetFutureOpenVendorAuthorizationTrainingEvents(ParamArray VendorIDs As Integer()) As List(Of StaffEvent)
        ' Restricts results to status ID 1, the same status the constructor gives new events;
        ' GetFutureOpenVendorTrainingEvents passes Nothing instead.
        Dim StatusIDsList As List(Of Integer) = {1}.ToList
        Dim VendorIDsList As List(Of Integer) = Nothing
        ' With no arguments, the ParamArray is an empty array, not Nothing, so an empty vendor
        ' list is passed.
        If VendorIDs IsNot Nothing Then VendorIDsList = VendorIDs.ToList
        Return DataServicesFactory.GetAppointmentDataService.GetFutureOpenVendorTrainingEvents(VendorIDsList, StatusIDsList, True)
    End Function

    Public Shared Function GetFutureOpenVendorTrainingEvents(ParamArray VendorIDs As Integer()) As List(Of StaffEvent)
        Dim StatusIDsList As List(Of Integer) = Nothing
        Dim VendorIDsList As List(Of Integer) = Nothing
        If VendorIDs IsNot Nothing Then VendorIDsList = VendorIDs.ToList
        Return DataServicesFactory.GetAppointmentDataService.GetFutureOpenVendorTrainingEvents(VendorIDsList, StatusIDsList, True)
    End Function

    Public Shared Function InsertOrUpdateStaffEventVendorRepresentatives(StaffEventID As Integer, VendorID As Integer, VendorRepresentatives As List(Of VendorRepresentative)) As StaffEvent
        ' Forwards to the service with the fixed value 2 as the third argument and returns the
        ' event the service gives back.
        Return DataServicesFactory.GetAppointmentDataService.InsertOrUpdateStaffEventVendorRepresentatives(StaffEventID, VendorID, 2, VendorRepresentatives)
    End Function

End Class
