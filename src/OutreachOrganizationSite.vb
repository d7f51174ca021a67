' Represents one site of an outreach organization as a serializable data contract with contact,
' address, phone, fax and hours data. MailAddress, TelephoneNumber and FaxNumber hold objects
' whose IDs are copied into the matching ID properties by the Fixup methods. The _settingFK flag
' stops the mail fixup from undoing an ID that the MailingAddressID setter is assigning. Address
' links and opening hours are FixupCollection instances whose handlers stamp this site onto their
' items. The site type is resolved lazily from Configuration.Current, and the physical address is
' loaded lazily from the inventory data service.
Imports System.Runtime.Serialization
Imports System.Collections.Specialized
Imports System.Linq
Imports System.Collections.Generic
Imports Microsoft.VisualBasic

<DataContract>
Public Class OutreachOrganizationSite
    Inherits ModelBase

    ''' <summary>
    ''' Is True only while the MailingAddressID setter runs. It tells FixupMailAddress not to clear
    ''' the ID when that setter has just set MailAddress to Nothing.
    ''' </summary>
    Private _settingFK As Boolean = False
    ''' <summary>
    ''' Caches the resolved site type and the loaded physical address, so each is looked up at most
    ''' once while the lookup result is not Nothing.
    ''' </summary>
    Private m_OutreachOrganizationSiteType As Tormevo.Model.Lookup.OutreachOrganizationSiteType
    Private m_OutreachOrganizationSitePhysicalAddress As Address

#Region " Primitive Properties "
    <DataMember>
    Public Overridable Property OutreachOrganizationID() As Integer
        Get
            Return _OutreachOrganizationID
        End Get
        Set(ByVal value As Integer)
            _OutreachOrganizationID = value
        End Set
    End Property
    Private _OutreachOrganizationID As Integer
    <DataMember>
    Public Overridable Property lkOutreachOrganizationSiteTypeID() As Nullable(Of Integer)
        Get
            Return _lkOutreachOrganizationSiteTypeID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _lkOutreachOrganizationSiteTypeID = value
        End Set
    End Property
    Private _lkOutreachOrganizationSiteTypeID As Nullable(Of Integer)
    <DataMember>
    Public Overridable Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    Private _Name As String
    <DataMember>
    Public Overridable Property IsMailAddressDifferent() As Nullable(Of Boolean)
        Get
            Return _IsMailAddressDifferent
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            _IsMailAddressDifferent = value
        End Set
    End Property
    Private _IsMailAddressDifferent As Nullable(Of Boolean)
    ''' <summary>
    ''' Changing the ID drops a MailAddress object whose ID no longer matches. For example, if
    ''' MailAddress has ID 5 and this is set to 7, MailAddress becomes Nothing; the fixup that runs
    ''' under _settingFK keeps the ID, and _mailingAddressID then becomes 7. If MailAddress already
    ''' has ID 7, it is kept.
    ''' </summary>
    <DataMember>
    Public Overridable Property MailingAddressID() As Nullable(Of Integer)
        Get
            Return _mailingAddressID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            Try
                _settingFK = True
                ' Object.Equals on the boxed nullable values treats Nothing and Nothing as equal
                ' and Nothing and 5 as different, so assigning the current value changes nothing.
                If Not Object.Equals(_mailingAddressID, value) Then
                    If MailAddress IsNot Nothing AndAlso Not Object.Equals(MailAddress.ID, value) Then
                        MailAddress = Nothing
                    End If
                    _mailingAddressID = value
                End If
            Finally
                _settingFK = False
            End Try
        End Set
    End Property
    Private _mailingAddressID As Nullable(Of Integer)
    ''' <summary>
    ''' Unlike MailingAddressID, this setter and FaxNumberID's store the value directly and leave
    ''' the TelephoneNumber and FaxNumber objects untouched.
    ''' </summary>
    <DataMember>
    Public Overridable Property TelephoneNumberID() As Nullable(Of Integer)
        Get
            Return _TelephoneNumberID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _TelephoneNumberID = value
        End Set
    End Property
    Private _TelephoneNumberID As Nullable(Of Integer)
    <DataMember>
    Public Overridable Property FaxNumberID() As Nullable(Of Integer)
        Get
            Return _FaxNumberID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _FaxNumberID = value
        End Set
    End Property
    Private _FaxNumberID As Nullable(Of Integer)
    <DataMember>
    Public Overridable Property EmailAddress() As String
        Get
            Return _EmailAddress
        End Get
        Set(ByVal value As String)
            _EmailAddress = value
        End Set
    End Property
    Private _EmailAddress As String
    <DataMember>
    Public Overridable Property WebsiteURL() As String
        Get
            Return _WebsiteURL
        End Get
        Set(ByVal value As String)
            _WebsiteURL = value
        End Set
    End Property
    Private _WebsiteURL As String
    <DataMember>
    Public Overridable Property HoursOfOperationID() As Nullable(Of Integer)
        Get
            Return _HoursOfOperationID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _HoursOfOperationID = value
        End Set
    End Property
    Private _HoursOfOperationID As Nullable(Of Integer)
    <DataMember>
    Public Overridable Property Comments() As String
        Get
            Return _Comments
        End Get
        Set(ByVal value As String)
            _Comments = value
        End Set
    End Property
    Private _Comments As String
