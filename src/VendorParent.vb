' Holds a vendor parent record for persistence and data-contract serialization. It keeps each
' foreign-key ID in step with the address or phone object it refers to, and it stamps this
' record's ID onto contacts, bank infos and owners added to its collections. Navigation setters
' copy the new object's ID into the matching ID property, while ID setters drop a navigation
' object whose ID no longer matches. The shared _settingFK flag keeps those two paths from feeding
' back into each other. Loading, saving, listing and deleting all go through the vendor data
' service from DataServicesFactory, and child saves run only once this record has an ID above
' zero.
Imports System.Runtime.Serialization

Partial Public Class VendorParent
    Inherits ModelBase


    Private m_CorporateName As String
    Public Overridable Property Name() As String
        Get
            Return Me.m_CorporateName
        End Get
        Set(value As String)
            Me.m_CorporateName = value
        End Set
    End Property

    Public Overridable Property FederalTaxId As String
    Private m_MailingAddressID As Integer
    ''' <summary>
    ''' Set to True for the whole body of each of the four ID setters and reset in their Finally
    ''' blocks. FixupOfficePhone and FixupOfficeFax read it to tell a phone cleared by an ID change
    ''' from a caller setting the phone to Nothing.
    ''' </summary>
    Private _settingFK As Boolean
    Public Overridable Property MailingAddressID As Integer
        Get
            Return Me.m_MailingAddressID
        End Get
        Set(value As Integer)
            ' The Finally puts _settingFK back to False even if clearing MailingAddress throws.
            Try
                Me._settingFK = True
                ' Assigning the ID it already holds does nothing, so MailingAddress is left as it
                ' is.
                If Not Object.Equals(Me.m_MailingAddressID, value) Then
                    ' A loaded address with a different ID is dropped, while one whose ID already
                    ' equals value is kept, which is the case when FixupMailingAddress calls back
                    ' in. Example: MailingAddress.ID is 42 and the ID is set to 7, so
                    ' MailingAddress becomes Nothing and the ID becomes 7.
                    If Me.MailingAddress IsNot Nothing AndAlso Not Object.Equals(Me.MailingAddress.ID, value) Then
                        Me.MailingAddress = Nothing
                    End If
                    Me.m_MailingAddressID = value
                End If
            Finally
                Me._settingFK = False
            End Try
        End Set
    End Property
    Private m_PhysicalAddressID As Integer
    Public Overridable Property PhysicalAddressID As Integer
        Get
            Return Me.m_PhysicalAddressID
        End Get
        Set(value As Integer)
            Try
                Me._settingFK = True
                If Not Object.Equals(Me.m_PhysicalAddressID, value) Then
                    ' Same rule as MailingAddressID: a loaded physical address is kept only when
                    ' its ID equals the new value.
                    If Me.PhysicalAddress IsNot Nothing AndAlso Not Object.Equals(Me.PhysicalAddress.ID, value) Then
                        Me.PhysicalAddress = Nothing
                    End If
                    Me.m_PhysicalAddressID = value
                End If
            Finally
                Me._settingFK = False
            End Try
        End Set
    End Property

    Private m_OfficePhoneID As System.Nullable(Of Integer)
    Public Overridable Property OfficePhoneID As System.Nullable(Of Integer)
        Get
            Return Me.m_OfficePhoneID
        End Get
        Set(value As System.Nullable(Of Integer))
            Try
                Me._settingFK = True
                ' Object.Equals compares the boxed nullable values, so assigning Nothing when the
                ' ID is already Nothing counts as equal and skips the body.
                If Not Object.Equals(Me.m_OfficePhoneID, value) Then
                    ' Clearing OfficePhone here runs FixupOfficePhone while _settingFK is True, so
                    ' that fixup leaves the ID alone and the new value is stored below.
                    If Me.OfficePhone IsNot Nothing AndAlso Not Object.Equals(Me.OfficePhone.ID, value) Then
                        Me.OfficePhone = Nothing
                    End If
                    Me.m_OfficePhoneID = value
                End If
            Finally
                Me._settingFK = False
            End Try
        End Set
    End Property
    Private m_OfficeFaxNumberID As System.Nullable(Of Integer)
    Public Overridable Property OfficeFaxNumberID As System.Nullable(Of Integer)
        Get
            Return Me.m_OfficeFaxNumberID
        End Get
        Set(value As System.Nullable(Of Integer))
            Try
                Me._settingFK = True
                If Not Object.Equals(Me.m_OfficeFaxNumberID, value) Then
                    ' As with OfficePhoneID, clearing OfficeFax here does not make its fixup null
                    ' the ID being assigned.
                    If Me.OfficeFax IsNot Nothing AndAlso Not Object.Equals(Me.OfficeFax.ID, value) Then
                        Me.OfficeFax = Nothing
                    End If
                    Me.m_OfficeFaxNumberID = value
                End If
            Finally
                Me._settingFK = False
            End Try
        End Set
    End Property

    Public Overridable Property OfficeEmailAddress As String

    Public Overridable Property CommunicationPreferenceID As Integer


    Public Overridable Property IsApproved As Boolean
    Private m_CommunicationPreference As Lookup.CommunicationPreference
    Public Property CommunicationPreference As Lookup.CommunicationPreference
        Get
            ' Loaded lazily. An ID of 0 means no preference and yields Nothing; otherwise the
            ' first read looks the ID up in the configured list and caches the match. Single
            ' throws if the list holds no entry, or more than one, with that ID.
            If m_CommunicationPreference Is Nothing AndAlso Me.CommunicationPreferenceID <> 0 Then
                m_CommunicationPreference = (From _Item As Lookup.CommunicationPreference In Configuration.Current.CommunicationPreferences Where _Item.ID = Me.CommunicationPreferenceID).Single()
            End If
            ' A cached object is returned without checking it against CommunicationPreferenceID
            ' again, so changing the preference through this property's setter keeps the two
            ' consistent.
            Return m_CommunicationPreference
        End Get
        Set(ByVal value As Lookup.CommunicationPreference)
            m_CommunicationPreference = value
            ' Keeps the ID in step with the object, with 0 standing for no preference as the
            ' getter expects.
            Me.CommunicationPreferenceID = If(value Is Nothing, 0, value.ID)
        End Set
    End Property

    ''' <summary>
    ''' ByRef lets the caller's variable be replaced by the instance the data service returns, which
    ''' is also the return value.
    ''' </summary>
    Public Function InsertOrUpdateVendorContactPerson(ByRef VendorContactPerson As VendorContactPerson) As VendorContactPerson
        ' Only a parent with a positive ID can own a contact; otherwise the contact comes back
        ' unchanged and nothing is written.
        If Me.ID > 0 Then
            VendorContactPerson.VendorParentID = Me.ID
            VendorContactPerson = DataServicesFactory.GetVendorDataservice().InsertOrUpdateVendorContactPerson(VendorContactPerson)
        End If
        Return VendorContactPerson
    End Function

    Public Sub DeleteVendorContact(ByVal VendorContactPerson As VendorContactPerson)
        ' An ID of 0 marks a contact that was never saved, so there is no row to delete and the
        ' service is not called.
        If Not VendorContactPerson.ID = 0 Then
            DataServicesFactory.GetVendorDataservice().DeleteVendorContactPerson(VendorContactPerson.ID)
        End If
    End Sub


    Public Function InsertOrUpdateVendorParentOwner(ByRef VendorParentOwner As VendorParentOwner) As VendorParentOwner
        ' Same rule as for contacts: owners are saved, and their variable is replaced, only once
        ' this parent has a positive ID.
        If Me.ID > 0 Then
            VendorParentOwner.VendorParentID = Me.ID
            VendorParentOwner = DataServicesFactory.GetVendorDataservice().InsertOrUpdateVendorParentOwner(VendorParentOwner)
        End If
        Return VendorParentOwner
    End Function

    Public Sub DeleteVendorParentOwner(ByVal VendorParentOwner As VendorParentOwner)
        ' Owners with ID 0 were never saved, so no delete is sent.
        If Not VendorParentOwner.ID = 0 Then
            DataServicesFactory.GetVendorDataservice().DeleteVendorParentOwner(VendorParentOwner.ID)
        End If
    End Sub

    Private m_MailingAddress As Address
    Public Overridable Property MailingAddress() As Address
        Get
            Return Me.m_MailingAddress
        End Get
        Set(value As Address)
            ' Compared by reference, so assigning the same instance again does not rerun the
            ' fixup.
            If Not ((Me.m_MailingAddress) Is value) Then
                Dim previousValue As Address = Me.m_MailingAddress
                Me.m_MailingAddress = value
                ' Pushes the new address's ID into MailingAddressID.
                Me.FixupMailingAddress(previousValue)
            End If
        End Set
    End Property

    Private m_PhysicalAddress As Address
    Public Overridable Property PhysicalAddress() As Address
        Get
            Return Me.m_PhysicalAddress
        End Get
        Set(value As Address)
            If Not ((Me.m_PhysicalAddress) Is value) Then
                Dim previousValue As Address = Me.m_PhysicalAddress
                Me.m_PhysicalAddress = value
                ' Pushes the new address's ID into PhysicalAddressID.
                Me.FixupPhysicalAddress(previousValue)
            End If
        End Set
    End Property
    Private m_OfficePhone As Phone
    Public Overridable Property OfficePhone() As Phone
        Get
            Return Me.m_OfficePhone
        End Get
        Set(value As Phone)
            If Not ((Me.m_OfficePhone) Is value) Then
                Dim previousValue As Phone = Me.m_OfficePhone
                Me.m_OfficePhone = value
                ' Syncs OfficePhoneID, or clears it when the phone was set to Nothing directly.
                Me.FixupOfficePhone(previousValue)
            End If
        End Set
    End Property

    Private m_OfficeFax As Phone
    Public Overridable Property OfficeFax() As Phone
        Get
            Return Me.m_OfficeFax
        End Get
        Set(value As Phone)
            If Not ((Me.m_OfficeFax) Is value) Then
                Dim previousValue As Phone = Me.m_OfficeFax
                Me.m_OfficeFax = value
                ' Syncs OfficeFaxNumberID the same way as the office phone.
                Me.FixupOfficeFax(previousValue)
            End If
        End Set
    End Property

    Private m_VendorContactPersons As ICollection(Of VendorContactPerson)
    ''' <summary>
    ''' DataMember marks the collection for data-contract serialization.
    ''' </summary>
    <DataMember>
    Public Overridable Property VendorContactPersons() As ICollection(Of VendorContactPerson)
        Get
            ' Created on first read and hooked to FixupVendorContactPersons, so contacts added
            ' afterwards get this parent's ID.
            If (Me.m_VendorContactPersons Is Nothing) Then
                Dim newCollection As FixupCollection(Of VendorContactPerson) = New FixupCollection(Of VendorContactPerson)()
                AddHandler newCollection.CollectionChanged, AddressOf Me.FixupVendorContactPersons
                Me.m_VendorContactPersons = newCollection
            End If

            Return Me.m_VendorContactPersons
        End Get
        Set(value As ICollection(Of VendorContactPerson))
            If Not ((Me.m_VendorContactPersons) Is value) Then
                ' The handler is detached from a replaced FixupCollection, so later changes to it
                ' no longer stamp this parent.
                Dim oldCollection As FixupCollection(Of VendorContactPerson) = TryCast(Me.m_VendorContactPersons, FixupCollection(Of VendorContactPerson))
                If (Not (oldCollection) Is Nothing) Then
                    RemoveHandler oldCollection.CollectionChanged, AddressOf Me.FixupVendorContactPersons
                End If

                Me.m_VendorContactPersons = value
                ' Only a FixupCollection gets the handler; any other ICollection is stored as
                ' given, and items added to it are not stamped.
                Dim newCollection As FixupCollection(Of VendorContactPerson) = TryCast(value, FixupCollection(Of VendorContactPerson))
                If (Not (newCollection) Is Nothing) Then
                    AddHandler newCollection.CollectionChanged, AddressOf Me.FixupVendorContactPersons
                End If
            End If
        End Set
    End Property

    Private m_CorporateBankInfoes As ICollection(Of CorporateBankInfo)
    <DataMember>
    Public Overridable Property CorporateBankInfoes() As ICollection(Of CorporateBankInfo)
        Get
            ' Lazily created and hooked to FixupCompanyBankInfoes, so added bank infos get this
            ' parent's ID.
            If (Me.m_CorporateBankInfoes Is Nothing) Then
                Dim newCollection As FixupCollection(Of CorporateBankInfo) = New FixupCollection(Of CorporateBankInfo)()
                AddHandler newCollection.CollectionChanged, AddressOf Me.FixupCompanyBankInfoes
                Me.m_CorporateBankInfoes = newCollection
            End If

            Return Me.m_CorporateBankInfoes
        End Get
        Set(value As ICollection(Of CorporateBankInfo))
            ' Same swap rule as VendorContactPersons: unhook the old FixupCollection, then hook
            ' the new one only if it is a FixupCollection.
            If Not ((Me.m_CorporateBankInfoes) Is value) Then
                Dim oldCollection As FixupCollection(Of CorporateBankInfo) = TryCast(Me.m_CorporateBankInfoes, FixupCollection(Of CorporateBankInfo))
                If (Not (oldCollection) Is Nothing) Then
                    RemoveHandler oldCollection.CollectionChanged, AddressOf Me.FixupCompanyBankInfoes
                End If

                Me.m_CorporateBankInfoes = value
                Dim newCollection As FixupCollection(Of CorporateBankInfo) = TryCast(value, FixupCollection(Of CorporateBankInfo))
                If (Not (newCollection) Is Nothing) Then
                    AddHandler newCollection.CollectionChanged, AddressOf Me.FixupCompanyBankInfoes
                End If
            End If
        End Set
    End Property

    Private m_VendorParentOwners As ICollection(Of VendorParentOwner)
    <DataMember>
    Public Overridable Property VendorParentOwners() As ICollection(Of VendorParentOwner)
        Get
            ' Lazily created and hooked to FixupVendorParentOwners.
            If (Me.m_VendorParentOwners Is Nothing) Then
                Dim newCollection As FixupCollection(Of VendorParentOwner) = New FixupCollection(Of VendorParentOwner)()
                AddHandler newCollection.CollectionChanged, AddressOf Me.FixupVendorParentOwners
                Me.m_VendorParentOwners = newCollection
            End If

            Return Me.m_VendorParentOwners
        End Get
        Set(value As ICollection(Of VendorParentOwner))
            ' Same handler swap as the other two collections.
            If Not ((Me.m_VendorParentOwners) Is value) Then
                Dim oldCollection As FixupCollection(Of VendorParentOwner) = TryCast(Me.m_VendorParentOwners, FixupCollection(Of VendorParentOwner))
                If (Not (oldCollection) Is Nothing) Then
                    RemoveHandler oldCollection.CollectionChanged, AddressOf Me.FixupVendorParentOwners
                End If

                Me.m_VendorParentOwners = value
                Dim newCollection As FixupCollection(Of VendorParentOwner) = TryCast(value, FixupCollection(Of VendorParentOwner))
                If (Not (newCollection) Is Nothing) Then
                    AddHandler newCollection.CollectionChanged, AddressOf Me.FixupVendorParentOwners
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' A non-null address whose ID differs from MailingAddressID sets that ID through its property,
    ''' and the ID setter then keeps the address because the IDs match. Example: an address with ID
    ''' 42 assigned while the ID is 7 leaves both at 42. Setting the address to Nothing leaves the
    ''' integer ID as it was.
    ''' </summary>
    Private Sub FixupMailingAddress(ByVal previousValue As Address)
        If (Not Me.MailingAddress Is Nothing) Then
            If Not Object.Equals(Me.MailingAddressID, Me.MailingAddress.ID) Then
                Me.MailingAddressID = Me.MailingAddress.ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as FixupMailingAddress: copies a non-null physical address's ID, and a Nothing address
    ''' leaves PhysicalAddressID unchanged.
    ''' </summary>
    Private Sub FixupPhysicalAddress(ByVal previousValue As Address)
        If (Not Me.PhysicalAddress Is Nothing) Then
            If Not Object.Equals(Me.PhysicalAddressID, Me.PhysicalAddress.ID) Then
                Me.PhysicalAddressID = Me.PhysicalAddress.ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike the address fixups, a Nothing phone also clears the nullable OfficePhoneID, but only
    ''' when a caller set OfficePhone directly. When the ID setter cleared the phone, _settingFK is
    ''' True and the ID being stored is kept. Example: setting OfficePhone to Nothing while the ID
    ''' is 5 leaves OfficePhoneID as Nothing.
    ''' </summary>
    Private Sub FixupOfficePhone(ByVal previousValue As Phone)
        If (Not Me.OfficePhone Is Nothing) Then
            If Not Object.Equals(Me.OfficePhoneID, Me.OfficePhone.ID) Then
                Me.OfficePhoneID = Me.OfficePhone.ID
            End If
        ElseIf Not Me._settingFK Then
            Me.OfficePhoneID = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Mirrors FixupOfficePhone for the fax, using OfficeFaxNumberID.
    ''' </summary>
    Private Sub FixupOfficeFax(ByVal previousValue As Phone)
        If (Not Me.OfficeFax Is Nothing) Then
            If Not Object.Equals(Me.OfficeFaxNumberID, Me.OfficeFax.ID) Then
                Me.OfficeFaxNumberID = Me.OfficeFax.ID
            End If
        ElseIf Not Me._settingFK Then
            Me.OfficeFaxNumberID = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Handles CollectionChanged for VendorContactPersons. Each added contact takes whatever Me.ID
    ''' holds at that moment, so contacts added before this parent is saved keep that earlier value.
    ''' </summary>
    Private Sub FixupVendorContactPersons(sender As Object, e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
        If (Not e.NewItems Is Nothing) Then
            For Each item As VendorContactPerson In e.NewItems
                item.VendorParentID = Me.ID
            Next
        End If

        If (Not e.OldItems Is Nothing) Then
            For Each item As VendorContactPerson In e.OldItems
            Next
        End If
    End Sub
    ''' <summary>
    ''' Stamps each added bank info with the current Me.ID, under the same timing rule as contacts.
    ''' </summary>
    Private Sub FixupCompanyBankInfoes(sender As Object, e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
        If (Not e.NewItems Is Nothing) Then
            For Each item As CorporateBankInfo In e.NewItems
                item.VendorParentID = Me.ID
            Next
        End If

        If (Not e.OldItems Is Nothing) Then
            For Each item As CorporateBankInfo In e.OldItems
            Next
        End If
    End Sub

    ''' <summary>
    ''' Stamps each added owner with the current Me.ID.
    ''' </summary>
    Private Sub FixupVendorParentOwners(sender As Object, e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
        If (Not e.NewItems Is Nothing) Then
            For Each item As VendorParentOwner In e.NewItems
                item.VendorParentID = Me.ID
            Next
        End If

        If (Not e.OldItems Is Nothing) Then
            For Each item As VendorParentOwner In e.OldItems
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the data service's result rather than Me, so callers should continue with the
    ''' returned object.
    ''' </summary>
    Public Function Save() As VendorParent
        Return DataServicesFactory.GetVendorDataservice().InsertOrUpdateVendorParent(Me)
    End Function

    ''' <summary>
    ''' Fetches every vendor parent, approved or not, and keeps only those whose IsApproved is True.
    ''' </summary>
    Public Shared Function GetvendorParentAll() As List(Of VendorParent)
        Return GetVendorParentAllWithUnapproved.Where(Function(_I) _I.IsApproved).ToList()
    End Function
    ''' <summary>
    ''' The unfiltered list, straight from the data service.
    ''' </summary>
    Public Shared Function GetVendorParentAllWithUnapproved() As List(Of VendorParent)
        Return DataServicesFactory.GetVendorDataservice().GetVendorParentAll()
    End Function
    Public Shared Function GetVendorParentExistingMatches(ByVal VendorParentID As Integer) As List(Of VendorParent)
        Return DataServicesFactory.GetVendorDataservice().GetVendorParentExistingMatches(VendorParentID)
    End Function

    ''' <summary>
    ''' Delegates the lookup by ID to the vendor data service.
    ''' </summary>
    Public Shared Function GetVendorParent(ByVal VendorParentID As Integer) As VendorParent
        Return DataServicesFactory.GetVendorDataservice().GetVendorParent(VendorParentID)
    End Function
    Public Shared Function GetVendorParentVendors(ByVal VendorParentID As Integer) As List(Of Vendor)
        Return DataServicesFactory.GetVendorDataservice().GetVendorParentVendors(VendorParentID)
    End Function
    Public Shared Function GetVendorParentVendorSortFields(ByVal VendorParentID As Integer) As List(Of String)
        Return DataServicesFactory.GetVendorDataservice().GetVendorParentVendorSortFields(VendorParentID)
    End Function
    ''' <summary>
    ''' Which records are deleted is decided entirely inside the vendor data service.
    ''' </summary>
    Public Shared Sub DeleteUnapprovedAndUnassociatedVendorParents()
        DataServicesFactory.GetVendorDataservice().DeleteUnapprovedAndUnassociatedVendorParents()
    End Sub

End Class
