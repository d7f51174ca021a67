' Represents a local agency as a serializable data-contract model, and moves its data to and from
' the security and common data services. Most properties are plain fields behind getters and
' setters. The region and organization-type IDs resolve their lookup objects from
' Configuration.Current when set. The clinic list loads lazily, and hours-of-operation items are
' linked back to this agency through a collection-changed handler. The methods mostly pass
' arguments or backing fields straight to a service, then write any returned objects or generated
' IDs back into this instance so that it matches what was saved.
Imports System
Imports System.Collections.Generic
Imports System.Collections.Specialized
Imports System.Linq
Imports System.Runtime.Serialization

<Serializable()> _
<DataContract()> _
Partial Public Class LocalAgency
    Inherits ModelBase

#Region " Properties "
    Private m_LocalAgencyName As String
    <DataMember()> _
    Public Property LocalAgencyName As String
        Get
            Return m_LocalAgencyName
        End Get
        Set(ByVal value As String)
            m_LocalAgencyName = value
        End Set
    End Property

    ''' <summary>
    ''' Only stored and serialized here; nothing in this class computes it from LocalAgencyName, so
    ''' the caller must set it.
    ''' </summary>
    Private m_LocalAgencyNameSOUNDEX As String
    <DataMember()> _
    Public Property LocalAgencyNameSOUNDEX As String
        Get
            Return m_LocalAgencyNameSOUNDEX
        End Get
        Set(ByVal value As String)
            m_LocalAgencyNameSOUNDEX = value
        End Set
    End Property

    Private m_AlternateId As String
    <DataMember()> _
    Public Property AlternateId As String
        Get
            Return m_AlternateId
        End Get
        Set(ByVal value As String)
            m_AlternateId = value
        End Set
    End Property

    Private m_EmailAddress As String
    ''' <summary>
    ''' EmitDefaultValue False omits the member from serialized output while it is Nothing, so the
    ''' receiving side gets Nothing rather than an empty value.
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)> _
    Public Property EmailAddress As String
        Get
            Return m_EmailAddress
        End Get
        Set(ByVal value As String)
            m_EmailAddress = value
        End Set
    End Property

    ''' <summary>
    ''' Backing list for both Clinics and LocalClinics. It has no DataMember, so clinics are never
    ''' serialized with the agency and are reloaded on demand.
    ''' </summary>
    Private m_Clinics As List(Of Clinic)
    Public Property Clinics() As List(Of Clinic)
        Get
            ' Reads through LocalClinics, so the first read of Clinics may call the data layer.
            ' Setting Clinics to Nothing forces a fresh load on the next read.
            Return LocalClinics
        End Get
        Set(ByVal value As List(Of Clinic))
            m_Clinics = value
        End Set
    End Property

#Region " Navigation Properties - virtual for lazy loading "

    ''' <summary>
    ''' Foreign-key value for StateAgency. UpdateBasicInfo and the criteria filter read this value,
    ''' not the navigation object.
    ''' </summary>
    Private _stateAgencyID As Integer
    <DataMember()>
    Public Overridable Property StateAgencyID() As Integer
        Get
            Return _stateAgencyID
        End Get
        Set(value As Integer)

            ' Equals on two Integers compares values, so assigning the current ID again changes
            ' nothing.
            If Not Equals(_stateAgencyID, value) Then
                ' Keeps the key and the navigation object in agreement. For example, if
                ' StateAgency.ID is 5 and the value 7 is assigned, StateAgency becomes Nothing and
                ' the key becomes 7. If 5 is assigned while the key is 3, the key changes but
                ' StateAgency is kept, because it already matches.
                If StateAgency IsNot Nothing AndAlso Not Equals(StateAgency.ID, value) Then
                    StateAgency = Nothing
                End If
                _stateAgencyID = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lazy loader behind Clinics and EBTEnabledClinic. It fills m_Clinics at most once until
    ''' m_Clinics is set to Nothing again.
    ''' </summary>
    Private Property LocalClinics() As List(Of Clinic)
        Get
            If m_Clinics Is Nothing Then
                ' An ID of 0 is treated as an agency that has not been saved, so an empty list is
                ' cached and no data call is made. The list is not refreshed once the agency is
                ' saved, unless m_Clinics is cleared.
                If ID = 0 Then
                    '-- The case when the properties of a new local agency have not been saved yet
                    m_Clinics = New List(Of Clinic)
                Else
                    '-- The case when local agency having Children
                    m_Clinics = Clinic.GetClinicsForAgency(ID).ToList
                End If
            End If
            Return m_Clinics
        End Get
        Set(value As List(Of Clinic))
            m_Clinics = value
        End Set
    End Property

    ''' <summary>
    ''' EBT enabled clinic under this LA. Could be null if no such clinic exists
    ''' </summary>
    Public ReadOnly Property EBTEnabledClinic() As Clinic
        Get
            ' Walks the lazily loaded list in its stored order and returns the first match. A
            ' clinic whose IsEBTEnabled is Nothing counts as not enabled through
            ' GetValueOrDefault.
            For Each enabledClinic As Clinic In LocalClinics
                If enabledClinic.IsEBTEnabled.GetValueOrDefault Then
                    Return enabledClinic
                End If
            Next

            Return Nothing
        End Get
    End Property

    Private m_OrganizationTypeID As Nullable(Of Integer)
    <DataMember(EmitDefaultValue:=False)> _
    Public Property OrganizationTypeID() As Nullable(Of Integer)
        Get
            Return m_OrganizationTypeID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            m_OrganizationTypeID = value
            ' Comparing Nothing with 0 gives Nothing, which If treats as False. So both Nothing
            ' and any value of 0 or less clear the lookup. For example, 3 resolves the
            ' organization type with ID 3.
            If m_OrganizationTypeID > 0 Then
                ' SingleOrDefault gives Nothing when no configured type has this ID and throws
                ' when more than one does. Because the serializer also calls this setter, a
                ' deserialized agency gets OrganizationType rebuilt from configuration.
                m_OrganizationType = Configuration.Current.OrganizationTypes.Where(Function(_C) _C.ID = m_OrganizationTypeID).SingleOrDefault
            Else
                m_OrganizationType = Nothing
            End If
        End Set
    End Property
    ''' <summary>
    ''' Not a DataMember; it is derived from OrganizationTypeID. Setting it directly does not update
    ''' the ID, so the two can disagree until the ID is set again.
    ''' </summary>
    Private m_OrganizationType As Lookup.OrganizationType
    Public Property OrganizationType As Lookup.OrganizationType
        Get
            Return m_OrganizationType
        End Get
        Set(ByVal value As Lookup.OrganizationType)
            m_OrganizationType = value
        End Set
    End Property

    Private m_RegionID As Nullable(Of Integer)
    <DataMember(EmitDefaultValue:=False)> _
    Public Property RegionID() As Nullable(Of Integer)
        Get
            Return m_RegionID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            m_RegionID = value
            ' Same rule as OrganizationTypeID: Nothing or a value of 0 or less clears Region, and
            ' a positive value looks up the single configured region with that ID.
            If m_RegionID > 0 Then
                m_Region = Configuration.Current.Regions.Where(Function(_C) _C.ID = m_RegionID).SingleOrDefault
            Else
                m_Region = Nothing
            End If
        End Set
    End Property
    ''' <summary>
    ''' Not serialized; rebuilt from RegionID whenever that setter runs, including during
    ''' deserialization. Setting Region directly leaves RegionID unchanged.
    ''' </summary>
    Private m_Region As Lookup.Region
    Public Property Region As Lookup.Region
        Get
            Return m_Region
        End Get
        Set(ByVal value As Lookup.Region)
            m_Region = value
        End Set
    End Property

    Private m_FinanceBillingCode As String
    <DataMember(EmitDefaultValue:=False)> _
    Public Property FinanceBillingCode As String
        Get
            Return m_FinanceBillingCode
        End Get
        Set(ByVal value As String)
            m_FinanceBillingCode = value
        End Set
    End Property

    Private m_IsMailingAddressDifferent As Nullable(Of Boolean)
    <DataMember(EmitDefaultValue:=False)> _
    Public Property IsMailingAddressDifferent() As Nullable(Of Boolean)
        Get
            Return m_IsMailingAddressDifferent

        End Get
        Set(ByVal value As Nullable(Of Boolean))
            ' Not applied to Nothing gives Nothing, which If treats as False. So only an explicit
            ' False discards MailingAddress, while True or Nothing leaves it in place.
            If Not (value) Then
                MailingAddress = Nothing
            End If
            m_IsMailingAddressDifferent = value

        End Set
    End Property

    Private m_MailingAddress As LocalAgencyToAddress
    <DataMember(EmitDefaultValue:=False)> _
    Public Property MailingAddress As LocalAgencyToAddress
        Get
            Return m_MailingAddress
        End Get
        Set(ByVal value As LocalAgencyToAddress)
            m_MailingAddress = value
        End Set
    End Property

    Private m_PhysicalAddress As LocalAgencyToAddress
    <DataMember(EmitDefaultValue:=False)> _
    Public Property PhysicalAddress As LocalAgencyToAddress
        Get
            Return m_PhysicalAddress
        End Get
        Set(ByVal value As LocalAgencyToAddress)
            m_PhysicalAddress = value
        End Set
    End Property

    Private m_Telephone As LocalAgencyToPhone
    <DataMember(EmitDefaultValue:=False)> _
    Public Property Telephone As LocalAgencyToPhone
        Get
            Return m_Telephone
        End Get
        Set(ByVal value As LocalAgencyToPhone)
            m_Telephone = value
        End Set
    End Property

    Private m_FaxNumber As LocalAgencyToPhone
    <DataMember(EmitDefaultValue:=False)> _
    Public Property FaxNumber As LocalAgencyToPhone
        Get
            Return m_FaxNumber
        End Get
        Set(ByVal value As LocalAgencyToPhone)
            m_FaxNumber = value
        End Set
    End Property

    Private m_Person As LocalAgencyContactPerson
    <DataMember(EmitDefaultValue:=False)> _
    Public Property ContactPerson As LocalAgencyContactPerson
        Get
            Return m_Person
        End Get
        Set(ByVal value As LocalAgencyContactPerson)
            m_Person = value
        End Set
    End Property

    Private m_ContactPersonToPhones As List(Of LocalAgencyContactPersonToPhone)
    <DataMember(EmitDefaultValue:=False)> _
    Public Property LocalAgencyContactPersonToPhones() As List(Of LocalAgencyContactPersonToPhone)
        Get
            Return m_ContactPersonToPhones
        End Get
        Set(ByVal value As List(Of LocalAgencyContactPersonToPhone))

            m_ContactPersonToPhones = value
            ' The primary flag is derived on assignment rather than stored. When the list is
            ' non-empty, ContactPerson must already be assigned, because the lookup reads
            ' ContactPerson.PrimaryTelephoneID.
            If Not m_ContactPersonToPhones Is Nothing AndAlso m_ContactPersonToPhones.Count > 0 Then
                ' Only the first entry whose ID equals the primary telephone ID is flagged; other
                ' entries keep whatever IsPrimary they already have. For example, with
                ' PrimaryTelephoneID 12, the entry with ID 12 gets Phone.IsPrimary set to True.
                Dim ContactPersonToPhone = m_ContactPersonToPhones.Where(Function(x) x.ID = ContactPerson.PrimaryTelephoneID).FirstOrDefault()
                If Not ContactPersonToPhone Is Nothing Then ContactPersonToPhone.Phone.IsPrimary = True
            End If
        End Set
    End Property

    Private m_StartFiscalYearID As Integer
    <DataMember(EmitDefaultValue:=False)> _
    Public Property StartFiscalYearID() As Integer
        Get
            Return m_StartFiscalYearID
        End Get
        Set(ByVal value As Integer)
            m_StartFiscalYearID = value
        End Set
    End Property

    Private m_EndFiscalYearID As Nullable(Of Integer)
    <DataMember(EmitDefaultValue:=False)> _
    Public Property EndFiscalYearID() As Nullable(Of Integer)
        Get
            Return m_EndFiscalYearID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            m_EndFiscalYearID = value
        End Set
    End Property

    Private m_LocalAgencyDefaultHoursNote As String
    <DataMember(EmitDefaultValue:=False)> _
    Public Property LocalAgencyDefaultHoursNote As String
        Get
            Return m_LocalAgencyDefaultHoursNote
        End Get
        Set(ByVal value As String)
            m_LocalAgencyDefaultHoursNote = value
        End Set
    End Property

    Public ReadOnly Property DisplayName As String
        Get
            ' The & operator treats Nothing as an empty string. For example, AlternateId "012" and
            ' name "North" give "012 - North", and a missing AlternateId gives " - North".
            Return AlternateId & " - " & LocalAgencyName
        End Get
    End Property

    Private _WICTasks As WICTask
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property WICTasks() As WICTask
        Get
            Return _WICTasks
        End Get
        Set(value As WICTask)
            _WICTasks = value
        End Set
    End Property

    Private _LocalAgencyMonitorings As LocalAgencyMonitoring
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property LocalAgencyMonitorings() As LocalAgencyMonitoring
        Get
            Return _LocalAgencyMonitorings
        End Get
        Set(value As LocalAgencyMonitoring)
            _LocalAgencyMonitorings = value
        End Set
    End Property

    Private _StateAgency As StateAgency
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property StateAgency() As StateAgency
        Get
            Return _StateAgency
        End Get
        Set(value As StateAgency)
            _StateAgency = value
        End Set
    End Property

    ''' <summary>
    ''' Holds either the FixupCollection created by the getter or whatever collection the setter
    ''' received.
    ''' </summary>
    Private _HoursOfOperations As ICollection(Of LocalAgencyHoursOfOperation)
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property HoursOfOperations() As ICollection(Of LocalAgencyHoursOfOperation)
        Get
            ' The first read creates a FixupCollection with FixupHoursOfOperations attached, so
            ' items added to it later point back to this agency.
            If _HoursOfOperations Is Nothing Then
                Dim newCollection = New FixupCollection(Of LocalAgencyHoursOfOperation)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupHoursOfOperations
                _HoursOfOperations = newCollection
            End If
            Return _HoursOfOperations
        End Get
        Set(value As ICollection(Of LocalAgencyHoursOfOperation))
            ' The handler is moved from the old collection to the new one, so the old collection
            ' no longer changes this agency's items. A value that is not a FixupCollection, such
            ' as a plain List, gets no handler, so its items are not linked back automatically.
            If Not _HoursOfOperations Is value Then
                Dim previousValue = TryCast(_HoursOfOperations, FixupCollection(Of LocalAgencyHoursOfOperation))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupHoursOfOperations
                End If
                _HoursOfOperations = value
                Dim newCollection = TryCast(value, FixupCollection(Of LocalAgencyHoursOfOperation))
                If newCollection IsNot Nothing Then
                    AddHandler newCollection.CollectionChanged, AddressOf FixupHoursOfOperations
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Makes CreatedByAppUserID match the ID of the assigned CreatedByAppUser. When
    ''' CreatedByAppUser is Nothing, the ID is left as it is, and previousValue is not read.
    ''' </summary>
    Private Sub FixupCreatedByAppUser(previousValue As AppUser)

        If Not CreatedByAppUser Is Nothing Then
            If Not Equals(CreatedByAppUserID, CreatedByAppUser.ID) Then CreatedByAppUserID = CreatedByAppUser.ID
        End If

    End Sub

    ''' <summary>
    ''' Same rule as FixupCreatedByAppUser, applied to the last-modified user and its ID.
    ''' </summary>
    Private Sub FixupLastModifiedByAppUser(previousValue As AppUser)

        If Not LastModifiedByAppUser Is Nothing Then
            If Not Equals(LastModifiedByAppUserID, LastModifiedByAppUser.ID) Then LastModifiedByAppUserID = LastModifiedByAppUser.ID
        End If

    End Sub

    ''' <summary>
    ''' Collection-changed handler for clinics. Added clinics get this agency as their LocalAgency.
    ''' A removed clinic is detached only if it still points to this agency, so a clinic already
    ''' moved to another agency is left alone.
    ''' </summary>
    Private Sub FixupClinics(sender As Object, e As NotifyCollectionChangedEventArgs)

        If e.NewItems IsNot Nothing Then
            For Each item As Clinic In e.NewItems
                item.LocalAgency = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As Clinic In e.OldItems
                If item.LocalAgency Is Me Then item.LocalAgency = Nothing
            Next
        End If
    End Sub

    ''' <summary>
    ''' Runs on every change to a FixupCollection assigned to HoursOfOperations. It follows the same
    ''' attach and detach rules as FixupClinics, and the identity check stops removal from
    ''' overwriting a link to a different agency.
    ''' </summary>
    Private Sub FixupHoursOfOperations(sender As Object, e As NotifyCollectionChangedEventArgs)

        If e.NewItems IsNot Nothing Then
            For Each item As LocalAgencyHoursOfOperation In e.NewItems
                item.LocalAgency = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As LocalAgencyHoursOfOperation In e.OldItems
                If item.LocalAgency Is Me Then item.LocalAgency = Nothing
            Next
        End If
    End Sub
#End Region 'Navigation Properties - virtual for lazy loading "

#End Region ' Properties

#Region " Methods "

    ''' <summary>
    ''' Goes straight to the security data service on every call and bypasses the cache used by
    ''' GetLocalAgency and GetLocalAgenciesFromCache.
    ''' </summary>
    Public Shared Function GetLocalAgencyByName(LocalAgencyName As String) As LocalAgency
        Return DataServicesFactory.GetSecurityDataservice.GetLocalAgencyByName(LocalAgencyName)
    End Function

    ''' <summary>
    ''' Reads from the shared cache instead of the data service, so it returns whatever the cache
    ''' currently holds for this ID.
    ''' </summary>
    Public Shared Function GetLocalAgency(ID As Integer) As LocalAgency
        Return Cache.RetrieveFromList(Of LocalAgency)(0, ID)
    End Function

    Public Shared Function GetLocalAgenciesFromCache() As List(Of LocalAgency)
        Return Cache.RetrieveList(Of LocalAgency)(0)
    End Function

    ''' <summary>
    ''' Get the list of App Users that  has the Access to this Local Agency
    ''' </summary>
    Public Shared Function GetAppUsersHasAccess(LocalAgencyID As Integer) As IList(Of AppUser)
        Return DataServicesFactory.GetSecurityDataservice.GetAppUsersHasToAccessLocalAgency(LocalAgencyID)
    End Function

    ''' <summary>
    ''' These duplicate checks are instance methods but use only their arguments, never this
    ''' instance's fields. The caller must pass the ID and value to check.
    ''' </summary>
    Public Function IsLocalAgencyNameDuplicate(LocalAgencyID As Integer, LocalAgencyName As String) As Boolean
        Return DataServicesFactory.GetSecurityDataservice.IsLocalAgencyNameDuplicate(LocalAgencyID, LocalAgencyName)
    End Function

    Public Function IsLocalAgencyFinanceCodeDuplicate(LocalAgencyID As Integer, FinanceCode As String) As Boolean
        Return DataServicesFactory.GetSecurityDataservice.IsLocalAgencyFinanceCodeDuplicate(LocalAgencyID, FinanceCode)
    End Function

    Public Function IsLocalAgencyAlternateIdDuplicate(LocalAgencyID As Integer, AlternateId As String) As Boolean
        Return DataServicesFactory.GetSecurityDataservice.IsLocalAgencyAlternateIdDuplicate(LocalAgencyID, AlternateId)
    End Function

    Public Function IsLocalAgencyPhysicalAddressDuplicate(LocalAgencyID As Integer, PhysicalAddress As String) As Boolean
        Return DataServicesFactory.GetSecurityDataservice.IsLocalAgencyPhysicalAddressDuplicate(LocalAgencyID, PhysicalAddress)
    End Function

    ''' <summary>
    ''' Sends the backing fields directly, together with the resolved OrganizationTypeID and
    ''' RegionID, as one basic-info update. Addresses, phones, contacts and hours are saved by
    ''' separate methods. The service's integer result is returned unchanged.
    ''' </summary>
    Public Function UpdateBasicInfo() As Integer
        Return DataServicesFactory.GetSecurityDataservice.UpdateBasicInfo(ID, _stateAgencyID, m_AlternateId, m_LocalAgencyName, m_EmailAddress,
                                                                         OrganizationTypeID, RegionID, m_FinanceBillingCode, m_StartFiscalYearID, m_EndFiscalYearID, m_LocalAgencyDefaultHoursNote)
    End Function

    ''' <summary>
    ''' On success, Telephone is cleared whichever phone ID was passed. On failure, the model is
    ''' left unchanged.
    ''' </summary>
    Public Function DeleteLocalAgencyToPhone(ByVal LocalAgencyToPhoneID As Integer) As Boolean
        If (DataServicesFactory.GetSecurityDataservice.DeleteLocalAgencyToPhone(LocalAgencyToPhoneID)) Then
            Me.Telephone = Nothing
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Requires MailingAddress to be set, because its ID is read before the call. The property is
    ''' cleared only after the service reports success.
    ''' </summary>
    Public Function DeleteMailingAddress() As Boolean
        If (DataServicesFactory.GetSecurityDataservice.DeleteMailingAddress(MailingAddress.ID)) Then
            Me.MailingAddress = Nothing
            Return True
        End If
        Return False
    End Function

    Public Function UpdatePhysicalAddress() As Boolean
        Try
            ' False selects the physical address for the service's shared UpdateAddress call. The
            ' returned object replaces PhysicalAddress, so any values the service assigned become
            ' visible here.
            Me.PhysicalAddress = DataServicesFactory.GetSecurityDataservice.UpdateAddress(Me.ID, False, Me.PhysicalAddress)
            Return True
        Catch ex As Exception
            Trace.TraceError(ex.ToString())
            Return False
        End Try
    End Function
    Public Function UpdateMailingAddress() As Boolean
        Try
            ' True selects the mailing address. Success and failure follow the same rules as
            ' UpdatePhysicalAddress.
            Me.MailingAddress = DataServicesFactory.GetSecurityDataservice.UpdateAddress(Me.ID, True, Me.MailingAddress)
            Return True
        Catch ex As Exception
            Trace.TraceError(ex.ToString())
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the service's contact-person object but does not store it in ContactPerson; the
    ''' caller decides whether to assign it.
    ''' </summary>
    Public Function AddOrUpdateContactPerson(ByVal Obj As LocalAgencyContactPerson) As LocalAgencyContactPerson
        Return DataServicesFactory.GetSecurityDataservice.AddOrUpdateContactPerson(Me.ID, Obj)
    End Function

    Public Function UpdateTelephones(ByVal LocalAgencyContactPersonID As Integer, ByVal PrimaryTelephone As Phone,
                                     ByVal Telephones As List(Of Phone)) As Boolean
        ' -1 means no primary telephone. The index is searched only when PrimaryTelephone is
        ' supplied, and the first phone flagged IsPrimary wins. For example, with the flag on the
        ' second of three phones, index 1 is sent.
        Dim PrimaryTelephoneIndex As Integer = -1
        If (Not PrimaryTelephone Is Nothing) Then
            For index As Integer = 0 To Telephones.Count - 1
                If (Telephones(index).IsPrimary) Then
                    PrimaryTelephoneIndex = index
                    Exit For
                End If
            Next
        End If

        Dim ListOfTelephoneIDs As New List(Of Integer)
        ' The service fills ListOfTelephoneIDs with the saved phone IDs through the shared list
        ' reference. Status tells whether the save succeeded.
        Dim Status = DataServicesFactory.GetSecurityDataservice.UpdateLocalAgencyContactTelephones(LocalAgencyContactPersonID, Telephones, _
                                                                                                   PrimaryTelephoneIndex, ListOfTelephoneIDs)

        If Status Then
            ''''''' Setting the IDs on Model Items '''''''''''
            If ListOfTelephoneIDs.Count > 0 Then
                ' IDs are copied by position into ContactPerson.Telephones, not into the
                ' Telephones argument. The two lists are expected to share order and count: phone
                ' 0 gets ID 0, phone 1 gets ID 1, and so on.
                For index As Integer = 0 To Me.ContactPerson.Telephones.Count - 1
                    Me.ContactPerson.Telephones(index).ID = ListOfTelephoneIDs(index)
                Next
                ' After the IDs are set, the primary telephone is picked again from the updated
                ' list as the first phone flagged IsPrimary, or Nothing if no phone is flagged.
                Me.ContactPerson.PrimaryTelephone = ContactPerson.Telephones.Where(Function(x) x.IsPrimary).Select(Function(x) x).FirstOrDefault
            End If

            Return True
        End If
        Return False

    End Function

    Public Function GetLocalAgencyHolidaysByYear(ByVal LocalAgencyID As Integer, ByVal StateAgencyID As Integer, ByVal Year As Integer) As _
        System.Collections.Generic.List(Of Holiday)
        ' Uses its LocalAgencyID and StateAgencyID arguments, not this instance's ID and
        ' StateAgencyID.
        Return DataServicesFactory.GetSecurityDataservice.GetLocalAgencyHolidaysByYear(LocalAgencyID, StateAgencyID, Year)
    End Function

    ''' <summary>
    ''' Adds/Updates the Holidays for the LocalAgency
    ''' </summary>
    ''' <param name="Holidays">Contain the holidays information. Insert IF ID==0, else UDPDATE with the ID</param>
    ''' <param name="HolidayIDs"> Returns the ID when the record gets inserted</param>
    ''' <returns>Success status </returns>
    Public Function AddOrUpdateLocalAgencyHolidays(ByVal Holidays As List(Of Holiday), ByRef HolidayIDs As List(Of Integer)) _
        As Boolean
        ' Unlike the holiday lookup, this uses this instance's ID. HolidayIDs is passed by
        ' reference, so the service may fill it with the IDs of inserted holidays or replace the
        ' list.
        Return DataServicesFactory.GetSecurityDataservice.AddOrUpdateLocalAgencyHolidays(Me.ID, Holidays, HolidayIDs)
    End Function

    Public Function AddOrUpdateLocalAgencyFaxNumber(ByVal LocalAgencyID As Integer, ByVal FaxNumber As String) As LocalAgencyToPhone
        Dim Obj As New Phone
        Obj.Number = FaxNumber
        ' The phone type is matched by a lower-case name of "fax". If no configured type has that
        ' name, Type is Nothing and the phone is sent without a type.
        Obj.Type = Configuration.Current.PhoneTypes.Where(Function(x) x.Name.ToLower() = "fax").Select(Function(x) x).FirstOrDefault
        Return DataServicesFactory.GetSecurityDataservice.AddOrUpdateLocalAgencyFaxNumber(LocalAgencyID, Obj)
    End Function

    ''' <summary>
    ''' Unlike the fax method, this sets the phone type by numeric ID instead of looking it up in
    ''' configuration. Neither method stores the returned object in Telephone or FaxNumber.
    ''' </summary>
    Public Function AddOrUpdateLocalAgencyTelephone(ByVal LocalAgencyID As Integer, ByVal TelePhoneNumber As String) As LocalAgencyToPhone
        Dim Obj As New Phone
        Obj.Number = TelePhoneNumber
        Obj.PhoneTypeID = 1 '1 for Telephone
        Return DataServicesFactory.GetSecurityDataservice.AddOrUpdateLocalAgencyTelephone(LocalAgencyID, Obj)
    End Function

    Public Shared Function GetLocalAgenciesByCriteria(LocalAgencyName As String, LocalAgencyID As Integer?, AlternateId As String,
                                                      RegionID As Integer?, OrganizationID As Integer?, AppPermissionCode As Integer) As List(Of LocalAgency)

        ' The service filters by the search fields, and the permission scope is then applied in
        ' memory below. AppPermissionCode is used only in that second step.
        Dim LocalAgencies = DataServicesFactory.GetSecurityDataservice.GetLocalAgenciesByCriteria(LocalAgencyName, LocalAgencyID, AlternateId, RegionID, OrganizationID)

        ' Outside a clinic or local-agency context, every match under the user's selected state
        ' agency is kept, whatever agency-level permissions the user has.
        If Not (AppUser.LocationContext = LocationContext.Clinic OrElse AppUser.LocationContext = LocationContext.LocalAgency) Then
            LocalAgencies = LocalAgencies.Where(Function(x) x.StateAgencyID = AppUser.SelectedStateAgency.ID).ToList()
        Else
            ' In clinic or local-agency context, only agencies the logged-in user holds
            ' AppPermissionCode for, and that belong to the selected state agency, are kept.
            Dim AppUsersLocalAgencyIDs = AppUser.GetLocalAgencyIDsByAppUserAppPermissionCode(AppUser.LoggedInUser.ID, AppPermissionCode)
            If AppUsersLocalAgencyIDs IsNot Nothing AndAlso AppUsersLocalAgencyIDs.Count > 0 Then
                LocalAgencies = LocalAgencies.Where(Function(x) AppUsersLocalAgencyIDs.Contains(x.ID) AndAlso x.StateAgencyID = AppUser.SelectedStateAgency.ID).ToList
            Else
                ' When the user has no permitted agencies, the result is Nothing rather than an
                ' empty list, so callers must check for Nothing.
                LocalAgencies = Nothing
            End If

        End If

        Return LocalAgencies
    End Function

    Public Shared Function GetLocalAgenciesByStateAgencyID(StateAgencyID As Integer) As List(Of LocalAgency)

        Return DataServicesFactory.GetSecurityDataservice.GetLocalAgenciesByStateAgencyID(StateAgencyID)

    End Function

    Public Sub InsertOrUpdateLocalAgencyHoursOfOperation(Hours As List(Of LocalAgencyHoursOfOperation))
        ' Replacing the collection with a plain List means no fixup handler is attached, so the
        ' items' LocalAgency links are not set here.
        HoursOfOperations = Hours
        ' The service returns pairs of saved ID and day of week (0 to 6). They are matched back to
        ' the entries by day, not by position.
        Dim savedHoursIDs = DataServicesFactory.GetSecurityDataservice.InsertOrUpdateLocalAgencyHoursOfOperation(Me.ID, HoursOfOperations.ToList())
        For Each HoursOfOperation In HoursOfOperations
            ' Each entry takes the ID of the first returned pair with the same day. For example,
            ' if the pair (41, 2) is returned, the entry for day 2 gets ID 41. The service must
            ' return a pair for every day present, or FirstOrDefault yields Nothing and reading
            ' Item1 throws. Entries with days outside 0 to 6 keep their IDs.
            Select Case HoursOfOperation.DayOfWeek
                Case 0
                    HoursOfOperation.ID = savedHoursIDs.Where(Function(c) c.Item2 = 0).FirstOrDefault.Item1
                Case 1
                    HoursOfOperation.ID = savedHoursIDs.Where(Function(c) c.Item2 = 1).FirstOrDefault.Item1
                Case 2
                    HoursOfOperation.ID = savedHoursIDs.Where(Function(c) c.Item2 = 2).FirstOrDefault.Item1
                Case 3
                    HoursOfOperation.ID = savedHoursIDs.Where(Function(c) c.Item2 = 3).FirstOrDefault.Item1
                Case 4
                    HoursOfOperation.ID = savedHoursIDs.Where(Function(c) c.Item2 = 4).FirstOrDefault.Item1
                Case 5
                    HoursOfOperation.ID = savedHoursIDs.Where(Function(c) c.Item2 = 5).FirstOrDefault.Item1
                Case 6
                    HoursOfOperation.ID = savedHoursIDs.Where(Function(c) c.Item2 = 6).FirstOrDefault.Item1
            End Select
        Next

    End Sub

    Public Function GetAlternateIDByPadLeftZero() As String
        ' Pads on the left with zeros to at least three characters. For example, "7" becomes
        ' "007", while "1234" is returned unchanged. AlternateId must not be Nothing.
        Return AlternateId.PadLeft(3, "0"c)

    End Function

    ''' <summary>
    ''' These reporting methods pass their arguments straight to the security data service and
    ''' return its tuples unchanged, with no caching or filtering in this class.
    ''' </summary>
    Public Shared Function GetAppointmentsCountByClinicsReportingPeriod(Year As FiscalYear, CurrentMonthToDate As Boolean,
                                                                        LocalAgencyID As Integer) As List(Of Tuple(Of Integer, Integer, Integer?))
        Return DataServicesFactory.GetSecurityDataservice().GetAppointmentsCountByClinicsReportingPeriod(Year, CurrentMonthToDate, LocalAgencyID)
    End Function

    Public Shared Function GetAppointmentsCountByCustomDateRange(StartDate As Date, EndDate As Date,
                                                                 ClinicIDs As List(Of Integer)) As List(Of Tuple(Of Integer, Integer, Integer?))
        Return DataServicesFactory.GetSecurityDataservice.GetAppointmentsCountByCustomDateRange(StartDate, EndDate, ClinicIDs)
    End Function

    Public Shared Function GetAppointmentsCountByFamilies(Year As FiscalYear, CurrentMonthToDate As Boolean,
                                                          LocalAgencyID As Integer) As List(Of Tuple(Of String, Integer, Integer?))
        Return DataServicesFactory.GetSecurityDataservice().GetAppointmentsCountByFamilies(Year, CurrentMonthToDate, LocalAgencyID)
    End Function

    Public Shared Function GetAppointmentsCountByIndividuals(Year As FiscalYear, CurrentMonthToDate As Boolean,
                                                             LocalAgencyID As Integer) As List(Of Tuple(Of String, Integer, Integer?))
        Return DataServicesFactory.GetSecurityDataservice().GetAppointmentsCountByIndividuals(Year, CurrentMonthToDate, LocalAgencyID)
    End Function

    Public Shared Function GetTotalLocalAgencyCertificationsAndAverageStateAgencyCertifications(CurrentMonthToDate As Boolean,
                                                                                                Year As FiscalYear,
                                                                                                Month As Integer,
                                                                                                ShowForAllMonths As Boolean,
                                                                                                ModelClinicID As Integer) As Tuple(Of Double?, Double?)
        Return DataServicesFactory.GetSecurityDataservice().GetTotalLocalAgencyCertificationsAndAverageStateAgencyCertifications(
                                   CurrentMonthToDate, Year, Month, ShowForAllMonths, ModelClinicID)
    End Function

    Public Shared Function GetStaffToParticipantRatioByClinicsJobCategory(Year As FiscalYear, CurrentMonthToDate As Boolean,
                                                                          LocalAgencyID As Integer) As List(Of Tuple(Of Integer, Decimal?, Decimal?, Decimal?, Decimal?, Decimal?, Decimal?, Tuple(Of Decimal?)))
        Return DataServicesFactory.GetSecurityDataservice().GetStaffToParticipantRatioByClinicsJobCategory(Year, CurrentMonthToDate, LocalAgencyID)
    End Function

    Public Shared Function GetLocalAgenyCaseloadToStaffRatioByReportingPeriod(
                                                                            CurrentMonthToDate As Boolean, Year As FiscalYear,
                                                                            Month As Integer, ShowForAllMonths As Boolean,
                                                                            LocalAgencyID As Integer) As Tuple(Of Integer?, Decimal?, Decimal?, List(Of Tuple(Of String, Decimal?)))
        Return DataServicesFactory.GetSecurityDataservice().GetLocalAgenyCaseloadToStaffRatioByReportingPeriod(
                                                                            CurrentMonthToDate, Year,
                                                                            Month, ShowForAllMonths, LocalAgencyID)
    End Function

    Public Shared Function GetAppointmentsCountByLocalAgencyReportingPeriod(CurrentMonthToDate As Boolean, Year As FiscalYear,
                                                                            Month As Integer, ShowForAllMonths As Boolean,
                                                                            ModelClinicID As Integer) _
        As List(Of Tuple(Of String, Integer?, Integer?, Decimal?, Integer?, Integer?))
        Return DataServicesFactory.GetSecurityDataservice().GetAppointmentsCountByLocalAgencyReportingPeriod(
                                   CurrentMonthToDate, Year, Month, ShowForAllMonths, ModelClinicID)
    End Function

    Public Shared Function GetNSACostForLocalAgencies(CurrentMonthToDate As Boolean, Year As FiscalYear,
                                                      Month As Integer, ShowForAllMonths As Boolean,
                                                      LocalAgencyID As Integer) As List(Of Tuple(Of Integer, Integer, Decimal))
        Return DataServicesFactory.GetSecurityDataservice().GetNSACostForLocalAgencies(CurrentMonthToDate, Year, Month, ShowForAllMonths,
                                                                                       LocalAgencyID)
    End Function

    Public Shared Function GetNSACostByLocalAgencyReportingPeriod(CurrentMonthToDate As Boolean, Year As FiscalYear,
                                                                  Month As Integer, ShowForAllMonths As Boolean,
                                                                  LocalAgencyID As Integer) As Tuple(Of Decimal, Decimal, Decimal)
        Return DataServicesFactory.GetSecurityDataservice().GetNSACostByLocalAgencyReportingPeriod(CurrentMonthToDate, Year, Month,
                                                                                                   ShowForAllMonths, LocalAgencyID)
    End Function

    Public Shared Function GetAllLocalAgencies() As List(Of LocalAgency)
        ' Uses the common data service instead of the security service or the cache, so it returns
        ' a fresh list on every call.
        Return DataServicesFactory.GetCommonDataservice().GetLocalAgencies()
    End Function

    Public Shared Sub SaveOrUpdateLAInEBT(LocalAgency As LocalAgency, PhoneNumber As String, Person As Person, Address As Address, _
                                          StateAgencyID As Integer, IsDisconnected As Boolean)

        ' Pass-through: every argument, including the IsDisconnected flag, is handed unchanged to
        ' the security data service, and no instance state is touched.
        DataServicesFactory.GetSecurityDataservice.SaveOrUpdateLAInEBT(LocalAgency, PhoneNumber, Person, Address, _
                                                                   StateAgencyID, IsDisconnected)

    End Sub

    'Integrated with EBT, For Billing purposes - Get LocalAgency
    Public Shared Function GetLocalAgencybyFinanceBillingCode(billingCode As String) As LocalAgency
        ' Looked up through the common data service rather than the cache.
        Return DataServicesFactory.GetCommonDataservice.GetLocalAgencybyFinanceBillingCode(billingCode)
    End Function

#End Region ' Methods

End Class