#End Region

#Region " Navigation Properties "
    ''' <summary>
    ''' The new reference is stored before FixupMailAddress runs, because the fixup reads the value
    ''' through the property and not through previousValue.
    ''' </summary>
    <DataMember>
    Public Overridable Property MailAddress() As Address
        Get
            Return _address
        End Get
        Set(ByVal value As Address)
            If (Not Object.ReferenceEquals(_address, value)) Then
                Dim previousValue As Address = _address
                _address = value
                FixupMailAddress(previousValue)
            End If
        End Set
    End Property
    Private _address As Address

    <DataMember>
    Public Overridable Property FaxNumber() As Phone
        Get
            Return _FaxNumber
        End Get
        Set(ByVal value As Phone)
            If (Not Object.ReferenceEquals(_FaxNumber, value)) Then
                Dim previousValue As Phone = _FaxNumber
                _FaxNumber = value
                FixupFaxNumber(previousValue)
            End If
        End Set
    End Property
    Private _FaxNumber As Phone

    <DataMember>
    Public Overridable Property TelephoneNumber() As Phone
        Get
            Return _TelephoneNumber
        End Get
        Set(ByVal value As Phone)
            If (Not Object.ReferenceEquals(_TelephoneNumber, value)) Then
                Dim previousValue As Phone = _TelephoneNumber
                _TelephoneNumber = value
                FixupTelephoneNumber(previousValue)
            End If
        End Set
    End Property
    Private _TelephoneNumber As Phone

    ''' <summary>
    ''' Has no DataMember attribute, so this collection is not serialized. Otherwise it is created
    ''' lazily and rehooked on assignment exactly like the other FixupCollection properties.
    ''' </summary>
    Public Overridable Property OutreachOrganizationSiteToAddresses() As ICollection(Of OutreachOrganizationSiteToAddress)
        Get
            If (_outreachOrganizationSiteToAddresses Is Nothing) Then
                Dim newCollection = New FixupCollection(Of OutreachOrganizationSiteToAddress)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupOutreachOrganizationSiteToAddresses
                _outreachOrganizationSiteToAddresses = newCollection
            End If
            Return _outreachOrganizationSiteToAddresses
        End Get
        Set(ByVal value As ICollection(Of OutreachOrganizationSiteToAddress))
            If (Not Object.ReferenceEquals(_outreachOrganizationSiteToAddresses, value)) Then
                Dim previousValue = TryCast(_outreachOrganizationSiteToAddresses, FixupCollection(Of OutreachOrganizationSiteToAddress))
                If (previousValue IsNot Nothing) Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupOutreachOrganizationSiteToAddresses
                End If
                _outreachOrganizationSiteToAddresses = value
                Dim newValue = TryCast(value, FixupCollection(Of OutreachOrganizationSiteToAddress))
                If (newValue IsNot Nothing) Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupOutreachOrganizationSiteToAddresses
                End If
            End If
        End Set
    End Property
    Private _outreachOrganizationSiteToAddresses As ICollection(Of OutreachOrganizationSiteToAddress)
    <DataMember>
    Public Overridable Property OutreachOrganizationHoursOfOperations() As ICollection(Of OutreachOrganizationHoursOfOperation)
        Get
            If (_outreachOrganizationHoursOfOperations Is Nothing) Then
                Dim newCollection = New FixupCollection(Of OutreachOrganizationHoursOfOperation)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupOutreachOrganizationHoursOfOperations
                _outreachOrganizationHoursOfOperations = newCollection
            End If
            Return _outreachOrganizationHoursOfOperations
        End Get
        Set(ByVal value As ICollection(Of OutreachOrganizationHoursOfOperation))
            If (Not Object.ReferenceEquals(_outreachOrganizationHoursOfOperations, value)) Then
                Dim previousValue = TryCast(_outreachOrganizationHoursOfOperations, FixupCollection(Of OutreachOrganizationHoursOfOperation))
                If (previousValue IsNot Nothing) Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupOutreachOrganizationHoursOfOperations
                End If
                _outreachOrganizationHoursOfOperations = value
                Dim newValue = TryCast(value, FixupCollection(Of OutreachOrganizationHoursOfOperation))
                If (newValue IsNot Nothing) Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupOutreachOrganizationHoursOfOperations
                End If
            End If
        End Set
    End Property
    Private _outreachOrganizationHoursOfOperations As ICollection(Of OutreachOrganizationHoursOfOperation)
    ''' <summary>
    ''' Unlike the other collections, this list is not created on demand and has no fixup handler.
    ''' It reads Nothing until assigned, and adding contacts changes nothing on them.
    ''' </summary>
    <DataMember>
    Public Overridable Property SiteOutreachOrganizationContactPersons() As IList(Of OutreachOrganizationContactPerson)
        Get
            Return _outreachOrganizationContactPersons
        End Get
        Set(ByVal value As IList(Of OutreachOrganizationContactPerson))
            If (Not Object.ReferenceEquals(_outreachOrganizationContactPersons, value)) Then
                _outreachOrganizationContactPersons = value
            End If
        End Set
    End Property
    Private _outreachOrganizationContactPersons As IList(Of OutreachOrganizationContactPerson)
