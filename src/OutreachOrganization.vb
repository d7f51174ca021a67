' Client-side model of an outreach organization that serializes as a data contract and passes its
' loads, searches, saves and deletes to the inventory data service returned by
' DataServicesFactory. The mail address, fax and telephone navigation properties keep their
' matching foreign-key IDs in step through Fixup methods that their setters call. The address-link
' and hours-of-operation collections are created on first read as FixupCollection instances, and
' their CollectionChanged handlers stamp each added child with this organization. The organization
' type and current physical address are resolved on demand, from the cached configuration and from
' the service, and then held in private fields.
Imports Tormevo.Framework.Model
Imports Tormevo.Framework.Data
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.Serialization
Imports Tormevo.Common.WebServices
Imports System.ServiceModel
Imports Tormevo.Model.Lookup
Imports System.Collections.Specialized

<DataContract()>
Partial Public Class OutreachOrganization
    Inherits ModelBase

    ''' <summary>
    ''' Also sent, with an address, to the duplicate search in FindDuplicateOutreachs.
    ''' </summary>
    <DataMember()>
    Public Overridable Property Name As String

    ''' <summary>
    ''' Foreign key behind OutreachOrganizationType. The getter looks the type up in
    ''' Configuration.Current from this value, and the setter writes it. Changing this ID directly
    ''' does not clear an already cached type object, so the getter keeps returning the earlier
    ''' type.
    ''' </summary>
    <DataMember()>
    Public Overridable Property lkOutreachOrganizationTypeID As Integer?

    <DataMember()>
    Public Overridable Property ContactPersonID As Integer?

    <DataMember()>
    Public Overridable Property IsMailAddressDifferent As Boolean?

    ''' <summary>
    ''' Kept in step with MailAddress by FixupMailAddress. Assigning an address overwrites this with
    ''' that address's ID, and assigning Nothing resets it to Nothing unless _settingFK is True.
    ''' </summary>
    <DataMember()>
    Public Overridable Property MailingAddressID As Integer?

    ''' <summary>
    ''' Synced from TelephoneNumber by FixupTelephoneNumber, under the same rules as
    ''' MailingAddressID.
    ''' </summary>
    <DataMember()>
    Public Overridable Property TelephoneNumberID As Integer?

    ''' <summary>
    ''' Synced from FaxNumber by FixupFaxNumber, under the same rules as MailingAddressID.
    ''' </summary>
    <DataMember()>
    Public Overridable Property FaxNumberID As Integer?

    <DataMember()>
    Public Overridable Property EmailAddress As String

    <DataMember()>
    Public Overridable Property WebsiteURL As String

    <DataMember()>
    Public Overridable Property HoursOfOperationID As Integer?

    <DataMember()>
    Public Overridable Property Comments As String

    Private _address As Address
    <DataMember()>
    Public Overridable Property MailAddress As Address
        Get
            Return _address
        End Get
        Set(value As Address)
            ' Because the check compares references, assigning the same instance again does not
            ' rerun the fixup. An ID edited by hand therefore stays until a different address
            ' object, or Nothing, is assigned.
            If Not Object.ReferenceEquals(_address, value) Then
                Dim previousValue = _address
                _address = value
                FixupMailAddress(previousValue)
            End If
        End Set
    End Property
    Private _FaxNumber As Phone
    <DataMember()>
    Public Overridable Property FaxNumber As Phone
        Get
            Return _FaxNumber
        End Get
        Set(value As Phone)
            ' Same reference guard as MailAddress, so the fax ID is resynced only when a different
            ' Phone instance is assigned.
            If Not Object.ReferenceEquals(_FaxNumber, value) Then
                Dim previousValue = _FaxNumber
                _FaxNumber = value
                FixupFaxNumber(previousValue)
            End If
        End Set
    End Property
    Private _TelephoneNumber As Phone
    <DataMember()>
    Public Overridable Property TelephoneNumber As Phone
        Get
            Return _TelephoneNumber
        End Get
        Set(value As Phone)
            If Not Object.ReferenceEquals(_TelephoneNumber, value) Then
                Dim previousValue = _TelephoneNumber
                _TelephoneNumber = value
                FixupTelephoneNumber(previousValue)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Plain list with no change handler, so sites added here are not stamped with this
    ''' organization, unlike the two FixupCollection properties below.
    ''' </summary>
    Private _outreachOrganizationSites As IList(Of OutreachOrganizationSite)
    <DataMember()>
    Public Overridable Property OutreachOrganizationSites As IList(Of OutreachOrganizationSite)
        Get
            Return _outreachOrganizationSites
        End Get
        Set(value As IList(Of OutreachOrganizationSite))
            If Not Object.ReferenceEquals(_outreachOrganizationSites, value) Then
                _outreachOrganizationSites = value
            End If
        End Set
    End Property
    Private _outreachOrganizationToAddresses As ICollection(Of OutreachOrganizationToAddress)
    ''' <summary>
    ''' Has no DataMember attribute, so under the DataContract serializer this collection is not
    ''' sent.
    ''' </summary>
    Public Overridable Property OutreachOrganizationToAddresses As ICollection(Of OutreachOrganizationToAddress)
        Get
            ' Created on first read so callers can Add without a null check. The attached handler
            ' then points each added link's OutreachOrganization at this instance.
            If _outreachOrganizationToAddresses Is Nothing Then
                Dim newCollection = New FixupCollection(Of OutreachOrganizationToAddress)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupOutreachOrganizationToAddresses
                _outreachOrganizationToAddresses = newCollection
            End If
            Return _outreachOrganizationToAddresses
        End Get
        Set(value As ICollection(Of OutreachOrganizationToAddress))
            ' Moves the handler from the old collection to the new one, so the outgoing collection
            ' no longer changes this organization. A value that is not a FixupCollection, such as
            ' a plain List, is stored with no handler, and later Adds to it are not fixed up.
            If Not Object.ReferenceEquals(_outreachOrganizationToAddresses, value) Then
                Dim previousValue = TryCast(_outreachOrganizationToAddresses, FixupCollection(Of OutreachOrganizationToAddress))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupOutreachOrganizationToAddresses
                End If
                _outreachOrganizationToAddresses = value
                Dim newValue = TryCast(value, FixupCollection(Of OutreachOrganizationToAddress))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupOutreachOrganizationToAddresses
                End If
            End If
        End Set
    End Property
    Private _outreachOrganizationHoursOfOperations As ICollection(Of OutreachOrganizationHoursOfOperation)
    <DataMember()>
    Public Overridable Property OutreachOrganizationHoursOfOperations As ICollection(Of OutreachOrganizationHoursOfOperation)
        Get
            ' Same lazy creation as the address links. Each added hours row gets this
            ' organization's ID through the handler.
            If _outreachOrganizationHoursOfOperations Is Nothing Then
                Dim newCollection = New FixupCollection(Of OutreachOrganizationHoursOfOperation)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupOutreachOrganizationHoursOfOperations
                _outreachOrganizationHoursOfOperations = newCollection
            End If
            Return _outreachOrganizationHoursOfOperations
        End Get
        Set(value As ICollection(Of OutreachOrganizationHoursOfOperation))
            If Not Object.ReferenceEquals(_outreachOrganizationHoursOfOperations, value) Then
                Dim previousValue = TryCast(_outreachOrganizationHoursOfOperations, FixupCollection(Of OutreachOrganizationHoursOfOperation))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupOutreachOrganizationHoursOfOperations
                End If
                _outreachOrganizationHoursOfOperations = value
                Dim newValue = TryCast(value, FixupCollection(Of OutreachOrganizationHoursOfOperation))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupOutreachOrganizationHoursOfOperations
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' This getter never creates a list, so it returns Nothing until a list is assigned or
    ''' deserialized. DeleteOutreachOrganizationContactPerson removes from whatever list is here.
    ''' </summary>
    Private _outreachOrganizationContactPersons As IList(Of OutreachOrganizationContactPerson)
    <DataMember()>
    Public Overridable Property OutreachOrganizationContactPersons As IList(Of OutreachOrganizationContactPerson)
        Get
            Return _outreachOrganizationContactPersons
        End Get
        Set(value As IList(Of OutreachOrganizationContactPerson))
            If Not Object.ReferenceEquals(_outreachOrganizationContactPersons, value) Then
                _outreachOrganizationContactPersons = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' When True, the Fixup methods keep the foreign-key ID after a navigation property is set to
    ''' Nothing. The constructor starts it False, so clearing a navigation property normally clears
    ''' its ID as well.
    ''' </summary>
    Private _settingFK As Boolean
    Sub New()
        Me._settingFK = False
    End Sub
    ''' <summary>
    ''' Example: assigning an Address with ID 12 while MailingAddressID is 5 sets MailingAddressID
    ''' to 12. Assigning Nothing sets it to Nothing. The previousValue argument is not read.
    ''' </summary>
    Private Sub FixupMailAddress(previousValue As Address)
        If MailAddress IsNot Nothing Then
            ' Object.Equals compares the boxed values, so an ID that already matches is not
            ' reassigned.
            If Not Object.Equals(MailingAddressID, MailAddress.ID) Then
                MailingAddressID = MailAddress.ID
            End If
        ElseIf Not Me._settingFK Then
            MailingAddressID = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Same logic as FixupMailAddress, applied to FaxNumber and FaxNumberID.
    ''' </summary>
    Private Sub FixupFaxNumber(previousValue As Phone)
        If FaxNumber IsNot Nothing Then
            If Not Object.Equals(FaxNumberID, FaxNumber.ID) Then
                FaxNumberID = FaxNumber.ID
            End If
        ElseIf Not Me._settingFK Then
            FaxNumberID = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Same logic as FixupMailAddress, applied to TelephoneNumber and TelephoneNumberID.
    ''' </summary>
    Private Sub FixupTelephoneNumber(previousValue As Phone)
        If TelephoneNumber IsNot Nothing Then
            If Not Object.Equals(TelephoneNumberID, TelephoneNumber.ID) Then
                TelephoneNumberID = TelephoneNumber.ID
            End If
        ElseIf Not Me._settingFK Then
            TelephoneNumberID = Nothing
        End If
    End Sub
    ''' <summary>
    ''' CollectionChanged handler for the address links. Each added link is pointed at this
    ''' instance. A removed link is detached only if it still points here, so a link already moved
    ''' to another organization keeps that owner.
    ''' </summary>
    Private Sub FixupOutreachOrganizationToAddresses(sender As Object, e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As OutreachOrganizationToAddress In e.NewItems
                item.OutreachOrganization = Me
            Next
        End If
        If e.OldItems IsNot Nothing Then
            For Each item As OutreachOrganizationToAddress In e.OldItems
                If item.OutreachOrganization Is Me Then
                    item.OutreachOrganization = Nothing
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Copies this organization's ID into each added row at the moment of the add. A row added
    ''' while this organization still has ID 0 keeps 0 even after the organization is saved.
    ''' </summary>
    Private Sub FixupOutreachOrganizationHoursOfOperations(sender As Object, e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As OutreachOrganizationHoursOfOperation In e.NewItems
                item.OutreachOrganizationID = Me.ID
            Next
        End If
        If e.OldItems IsNot Nothing Then
            For Each item As OutreachOrganizationHoursOfOperation In e.OldItems
            Next
        End If
    End Sub
    ''' <summary>
    ''' Applies the same ID stamping to contact persons.
    ''' </summary>
    Private Sub FixupOutreachOrganizationContactPersons(sender As Object, e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As OutreachOrganizationContactPerson In e.NewItems
                item.OutreachOrganizationID = Me.ID
            Next
        End If
        If e.OldItems IsNot Nothing Then
            For Each item As OutreachOrganizationContactPerson In e.OldItems
            Next
        End If
    End Sub
    Private m_OutreachOrganizationType As OutreachOrganizationType
    Public Property OutreachOrganizationType As OutreachOrganizationType
        Get
            If m_OutreachOrganizationType Is Nothing AndAlso Me.lkOutreachOrganizationTypeID Then
                ' Single throws if the configuration holds no type, or more than one type, with
                ' this ID.
                m_OutreachOrganizationType = Configuration.Current.OutreachOrganizationTypes.Where(Function(_Item) _Item.ID = Me.lkOutreachOrganizationTypeID).Single()
            End If
            Return m_OutreachOrganizationType
        End Get
        Set(ByVal value As OutreachOrganizationType)
            ' Setting the object also rewrites lkOutreachOrganizationTypeID, so both stay
            ' consistent, and assigning Nothing clears the ID.
            m_OutreachOrganizationType = value
            If value IsNot Nothing Then
                Me.lkOutreachOrganizationTypeID = value.ID
            Else
                Me.lkOutreachOrganizationTypeID = Nothing
            End If
        End Set
    End Property
    Private m_CurrentPhysicalAddress As Address
    Public Property CurrentPhysicalAddress As Address
        Get
            ' Fetched from the service by this organization's ID on first read and then cached. A
            ' Nothing result is not cached, so each later read calls the service again.
            If m_CurrentPhysicalAddress Is Nothing Then
                m_CurrentPhysicalAddress = DataServicesFactory.GetInventoryDataservice.GetOutreachOrganizationPhysicalAddress(Me.ID)
            End If
            Return m_CurrentPhysicalAddress
        End Get
        Set(value As Address)
            ' Assigning Nothing makes the next read fetch the address from the service again.
            m_CurrentPhysicalAddress = value
        End Set
    End Property


    ''' <summary>
    ''' The service checks the name passed in, not this instance's Name.
    ''' </summary>
    Public Function DuplicateCheck(ByVal OutreachName As String) As Boolean
        Dim ServiceClient = DataServicesFactory.GetInventoryDataservice()
        Dim IsDuplicate As Boolean = ServiceClient.DuplicateOutreachCheck(OutreachName)
        Return IsDuplicate
    End Function

    Public Function FindDuplicateOutreachs(Address As Address) As List(Of OutreachOrganization)
        Dim ServiceClient = DataServicesFactory.GetInventoryDataservice()
        ' Sends the given address with this instance's Name, so Name must be set before calling.
        Dim DuplicateOutreachs As List(Of OutreachOrganization) = ServiceClient.FindDuplicateOutreachs(Address, Name)
        Return DuplicateOutreachs
    End Function
    Public Function InsertOrUpdateOutreachOrganization(OutreachOrganizationContactPersons As List(Of OutreachOrganizationContactPerson),
                                           PhysicalAddress As Address,
                                           HoursOfOperation As List(Of OutreachOrganizationHoursOfOperation),
                                           LocalAgencies As List(Of OutreachOrganizationToClinic),
                                           Clinics As List(Of OutreachOrganizationToClinic)) As OutreachOrganization


        Dim ServiceClient = DataServicesFactory.GetInventoryDataservice()
        ' Sends this instance, with the details as separate lists, and returns the organization
        ' the service gives back. Nothing from the result is written onto Me.
        Dim organization As OutreachOrganization = ServiceClient.InsertOrUpdateOutreachOrganization(Me, OutreachOrganizationContactPersons, PhysicalAddress, HoursOfOperation, LocalAgencies, Clinics)
        Return organization
    End Function

    Public Shared Function GetOutreachOrganizationByID(ByVal OutreachOrganizationID As Integer) As OutreachOrganization
        Dim ServiceClient = DataServicesFactory.GetInventoryDataservice()
        Dim organization As OutreachOrganization
        ' Shared lookup that needs no instance. It returns whatever the service returns for the
        ' ID.
        organization = ServiceClient.GetOutreachOrganizationById(OutreachOrganizationID)
        Return organization
    End Function

    Public Shared Function GetOutreachOrganizationTypes() As List(Of OutreachOrganizationType)
        Dim ServiceClient = DataServicesFactory.GetInventoryDataservice()
        Dim OutreachOrganizationTypes As New List(Of OutreachOrganizationType)
        ' The new list created above is replaced at once by the service result.
        OutreachOrganizationTypes = ServiceClient.GetOutreachOrganizationTypes()
        Return OutreachOrganizationTypes
    End Function

    ''' <summary>
    ''' Gets all outreach organizations.
    ''' </summary>
    ''' <returns>The outreach organizations.</returns>
    Public Shared Function GetAllOutreachOrganizations() As List(Of OutreachOrganization)
        ' ToList turns the service result into a List for the declared return type.
        Return DataServicesFactory.GetInventoryDataservice.GetAllOutreachOrganizations.ToList()
    End Function
    ''' <summary>
    ''' Searches the outreach organization based on provided parameters.
    ''' </summary>
    ''' <param name="OutreachOrganizationId">The outreach organization id.</param>
    ''' <param name="OutreachOrganizationTypeId">The outreach organization type.</param>
    ''' <param name="OutreachOrganizationName">Name of the outreach organization.</param>
    ''' <param name="StateAgencyID">State Agency ID.</param>
    ''' <returns>The list of outreach organizations.</returns>
    Public Shared Function SearchOutreachOrganization(ByVal OutreachOrganizationId? As Integer, ByVal OutreachOrganizationTypeId? As Integer, ByVal OutreachOrganizationName As String, ByVal StateAgencyID? As Integer, ByVal LocalAgencies As List(Of Integer), ByVal Clinics As List(Of Integer)) As List(Of OutreachOrganizationSearchResults)
        ' Every filter is passed to the service unchanged, and the filtering happens there.
        Return DataServicesFactory.GetInventoryDataservice.SearchOutreachOrganization(OutreachOrganizationId, OutreachOrganizationTypeId, OutreachOrganizationName, StateAgencyID, LocalAgencies, Clinics)
    End Function

    Public Sub DeleteOutreachOrganizationContactPerson(ContactPerson As OutreachOrganizationContactPerson)
        ' ID 0 marks a contact person that was never stored, so only one with a nonzero ID is
        ' deleted through the service. The removal from the local list that follows runs in both
        ' cases.
        If ContactPerson IsNot Nothing AndAlso ContactPerson.ID <> 0 Then
            DataServicesFactory.GetInventoryDataservice.DeleteOutreachOrganizationContactPerson(ContactPerson)
        End If
        Try
            Me.OutreachOrganizationContactPersons.Remove(ContactPerson)
        Catch ex As Exception

        End Try
    End Sub
    Public Sub DeleteOutreachOrganizationSite(OutreachOrganizationSiteID As Integer)
        ' The site is fetched by ID first. It is deleted on the service side only when a site with
        ' a nonzero ID comes back, and that fetched instance is then removed from the local list.
        Dim OutreachOrganizationSite = DataServicesFactory.GetInventoryDataservice.GetOutreachOrganizationSiteById(OutreachOrganizationSiteID)
        If OutreachOrganizationSite IsNot Nothing AndAlso OutreachOrganizationSite.ID <> 0 Then
            DataServicesFactory.GetInventoryDataservice.DeleteOutreachOrganizationSite(OutreachOrganizationSite.ID)

        End If
        Try
            Me.OutreachOrganizationSites.Remove(OutreachOrganizationSite)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Empties the contact-person, address-link and site collections by assigning new Lists
    ''' straight to the fields. This skips the setters' handler bookkeeping and leaves the new lists
    ''' without handlers. The hours-of-operation collection is left unchanged.
    ''' </summary>
    Public Sub UnlinkDetailsForSave()
        Me._outreachOrganizationContactPersons = New List(Of OutreachOrganizationContactPerson)

        Me._outreachOrganizationToAddresses = New List(Of OutreachOrganizationToAddress)
        Me._outreachOrganizationSites = New List(Of OutreachOrganizationSite)
    End Sub

End Class
