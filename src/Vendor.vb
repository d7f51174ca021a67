' Defines the serializable Vendor entity: its stored columns, its links to related records, and
' the rules that decide which authorization actions are open. Each foreign-key ID property and its
' navigation object keep each other in step. An ID setter drops a navigation object whose ID no
' longer matches, and a navigation setter runs a Fixup routine that copies the object's ID back,
' guarded by the shared _settingFK flag. Child collections are created on first read as
' FixupCollection instances whose CollectionChanged handlers point added items at this vendor and
' release removed ones. Derived data such as the WIC ID, the current authorization, the physical
' address and high-risk status is loaded on first read through the vendor data service and cached
' in private fields. Shared members wrap data service calls for search, duplicate checks, WIC ID
' lookup dictionaries, peer group evaluation and the background EBT update.
#Region " Imports "

Imports Services = System.ServiceModel.Description
Imports System.Runtime.Serialization
Imports System.Collections.Specialized
Imports System.Threading.Tasks
Imports Factories = Tormevo.Model.DataServicesFactory

#End Region

<DataContract()>
Partial Public Class Vendor
    Inherits ModelBase

#Region " Properties "

    ''' <summary>
    ''' Plain serialized value with no setter logic. InsertVendorToVendorOwner takes its own
    ''' PercentOwned argument and writes that onto the link row, so this property is not read there.
    ''' </summary>
    <DataMember()>
    Public Property PercentOwned As Integer

#Region "    FK Properties "
    ''' <summary>
    ''' Name is what both duplicate checks send to the data service, together with the vendor's ID
    ''' and an address.
    ''' </summary>
    <DataMember()>
    Public Overridable Property Name As String

    ''' <summary>
    ''' Numeric form of the application number; ApplicationId prefixes it with "A" for display.
    ''' </summary>
    <DataMember()>
    Public Overridable Property ApplicationIdentifier As Integer

    ''' <summary>
    ''' SNAPIDCheck and DuplicateSNAPIDCheck send this value, together with the vendor's ID, to the
    ''' data service.
    ''' </summary>
    <DataMember()>
    Public Overridable Property VendorSNAPId As String
    <DataMember()>
    Public Overridable Property FederalTaxId As String

    <DataMember()>
    Public Overridable Property StateTaxId As String

    <DataMember()>
    Public Overridable Property FoodPermitNumber As String

    ''' <summary>
    ''' The VendorStoreType getter resolves its lookup object from this ID and treats 0 as "not
    ''' set", returning Nothing instead of searching the configuration list.
    ''' </summary>
    <DataMember()>
    Public Overridable Property VendorStoreTypeID As Integer

    ''' <summary>
    ''' Read by the VendorOwnershipType getter in the same way; 0 means no lookup is resolved.
    ''' </summary>
    <DataMember()>
    Public Overridable Property VendorOwnershipTypeID As Integer

    ''' <summary>
    ''' No fixup links this ID to the VendorParent navigation property declared further down, so
    ''' setting one leaves the other as it was.
    ''' </summary>
    <DataMember()>
    Public Overridable Property VendorParentID As System.Nullable(Of Integer)

    ''' <summary>
    ''' Written by the LocalAgency setter. Assigning this ID directly does not clear or reload the
    ''' cached LocalAgency object.
    ''' </summary>
    <DataMember()>
    Public Overridable Property LocalAgencyID As System.Nullable(Of Integer)

    <DataMember()>
    Public Overridable Property LastMonitoringVisitPerformed As System.Nullable(Of Date)

    <DataMember()>
    Public Overridable Property MonitoringVisitReminderGroupCode As System.Nullable(Of Integer)

    ''' <summary>
    ''' A separate column from VendorStoreTypeID. The VendorStoreType lookup reads
    ''' VendorStoreTypeID, not this value.
    ''' </summary>
    <DataMember()>
    Public Overridable Property ctVendorStoreTypeID As Integer


    ''' <summary>
    ''' A separate column from VendorOwnershipTypeID. The VendorOwnershipType lookup does not read
    ''' this value.
    ''' </summary>
    <DataMember()>
    Public Overridable Property lkVendorOwnershipTypeID As Integer

    ''' <summary>
    ''' Can also be changed in storage through the shared UpdateVendorCommentThreadID. That call
    ''' does not touch this property on an instance that is already loaded.
    ''' </summary>
    <DataMember()>
    Public Overridable Property CommentThreadID As System.Nullable(Of Integer)


    <DataMember()>
    Public Overridable Property DoNotContact As System.Nullable(Of Boolean)

    ''' <summary>
    ''' Nullable, unlike the two probation flags below, so "not decided" is distinct from False.
    ''' SearchVendors passes a nullable Probationable value into the search filter.
    ''' </summary>
    <DataMember()>
    Public Overridable Property Probationable As System.Nullable(Of Boolean)

    ''' <summary>
    ''' Non-nullable, so a new vendor starts with False until set.
    ''' </summary>
    <DataMember()>
    Public Overridable Property FirstProbationSent As Boolean


    <DataMember()>
    Public Overridable Property SecondProbationSent As Boolean


    <DataMember()>
    Public Overridable Property ParentFederalTaxID As String

#End Region

    ''' <summary>
    ''' The getter only returns the cached object and never loads it. The setter keeps LocalAgencyID
    ''' in step with the object assigned.
    ''' </summary>
    <DataMember()>
    Public Property LocalAgency As LocalAgency
        Get
            Return m_LocalAgency
        End Get
        Set(value As LocalAgency)
            m_LocalAgency = value
            ' Assigning Nothing clears the ID too, so the pair never disagrees after a set through
            ' this property.
            If (value IsNot Nothing) Then
                LocalAgencyID = value.ID
            Else
                LocalAgencyID = Nothing
            End If
        End Set
    End Property
    ''' <summary>
    ''' Backing store for LocalAgency; it is filled only through the setter.
    ''' </summary>
    Private m_LocalAgency As LocalAgency

#End Region