#End Region

#Region " Fixup "
    ''' <summary>
    ''' When an Address is set, its ID is copied into MailingAddressID. That setter then finds
    ''' MailAddress.ID equal to the new value and keeps the object: assigning an Address with ID 12
    ''' leaves MailAddress set and MailingAddressID at 12. Setting Nothing clears the ID unless the
    ''' ID setter itself caused the change.
    ''' </summary>
    Private Sub FixupMailAddress(ByVal previousValue As Address)
        If (MailAddress IsNot Nothing) Then
            If Not Object.Equals(MailingAddressID, MailAddress.ID) Then
                MailingAddressID = MailAddress.ID
            End If
        ElseIf (Not _settingFK) Then
            MailingAddressID = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Setting TelephoneNumber to an object copies its ID, and setting it to Nothing clears
    ''' TelephoneNumberID. _settingFK only suppresses the clear while MailingAddressID is being
    ''' assigned.
    ''' </summary>
    Private Sub FixupTelephoneNumber(ByVal previousValue As Phone)
        If (TelephoneNumber IsNot Nothing) Then
            If Not Object.Equals(TelephoneNumberID, TelephoneNumber.ID) Then
                TelephoneNumberID = TelephoneNumber.ID
            End If
        ElseIf (Not _settingFK) Then
            TelephoneNumberID = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Keeps FaxNumberID in step with FaxNumber by the same rules as the telephone fixup.
    ''' </summary>
    Private Sub FixupFaxNumber(ByVal previousValue As Phone)
        If (FaxNumber IsNot Nothing) Then
            If Not Object.Equals(FaxNumberID, FaxNumber.ID) Then
                FaxNumberID = FaxNumber.ID
            End If
        ElseIf (Not _settingFK) Then
            FaxNumberID = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Added address links point at this site. Removed links are cleared only if they still
    ''' reference it, so a link already taken over by another site keeps that site.
    ''' </summary>
    Private Sub FixupOutreachOrganizationSiteToAddresses(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        If (e.NewItems IsNot Nothing) Then
            For Each item As OutreachOrganizationSiteToAddress In e.NewItems
                item.OutreachOrganizationSite = Me
            Next

        End If
        If (e.OldItems IsNot Nothing) Then
            For Each item As OutreachOrganizationSiteToAddress In e.OldItems
                If Object.ReferenceEquals(item.OutreachOrganizationSite, Me) Then
                    item.OutreachOrganizationSite = Nothing
                End If
            Next

        End If
    End Sub
    ''' <summary>
    ''' Unlike the other handlers, this stores this site's ID value, not a reference. Each added
    ''' item gets the ID current at the moment of the add, and a later change to ID does not reach
    ''' it. Removed items have their site ID cleared without checking which site they held.
    ''' </summary>
    Private Sub FixupOutreachOrganizationHoursOfOperations(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        If (e.NewItems IsNot Nothing) Then
            For Each item As OutreachOrganizationHoursOfOperation In e.NewItems
                item.OutreachOrganizationSiteID = ID
            Next

        End If
        If (e.OldItems IsNot Nothing) Then
            For Each item As OutreachOrganizationHoursOfOperation In e.OldItems
                item.OutreachOrganizationSiteID = Nothing
            Next

        End If
    End Sub
#End Region

#Region " Commands "
#End Region

#Region " Find Methods "

    ''' <summary>
    ''' Both a Nothing ID and 0 count as no type here, so the getter returns Nothing. Otherwise
    ''' Single requires exactly one matching entry in
    ''' Configuration.Current.OutreachOrganizationSiteTypes and throws on none or duplicates. Once
    ''' cached, later changes to lkOutreachOrganizationSiteTypeID are not reflected.
    ''' </summary>
    Public Property OutreachOrganizationSiteType As Tormevo.Model.Lookup.OutreachOrganizationSiteType
        Get
            If m_OutreachOrganizationSiteType Is Nothing AndAlso lkOutreachOrganizationSiteTypeID.GetValueOrDefault() <> 0 Then
                m_OutreachOrganizationSiteType = Configuration.Current.OutreachOrganizationSiteTypes.Where(Function(_Item) _Item.ID = lkOutreachOrganizationSiteTypeID).Single
            End If
            Return m_OutreachOrganizationSiteType
        End Get
        Set(value As Tormevo.Model.Lookup.OutreachOrganizationSiteType)
            m_OutreachOrganizationSiteType = value
            lkOutreachOrganizationSiteTypeID = value.ID
        End Set
    End Property

    ''' <summary>
    ''' Loaded by this site's ID on first read. If the service returns Nothing, the query runs again
    ''' on every read. The setter only replaces the cached value and saves nothing.
    ''' </summary>
    Public Overloads Property PhysicalAddress As Address
        Get
            If m_OutreachOrganizationSitePhysicalAddress Is Nothing Then
                m_OutreachOrganizationSitePhysicalAddress = DataServicesFactory.GetInventoryDataservice.GetOutreachOrganizationSitePhysicalAddress(ID)
            End If
            Return m_OutreachOrganizationSitePhysicalAddress
        End Get
        Set(value As Address)
            m_OutreachOrganizationSitePhysicalAddress = value
        End Set
    End Property

    ''' <summary>
    ''' The PhysicalAddress parameter hides the property inside this function, so the address passed
    ''' in is sent, not the cached PhysicalAddress. The site saved is Me, and the service's returned
    ''' site is what comes back.
    ''' </summary>
    Public Function InsertOrUpdateOutreachOrganizationSite(ByVal OutreachOrganizationSiteContactPersons As List(Of OutreachOrganizationContactPerson),
                                                           ByVal PhysicalAddress As Address,
                                                           ByVal HoursOfOperation As List(Of OutreachOrganizationHoursOfOperation)) As OutreachOrganizationSite
        Return DataServicesFactory.GetInventoryDataservice().InsertOrUpdateOutreachOrganizationSite(Me, OutreachOrganizationSiteContactPersons, PhysicalAddress, HoursOfOperation)
    End Function
    ''' <summary>
    ''' These shared finders forward their ID to the inventory data service and return its result
    ''' unchanged.
    ''' </summary>
    Public Shared Function GetOutreachOrganizationSiteByID(ByVal OutreachOrganizationSiteID As Integer) As OutreachOrganizationSite
        Return DataServicesFactory.GetInventoryDataservice().GetOutreachOrganizationSiteById(OutreachOrganizationSiteID)
    End Function
    Public Shared Function GetOutreachOrganizationSitesByOutreachOrgID(ByVal OutreachOrganizationID As Integer) As List(Of OutreachOrganizationSite)
        Return DataServicesFactory.GetInventoryDataservice().GetOutreachOrganizationSitesByOutreachOrgId(OutreachOrganizationID)
    End Function
    ''' <summary>
    ''' ToList builds a new list, so callers can add or remove entries without altering the
    ''' configuration's collection. The type objects in it are the same instances.
    ''' </summary>
    Public Shared Function GetOutreachOrganizationSiteTypes() As List(Of Tormevo.Model.Lookup.OutreachOrganizationSiteType)
        Dim ooSiteType = New List(Of Tormevo.Model.Lookup.OutreachOrganizationSiteType)
        ooSiteType = Configuration.Current.OutreachOrganizationSiteTypes.Select(Function(_item) _item).ToList
        Return ooSiteType
    End Function
    ''' <summary>
    ''' Calls the same service method as GetOutreachOrganizationSitesByOutreachOrgID with the same
    ''' argument, so both return the same data.
    ''' </summary>
    Public Shared Function GetOutreachOrganizationSiteByOrganizationID(ByVal OutreachOrganizationID As Integer) As List(Of OutreachOrganizationSite)
        Return DataServicesFactory.GetInventoryDataservice().GetOutreachOrganizationSitesByOutreachOrgId(OutreachOrganizationID)
    End Function

#End Region
End Class