#Region "FK Navigation Properties "

    ''' <summary>
    ''' Backing store for MailingAddressID. It is written by the ID setter and, indirectly, by
    ''' FixupMailingAddress and FixupAddress.
    ''' </summary>
    Private m_MailingAddressID As System.Nullable(Of Integer)
    ''' <summary>
    ''' True only while one of the three FK ID setters is running. When such a setter sets a
    ''' navigation object to Nothing, the matching Fixup sees this flag and does not write Nothing
    ''' back into the ID being assigned.
    ''' </summary>
    Private _settingFK As Boolean
    ''' <summary>
    ''' Gets or sets the Address for a Vendor.
    ''' </summary>
    ''' <remarks>
    ''' One-to-one related to the Vendor.MailingAddressID foreign key column, which references the Address.ID primary key column in the table.
    ''' </remarks>
    <DataMember()>
    Public Overridable Property MailingAddressID As System.Nullable(Of Integer)
        Get
            Return m_MailingAddressID
        End Get
        Set(value As System.Nullable(Of Integer))
            ' Try/Finally makes sure _settingFK is reset even if clearing the navigation object
            ' throws. A flag left True would stop later Nothing assignments from clearing their
            ' IDs.
            Try
                _settingFK = True
                ' Object.Equals compares the boxed nullable values, so setting the same number, or
                ' Nothing over Nothing, changes nothing and runs no fixup.
                If Not Object.Equals(m_MailingAddressID, value) Then
                    ' The loaded address is dropped only when its ID disagrees with the new value.
                    ' Example: MailingAddress.ID is 5 and the value changes from 5 to 7, so
                    ' MailingAddress is set to Nothing; FixupMailingAddress then sees _settingFK
                    ' True and leaves the ID alone; the field then becomes 7.
                    If (MailingAddress IsNot Nothing AndAlso Not Object.Equals(MailingAddress.ID, value)) Then
                        MailingAddress = Nothing
                    End If
                    ' The field is written after the navigation object is cleared, so the Fixup
                    ' triggered above still sees the old ID and does not loop back into this
                    ' setter.
                    m_MailingAddressID = value

                End If
            Finally
                _settingFK = False
            End Try
        End Set

    End Property

    ''' <summary>
    ''' Plain serialized flag; no property in this class reads it.
    ''' </summary>
    <DataMember()>
    Public Overridable Property IsMailingAddressDifferent As System.Nullable(Of Boolean)

    ''' <summary>
    ''' Backing store for FaxNumberID. Both FaxNumber, through FixupFaxNumber, and Phone1, through
    ''' FixupPhone1, write to it.
    ''' </summary>
    Private m_FaxNumberID As System.Nullable(Of Integer)
    ''' <summary>
    ''' Gets or sets the Phone for a Vendor.
    ''' </summary>
    ''' <remarks>
    ''' One-to-one related to the Vendor_FK_00 foreign key column, which references the Phone.ID primary key column in the table, represents the fax number.
    ''' </remarks>
    <DataMember()>
    Public Overridable Property FaxNumberID As System.Nullable(Of Integer)
        Get
            Return m_FaxNumberID
        End Get
        Set(value As System.Nullable(Of Integer))
            Try
                _settingFK = True
                ' Same guard as MailingAddressID: an unchanged value is ignored.
                If Not Object.Equals(m_FaxNumberID, value) Then
                    ' Only FaxNumber is compared here. Phone1, which also feeds this ID, is not
                    ' examined by this setter.
                    If (FaxNumber IsNot Nothing AndAlso Not Object.Equals(FaxNumber.ID, value)) Then
                        FaxNumber = Nothing
                    End If
                    ' Stored after the navigation object is cleared, for the same reason as in
                    ' MailingAddressID.
                    m_FaxNumberID = value
                End If
            Finally
                _settingFK = False
            End Try
        End Set

    End Property

    ''' <summary>
    ''' Backing store for PhoneID, kept in step with the Phone navigation property.
    ''' </summary>
    Private m_PhoneID As System.Nullable(Of Integer)
    ''' <summary>
    ''' Gets or sets the Phone for a Vendor.
    ''' </summary>
    ''' <remarks>
    ''' One-to-one related to the Vendor_FK foreign key column, which references the Phone.ID primary key column in the table, represents the business phone number.
    ''' </remarks>
    <DataMember()>
    Public Overridable Property PhoneID As System.Nullable(Of Integer)
        Get
            Return m_PhoneID
        End Get
        Set(value As System.Nullable(Of Integer))
            Try
                _settingFK = True
                ' Repeats the MailingAddressID pattern: ignore an unchanged value, drop a Phone
                ' whose ID disagrees, then store the value, with _settingFK set throughout.
                If Not Object.Equals(m_PhoneID, value) Then
                    If (Phone IsNot Nothing AndAlso Not Object.Equals(Phone.ID, value)) Then
                        Phone = Nothing
                    End If
                    m_PhoneID = value
                End If
            Finally
                _settingFK = False
            End Try
        End Set

    End Property


    ''' <summary>
    ''' Gets or sets a collection of EducationalBuy for a Vendor.
    ''' </summary>
    ''' <remarks>
    ''' One-to-many related to the EducationalBuy.VendorID foreign key column, which references the Vendor.ID primary key column in the table.
    ''' </remarks>
    Public Overridable Property EducationalBuys As ICollection(Of EducationalBuy)
        Get
            ' Created on first read with FixupEducationalBuys attached, so items added through
            ' this getter are pointed at the vendor. The property has no DataMember attribute, so
            ' it is not serialized.
            If _EducationalBuys Is Nothing Then
                Dim newCollection = New FixupCollection(Of EducationalBuy)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupEducationalBuys
                _EducationalBuys = newCollection
            End If
            Return _EducationalBuys
        End Get
        Set(ByVal value As ICollection(Of EducationalBuy))
            ' The handler moves from the old collection to the new one. Only a FixupCollection
            ' raises CollectionChanged here, so a plain collection assigned through this setter
            ' gets no fixup on later adds.
            If Not ReferenceEquals(_EducationalBuys, value) Then
                Dim previousValue = TryCast(_EducationalBuys, FixupCollection(Of EducationalBuy))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupEducationalBuys
                End If

                ' Stored even when the value is not a FixupCollection or is Nothing. The getter
                ' replaces a Nothing with a fresh FixupCollection on the next read.
                _EducationalBuys = value
                Dim newValue = TryCast(value, FixupCollection(Of EducationalBuy))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupEducationalBuys
                End If

            End If
        End Set
    End Property
    Private _EducationalBuys As ICollection(Of EducationalBuy)

    ''' <summary>
    ''' Plain backing field with no lookup or formatting; the value is whatever was assigned.
    ''' </summary>
    <DataMember()>
    Public Overridable Property VendorSortField As String
        Get
            Return m_VendorSortField
        End Get
        Set
            m_VendorSortField = Value
        End Set
    End Property
    Private m_VendorSortField As String


    ''' <summary>
    ''' Auto-property with no fixup, independent of VendorParentID.
    ''' </summary>
    <DataMember()>
    Public Overridable Property VendorParent As VendorParent

    ''' <summary>
    ''' Gets or sets the Address for a Vendor.
    ''' </summary>
    ''' <remarks>
    ''' One-to-one related to the Vendor.MailingAddressID foreign key column, which references the Address.ID primary key column in the table.
    ''' </remarks>
    <DataMember()>
    Public Overridable Property MailingAddress As Address
        Get
            ' Returns only what was assigned or deserialized; no data service call is made.
            Return m_MailingAddress
        End Get
        Set(value As Address)
            ' Compared by reference, so assigning a different Address object with the same ID
            ' still replaces the field and runs the fixup.
            If Not ReferenceEquals(m_MailingAddress, value) Then
                Dim previousValue As Address = m_MailingAddress
                m_MailingAddress = value
                ' FixupMailingAddress copies the new address's ID into MailingAddressID. Because
                ' that ID equals the address's own ID, the ID setter keeps this object instead of
                ' clearing it.
                FixupMailingAddress(previousValue)

            End If
        End Set
    End Property
    Private m_MailingAddress As Address

    ''' <summary>
    ''' Gets or sets the Phone for a Vendor.
    ''' </summary>
    ''' <remarks>
    ''' One-to-one related to the Vendor_FK_00 foreign key column, which references the Phone.ID primary key column in the table, represents the fax number.
    ''' </remarks>
    <DataMember()>
    Public Overridable Property FaxNumber As Phone
        Get
            ' Returns the assigned object only; it is never loaded here.
            Return m_FaxNumber
        End Get
        Set(value As Phone)
            If Not ReferenceEquals(m_FaxNumber, value) Then
                Dim previousValue As Phone = m_FaxNumber
                m_FaxNumber = value
                ' FixupFaxNumber writes FaxNumber.ID into FaxNumberID, or clears it when FaxNumber
                ' became Nothing outside an FK setter.
                FixupFaxNumber(previousValue)
            End If

        End Set
    End Property
    Private m_FaxNumber As Phone
    ''' <summary>
    ''' Gets or sets the Phone for a Vendor.
    ''' </summary>
    ''' <remarks>
    ''' One-to-one related to the Vendor_FK foreign key column, which references the Phone.ID primary key column in the table, represents the business phone number.
    ''' </remarks>
    <DataMember()>
    Public Overridable Property Phone As Phone
        Get

            ' Returns the assigned object only.
            Return m_Phone
        End Get
        Set(value As Phone)
            If Not ReferenceEquals(m_Phone, value) Then
                Dim previousValue As Phone = m_Phone
                m_Phone = value
                ' FixupPhone syncs PhoneID from the new Phone, following the same rules as
                ' FixupMailingAddress.
                FixupPhone(previousValue)

            End If
        End Set
    End Property
    Private m_Phone As Phone

    ''' <summary>
    ''' Gets or sets a collection of all VendorContactPersons associated with the Vendor.
    ''' </summary>
    ''' <remarks>
    ''' One-to-many related to the VendorToContactPerson.VendorID foreign key column, which references the Vendor.ID primary key column in the table.
    ''' </remarks>
    <DataMember()>
    Public Overridable Property VendorContactPersons As ICollection(Of VendorContactPerson)
        Get
            ' A fresh FixupCollection is created only when nothing was assigned or deserialized
            ' into the field.
            If m_VendorContactPersons Is Nothing Then
                Dim newCollection = New FixupCollection(Of VendorContactPerson)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupVendorContactPersons
                m_VendorContactPersons = newCollection
            End If
            Return m_VendorContactPersons
        End Get
        Set(ByVal value As ICollection(Of VendorContactPerson))
            ' Same handler swap as EducationalBuys: unhook the old FixupCollection, hook the new
            ' one if it is a FixupCollection.
            If Not ReferenceEquals(m_VendorContactPersons, value) Then
                Dim previousValue = TryCast(m_VendorContactPersons, FixupCollection(Of VendorContactPerson))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupVendorContactPersons
                End If

                m_VendorContactPersons = value
                Dim newValue = TryCast(value, FixupCollection(Of VendorContactPerson))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupVendorContactPersons
                End If

            End If
        End Set
    End Property
    Private m_VendorContactPersons As ICollection(Of VendorContactPerson)


    ''' <summary>
    ''' Gets or sets a collection of VendorToPhysicalAddress for a Vendor.
    ''' </summary>
    ''' <remarks>
    ''' One-to-many related to the VendorToPhysicalAddress.VendorID foreign key column, which references the Vendor.ID primary key column in the table.
    ''' </remarks>
    Public Overridable Property VendorToPhysicalAddresses As ICollection(Of VendorToPhysicalAddress)
        Get
            ' Lazily created. Added items get their Vendor navigation set to this instance by
            ' FixupVendorToPhysicalAddresses.
            If m_VendorToPhysicalAddresses Is Nothing Then
                Dim newCollection = New FixupCollection(Of VendorToPhysicalAddress)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupVendorToPhysicalAddresses
                m_VendorToPhysicalAddresses = newCollection
            End If
            Return m_VendorToPhysicalAddresses
        End Get
        Set(ByVal value As ICollection(Of VendorToPhysicalAddress))
            ' Handler swap on replacement, as for the other child collections.
            If Not ReferenceEquals(m_VendorToPhysicalAddresses, value) Then
                Dim previousValue = TryCast(m_VendorToPhysicalAddresses, FixupCollection(Of VendorToPhysicalAddress))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupVendorToPhysicalAddresses
                End If

                m_VendorToPhysicalAddresses = value
                Dim newValue = TryCast(value, FixupCollection(Of VendorToPhysicalAddress))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupVendorToPhysicalAddresses
                End If

            End If
        End Set
    End Property

    Private m_VendorToPhysicalAddresses As ICollection(Of VendorToPhysicalAddress)

    Public Overridable Property InventorySurveys As ICollection(Of InventorySurvey)
        Get
            ' Lazy creation for inventory surveys, hooked to FixupInventorySurveys.
            If m_InventorySurveyes Is Nothing Then
                Dim newCollection = New FixupCollection(Of InventorySurvey)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupInventorySurveys
                m_InventorySurveyes = newCollection
            End If
            Return m_InventorySurveyes
        End Get
        Set(ByVal value As ICollection(Of InventorySurvey))
            ' Handler swap on replacement; a non-FixupCollection value is stored without a
            ' handler.
            If Not ReferenceEquals(m_InventorySurveyes, value) Then
                Dim previousValue = TryCast(m_InventorySurveyes, FixupCollection(Of InventorySurvey))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupInventorySurveys
                End If

                m_InventorySurveyes = value
                Dim newValue = TryCast(value, FixupCollection(Of InventorySurvey))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupInventorySurveys
                End If

            End If
        End Set
    End Property
    Private m_InventorySurveyes As ICollection(Of InventorySurvey)

    ''' <summary>
    ''' Gets or sets a collection of VendorToVendorOwner for a Vendor.
    ''' </summary>
    ''' <remarks>
    ''' One-to-many related to the VendorToVendorOwner.VendorID foreign key column, which references the Vendor.ID primary key column in the table.
    ''' </remarks>
    Public Overridable Property VendorToVendorOwners As IList(Of VendorToVendorOwner)
        Get
            ' Typed as IList but filled with a FixupCollection, so both
            ' InsertVendorToVendorOwner's Add and DeleteVendorOwner's lookup go through this list.
            If m_VendorToVendorOwners Is Nothing Then
                Dim newCollection = New FixupCollection(Of VendorToVendorOwner)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupVendorToVendorOwners
                m_VendorToVendorOwners = newCollection
            End If
            Return m_VendorToVendorOwners
        End Get
        Set(ByVal value As IList(Of VendorToVendorOwner))
            ' Handler swap on replacement; the previous list's handler is removed before the field
            ' changes.
            If Not ReferenceEquals(m_VendorToVendorOwners, value) Then
                Dim previousValue = TryCast(m_VendorToVendorOwners, FixupCollection(Of VendorToVendorOwner))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupVendorToVendorOwners
                End If

                m_VendorToVendorOwners = value
                Dim newValue = TryCast(value, FixupCollection(Of VendorToVendorOwner))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupVendorToVendorOwners
                End If

            End If
        End Set
    End Property
    Private m_VendorToVendorOwners As IList(Of VendorToVendorOwner)

    Public Overridable Property VendorCommunications As ICollection(Of VendorCommunication)
        Get
            ' Lazy creation for vendor communications, hooked to FixupVendorCommunications.
            If _VendorCommunications Is Nothing Then
                Dim newCollection = New FixupCollection(Of VendorCommunication)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupVendorCommunications
                _VendorCommunications = newCollection
            End If
            Return _VendorCommunications
        End Get
        Set(ByVal value As ICollection(Of VendorCommunication))
            If Not ReferenceEquals(_VendorCommunications, value) Then
                Dim previousValue = TryCast(_VendorCommunications, FixupCollection(Of VendorCommunication))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupVendorCommunications
                End If

                _VendorCommunications = value
                Dim newValue = TryCast(value, FixupCollection(Of VendorCommunication))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupVendorCommunications
                End If

            End If
        End Set
    End Property
    Private _VendorCommunications As ICollection(Of VendorCommunication)

    Public Overridable Property Communications As ICollection(Of Communication)
        Get
            ' Lazy creation for communications, hooked to FixupCommunications.
            If _Communications Is Nothing Then
                Dim newCollection = New FixupCollection(Of Communication)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupCommunications
                _Communications = newCollection
            End If
            Return _Communications
        End Get
        Set(ByVal value As ICollection(Of Communication))
            If Not ReferenceEquals(_Communications, value) Then
                Dim previousValue = TryCast(_Communications, FixupCollection(Of Communication))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupCommunications
                End If

                _Communications = value
                Dim newValue = TryCast(value, FixupCollection(Of Communication))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupCommunications
                End If

            End If
        End Set
    End Property
    Private _Communications As ICollection(Of Communication)

    Public Overridable Property VendorDisqualifications As ICollection(Of VendorDisqualification)
        Get
            ' Created empty on first read. IsDisqualifiedReapplyEnabled reads the backing field
            ' directly, so it only sees disqualifications that were loaded or assigned, as
            ' GetVendor does.
            If _VendorDisqualifications Is Nothing Then
                Dim newCollection = New FixupCollection(Of VendorDisqualification)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupVendorDisqualifications
                _VendorDisqualifications = newCollection
            End If
            Return _VendorDisqualifications
        End Get
        Set(ByVal value As ICollection(Of VendorDisqualification))
            ' GetVendor assigns the data service's list through this setter. A fixup handler is
            ' attached only if that list is a FixupCollection.
            If Not ReferenceEquals(_VendorDisqualifications, value) Then
                Dim previousValue = TryCast(_VendorDisqualifications, FixupCollection(Of VendorDisqualification))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupVendorDisqualifications
                End If

                _VendorDisqualifications = value
                Dim newValue = TryCast(value, FixupCollection(Of VendorDisqualification))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupVendorDisqualifications
                End If

            End If
        End Set
    End Property
    Private _VendorDisqualifications As ICollection(Of VendorDisqualification)

    Public Overridable Property VendorHighRisks As ICollection(Of VendorHighRisk)
        Get
            ' Lazy creation for high-risk rows. IsHighRisk does not read this collection; it asks
            ' VendorHighRisk.GetCurrentHighRisksByVendor instead.
            If m_VendorHighRisks Is Nothing Then
                Dim newCollection = New FixupCollection(Of VendorHighRisk)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupVendorHighRisks
                m_VendorHighRisks = newCollection
            End If
            Return m_VendorHighRisks
        End Get
        Set(ByVal value As ICollection(Of VendorHighRisk))
            If Not ReferenceEquals(m_VendorHighRisks, value) Then
                Dim previousValue = TryCast(m_VendorHighRisks, FixupCollection(Of VendorHighRisk))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupVendorHighRisks
                End If

                m_VendorHighRisks = value
                Dim newValue = TryCast(value, FixupCollection(Of VendorHighRisk))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupVendorHighRisks
                End If

            End If
        End Set
    End Property
    Private m_VendorHighRisks As ICollection(Of VendorHighRisk)

    Public Overridable Property CustomerServiceIssueParties As ICollection(Of CustomerServiceIssueParty)
        Get
            ' Lazy creation for customer service issue parties, hooked to
            ' FixupCustomerServiceIssueParties.
            If _CustomerServiceIssueParties Is Nothing Then
                Dim newCollection = New FixupCollection(Of CustomerServiceIssueParty)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupCustomerServiceIssueParties
                _CustomerServiceIssueParties = newCollection
            End If
            Return _CustomerServiceIssueParties
        End Get
        Set(ByVal value As ICollection(Of CustomerServiceIssueParty))
            If Not ReferenceEquals(_CustomerServiceIssueParties, value) Then
                Dim previousValue = TryCast(_CustomerServiceIssueParties, FixupCollection(Of CustomerServiceIssueParty))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupCustomerServiceIssueParties
                End If

                _CustomerServiceIssueParties = value
                Dim newValue = TryCast(value, FixupCollection(Of CustomerServiceIssueParty))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupCustomerServiceIssueParties
                End If

            End If
        End Set
    End Property
    Private _CustomerServiceIssueParties As ICollection(Of CustomerServiceIssueParty)

    <DataMember()>
    Public Overridable Property VendorToVendorRiskAnalysis As ICollection(Of VendorToVendorRiskAnalysis)
        Get
            ' Serialized, and lazily created with FixupVendorToVendorRiskAnalysis attached.
            If _VendorToVendorRiskAnalysis Is Nothing Then
                Dim newCollection = New FixupCollection(Of VendorToVendorRiskAnalysis)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupVendorToVendorRiskAnalysis
                _VendorToVendorRiskAnalysis = newCollection
            End If
            Return _VendorToVendorRiskAnalysis
        End Get
        Set(ByVal value As ICollection(Of VendorToVendorRiskAnalysis))
            If Not ReferenceEquals(_VendorToVendorRiskAnalysis, value) Then
                Dim previousValue = TryCast(_VendorToVendorRiskAnalysis, FixupCollection(Of VendorToVendorRiskAnalysis))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupVendorToVendorRiskAnalysis
                End If

                _VendorToVendorRiskAnalysis = value
                Dim newValue = TryCast(value, FixupCollection(Of VendorToVendorRiskAnalysis))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupVendorToVendorRiskAnalysis
                End If

            End If
        End Set
    End Property
    Private _VendorToVendorRiskAnalysis As ICollection(Of VendorToVendorRiskAnalysis)

    <DataMember()>
    Public Overridable Property ReminderAlertTasks As ICollection(Of ReminderAlertTask)
        Get
            ' Serialized, and lazily created with FixupReminderAlertTask attached.
            If _ReminderAlertTask Is Nothing Then
                Dim newCollection = New FixupCollection(Of ReminderAlertTask)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupReminderAlertTask
                _ReminderAlertTask = newCollection
            End If
            Return _ReminderAlertTask
        End Get
        Set(ByVal value As ICollection(Of ReminderAlertTask))
            If Not ReferenceEquals(_ReminderAlertTask, value) Then
                Dim previousValue = TryCast(_ReminderAlertTask, FixupCollection(Of ReminderAlertTask))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupReminderAlertTask
                End If

                _ReminderAlertTask = value
                Dim newValue = TryCast(value, FixupCollection(Of ReminderAlertTask))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupReminderAlertTask
                End If

            End If
        End Set
    End Property
    Private _ReminderAlertTask As ICollection(Of ReminderAlertTask)

    Public Overridable Property ComplianceBuys As ICollection(Of ComplianceBuy)
        Get
            ' Lazy creation for compliance buys, hooked to FixupComplianceBuys.
            If _ComplianceBuys Is Nothing Then
                Dim newCollection = New FixupCollection(Of ComplianceBuy)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupComplianceBuys
                _ComplianceBuys = newCollection
            End If
            Return _ComplianceBuys
        End Get
        Set(ByVal value As ICollection(Of ComplianceBuy))
            If Not ReferenceEquals(_ComplianceBuys, value) Then
                Dim previousValue = TryCast(_ComplianceBuys, FixupCollection(Of ComplianceBuy))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupComplianceBuys
                End If

                _ComplianceBuys = value
                Dim newValue = TryCast(value, FixupCollection(Of ComplianceBuy))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupComplianceBuys
                End If

            End If
        End Set
    End Property
    Private _ComplianceBuys As ICollection(Of ComplianceBuy)

    Public Overridable Property InventoryAudits As ICollection(Of InventoryAudit)
        Get
            ' Lazy creation for inventory audits, hooked to FixupInventoryAudits.
            If _InventoryAudits Is Nothing Then
                Dim newCollection = New FixupCollection(Of InventoryAudit)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupInventoryAudits
                _InventoryAudits = newCollection
            End If
            Return _InventoryAudits
        End Get
        Set(ByVal value As ICollection(Of InventoryAudit))
            If Not ReferenceEquals(_InventoryAudits, value) Then
                Dim previousValue = TryCast(_InventoryAudits, FixupCollection(Of InventoryAudit))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupInventoryAudits
                End If

                _InventoryAudits = value
                Dim newValue = TryCast(value, FixupCollection(Of InventoryAudit))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupInventoryAudits
                End If

            End If
        End Set
    End Property
    Private _InventoryAudits As ICollection(Of InventoryAudit)

    <DataMember()>
    Public Overridable Property VendorAppeals As List(Of VendorAppeal)
        Get
            ' A plain List with no CollectionChanged handler, so appeals added here are not
            ' pointed back at the vendor. IsCompletelyAppealed and IsDisqualifiedReapplyEnabled
            ' read the backing field, which GetVendor fills.
            If _VendorAppeals Is Nothing Then
                _VendorAppeals = New List(Of VendorAppeal)
            End If
            Return _VendorAppeals
        End Get
        Set(ByVal value As List(Of VendorAppeal))
            ' The setter stores any value, including Nothing; the getter then creates an empty
            ' list on the next read.
            _VendorAppeals = value
        End Set
    End Property
    Private _VendorAppeals As List(Of VendorAppeal)

    <DataMember()>
    Public Overridable Property Investigations As ICollection(Of Investigation)
        Get
            ' Serialized. FixupInvestigations writes VendorID on added items, not a Vendor
            ' navigation.
            If _Investigations Is Nothing Then
                Dim newCollection = New FixupCollection(Of Investigation)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupInvestigations
                _Investigations = newCollection
            End If
            Return _Investigations
        End Get
        Set(ByVal value As ICollection(Of Investigation))
            If Not ReferenceEquals(_Investigations, value) Then
                Dim previousValue = TryCast(_Investigations, FixupCollection(Of Investigation))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupInvestigations
                End If

                _Investigations = value
                Dim newValue = TryCast(value, FixupCollection(Of Investigation))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupInvestigations
                End If

            End If
        End Set
    End Property
    Private _Investigations As ICollection(Of Investigation)

    Public Overridable Property StaffEvents As ICollection(Of StaffEvent)
        Get
            ' Lazy creation. FixupStaffEvents keeps each event's Vendors list in step by
            ' rebuilding it.
            If _StaffEvents Is Nothing Then
                Dim newCollection = New FixupCollection(Of StaffEvent)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupStaffEvents
                _StaffEvents = newCollection
            End If
            Return _StaffEvents
        End Get
        Set(ByVal value As ICollection(Of StaffEvent))
            If Not ReferenceEquals(_StaffEvents, value) Then
                Dim previousValue = TryCast(_StaffEvents, FixupCollection(Of StaffEvent))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupStaffEvents
                End If

                _StaffEvents = value
                Dim newValue = TryCast(value, FixupCollection(Of StaffEvent))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupStaffEvents
                End If

            End If
        End Set
    End Property
    Private _StaffEvents As ICollection(Of StaffEvent)

    Public Overridable Property VendorRepresentatives As ICollection(Of VendorRepresentative)
        Get
            ' Lazy creation. FixupVendorRepresentatives adds this vendor to each representative's
            ' Vendors list.
            If _VendorRepresentatives Is Nothing Then
                Dim newCollection = New FixupCollection(Of VendorRepresentative)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupVendorRepresentatives
                _VendorRepresentatives = newCollection
            End If
            Return _VendorRepresentatives
        End Get
        Set(ByVal value As ICollection(Of VendorRepresentative))
            If Not ReferenceEquals(_VendorRepresentatives, value) Then
                Dim previousValue = TryCast(_VendorRepresentatives, FixupCollection(Of VendorRepresentative))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupVendorRepresentatives
                End If

                _VendorRepresentatives = value
                Dim newValue = TryCast(value, FixupCollection(Of VendorRepresentative))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupVendorRepresentatives
                End If

            End If
        End Set
    End Property
    Private _VendorRepresentatives As ICollection(Of VendorRepresentative)

    ''' <summary>
    ''' Gets or sets the WicStaff for a Vendor.
    ''' </summary>
    ''' <remarks>
    ''' One-to-many related to the Vendor.CreatedByStaffID foreign key column, which references the WICStaff.ID primary key column in the table.
    ''' </remarks>
    Public Overridable Property AppUser As WICStaff
        Get
            Return _AppUser
        End Get
        Set(ByVal value As WICStaff)
            ' A reference check, so reassigning the same staff object does not run the fixup.
            If Not ReferenceEquals(_AppUser, value) Then
                Dim previousValue As WICStaff = _AppUser
                _AppUser = value
                FixupAppUser(previousValue)
            End If
        End Set
    End Property
    Private _AppUser As WICStaff

    ''' <summary>
    ''' Gets or sets the WicStaff for a Vendor.
    ''' </summary>
    ''' <remarks>
    ''' One-to-many related to the Vendor.LastModifiedByStaffID foreign key column, which references the WICStaff.ID primary key column in the table.
    ''' </remarks>
    Public Overridable Property AppUser1 As WICStaff
        Get
            Return _AppUser1
        End Get
        Set(ByVal value As WICStaff)
            If Not ReferenceEquals(_AppUser1, value) Then
                Dim previousValue As WICStaff = _AppUser1
                _AppUser1 = value
                FixupAppUser1(previousValue)
            End If
        End Set
    End Property
    Private _AppUser1 As WICStaff

    ''' <summary>
    ''' Gets or sets a collection of StaffEvent for a Vendor.
    ''' </summary>
    ''' <remarks>
    ''' Many-to-many related to the StaffEvent table through the StaffEventToVendor table.  The StaffEventToVendor table contains foreign key columns for both the Vendor and StaffEvent.
    ''' </remarks>
    Public Overridable Property StaffEventToVendors As IList(Of StaffEventToVendor)
        Get
            ' Lazy creation. Added link rows get Vendor set to this instance by
            ' FixupStaffEventToVendors.
            If m_StaffEventToVendors Is Nothing Then
                Dim newCollection = New FixupCollection(Of StaffEventToVendor)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupStaffEventToVendors
                m_StaffEventToVendors = newCollection
            End If
            Return m_StaffEventToVendors
        End Get
        Set(ByVal value As IList(Of StaffEventToVendor))
            If Not ReferenceEquals(m_StaffEventToVendors, value) Then
                Dim previousValue = TryCast(m_StaffEventToVendors, FixupCollection(Of StaffEventToVendor))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupStaffEventToVendors
                End If

                m_StaffEventToVendors = value
                Dim newValue = TryCast(value, FixupCollection(Of StaffEventToVendor))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupStaffEventToVendors
                End If

            End If
        End Set
    End Property

    Private m_StaffEventToVendors As IList(Of StaffEventToVendor)

    ''' <summary>
    ''' Gets or sets a collection of VendorRepresentative for a Vendor.
    ''' </summary>
    ''' <remarks>
    ''' Many-to-many related to the VendorRepresentative table through the VendorToVendorRepresentative table.  The VendorToVendorRepresentative table contains foreign key columns for both the Vendor and VendorRepresentative.
    ''' </remarks>
    Public Overridable Property VendorToVendorRepresentatives As ICollection(Of VendorToVendorRepresentative)
        Get
            ' Lazy creation. Added link rows get Vendor set by FixupVendorToVendorRepresentatives.
            If _VendorToVendorRepresentatives Is Nothing Then
                Dim newCollection = New FixupCollection(Of VendorToVendorRepresentative)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupVendorToVendorRepresentatives
                _VendorToVendorRepresentatives = newCollection
            End If
            Return _VendorToVendorRepresentatives
        End Get
        Set(ByVal value As ICollection(Of VendorToVendorRepresentative))
            If Not ReferenceEquals(_VendorToVendorRepresentatives, value) Then
                Dim previousValue = TryCast(_VendorToVendorRepresentatives, FixupCollection(Of VendorToVendorRepresentative))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupVendorToVendorRepresentatives
                End If

                _VendorToVendorRepresentatives = value
                Dim newValue = TryCast(value, FixupCollection(Of VendorToVendorRepresentative))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupVendorToVendorRepresentatives
                End If

            End If
        End Set
    End Property
    Private _VendorToVendorRepresentatives As ICollection(Of VendorToVendorRepresentative)

    ''' <summary>
    ''' FixupAddress also writes MailingAddressID, so both this property and MailingAddress drive
    ''' the same ID. BeginReauthorization passes this property to the data service.
    ''' </summary>
    Public Overridable Property Address As Address
        Get
            Return _Address
        End Get
        Set(ByVal value As Address)
            ' Reference comparison; the fixup runs only when a different object, or Nothing,
            ' replaces the current one.
            If Not ReferenceEquals(_Address, value) Then
                Dim previousValue As Address = _Address
                _Address = value
                FixupAddress(previousValue)
            End If
        End Set
    End Property
    Private _Address As Address

    ''' <summary>
    ''' Gets or sets the Phone for a Vendor.
    ''' </summary>
    ''' <remarks>
    ''' One-to-many related to the Vendor.FaxNumberID foreign key column, which references the Phone.ID primary key column in the table.
    ''' </remarks>
    Public Overridable Property Phone1 As Phone
        Get
            Return _Phone1
        End Get
        Set(ByVal value As Phone)
            If Not ReferenceEquals(_Phone1, value) Then
                Dim previousValue As Phone = _Phone1
                _Phone1 = value
                FixupPhone1(previousValue)
            End If
        End Set
    End Property
    Private _Phone1 As Phone

    Public Overridable Property VendorTrainingEventHistories As ICollection(Of VendorTrainingEventHistory)
        Get
            ' Lazy creation for training event histories, hooked to
            ' FixupVendorTrainingEventHistories.
            If _VendorTrainingEventHistories Is Nothing Then
                Dim newCollection = New FixupCollection(Of VendorTrainingEventHistory)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupVendorTrainingEventHistories
                _VendorTrainingEventHistories = newCollection
            End If
            Return _VendorTrainingEventHistories
        End Get
        Set(ByVal value As ICollection(Of VendorTrainingEventHistory))
            If Not ReferenceEquals(_VendorTrainingEventHistories, value) Then
                Dim previousValue = TryCast(_VendorTrainingEventHistories, FixupCollection(Of VendorTrainingEventHistory))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupVendorTrainingEventHistories
                End If

                _VendorTrainingEventHistories = value
                Dim newValue = TryCast(value, FixupCollection(Of VendorTrainingEventHistory))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupVendorTrainingEventHistories
                End If

            End If
        End Set
    End Property
    Private _VendorTrainingEventHistories As ICollection(Of VendorTrainingEventHistory)

    Public Overridable Property VendorBankInfoes As ICollection(Of VendorBankInfo)
        Get
            ' Lazy creation and handler swap follow the same pattern as the other child
            ' collections, using FixupVendorBankInfoes.
            If _VendorBankInfoes Is Nothing Then
                Dim newCollection = New FixupCollection(Of VendorBankInfo)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupVendorBankInfoes
                _VendorBankInfoes = newCollection
            End If
            Return _VendorBankInfoes
        End Get
        Set(ByVal value As ICollection(Of VendorBankInfo))
            If Not ReferenceEquals(_VendorBankInfoes, value) Then
                Dim previousValue = TryCast(_VendorBankInfoes, FixupCollection(Of VendorBankInfo))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupVendorBankInfoes
                End If

                _VendorBankInfoes = value
                Dim newValue = TryCast(value, FixupCollection(Of VendorBankInfo))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupVendorBankInfoes
                End If

            End If
        End Set
    End Property
    Private _VendorBankInfoes As ICollection(Of VendorBankInfo)

#End Region

#Region " Authorization Related Properties "

    ''' <summary>
    ''' True only when the current authorization is Authorized and a reauthorization record also
    ''' exists. Both are loaded on first use, so the first read can make two data service calls.
    ''' </summary>
    Public ReadOnly Property IsReAuthorizing As Boolean
        Get
            ' With no current authorization the result is False, and no reauthorization lookup is
            ' made.
            If CurrentVendorAuthorization Is Nothing Then
                Return False
            End If

            Return CurrentVendorAuthorization.VendorAuthorizationStatusID = VendorAuthorizationStatuses.Authorized AndAlso Me.ReauthorizationVendorAuthorization IsNot Nothing
        End Get
    End Property
    ''' <summary>
    ''' Decides whether a disqualified vendor may reapply. When the current authorization is
    ''' missing, its status is not 7 or 8, or disqualifications were never loaded, the result is
    ''' simply IsCompletelyAppealed. Otherwise each disqualification counts as blocking if its
    ''' reapply date lies in the future, or if it has no reapply date and no granted appeal. True
    ''' needs zero blocking rows and no appeal still lacking an outcome.
    ''' </summary>
    Public ReadOnly Property IsDisqualifiedReapplyEnabled As Boolean
        Get
            If CurrentVendorAuthorization IsNot Nothing AndAlso CurrentVendorAuthorization.VendorAuthorizationStatusID.IsIn(7, 8) _
                    AndAlso _VendorDisqualifications IsNot Nothing Then
                ' Only rows whose VendorID equals this vendor's ID are considered. The ordering
                ' does not change the result, because every row is visited and only a count is
                ' kept.
                Dim AllDisqualifications = _VendorDisqualifications.Where(Function(_Item) _Item.VendorID = Me.ID).OrderByDescending(Function(_Item) _Item.EffectiveDate).ThenByDescending(Function(_Item) If(Not _Item.EffectiveDate.HasValue, Date.MaxValue, _Item.EffectiveDate.Value)).ToList
                If AllDisqualifications.Count > 0 Then
                    Dim DisqualificationsThatAllowReapply As Integer = 0
                    For Each _Disqualification In AllDisqualifications
                        If _Disqualification IsNot Nothing Then
                            If NullableExtensions.IsNotEmpty(_Disqualification.ReapplyDate) Then
                                ' GetValueOrDefault only guards the type; IsNotEmpty has already
                                ' confirmed a value is present.
                                Dim _ReapplyDate As Date = _Disqualification.ReapplyDate.GetValueOrDefault(Date.MaxValue)
                                ' Cuts the time of day so the comparison is by calendar day.
                                ' Example: a reapply date of 3 March 15:00 becomes 3 March 00:00,
                                ' which is <= Today on 3 March, so the row does not block on that
                                ' day.
                                _ReapplyDate = _ReapplyDate.Subtract(_ReapplyDate.TimeOfDay)

                                If _ReapplyDate <= Date.Today Then
                                    'Reapply Date has passed.
                                    DisqualificationsThatAllowReapply += 0
                                Else
                                    'Reapply Date has NOT passed.
                                    DisqualificationsThatAllowReapply += 1
                                End If
                            Else
                                'Vendors Do Not have a ReapplyDate.
                                Dim _AppealOutcome As Lookup.VendorAppealOutcome = Nothing
                                ' The appeal is matched through the disqualification's
                                ' InvestigationID, taking the first appeal in list order. A row
                                ' with no investigation, or one checked when appeals were never
                                ' loaded, gets no outcome and counts as blocking.
                                If NullableExtensions.IsNotEmpty(_Disqualification.InvestigationID) AndAlso _VendorAppeals IsNot Nothing Then
                                    Dim _Appeal = _VendorAppeals.Where(Function(_Item) _Item.InvestigationID = _Disqualification.InvestigationID.Value).FirstOrDefault
                                    If _Appeal IsNot Nothing Then
                                        _AppealOutcome = _Appeal.VendorAppealOutcome
                                    End If
                                End If

                                ' A matching appeal with no outcome, or one whose outcome is not
                                ' granted, blocks reapplying in the same way as a future reapply
                                ' date.
                                If _AppealOutcome Is Nothing OrElse Not _AppealOutcome.IsGranted Then
                                    'Vendor Was Not Granted Appeal.
                                    DisqualificationsThatAllowReapply += 1
                                Else
                                    'Vendor WAS Granted Appeal.
                                    DisqualificationsThatAllowReapply += 0
                                End If
                            End If
                        End If
                    Next

                    ' Even with nothing blocking, an appeal still waiting for an outcome keeps
                    ' reapplying disabled.
                    If DisqualificationsThatAllowReapply = 0 AndAlso Me.IsCompletelyAppealed Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    'There are no disqualifications.
                    If CurrentVendorAuthorization.VendorAuthorizationStatusID.IsIn(2) Then
                        Return False
                    End If
                End If
            End If

            ' Reached for every case the main branch does not return from, including an empty
            ' disqualification list.
            Return IsCompletelyAppealed
        End Get
    End Property

    ''' <summary>
    ''' True when no appeal lacks an outcome ID. Appeals that were never loaded (the field is
    ''' Nothing) and an empty list both give True.
    ''' </summary>
    Public ReadOnly Property IsCompletelyAppealed As Boolean
        Get
            Dim ActiveAppealCount As Integer = 0
            If _VendorAppeals IsNot Nothing Then
                For Each _appeal In _VendorAppeals
                    If NullableExtensions.IsNotEmpty(_appeal.VendorAppealOutcomeID) Then
                    Else
                        ' An appeal whose VendorAppealOutcomeID is empty is still open and is
                        ' counted here.
                        ActiveAppealCount += 1
                    End If
                Next

            End If
            Return ActiveAppealCount = 0
        End Get
    End Property

    ''' <summary>
    ''' Opens the reauthorize action inside a window before the current authorization expires, but
    ''' only while no reauthorization is under way and the status is Authorized.
    ''' </summary>
    Public ReadOnly Property IsAuthorizeReauthorizeEnabled As Boolean
        Get
            If Not Me.IsReAuthorizing AndAlso Me.CurrentVendorAuthorization IsNot Nothing AndAlso Me.CurrentVendorAuthorization.VendorAuthorizationStatusID = VendorAuthorizationStatuses.Authorized Then
                ' An authorization without an expiration date uses Date.MaxValue, which keeps the
                ' window in the far future and the result False.
                Dim ExpirationDateMinusReauthorizeThreshold As Date = Me.CurrentVendorAuthorization.ExpirationDate.GetValueOrDefault(Date.MaxValue)
                ' Negated so AddDays moves backwards. A missing threshold becomes 0, which opens
                ' the window only on the expiration day itself.
                Dim ReauthorizeDaysThresholdToSubtract As Integer = (-1 * SystemConfiguration.Current.VendorReauthorizeDaysThreshold.GetValueOrDefault(0))
                ' Example: an expiration of 30 June 14:00 with a 60-day threshold becomes 30 June
                ' 00:00 and then 1 May, so the action is enabled from 1 May onward.
                ExpirationDateMinusReauthorizeThreshold = ExpirationDateMinusReauthorizeThreshold.Subtract(ExpirationDateMinusReauthorizeThreshold.TimeOfDay).AddDays(ReauthorizeDaysThresholdToSubtract)
                Return ExpirationDateMinusReauthorizeThreshold <= Date.Today
            Else
                Return False
            End If
        End Get
    End Property

#End Region

#Region " Functional Properties "

    ''' <summary>
    ''' Cache for WicId. Nothing means "not looked up yet", while "" means "looked up, none found",
    ''' so a missing WIC ID is not searched for again.
    ''' </summary>
    Private m_WicId As String
    Public ReadOnly Property WicId As String
        Get
            If m_WicId Is Nothing Then
                ' Asks for the history rows in effect now. SingleOrDefault expects at most one;
                ' more than one row makes it throw InvalidOperationException.
                Dim w As VendorWICIdHistory = DataServicesFactory.GetVendorDataservice().GetVendorWicIdHistory(Me.ID, Now(), Nothing).SingleOrDefault()
                If w Is Nothing Then
                    m_WicId = ""
                Else
                    ' The stored number is shown with a "V" prefix, for example 12345 becomes
                    ' "V12345". AddNewWicId writes the same format.
                    m_WicId = String.Concat("V", w.VendorWICId)
                End If
            End If
            Return m_WicId
        End Get
    End Property

    ''' <summary>
    ''' Unlike WicId this is not cached and has no prefix. It returns Nothing, not "", when no
    ''' current row exists.
    ''' </summary>
    Public ReadOnly Property StampID As String
        Get
            Dim w As VendorWICIdHistory = DataServicesFactory.GetVendorDataservice().GetVendorWicIdHistory(ID, Now(), Nothing).SingleOrDefault
            If w Is Nothing Then
                Return Nothing
            End If

            Return w.VendorWICId
        End Get
    End Property

    Public ReadOnly Property ApplicationId As String
        Get
            ' Example: an ApplicationIdentifier of 1234 gives "A1234"; the default 0 gives "A0".
            Return String.Concat("A", ApplicationIdentifier.ToString)
        End Get
    End Property

    Private m_CurrentPhysicalAddress As Address
    ''' <summary>
    ''' Loaded on first read from the data service. The setter only replaces the cache and does not
    ''' persist anything; UpdateCurrentPhysicalAddress does the saving.
    ''' </summary>
    Public Property CurrentPhysicalAddress As Address
        Get
            ' If the data service returns Nothing, the field stays Nothing and the lookup is
            ' repeated on the next read.
            If m_CurrentPhysicalAddress Is Nothing Then
                m_CurrentPhysicalAddress = DataServicesFactory.GetVendorDataservice().GetCurrentVendorPhysicalAddress(Me.ID)
            End If
            Return Me.m_CurrentPhysicalAddress
        End Get
        Set(ByVal value As Address)
            m_CurrentPhysicalAddress = value
        End Set
    End Property

    Private m_PhysicalAddressHistory As IList(Of Address)
    ''' <summary>
    ''' Loaded once on first read and then kept, so later address changes do not appear until the
    ''' object is reloaded.
    ''' </summary>
    Public ReadOnly Property PhysicalAddressHistory As IList(Of Address)
        Get
            If m_PhysicalAddressHistory Is Nothing Then
                m_PhysicalAddressHistory = DataServicesFactory.GetVendorDataservice().GetVendorPhysicalAddressHistory(Me.ID)
            End If
            Return m_PhysicalAddressHistory
        End Get
    End Property

    Public Property VendorOwnershipType As Lookup.VendorOwnershipType
        Get
            ' ID 0 returns Nothing. Otherwise Single requires exactly one configured type with
            ' that ID and throws if there are none or several.
            If (m_VendorOwnershipType Is Nothing AndAlso VendorOwnershipTypeID <> 0) Then
                m_VendorOwnershipType = Configuration.Current.VendorOwnershipTypes.Where(Function(_Item) _Item.ID = VendorOwnershipTypeID).Single()
            End If
            Return m_VendorOwnershipType
        End Get
        Set(ByVal value As Lookup.VendorOwnershipType)
            ' The cached object and the ID are set together. value.ID is read without a check, so
            ' Nothing cannot be assigned here.
            m_VendorOwnershipType = value
            Me.VendorOwnershipTypeID = value.ID
        End Set
    End Property

    ''' <summary>
    ''' Cache for VendorOwnershipType. Changing VendorOwnershipTypeID directly afterwards leaves
    ''' this cached object in place.
    ''' </summary>
    Private m_VendorOwnershipType As Lookup.VendorOwnershipType

    Public Property VendorStoreType As Lookup.VendorStoreType
        Get
            ' Same rules as VendorOwnershipType: 0 means none, and Single throws when the ID is
            ' missing from the configuration or appears more than once.
            If (m_VendorStoreType Is Nothing AndAlso VendorStoreTypeID <> 0) Then
                m_VendorStoreType = Configuration.Current.VendorStoreTypes.Where(Function(_Item) _Item.ID = VendorStoreTypeID).Single()
            End If
            Return m_VendorStoreType
        End Get
        Set(ByVal value As Lookup.VendorStoreType)
            m_VendorStoreType = value
            ' Writes the ID alongside the cache; a Nothing value cannot be assigned because
            ' value.ID is read.
            Me.VendorStoreTypeID = value.ID
        End Set
    End Property

    ''' <summary>
    ''' Cache for VendorStoreType; it is not cleared when VendorStoreTypeID is set directly.
    ''' </summary>
    Private m_VendorStoreType As Lookup.VendorStoreType

    Private m_CurrentVendorAuthorization As VendorAuthorization
    Public ReadOnly Property CurrentVendorAuthorization As VendorAuthorization
        Get
            ' Loaded once per instance. BeginReauthorization overwrites this cache with the
            ' authorization the data service returns.
            If m_CurrentVendorAuthorization Is Nothing Then
                m_CurrentVendorAuthorization = DataServicesFactory.GetVendorDataservice.GetCurrentVendorAuthorization(Me.ID)
            End If
            Return m_CurrentVendorAuthorization
        End Get
    End Property

    Private m_Reauthorization As VendorAuthorization
    Public ReadOnly Property ReauthorizationVendorAuthorization As VendorAuthorization
        Get
            ' A Nothing result is not cached, so a vendor without a reauthorization queries again
            ' on each read, including every read of IsReAuthorizing.
            If m_Reauthorization Is Nothing Then
                m_Reauthorization = DataServicesFactory.GetVendorDataservice.GetReAuthorization(Me.ID)
            End If
            Return m_Reauthorization
        End Get
    End Property

    Private m_VendorAuthorizationHistory As IList(Of VendorAuthorization)
    Public ReadOnly Property VendorAuthorizationHistory As IList(Of VendorAuthorization)
        Get
            ' Cached until BeginReauthorization sets it back to Nothing, which forces a reload on
            ' the next read.
            If m_VendorAuthorizationHistory Is Nothing Then
                m_VendorAuthorizationHistory = DataServicesFactory.GetVendorDataservice().GetVendorAuthorizationHistory(Me.ID)
            End If
            Return m_VendorAuthorizationHistory
        End Get
    End Property

    Private m_CurrentVendorOperation As VendorOperation
    Public ReadOnly Property CurrentVendorOperation As VendorOperation
        Get
            ' Loaded on first read and kept for the life of the instance.
            If m_CurrentVendorOperation Is Nothing Then
                m_CurrentVendorOperation = DataServicesFactory.GetVendorDataservice().GetCurrentVendorOperation(Me.ID)
            End If
            Return m_CurrentVendorOperation
        End Get
    End Property

    ''' <summary>
    ''' Three states: Nothing means not yet evaluated; True or False is the cached answer.
    ''' ResetHighRisk returns it to Nothing.
    ''' </summary>
    Private m_CurrentIsHighRisk As Boolean?
    Public ReadOnly Property IsHighRisk As Boolean
        Get
            If m_CurrentIsHighRisk Is Nothing Then
                ' Any current high-risk row makes the vendor high risk. The count is taken once
                ' and cached until ResetHighRisk is called.
                Dim CurrentHighRiskList As List(Of VendorHighRisk) = VendorHighRisk.GetCurrentHighRisksByVendor(Me.ID)
                If CurrentHighRiskList.Count > 0 Then
                    m_CurrentIsHighRisk = True
                Else
                    m_CurrentIsHighRisk = False
                End If
            End If

            Return m_CurrentIsHighRisk.Value
        End Get
    End Property

    Public Sub ResetHighRisk()
        m_CurrentIsHighRisk = Nothing
    End Sub

    Private m_VendorOwners As IList(Of VendorOwner)
    ''' <summary>
    ''' Not loaded lazily; it stays Nothing until a caller assigns a list, for example from
    ''' GetVendorOwners.
    ''' </summary>
    Public Property VendorOwners As IList(Of VendorOwner)
        Get
            Return m_VendorOwners
        End Get
        Set(ByVal value As IList(Of VendorOwner))
            m_VendorOwners = value
        End Set
    End Property

    Private m_VendorTerminations As IList(Of VendorTermination)
    ''' <summary>
    ''' A plain holder that is never loaded by this class.
    ''' </summary>
    Public Property VendorTerminations As IList(Of VendorTermination)
        Get
            Return m_VendorTerminations
        End Get
        Set(ByVal value As IList(Of VendorTermination))
            m_VendorTerminations = value
        End Set
    End Property

    ''' <summary>
    ''' Not cached: every read makes a new data service call, so the answer reflects the stored
    ''' state at the time of the read.
    ''' </summary>
    Public ReadOnly Property HasExistingOpenInvestigation As Boolean
        Get
            Return DataServicesFactory.GetVendorDataservice.HasExistingOpenInvestigation(Me.ID)
        End Get
    End Property
    ''' <summary>
    ''' Uncached, like HasExistingOpenInvestigation.
    ''' </summary>
    Public ReadOnly Property HasExistingOpenComplianceBuy As Boolean
        Get
            Return DataServicesFactory.GetVendorDataservice.HasExistingOpenComplianceBuy(Me.ID)
        End Get
    End Property
    ''' <summary>
    ''' Uncached, like HasExistingOpenInvestigation.
    ''' </summary>
    Public ReadOnly Property HasExistingOpenMonitoringVisit As Boolean
        Get
            Return DataServicesFactory.GetVendorDataservice.HasExistingOpenMonitoringVisit(Me.ID)
        End Get
    End Property

    ''' <summary>
    ''' Uncached, like HasExistingOpenInvestigation.
    ''' </summary>
    Public ReadOnly Property HasExistingOpenInventoryAudit As Boolean
        Get
            Return DataServicesFactory.GetVendorDataservice.HasExistingOpenInventoryAudit(Me.ID)
        End Get
    End Property

    Private m_FirstAuthorizationEffectiveDate As Nullable(Of Date)
    Public ReadOnly Property FirstAuthorizationEffectiveDate As Nullable(Of Date)
        Get
            ' The cache test uses IsEmpty, so a vendor with no first authorization date is queried
            ' again on every read.
            If NullableExtensions.IsEmpty(Me.m_FirstAuthorizationEffectiveDate) Then
                Me.m_FirstAuthorizationEffectiveDate = DataServicesFactory.GetVendorDataservice().GetFirstAuthorizationEffectiveDate(Me.ID)
            End If
            Return m_FirstAuthorizationEffectiveDate
        End Get
    End Property

    Public ReadOnly Property ProbationEndDate As Date
        Get
            ' Without a first authorization date the probation period is counted from today.
            Dim _ProbationEndDate As Date = Me.FirstAuthorizationEffectiveDate.GetValueOrDefault(Date.Today)
            ' Example: a first effective date of 10 January 09:30 plus 180 probationary days is 9
            ' July 09:30 in a non-leap year; the next line cuts it to 9 July 00:00.
            _ProbationEndDate = _ProbationEndDate.AddDays(SystemConfiguration.Current.GetVendorProbationaryDays())

            Return _ProbationEndDate.Subtract(_ProbationEndDate.TimeOfDay)
        End Get
    End Property

#End Region

#Region " Methods "

    Public Sub AddNewWicId(ByVal WicId As String)
        ' The data service persists first; the cache below is updated only if that call did not
        ' throw.
        DataServicesFactory.GetVendorDataservice().AddNewVendorWicID(Me.ID, WicId)
        ' Keeps WicId in step without another lookup, using the same "V" prefix the getter adds.
        m_WicId = String.Concat("V", WicId)
    End Sub

    Public Sub BeginReauthorization()
        ' CurrentVendorAuthorization must not be Nothing here, because its ExpirationDate is read.
        ' A missing expiration date is replaced by today.
        Dim _ExpirationDate As Date = Me.CurrentVendorAuthorization.ExpirationDate.GetValueOrDefault(Date.Today)
        ' The new authorization becomes the current one in the cache, and the vendor's Address
        ' property is sent along with the request.
        m_CurrentVendorAuthorization = DataServicesFactory.GetVendorDataservice().BeginReauthorization(Me.ID, _ExpirationDate, Me.Address)
        ' Clearing the history cache makes the next VendorAuthorizationHistory read include the
        ' change.
        m_VendorAuthorizationHistory = Nothing
    End Sub

    Public Sub UpdateCurrentPhysicalAddress(ByVal NewAddress As Address)

        ' The data service reports how many rows changed. Zero leaves the cached address
        ' untouched, so the cache shows the old address when nothing was saved.
        Dim rowCount As Integer = DataServicesFactory.GetVendorDataservice().UpdateVendorPhysicalAddress(Me.ID, NewAddress)
        If rowCount <> 0 Then
            m_CurrentPhysicalAddress = NewAddress
        End If
    End Sub

    Public Function InsertOrUpdateVendorContactPerson(VendorContactPerson As VendorContactPerson) As VendorContactPerson
        ' Returns the data service's copy of the contact. This method does not add it to
        ' VendorContactPersons.
        VendorContactPerson = DataServicesFactory.GetVendorDataservice().InsertOrUpdateVendorContactPerson(VendorContactPerson)
        Return VendorContactPerson
    End Function

    Public Sub DeleteVendorContact(ByVal VendorContactPerson As VendorContactPerson)
        ' A contact with ID 0 was never saved, so only the local removal below applies to it.
        If VendorContactPerson.ID <> 0 Then
            DataServicesFactory.GetVendorDataservice().DeleteVendorContactPerson(VendorContactPerson.ID)
        End If

        Try
            ' Any exception from Remove is caught and dropped, so callers see no failure for a
            ' contact that cannot be removed.
            VendorContactPersons.Remove(VendorContactPerson)
        Catch ex As Exception
            'do nothing.
        End Try
    End Sub

    Public Sub InsertVendorToVendorOwner(ByVal VendorOwner As VendorOwner, ByVal PercentOwned As Integer)
        ' Only brand-new owners (ID 0) are linked here. A Nothing owner or an existing owner
        ' returns without any change.
        If VendorOwner Is Nothing OrElse VendorOwner.ID <> 0 Then
            'We don't do any updating.
            Return
        End If


        Dim _VendorToVendorOwner As VendorToVendorOwner

        If VendorOwner.ID = 0 Then
            _VendorToVendorOwner = New VendorToVendorOwner()
            _VendorToVendorOwner.Vendor = Me
            _VendorToVendorOwner.VendorOwner = VendorOwner
            _VendorToVendorOwner.PercentOwned = PercentOwned
            ' Adding to the FixupCollection also runs FixupVendorToVendorOwners, which sets Vendor
            ' to this instance a second time.
            Me.VendorToVendorOwners.Add(_VendorToVendorOwner)

            ' An unsaved vendor (ID 0) keeps the link only in memory. UpdateRelatedEntitiesOnSave
            ' later inserts links whose ID is still 0.
            If Me.ID <> 0 Then
                _VendorToVendorOwner = DataServicesFactory.GetVendorDataservice().InsertOrUpdateVendorToVendorOwner(_VendorToVendorOwner)
            End If
        End If
    End Sub

    Public Sub UpdateVendorToVendorOwner(ByVal VendorToVendorOwner As VendorToVendorOwner)
        ' Only link rows that already exist (nonzero ID) are sent; new rows go through
        ' InsertVendorToVendorOwner.
        If VendorToVendorOwner Is Nothing OrElse VendorToVendorOwner.ID = 0 Then
            'We don't do any updating.
            Return
        End If

        DataServicesFactory.GetVendorDataservice().InsertOrUpdateVendorToVendorOwner(VendorToVendorOwner)

    End Sub

    Public Sub DeleteVendorOwner(ByVal VendorOwner As VendorOwner)
        ' An unsaved or Nothing owner returns with nothing deleted.
        If VendorOwner Is Nothing OrElse VendorOwner.ID = 0 Then
            'We don't do any updating.
            Return
        End If

        ' Single requires exactly one loaded link for this owner; none or several throw. The link
        ' list must therefore be loaded before this call.
        Dim _VendorToVendorOwner = VendorToVendorOwners.Where(Function(_Item) _Item.VendorOwnerID = VendorOwner.ID).Single()
        ' Both the link ID and the owner ID go to the data service. The in-memory
        ' VendorToVendorOwners list is left unchanged.
        DataServicesFactory.GetVendorDataservice().DeleteVendorOwner(_VendorToVendorOwner.ID, VendorOwner.ID)
    End Sub



    Public Sub InsertOrUpdateVendorPortalVendorOwner(ByVal VendorOwner As VendorOwner, ByVal VendorToVendorOwner As VendorToVendorOwner)
        ' A Nothing owner returns without calling the data service.
        If VendorOwner Is Nothing Then
            'We don't do any updating.
            Return
        End If

        Dim _VendorOwner As New VendorOwner()
        ' Nothing is sent for an unsaved vendor (ID 0).
        If Me.ID <> 0 Then
            _VendorOwner = DataServicesFactory.GetVendorDataservice().InsertOrUpdateVendorPortalVendorOwner(Me, VendorOwner, VendorToVendorOwner)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Saves all related entities that are defined on this Vendor.
    ''' </summary>
    Public Sub UpdateRelatedEntitiesOnSave()

        ' Contacts that still have ID 0 are inserted; rows that already have an ID are not
        ' re-sent.
        For Each _VCP As VendorContactPerson In Me.VendorContactPersons
            If _VCP.ID = 0 Then
                _VCP = DataServicesFactory.GetVendorDataservice().InsertOrUpdateVendorContactPerson(_VCP)
            End If
        Next

        ' Owner links still at ID 0, such as those added by InsertVendorToVendorOwner before the
        ' vendor was saved, are inserted here.
        For Each _VTVO As VendorToVendorOwner In Me.VendorToVendorOwners
            If _VTVO.ID = 0 Then
                _VTVO = DataServicesFactory.GetVendorDataservice().InsertOrUpdateVendorToVendorOwner(_VTVO)
            End If
        Next

        ' Reads the backing field, not the lazy property, so a physical address must already be
        ' loaded or assigned before this runs. Only an address with ID 0 is sent.
        If Me.m_CurrentPhysicalAddress.ID = 0 Then
            UpdateCurrentPhysicalAddress(Me.m_CurrentPhysicalAddress)
        End If

    End Sub

    Public Sub Save(ByVal VendorStatus As Integer, ByVal Address As Address, ByVal VendorOperations As VendorOperation, ByVal VendorHoursOfOperations As List(Of HoursOfOperation), ByVal VendorOwners As List(Of VendorOwner), _
                               ByVal VendorToVendorOwners As List(Of VendorToVendorOwner), ByVal VendorOperationToStates As List(Of VendorOperationToState), ByVal SlotOverrideRequired As Boolean, ByVal SlotOverrideAuthorized As Boolean, _
                               ByRef AssessmentAnswers As List(Of AssessmentAnswer))
        ' One data service call saves the vendor together with its address, operation, hours,
        ' owners, owner links, states, slot override flags and answers.
        Dim savedVendor As Vendor = DataServicesFactory.GetVendorDataservice().InsertOrUpdateVendor(VendorStatus, Me, Address, VendorOperations, VendorHoursOfOperations, VendorOwners, VendorToVendorOwners, VendorOperationToStates, SlotOverrideRequired, SlotOverrideAuthorized, AssessmentAnswers)
        ' AssessmentAnswers must not be Nothing. Each answer gets the ID of the saved vendor's
        ' current authorization, which is loaded lazily from the returned vendor.
        For Each answer As AssessmentAnswer In AssessmentAnswers
            answer.VendorAuthorizationID = savedVendor.CurrentVendorAuthorization.ID
        Next
        ' Only the ID is copied back; the other fields and caches of this instance stay as they
        ' were.
        Me.ID = savedVendor.ID
    End Sub

    Public Sub UpdateHoursOfOperation(ByVal HoursOfOperation As HoursOfOperation)
        ' Sent straight to the data service; no collection on the vendor is updated.
        DataServicesFactory.GetVendorDataservice().InsertOrUpdateHoursOfOperation(HoursOfOperation)
    End Sub

#Region " Duplicate Check Methods "

    Public Function DuplicateCheck() As Boolean

        ' Uses the cached physical address field without loading it. With none cached, the street
        ' and ZIP sent are empty strings.
        If m_CurrentPhysicalAddress Is Nothing Then
            Return DuplicateCheck(Me.ID, Me.Name, String.Empty, String.Empty)
        End If

        Return DuplicateCheck(Me.ID, Me.Name, m_CurrentPhysicalAddress.StreetAddress1, m_CurrentPhysicalAddress.ZipCode)

    End Function

    Public Function FindDuplicateVendors(ByVal Address As Address) As List(Of Vendor)

        ' Instance shortcut that fills in this vendor's ID and Name.
        Return FindDuplicateVendors(Me.ID, Me.Name, Address)

    End Function

    Public Shared Function FindDuplicateVendors(ByVal VendorID As Integer?, ByVal VendorName As String, ByVal Address As Address) As List(Of Vendor)

        ' The data service takes the address before the name, the reverse of this method's
        ' parameters.
        Return DataServicesFactory.GetVendorDataservice().FindDuplicateVendors(VendorID, Address, VendorName)

    End Function

    Public Shared Function DuplicateCheck(ByVal VendorID As Integer?, ByVal Name As String, ByVal Address1 As String, ByVal ZipCode As String) As Boolean

        ' A throwaway Address carrying only the two fields used for matching; it is never saved.
        Dim _Address As New Address()
        _Address.StreetAddress1 = Address1
        _Address.ZipCode = ZipCode

        Dim _DuplicateVendors As List(Of Vendor) = FindDuplicateVendors(VendorID, Name, _Address)

        ' A Nothing result and an empty list both mean "no duplicate".
        If _DuplicateVendors IsNot Nothing AndAlso _DuplicateVendors.Count > 0 Then
            Return True
        End If

        Return False

    End Function

    Public Function SNAPIDCheck() As Boolean
        ' The vendor's own ID is passed, presumably so the data service can leave this vendor out
        ' of the comparison.
        Return DataServicesFactory.GetVendorDataservice.SNAPIDCheck(Me.VendorSNAPId, Me.ID)
    End Function

    Public Function DuplicateSNAPIDCheck() As Vendor
        Return DataServicesFactory.GetVendorDataservice.DuplicateSNAPIDCheck(Me.VendorSNAPId, Me.ID)
    End Function
#End Region

#Region " Static Methods "

    ''' <summary>
    ''' The WIC IDs in effect on AsOfDate (today when Nothing), each with its vendor ID (Item1)
    ''' and the vendor's peer group (Item2), for matching the vendor IDs in EBT files. Reads db,
    ''' or a new context on svc when db is Nothing.
    ''' </summary>
    Public Shared Function GetVendorRedemptionDictionary(svc As IDataService, AsOfDate As Date?, Optional db As VendorContext = Nothing) As Dictionary(Of String, Tuple(Of Integer, Integer))
        ' .Date drops the time. A history row is wanted when OnDate falls between StartDate and
        ' EndDate, both ends inclusive, or on or after StartDate when there is no EndDate.
        ' Example: start 1 March, end 31 March, OnDate 31 March gives a match.
        Dim OnDate As Date = If(AsOfDate, TormevoDate.Today).Date
        Return GetWICIdHistoryDictionary(svc, db, Function(h) h.StartDate <= OnDate AndAlso (Not h.EndDate.HasValue OrElse h.EndDate.Value >= OnDate))
    End Function

    ''' <summary>
    ''' Same as GetVendorRedemptionDictionary for the WIC IDs retired before AsOfDate; a WIC ID
    ''' retired more than once keeps its latest vendor.
    ''' </summary>
    Public Shared Function GetRetiredVendorDictionary(svc As IDataService, AsOfDate As Date?, Optional db As VendorContext = Nothing) As Dictionary(Of String, Tuple(Of Integer, Integer))
        Dim OnDate As Date = If(AsOfDate, TormevoDate.Today).Date
        ' Strictly before: a WIC ID ending on OnDate still counts as current for
        ' GetVendorRedemptionDictionary, not as retired.
        Return GetWICIdHistoryDictionary(svc, db, Function(h) h.EndDate.HasValue AndAlso h.EndDate.Value < OnDate)
    End Function

    Private Shared Function GetWICIdHistoryDictionary(svc As IDataService, db As VendorContext, IsWanted As System.Linq.Expressions.Expression(Of Func(Of VendorWICIdHistory, Boolean))) As Dictionary(Of String, Tuple(Of Integer, Integer))
        ' A caller's context is used as is; otherwise a new one is built on svc.
        Dim Context As VendorContext = If(db, New VendorContext(svc))
        Try
            ' The Expression filter runs inside the context query; grouping runs in memory after
            ' ToList. Within each WIC ID the row with the latest StartDate wins, so ToDictionary
            ' never sees a repeated key. The tuple holds the vendor ID and its current peer group
            ' ID.
            Return Context.VendorWICIdHistories.Where(IsWanted).ToList().
                GroupBy(Function(h) h.VendorWICId).
                Select(Function(g) g.OrderByDescending(Function(h) h.StartDate).First()).
                ToDictionary(Function(h) h.VendorWICId, Function(h) Tuple.Create(h.VendorID, h.VendorCurrentPeerGroupID))
        Finally
            ' Only a context created here is disposed; a context passed in by the caller stays
            ' open.
            If db Is Nothing Then Context.Dispose()
        End Try
    End Function

    Public Shared Function GetVendor(ByVal ID As Integer) As Vendor
        Dim _Result As Vendor = DataServicesFactory.GetVendorDataservice().GetVendor(ID)
        ' An unknown ID returns Nothing before the extra loads are attempted.
        If _Result Is Nothing Then Return Nothing

        ' Loading appeals and disqualifications here gives IsCompletelyAppealed and
        ' IsDisqualifiedReapplyEnabled data to work on; otherwise their backing fields stay
        ' Nothing.
        _Result.VendorAppeals = DataServicesFactory.GetVendorDataservice().GetVendorAppeals(ID)
        _Result.VendorDisqualifications = DataServicesFactory.GetVendorDataservice().GetDisqualifications(ID)

        Return _Result

    End Function

    Public Shared Function GetVendorSearchResult(ByVal ID As Integer?) As VendorSearchResult
        ' Nothing, 0 and negative IDs return Nothing without a search.
        If Not ID Is Nothing AndAlso ID.GetValueOrDefault(0) > 0 Then
            ' A non-paging filter narrowed to a single vendor ID; the first result is returned.
            Dim _Filter As VendorSearchFilter = VendorSearchFilter.CreateNonPagingFilter
            _Filter.VendorIDs = New List(Of Integer)(New Integer() {ID.Value})
            Dim _Results As List(Of VendorSearchResult) = DataServicesFactory.GetVendorDataservice.VendorSearch(_Filter)
            If Not _Results Is Nothing AndAlso _Results.Count > 0 Then
                Return _Results.FirstOrDefault()
            End If
        End If
        Return Nothing
    End Function
    Public Shared Function GetVendorByWicID(ByVal WicID As String) As Vendor
        ' A blank ID is replaced by "-1" before the lookup.
        If (String.IsNullOrWhiteSpace(WicID)) Then
            WicID = "-1"
        Else
            'Join Strips are strips whose non-numeric characters can be replaced with another Char like underscore "_" or space " " or hyphen "-".
            Dim JoinStrip As String = ""

            'Non Join Strips are strips where all the non-numeric characters must be removed from the string.
            Dim NonJoinStrip(0) As String

            'Strip all the non-numeric Characters in the ID string and JOIN the remaining numeric characters.
            NonJoinStrip(0) = New String(WicID.Where(Function(c) System.Char.IsDigit(c)).ToArray())
            ' Joining a one-element array with "" yields that element, so WicID becomes its digits
            ' in order. Example: "V-012 34" becomes "01234".
            WicID = String.Join(JoinStrip, NonJoinStrip)

        End If

        Return DataServicesFactory.GetVendorDataservice().GetVendorByWicID(WicID)

    End Function
    Public Shared Function GetVendorBySNAPID(ByVal SNAPID As String) As Vendor
        ' Passed through unchanged; unlike GetVendorByWicID, the SNAP ID is not cleaned first.
        Return DataServicesFactory.GetVendorDataservice().GetVendorBySNAPID(SNAPID)

    End Function

    ''' <summary>
    ''' An instance method that ignores Me; only the ID argument is used.
    ''' </summary>
    Public Function GetVendorToVendorOwners(ByVal ID As Integer) As List(Of VendorToVendorOwner)

        Return DataServicesFactory.GetVendorDataservice().GetVendorToVendorOwners(ID)

    End Function
    Public Shared Function GetVendorOwners(ByVal ID As Integer) As List(Of VendorOwner)

        ' Reads owners for the given vendor ID directly from the data service; nothing is cached
        ' on an instance.
        Return DataServicesFactory.GetVendorDataservice().GetVendorOwners(ID)

    End Function
    Public Shared Function GetVendorContactPersons(ByVal ID As Integer) As List(Of VendorContactPerson)
        Return DataServicesFactory.GetVendorDataservice().GetVendorContactPersons(ID)
    End Function

    ''' <summary>
    ''' Like CurrentPhysicalAddress's lookup, but for any ID, and the result is not cached.
    ''' </summary>
    Public Function GetVendorPhysicalAddress(ByVal ID As Integer) As Address

        Return DataServicesFactory.GetVendorDataservice().GetCurrentVendorPhysicalAddress(ID)

    End Function

    Public Function GetHoursOfOperation(ByVal ID As Integer) As List(Of HoursOfOperation)
        ' ToList copies whatever sequence the data service returns into a new list.
        Return DataServicesFactory.GetVendorDataservice().GetHoursOfOperation(ID).ToList()
    End Function

    Public Function GetVendorContractPeriod(ByVal ID As Integer) As String
        Return DataServicesFactory.GetVendorDataservice().GetVendorContractPeriod(ID)

    End Function

    Public Function GetVendorEventHistory(ByVal Filter As VendorEventType?, ByVal FromDate As DateTime?, ByVal ToDate As DateTime?) As List(Of VendorEvent)
        ' Uses this vendor's ID. The type filter and both dates are passed on as given, Nothing
        ' included.
        Return DataServicesFactory.GetVendorDataservice.GetVendorEventHistory(Me.ID, Filter, FromDate, ToDate)
    End Function

#End Region

#Region " Data Access Methods "

    Public Shared Function Update(ByVal Vendor As Tormevo.Model.Vendor) As Vendor

        ' Returns the vendor the data service hands back; the instance passed in is not updated
        ' from it.
        Return DataServicesFactory.GetVendorDataservice().UpdateVendor(Vendor)

    End Function

    Public Function SaveVendorNonInvestigationFine(SanctionAmount As Decimal, SanctionDate As Date) As Integer
        ' Non-investigation fines are recorded with the case number "NA".
        Return DataServicesFactory.GetFinanceDataService().SaveVendorSanction(Me.ID, "NA", SanctionAmount, SanctionDate)
    End Function
    Public Function SaveVendorInvestigationFine(CaseNumber As String, SanctionAmount As Decimal, SanctionDate As Date) As Integer
        ' Investigation fines carry the caller's case number through the same SaveVendorSanction
        ' call.
        Return DataServicesFactory.GetFinanceDataService().SaveVendorSanction(Me.ID, CaseNumber, SanctionAmount, SanctionDate)
    End Function
    Public Function SaveVendorCMP(CaseNumber As String, SanctionAmount As Decimal, SanctionDate As Date) As Integer
        ' Uses the same SaveVendorSanction call and arguments as SaveVendorInvestigationFine; only
        ' the caller's choice of method differs.
        Return DataServicesFactory.GetFinanceDataService().SaveVendorSanction(Me.ID, CaseNumber, SanctionAmount, SanctionDate)
    End Function
#End Region

#Region "Fixups"

    Private Sub FixupMailingAddress(ByVal previousValue As Address)

        ' A new address pushes its ID into MailingAddressID. That setter sees a matching ID and
        ' keeps the address.
        If (MailingAddress IsNot Nothing) Then
            If Not (Object.Equals(MailingAddressID, MailingAddress.ID)) Then
                MailingAddressID = MailingAddress.ID
            End If
        ElseIf (Not _settingFK) Then
            MailingAddressID = Nothing
        End If
    End Sub
    Private Sub FixupFaxNumber(ByVal previousValue As Phone)

        ' Same rules as FixupMailingAddress, applied to FaxNumber and FaxNumberID.
        If Not FaxNumber Is Nothing Then
            If Not (Object.Equals(FaxNumberID, FaxNumber.ID)) Then
                FaxNumberID = FaxNumber.ID
            End If
        ElseIf Not _settingFK Then

            FaxNumberID = Nothing
        End If
    End Sub
    Private Sub FixupPhone(ByVal previousValue As Phone)

        ' Same rules as FixupMailingAddress, applied to Phone and PhoneID.
        If Not Phone Is Nothing Then
            If Not (Object.Equals(PhoneID, Phone.ID)) Then
                PhoneID = Phone.ID
            End If
        ElseIf Not _settingFK Then
            PhoneID = Nothing
        End If
    End Sub
    Private Sub FixupVendorAuthorizations(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)

        ' Each added authorization is stamped with this vendor's current ID, which is 0 for an
        ' unsaved vendor.
        If e.NewItems IsNot Nothing Then
            For Each item As VendorAuthorization In e.NewItems
                item.VendorID = Me.ID
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As VendorAuthorization In e.OldItems
            Next
        End If
    End Sub

    Private Sub FixupVendorContactPersons(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)

        ' Only VendorID is written, using the vendor's ID at the time of the add.
        If (e.NewItems IsNot Nothing) Then
            For Each item As VendorContactPerson In e.NewItems
                item.VendorID = Me.ID
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As VendorContactPerson In e.OldItems
            Next
        End If

    End Sub

    Private Sub FixupVendorToPhysicalAddresses(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)

        ' Each added link gets Vendor set to this instance.
        If (e.NewItems IsNot Nothing) Then
            For Each item As VendorToPhysicalAddress In e.NewItems
                item.Vendor = Me
            Next
        End If

        If (e.OldItems IsNot Nothing) Then
            For Each item As VendorToPhysicalAddress In e.OldItems
                ' A removed link is cleared only if it still points at this vendor, so a row
                ' already moved to another vendor keeps its new owner.
                If (ReferenceEquals(item.Vendor, Me)) Then
                    item.Vendor = Nothing
                End If
            Next
        End If
    End Sub

    Private Sub FixupInventorySurveys(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)

        ' Added surveys point at this vendor; removed ones are released only if they still point
        ' here.
        If (e.NewItems IsNot Nothing) Then
            For Each item As InventorySurvey In e.NewItems
                item.Vendor = Me
            Next
        End If

        If (e.OldItems IsNot Nothing) Then
            For Each item As InventorySurvey In e.OldItems
                If (ReferenceEquals(item.Vendor, Me)) Then
                    item.Vendor = Nothing
                End If
            Next
        End If
    End Sub

    Private Sub FixupVendorToVendorOwners(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)

        ' Keeps VendorToVendorOwner.Vendor in step with list membership, including rows added by
        ' InsertVendorToVendorOwner.
        If (e.NewItems IsNot Nothing) Then
            For Each item As VendorToVendorOwner In e.NewItems
                item.Vendor = Me
            Next
        End If

        If (e.OldItems IsNot Nothing) Then
            For Each item As VendorToVendorOwner In e.OldItems
                If (ReferenceEquals(item.Vendor, Me)) Then
                    item.Vendor = Nothing
                End If
            Next
        End If
    End Sub

    Private Sub FixupEducationalBuys(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)

        ' Same add and remove rules as FixupVendorToPhysicalAddresses.
        If (e.NewItems IsNot Nothing) Then
            For Each item As EducationalBuy In e.NewItems
                item.Vendor = Me
            Next
        End If

        If (e.OldItems IsNot Nothing) Then
            For Each item As EducationalBuy In e.OldItems
                If (ReferenceEquals(item.Vendor, Me)) Then
                    item.Vendor = Nothing
                End If
            Next
        End If
    End Sub

    Private Sub FixupVendorCommunications(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)

        ' Same add and remove rules as FixupVendorToPhysicalAddresses.
        If (e.NewItems IsNot Nothing) Then
            For Each item As VendorCommunication In e.NewItems
                item.Vendor = Me
            Next
        End If

        If (e.OldItems IsNot Nothing) Then
            For Each item As VendorCommunication In e.OldItems
                If (ReferenceEquals(item.Vendor, Me)) Then
                    item.Vendor = Nothing
                End If
            Next
        End If
    End Sub

    Private Sub FixupCommunications(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)

        ' Same add and remove rules as FixupVendorToPhysicalAddresses.
        If (e.NewItems IsNot Nothing) Then
            For Each item As Communication In e.NewItems
                item.Vendor = Me
            Next
        End If

        If (e.OldItems IsNot Nothing) Then
            For Each item As Communication In e.OldItems
                If (ReferenceEquals(item.Vendor, Me)) Then
                    item.Vendor = Nothing
                End If
            Next
        End If
    End Sub

    Private Sub FixupVendorDisqualifications(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)

        ' Added disqualifications point at this vendor; IsDisqualifiedReapplyEnabled still filters
        ' by VendorID, not by this navigation.
        If (e.NewItems IsNot Nothing) Then
            For Each item As VendorDisqualification In e.NewItems
                item.Vendor = Me
            Next
        End If

        If (e.OldItems IsNot Nothing) Then
            For Each item As VendorDisqualification In e.OldItems
                If (ReferenceEquals(item.Vendor, Me)) Then
                    item.Vendor = Nothing
                End If
            Next
        End If
    End Sub

    Private Sub FixupVendorHighRisks(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)

        ' Same add and remove rules as FixupVendorToPhysicalAddresses.
        If (e.NewItems IsNot Nothing) Then
            For Each item As VendorHighRisk In e.NewItems
                item.Vendor = Me
            Next
        End If

        If (e.OldItems IsNot Nothing) Then
            For Each item As VendorHighRisk In e.OldItems
                If (ReferenceEquals(item.Vendor, Me)) Then
                    item.Vendor = Nothing
                End If
            Next
        End If
    End Sub

    Private Sub FixupCustomerServiceIssueParties(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)

        ' Same add and remove rules as FixupVendorToPhysicalAddresses.
        If (e.NewItems IsNot Nothing) Then
            For Each item As CustomerServiceIssueParty In e.NewItems
                item.Vendor = Me
            Next
        End If

        If (e.OldItems IsNot Nothing) Then
            For Each item As CustomerServiceIssueParty In e.OldItems
                If (ReferenceEquals(item.Vendor, Me)) Then
                    item.Vendor = Nothing
                End If
            Next
        End If
    End Sub

    Private Sub FixupVendorToVendorRiskAnalysis(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)

        ' Same add and remove rules as FixupVendorToPhysicalAddresses.
        If (e.NewItems IsNot Nothing) Then
            For Each item As VendorToVendorRiskAnalysis In e.NewItems
                item.Vendor = Me
            Next
        End If

        If (e.OldItems IsNot Nothing) Then
            For Each item As VendorToVendorRiskAnalysis In e.OldItems
                If (ReferenceEquals(item.Vendor, Me)) Then
                    item.Vendor = Nothing
                End If
            Next
        End If
    End Sub

    Private Sub FixupReminderAlertTask(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)

        ' Same add and remove rules as FixupVendorToPhysicalAddresses.
        If (e.NewItems IsNot Nothing) Then
            For Each item As ReminderAlertTask In e.NewItems
                item.Vendor = Me
            Next
        End If

        If (e.OldItems IsNot Nothing) Then
            For Each item As ReminderAlertTask In e.OldItems
                If (ReferenceEquals(item.Vendor, Me)) Then
                    item.Vendor = Nothing
                End If
            Next
        End If
    End Sub

    Private Sub FixupComplianceBuys(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)

        ' Same add and remove rules as FixupVendorToPhysicalAddresses.
        If (e.NewItems IsNot Nothing) Then
            For Each item As ComplianceBuy In e.NewItems
                item.Vendor = Me
            Next
        End If

        If (e.OldItems IsNot Nothing) Then
            For Each item As ComplianceBuy In e.OldItems
                If (ReferenceEquals(item.Vendor, Me)) Then
                    item.Vendor = Nothing
                End If
            Next
        End If
    End Sub

    Private Sub FixupInventoryAudits(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)

        ' Same add and remove rules as FixupVendorToPhysicalAddresses.
        If (e.NewItems IsNot Nothing) Then
            For Each item As InventoryAudit In e.NewItems
                item.Vendor = Me
            Next
        End If

        If (e.OldItems IsNot Nothing) Then
            For Each item As InventoryAudit In e.OldItems
                If (ReferenceEquals(item.Vendor, Me)) Then
                    item.Vendor = Nothing
                End If
            Next
        End If
    End Sub

    Private Sub FixupInvestigations(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)

        ' Investigations are stamped with VendorID rather than given a Vendor navigation, so an
        ' unsaved vendor stamps 0.
        If (e.NewItems IsNot Nothing) Then
            For Each item As Investigation In e.NewItems
                item.VendorID = Me.ID
            Next
        End If

        If (e.OldItems IsNot Nothing) Then
            For Each item As Investigation In e.OldItems
            Next
        End If
    End Sub

    Private Sub FixupStaffEvents(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)

        If (e.NewItems IsNot Nothing) Then
            For Each item As StaffEvent In e.NewItems
                ' The event's Vendors list is copied, this vendor is appended, and the copy is
                ' assigned back, so the original list object is not modified. The Contains check
                ' keeps the vendor from being added twice.
                If Not item.Vendors.Contains(Me) Then
                    Dim tempList As New List(Of Vendor)
                    For Each existing As Vendor In item.Vendors
                        tempList.Add(existing)
                    Next
                    tempList.Add(Me)
                    item.Vendors = tempList
                End If
            Next
        End If

        If (e.OldItems IsNot Nothing) Then
            For Each item As StaffEvent In e.OldItems

                ' Removal also works on a copy that is assigned back, matching the add branch.
                If item.Vendors.Contains(Me) Then
                    Dim tempList As List(Of Vendor) = item.Vendors.ToList
                    tempList.Remove(Me)
                    item.Vendors = tempList
                End If
            Next
        End If

    End Sub

    Private Sub FixupVendorRepresentatives(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)

        If (e.NewItems IsNot Nothing) Then
            For Each item As VendorRepresentative In e.NewItems
                ' Adds work on a copy of the representative's Vendors list, as in
                ' FixupStaffEvents.
                If Not item.Vendors.Contains(Me) Then
                    Dim tempList As New List(Of Vendor)
                    For Each existing As Vendor In item.Vendors
                        tempList.Add(existing)
                    Next
                    tempList.Add(Me)
                    item.Vendors = tempList
                End If
            Next
        End If

        If (e.OldItems IsNot Nothing) Then
            For Each item As VendorRepresentative In e.OldItems
                ' Unlike the add branch, removal changes the representative's existing Vendors
                ' list in place.
                If item.Vendors.Contains(Me) Then
                    item.Vendors.Remove(Me)
                End If
            Next
        End If
    End Sub

    Private Sub FixupAppUser(ByVal previousValue As WICStaff)
        ' The vendor is first taken off the previous staff member's Vendors list, so it is never
        ' listed under two creators at once.
        If previousValue IsNot Nothing AndAlso previousValue.Vendors.Contains(Me) Then
            previousValue.Vendors.Remove(Me)
        End If

        If Me.AppUser IsNot Nothing Then
            ' Contains keeps this vendor from appearing twice in the staff member's list.
            If Not Me.AppUser.Vendors.Contains(Me) Then Me.AppUser.Vendors.Add(Me)
            ' CreatedByAppUserID follows the staff ID. Setting AppUser to Nothing leaves that ID
            ' unchanged.
            If Not Object.Equals(Me.CreatedByAppUserID, Me.AppUser.ID) Then Me.CreatedByAppUserID = Me.AppUser.ID
        End If
    End Sub

    Private Sub FixupAppUser1(ByVal previousValue As WICStaff)
        ' Same as FixupAppUser, but for the Vendors1 list and LastModifiedByAppUserID.
        If previousValue IsNot Nothing AndAlso previousValue.Vendors1.Contains(Me) Then
            previousValue.Vendors1.Remove(Me)
        End If

        If Me.AppUser1 IsNot Nothing Then
            If Not AppUser1.Vendors1.Contains(Me) Then AppUser1.Vendors1.Add(Me)
            ' Setting AppUser1 to Nothing leaves LastModifiedByAppUserID unchanged.
            If Not Object.Equals(LastModifiedByAppUserID, AppUser1.ID) Then LastModifiedByAppUserID = AppUser1.ID
        End If
    End Sub

    Private Sub FixupStaffEventToVendors(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)

        ' Same add and remove rules as FixupVendorToPhysicalAddresses.
        If (e.NewItems IsNot Nothing) Then
            For Each item As StaffEventToVendor In e.NewItems
                item.Vendor = Me
            Next
        End If

        If (e.OldItems IsNot Nothing) Then
            For Each item As StaffEventToVendor In e.OldItems
                If (ReferenceEquals(item.Vendor, Me)) Then
                    item.Vendor = Nothing
                End If
            Next
        End If
    End Sub

    Private Sub FixupVendorToVendorRepresentatives(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)

        ' Same add and remove rules as FixupVendorToPhysicalAddresses.
        If (e.NewItems IsNot Nothing) Then
            For Each item As VendorToVendorRepresentative In e.NewItems
                item.Vendor = Me
            Next
        End If

        If (e.OldItems IsNot Nothing) Then
            For Each item As VendorToVendorRepresentative In e.OldItems
                If (ReferenceEquals(item.Vendor, Me)) Then
                    item.Vendor = Nothing
                End If
            Next
        End If
    End Sub

    Private Sub FixupAddress(ByVal previousValue As Address)
        ' Detaches the vendor from the previous address's Vendors list before attaching it to the
        ' new one.
        If previousValue IsNot Nothing AndAlso previousValue.Vendors.Contains(Me) Then
            previousValue.Vendors.Remove(Me)
        End If

        If Me.Address IsNot Nothing Then
            If Not Me.Address.Vendors.Contains(Me) Then Me.Address.Vendors.Add(Me)
            ' Address writes MailingAddressID too, so the last of Address and MailingAddress
            ' assigned decides the stored ID.
            If Not Object.Equals(MailingAddressID, Me.Address.ID) Then MailingAddressID = Me.Address.ID
        ElseIf Not _settingFK Then
            MailingAddressID = Nothing
        End If
    End Sub

    Private Sub FixupPhone1(ByVal previousValue As Phone)
        ' Detaches from the previous phone's Vendors1 list, then attaches to the new one and syncs
        ' FaxNumberID.
        If previousValue IsNot Nothing AndAlso previousValue.Vendors1.Contains(Me) Then
            previousValue.Vendors1.Remove(Me)
        End If

        If Phone1 IsNot Nothing Then
            If Not Phone1.Vendors1.Contains(Me) Then Phone1.Vendors1.Add(Me)
            If Not Object.Equals(FaxNumberID, Phone1.ID) Then FaxNumberID = Phone1.ID
        ElseIf Not _settingFK Then
            ' Clearing Phone1 clears FaxNumberID unless an FK setter is running.
            FaxNumberID = Nothing
        End If
    End Sub

    Private Sub FixupVendorTrainingEventHistories(sender As Object, e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            ' Same add and remove rules as FixupVendorToPhysicalAddresses.
            For Each item As VendorTrainingEventHistory In e.NewItems
                item.Vendor = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As VendorTrainingEventHistory In e.OldItems
                If ReferenceEquals(item.Vendor, Me) Then
                    item.Vendor = Nothing
                End If
            Next
        End If
    End Sub

    Private Sub FixupVendorBankInfoes(sender As Object, e As NotifyCollectionChangedEventArgs)

    End Sub

#End Region

#Region "Peer Group Info"
    ''' <summary>
    ''' Retrieve the Unique Participants Served based on the Vendor ID.
    ''' </summary>
    Public Shared Function GetUniqueParticipantsServed(ByVal VendorID As Integer) As Integer
        ' Passes the vendor ID to the data service method named GetUniqueParticipanctsServed and
        ' returns its count unchanged.
        Return DataServicesFactory.GetVendorDataservice.GetUniqueParticipanctsServed(VendorID)
    End Function

    ''' <summary>
    ''' Get the Count of all the Vendors in the System
    ''' </summary>
    Public Shared Function GetCountOfAllVendors() As Integer
        ' Returns the data service's count directly; nothing is cached.
        Return DataServicesFactory.GetVendorDataservice.GetCountOfAllVendors
    End Function

    Public Shared Function GetCurrentPeerGroupAssignment(ByVal VendorID As Integer) As PeerGroupAssignment
        ' Looks up the vendor's current peer group assignment on each call.
        Return DataServicesFactory.GetVendorDataservice.GetCurrentPeerGroupAssignment(VendorID)
    End Function

    Public Shared Function GetCountOfAllAuthorizedVendors(ByVal StateID As Integer) As Integer
        ' The count is limited to the given state ID.
        Return DataServicesFactory.GetVendorDataservice.GetCountOfAllAuthorizedVendors(StateID)
    End Function

    Public Shared Function SearchVendors(ByVal VendorName As String, ByVal LocalAgencyIDs As List(Of Integer), ByVal PeerGroupIDs As List(Of Integer), _
                  ByVal VendorParentID As Integer?, ByVal VendorStatusIDs As List(Of Integer), ByVal VendorWicId As String, _
                  ByVal GeographicAreaIDs As List(Of Integer), ByVal StoreTypeIDs As List(Of Integer), ByVal VendorAppID As String, _
                  ByVal HasOpenInvestigation As Boolean, ByVal HighRisk As Boolean, ByVal OpenMonitoringVisit As Boolean, ByVal Probationable As Boolean?, _
                  ByVal SNAPID As String, ByVal Phone As String, ByVal Address As String, ByVal OwnerLastName As String, ByVal ContractExpiresInDays As Integer?) As List(Of VendorSearchResult)

        'Get All the Records -- No Paging (StartRow = 1)
        Dim _searchFilter As New VendorSearchFilter() _
                                With {.VendorName = VendorName, _
                                .LocalAgencyIDs = LocalAgencyIDs, _
                                .PeerGroupIDs = PeerGroupIDs, _
                                .VendorParentID = VendorParentID, _
                                .VendorStatusIDs = VendorStatusIDs, _
                                .VendorWicId = VendorWicId, _
                                 .GeographicAreaIDs = GeographicAreaIDs, _
                                .StoreTypeIDs = StoreTypeIDs, _
                                .VendorAppID = VendorAppID, _
                                .HasOpenInvestigation = HasOpenInvestigation, _
                                .HighRisk = HighRisk, _
                                .OpenMonitoringVisit = OpenMonitoringVisit, _
                                .SNAPID = SNAPID, _
                                .Phone = Phone, _
                                .Address = Address, _
                                .OwnerLastName = OwnerLastName, .ContractExpiresInDays = ContractExpiresInDays, .StartRow = 1, _
                                .Probationable = Probationable, _
                                .RecordsPerPage = -1} 'If Page Size is less than Zero then GET ALL (NO PAGING) RECORDS.
        ' Forwards to the filter-based overload, which calls VendorSearch on the data service.
        Return Vendor.SearchVendors(_searchFilter)
    End Function

    Public Shared Function SearchVendors(ByVal filter As VendorSearchFilter) As List(Of VendorSearchResult)
        ' The paging settings carried by the filter decide how many rows come back.
        Return DataServicesFactory.GetVendorDataservice().VendorSearch(filter)
    End Function

    Public Shared Function GetSearchVendorCount(ByVal filter As VendorSearchFilter) As Integer
        ' Counts what VendorSearch would match for the same filter, without returning rows.
        Return DataServicesFactory.GetVendorDataservice().GetVendorSearchCount(filter)
    End Function


    Public Shared Function GetAllVendors() As List(Of Vendor)
        ' Every call goes to the data service; the list is not cached.
        Dim ds As IVendorDataService = DataServicesFactory.GetVendorDataservice
        Return ds.GetAllVendors
    End Function

    ''' <summary>
    ''' For a given Vendor, Evaluate and update Vendor's Peer Group membership.
    ''' </summary>
    Public Shared Function EvaluatePeerGroups(ByVal VendorID As Integer, ByVal PeerGroups As List(Of PeerGroup)) As List(Of PeerGroup)

        ' Stays empty when no evaluation arrives in time, or when the evaluation has no score
        ' dictionary.
        Dim _Result As New List(Of PeerGroup)

        Dim _Iteration As Integer = 1
        Dim watch As New Stopwatch()
        watch.Start()

        Dim VProp As Tuple(Of MassPeerGroupEvalItem, Dictionary(Of Integer, Integer)) = Nothing

        While True
            ' Polls once per second. The counter starts at 1 and rises after each empty answer, so
            ' the loop stops after 179 empty calls (about three minutes) or at the first
            ' non-Nothing answer.
            VProp = GetPeerGroupEvalList(VendorID)

            If (VProp Is Nothing) Then
                System.Threading.Thread.Sleep(1000)
                _Iteration += 1
            End If

            ' Condition is only true when the Iteration crosses 180 attempts -- for 3 min -- or Response != Nothing
            If VProp IsNot Nothing OrElse _Iteration = 180 Then
                Exit While
            End If

        End While
        watch.Stop()

        ' Both the tuple and its score dictionary must be present before any scores are applied.
        If VProp IsNot Nothing AndAlso VProp.Item2 IsNot Nothing Then
            For Each pg In PeerGroups
                Dim ID As Integer = pg.ID
                ' Each supplied group takes the score for its ID from the dictionary; a missing ID
                ' gives the Integer default, 0. The group objects the caller passed are changed in
                ' place.
                pg.Score = VProp.Item2.Where(Function(pg1) pg1.Key = ID).Select(Function(pg1) pg1.Value).FirstOrDefault
            Next

            'It is possible that the Single step peer group assignment for Vendor may result in multiple Peer Groups (if the Peer Groups are configured in a certain way).
            'To avoid updating the same Peer Group again and again in the Table. We first update the object in the DB. 
            'Then get one Peer Group per Vendor in the Service, and return that to the Client-Side for updating the Vendor List UI page.
            Dim PeerGroupsSortedDescByScore As List(Of PeerGroup) = (PeerGroups.OrderByDescending(Function(x) x.Score).ToList())

            ' Groups named in the dictionary come first, in the dictionary's enumeration order,
            ' then the remaining groups in descending score. Example: scores {2:50, 1:10} over
            ' groups 1, 2 and 3 give 2, 1, then 3 with score 0.
            For Each kvp In VProp.Item2
                Dim _PG As PeerGroup = PeerGroupsSortedDescByScore.FirstOrDefault(Function(pg) pg.ID = kvp.Key)
                ' Contains keeps a group from being added twice; IDs in the dictionary that match
                ' no supplied group are skipped.
                If Not _PG Is Nothing AndAlso Not _Result.Contains(_PG) Then
                    _Result.Add(_PG)
                End If
            Next

            ' Appends every group not yet in the result, so the result holds all supplied groups
            ' whenever an evaluation arrived.
            PeerGroupsSortedDescByScore.ForEach(Sub(m) If Not _Result.Contains(m) Then _Result.Add(m))
        End If

        Return _Result
    End Function

    Public Shared Function GetPeerGroupEvalList(ByVal VendorID As Integer) As Tuple(Of MassPeerGroupEvalItem, Dictionary(Of Integer, Integer))
        ' Returns Nothing while no evaluation is available; EvaluatePeerGroups relies on that to
        ' keep polling.
        Return DataServicesFactory.GetVendorDataservice.GetPeerGroupEvalList(VendorID)
    End Function

    Public Shared Function GetMassPeerGroupEvalList() As List(Of MassPeerGroupEvalItem)
        ' Passes Nothing as the data service argument and returns its list as is.
        Return DataServicesFactory.GetVendorDataservice.GetMassPeerGroupEvalList(Nothing)
    End Function

    Public Shared Function MassPeerGroupUpdate(ByVal _List As List(Of MassPeerGroupEvalItem)) As Boolean
        Dim _Result As Boolean
        ' The Boolean comes straight from the data service's MassPeerGroupUpdate.
        _Result = DataServicesFactory.GetVendorDataservice.MassPeerGroupUpdate(_List)
        Return _Result
    End Function
#End Region

    Public Function GetVendorOperation(VendorOperationID As Integer) As VendorOperation
        ' An instance method that ignores Me; only the operation ID is used.
        Dim ds As IVendorDataService = DataServicesFactory.GetVendorDataservice
        Return ds.GetVendorOperation(VendorOperationID)
    End Function


    Public Shared Function GetLocalAgencies() As IList(Of LocalAgency)
        ' Uses the common data service rather than the vendor one.
        Dim ds As ICommonDataService = DataServicesFactory.GetCommonDataservice
        Return ds.GetLocalAgencies
    End Function

    Public Shared Function GetLocalAgencyByID(LocalAgencyID As Integer) As LocalAgency
        Dim ds As ICommonDataService = DataServicesFactory.GetCommonDataservice
        ' Returns whatever the common data service gives for the ID, Nothing included.
        Return ds.GetLocalAgencyByID(LocalAgencyID)
    End Function

    Public Shared Function UpdateVendorCommentThreadID(VendorId As Integer, CommentThreadID As System.Nullable(Of Integer)) As Integer
        Dim ds As IVendorDataService = DataServicesFactory.GetVendorDataservice
        ' Writes only to storage and returns the service's integer result. A loaded Vendor's
        ' CommentThreadID property is not changed.
        Return ds.UpdateVendorCommentThreadID(VendorId, CommentThreadID)
    End Function

    Public Shared Function GetAllAuthorizedVendors() As List(Of Vendor)
        Dim ds = DataServicesFactory.GetVendorDataservice()
        ' ToList copies the data service's sequence into a new list.
        Return ds.GetAllAuthorizedVendors.ToList
    End Function

    Public Shared Function GetVendorWicIdHistory(VendorID As Integer, StartDate As Date?, EndDate As Date?) As List(Of VendorWICIdHistory)
        Dim ds = DataServicesFactory.GetVendorDataservice()

        ' The dates are passed through as given; Nothing is forwarded to the data service
        ' unchanged.
        Return ds.GetVendorWicIdHistory(VendorID, StartDate, EndDate)
    End Function

    ''' <summary>
    ''' Returns the WIC Object
    ''' </summary>
    Public Shared Function GetVendorWIC(VendorID As Integer, Optional StartDate As Date? = Nothing, Optional EndDate As Date? = Nothing) As VendorWICIdHistory
        Dim hist = GetVendorWicIdHistory(VendorID, StartDate, EndDate)
        ' Among the rows returned, the one with the latest StartDate wins; no rows gives Nothing.
        Return hist.OrderByDescending(Function(x) x.StartDate).FirstOrDefault
    End Function

    Public Shared Function GetVendorIDDictionary() As Dictionary(Of String, Integer)
        Dim ds = DataServicesFactory.GetVendorDataservice()
        ' A name-keyed dictionary from the data service, separate from the WIC ID dictionaries
        ' built above.
        Return ds.GetVendorDictionary
    End Function

    Public Shared Function GetCurrentSystemDefinedAuthorizationStep(Vendor As Vendor, ctVendorAuthorizationStepID As VendorAuthorization.SystemVendorAuthorizationSteps, Optional IsComplete As Boolean? = Nothing) As VendorAuthorizationStep
        Dim _CurrentVendorAuthorizationStep As VendorAuthorizationStep = Nothing
        If Vendor IsNot Nothing Then
            Dim _VendorAuthorizationSteps As New List(Of VendorAuthorizationStep)
            ' A vendor that is reauthorizing searches the steps of the reauthorization record;
            ' otherwise it searches those of the current authorization.
            If Vendor.IsReAuthorizing Then
                If Vendor.ReauthorizationVendorAuthorization IsNot Nothing Then
                    _VendorAuthorizationSteps = VendorAuthorization.GetVendorAuthorizationSteps(Vendor.ReauthorizationVendorAuthorization.ID)
                End If
            Else
                If Vendor.CurrentVendorAuthorization IsNot Nothing Then
                    _VendorAuthorizationSteps = VendorAuthorization.GetVendorAuthorizationSteps(Vendor.CurrentVendorAuthorization.ID)
                End If
            End If
            Dim _ResultVendorAuthorizationStep As VendorAuthorizationStep = Nothing

            ' The step lists can be Nothing, so the search runs only when a list exists.
            If _VendorAuthorizationSteps IsNot Nothing Then
                ' Finds the first step whose system-defined step ID equals the requested one.
                _ResultVendorAuthorizationStep = _VendorAuthorizationSteps.Where(Function(_V) _V.SystemDefinedVendorAuthorizationStepID IsNot Nothing AndAlso _V.SystemDefinedVendorAuthorizationStepID = ctVendorAuthorizationStepID).FirstOrDefault
            End If

            If _ResultVendorAuthorizationStep IsNot Nothing Then
                ' Without IsComplete the step is returned whatever its state. False returns it
                ' only when CompletedByAppUserID is empty; True only when it is set. Any other
                ' combination returns Nothing.
                If NullableExtensions.IsEmpty(IsComplete) Then
                    _CurrentVendorAuthorizationStep = _ResultVendorAuthorizationStep
                Else
                    If IsComplete = False AndAlso NullableExtensions.IsEmpty(_ResultVendorAuthorizationStep.CompletedByAppUserID) Then
                        _CurrentVendorAuthorizationStep = _ResultVendorAuthorizationStep
                    ElseIf IsComplete = True AndAlso NullableExtensions.IsNotEmpty(_ResultVendorAuthorizationStep.CompletedByAppUserID) Then
                        _CurrentVendorAuthorizationStep = _ResultVendorAuthorizationStep
                    End If
                End If
            End If
        End If

        Return _CurrentVendorAuthorizationStep
    End Function

    Public Shared Function GetDefaultStoreTypeID() As Integer
        ' The first configured store type is the default; with none configured the ID 1 is
        ' returned.
        Dim _DefaultVendorStoreType As Lookup.VendorStoreType = Configuration.Current.VendorStoreTypes.FirstOrDefault
        If _DefaultVendorStoreType IsNot Nothing Then
            Return _DefaultVendorStoreType.ID
        End If
        Return 1
    End Function

    Public Shared Function GetDefaultOwnershipTypeID() As Integer
        ' Preference order: the first active non-corporate type, then the first active type, then
        ' the first type of any kind, then 1.
        Dim _DefaultVendorOwnershipType As Lookup.VendorOwnershipType = (Configuration.Current.VendorOwnershipTypes.Where(Function(m) m.IsActive = True AndAlso m.IsCorporate = False)).FirstOrDefault
        If _DefaultVendorOwnershipType IsNot Nothing Then
            Return _DefaultVendorOwnershipType.ID
        Else
            _DefaultVendorOwnershipType = (Configuration.Current.VendorOwnershipTypes.Where(Function(m) m.IsActive = True)).FirstOrDefault
            If _DefaultVendorOwnershipType IsNot Nothing Then
                Return _DefaultVendorOwnershipType.ID
            Else
                _DefaultVendorOwnershipType = Configuration.Current.VendorOwnershipTypes.FirstOrDefault
                If _DefaultVendorOwnershipType IsNot Nothing Then
                    Return _DefaultVendorOwnershipType.ID
                Else
                    Return 1
                End If
            End If
        End If
    End Function

    Public Shared Function GetAllVendorsFromSearch(CanViewAllLocalAgencies As Boolean, ForDropDown As Boolean, IncludeBlankValue As Boolean) As List(Of VendorSearchResult)

        Dim _Filter As New VendorSearchFilter
        _Filter.StartRow = 1
        ' A page size of 1,000,000 rows starting at row 1 returns the whole result in one page for
        ' any realistic vendor count.
        _Filter.RecordsPerPage = 1000000
        If Not CanViewAllLocalAgencies Then
            ' Users who cannot view all agencies are limited to the agencies the logged-in user
            ' may see for vendors.
            _Filter.LocalAgencyIDs = Tormevo.Model.AppUser.LoggedInUser.GetVendorAvailableLocalAgencyIDs(False)
        End If
        Dim _Result As List(Of VendorSearchResult) = Vendor.SearchVendors(_Filter)
        If ForDropDown Then
            ' Drop-down lists are sorted by the NamePlusWicID text.
            _Result = (From m In _Result Order By m.NamePlusWicID Select m).ToList
            If IncludeBlankValue Then
                ' The blank choice has ID -1 and the name "ALL" and is placed first.
                _Result.Insert(0, New VendorSearchResult() With {.ID = -1, .Name = "ALL"})
            End If
        End If

        Return _Result

    End Function

    Public Shared Function GetVendorDropDownValues(CanViewAllLocalAgencies As Boolean, Optional LocalAgencyIDs As IEnumerable(Of Integer) = Nothing, Optional VendorStatusIDs As IEnumerable(Of Integer) = Nothing) As List(Of VendorSearchResult)

        Dim LocalAgencyIds1 As List(Of Integer) = Nothing
        If LocalAgencyIDs Is Nothing Then
            ' Without explicit agencies, the logged-in user's vendor agencies are used, widened
            ' when CanViewAllLocalAgencies is True.
            LocalAgencyIds1 = Tormevo.Model.AppUser.LoggedInUser.GetVendorAvailableLocalAgencyIDs(CanViewAllLocalAgencies)
        Else
            LocalAgencyIds1 = LocalAgencyIDs.ToList
        End If

        Dim VendorStatusIDs1 As List(Of Integer) = Nothing
        If VendorStatusIDs Is Nothing Then
            ' Status IDs 1, 3 and 4 are used when the caller passes none.
            VendorStatusIDs1 = (New Integer() {1, 3, 4}).ToList()
        Else
            VendorStatusIDs1 = VendorStatusIDs.ToList
        End If

        'Return certain Statuses - Only Active (Non Deleted) Vendors. Default ID filters are for Non-Deleted Vendors
        Dim _List As List(Of VendorSearchResult) = SearchVendors(Nothing, LocalAgencyIds1, Nothing, Nothing, VendorStatusIDs1, Nothing, Nothing, Nothing, Nothing, False, False, False, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
        If _List IsNot Nothing Then
            ' Sorted by Name, then by WicID; a Nothing result is returned unsorted.
            _List = _List.OrderBy(Function(v) v.Name).ThenBy(Function(v) v.WicID).ToList()
        End If

        Return _List

    End Function

    Public Shared Function SearchVendorsByVendorID(VendorIDs As IEnumerable(Of Integer)) As List(Of VendorSearchResult)
        Dim _Filter As New VendorSearchFilter

        _Filter.StartRow = 1
        ' The same large page size as GetAllVendorsFromSearch, so every match comes back in one
        ' page.
        _Filter.RecordsPerPage = 1000000
        If VendorIDs IsNot Nothing Then
            ' A Nothing ID list leaves the filter's VendorIDs unset.
            _Filter.VendorIDs = VendorIDs.ToList()
        End If

        Return Vendor.SearchVendors(_Filter)
    End Function


    Public Sub AddorUpdateVendorInEBTAsynchronously(ByVal IsDisconnected As Boolean)
        ' Only saved vendors (ID above 0) are sent.
        If Me.ID > 0 Then
            ' Runs on a background task and returns at once; the caller gets no result or
            ' exception from the EBT request. The lambda reads Me.ID when the task runs, and
            ' AllowInactive is always False.
            Task.Factory.StartNew(Sub()
                                      ' create new EBT vendor request object
                                      Dim _RequestObject As EBTUpdateVendorRequest = New EBTUpdateVendorRequest With {.VendorID = Me.ID, .IsDisconnected = IsDisconnected, .AllowInactive = False}
                                      DataServicesFactory.GetVendorDataservice().CreateOrUpdateVendorInEBT(_RequestObject)
                                  End Sub)
        End If

    End Sub

End Class
