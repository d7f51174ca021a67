' Holds a phone number and its flags, linked to a family, a phone type and a cell carrier by ID.
' The type and carrier objects are resolved lazily from the lists in Configuration.Current. The
' navigation properties keep both sides of the links with Vendor and WICStaff in step. Setting a
' collection or a staff member fires fixup routines that point each vendor back at this phone, or
' add this phone to the staff member's Phones or Phones1 list and copy the staff ID into the audit
' fields. Shared helpers copy and compare phones, and load or save a phone through the security
' and vendor data services.
Imports System
Imports System.Collections.Generic
Imports System.Collections.Specialized
Imports System.Linq
Imports System.Runtime.Serialization
Imports System.Web.UI.WebControls
Imports Tormevo.Framework
Imports Tormevo.Model.Lookup
Imports Tormevo.Framework.Formatting

<Serializable()> _
<DataContract()> _
Partial Public Class Phone
    Inherits ModelBase

    Private _FamilyID As Integer?
    <DataMember()> _
    Public Property FamilyID As Integer?
        Get
            Return _FamilyID
        End Get
        Set(value As Integer?)
            _FamilyID = value
        End Set
    End Property

    Private m_Family As Family

    ''' <summary>
    ''' Unlike FamilyAssessmentContact.Family there is no cache reload, so this returns only what
    ''' was assigned. Assigning Nothing also clears FamilyID.
    ''' </summary>
    Public Property Family As Family
        Get

            Return m_Family
        End Get
        Set(value As Family)
            m_Family = value
            If (value Is Nothing) Then
                FamilyID = Nothing
            Else
                FamilyID = value.ID
            End If

        End Set
    End Property

    Private _Number As String
    <DataMember()> _
    Public Overridable Property Number As String
        Get
            Return _Number
        End Get
        Set(value As String)
            _Number = value
        End Set
    End Property

    Private _PhoneTypeID As Integer
    <DataMember()> _
    Public Property PhoneTypeID As Integer
        Get
            Return _PhoneTypeID
        End Get
        Set(value As Integer)
            _PhoneTypeID = value
        End Set
    End Property

    Private m_Type As Lookup.PhoneType

    Public Property Type As Lookup.PhoneType
        Get
            ' For an Integer, `<> Nothing` means nonzero. The type is looked up once and kept, and
            ' Single throws unless exactly one configured phone type has this ID. A later direct
            ' change to PhoneTypeID does not refresh an already cached m_Type.
            If PhoneTypeID <> Nothing AndAlso m_Type Is Nothing Then
                m_Type = (From x In Configuration.Current.PhoneTypes Where x.ID = PhoneTypeID).Single()
            End If
            Return m_Type
        End Get
        Set(value As Lookup.PhoneType)
            ' Assigning Nothing leaves PhoneTypeID unchanged, so the next read resolves the type
            ' again from that ID.
            m_Type = value
            If (m_Type IsNot Nothing) Then
                PhoneTypeID = m_Type.ID
            End If
        End Set
    End Property

    Private _CellPhoneCarrierID As Integer?
    <DataMember()> _
    Public Property CellPhoneCarrierID As Integer?
        Get
            Return _CellPhoneCarrierID
        End Get
        Set(value As Integer?)
            _CellPhoneCarrierID = value
        End Set
    End Property

    Private m_CellPhoneCarrier As CellPhoneCarrier

    Public Property CellPhoneCarrier As CellPhoneCarrier
        Get
            ' When CellPhoneCarrierID is Nothing the comparison yields Nothing, which AndAlso
            ' treats as False. So a lookup happens only for a nonzero ID, and Single throws if
            ' that ID is missing from the configured carriers or appears more than once.
            If CellPhoneCarrierID <> 0 AndAlso m_CellPhoneCarrier Is Nothing Then
                m_CellPhoneCarrier = (From x In Configuration.Current.CellPhoneCarriers Where x.ID = CellPhoneCarrierID).Single()

            End If

            Return m_CellPhoneCarrier
        End Get
        Set(value As CellPhoneCarrier)
            m_CellPhoneCarrier = value
            If (m_CellPhoneCarrier IsNot Nothing) Then
                CellPhoneCarrierID = m_CellPhoneCarrier.ID
            End If

        End Set
    End Property


    Private _IsDoNotCall As Boolean
    <DataMember()> _
    Public Overridable Property IsDoNotCall As Boolean
        Get
            Return _IsDoNotCall
        End Get
        Set(value As Boolean)
            _IsDoNotCall = value
        End Set
    End Property

    Private _IsAutoDial As Boolean
    <DataMember()> _
    Public Overridable Property IsAutoDial As Boolean
        Get
            Return _IsAutoDial
        End Get
        Set(value As Boolean)
            _IsAutoDial = value
        End Set
    End Property

    Private _IsSMS As Boolean?
    <DataMember()> _
    Public Overridable Property IsSMS As Boolean?
        Get
            Return _IsSMS
        End Get
        Set(value As Boolean?)
            _IsSMS = value
        End Set
    End Property

    Private _IsPrimary As Boolean
    <DataMember()> _
    Public Overridable Property IsPrimary As Boolean
        Get
            Return _IsPrimary
        End Get
        Set(value As Boolean)
            _IsPrimary = value
        End Set
    End Property

    Private _lkPhoneTypeID As Integer
    <DataMember()> _
    Public Overridable Property lkPhoneTypeID As Integer
        Get
            Return _lkPhoneTypeID
        End Get
        Set(value As Integer)
            _lkPhoneTypeID = value
        End Set
    End Property

    Private _lkCellPhoneCarrierID As Integer?
    <DataMember()> _
    Public Overridable Property lkCellPhoneCarrierID As Integer?
        Get
            Return _lkCellPhoneCarrierID
        End Get
        Set(value As Integer?)
            _lkCellPhoneCarrierID = value
        End Set
    End Property


    Sub New()
    End Sub

    ''' <summary>
    ''' Type is assigned through its property, so PhoneTypeID follows the given type whenever it is
    ''' not Nothing.
    ''' </summary>
    Sub New(number As String, type As Lookup.PhoneType, isDoNotCall As Boolean, isAutoDial As Boolean)
        Me.Number = number
        Me.Type = type
        Me.IsDoNotCall = isDoNotCall
        Me.IsAutoDial = isAutoDial
        Me.IsSMS = IsSMS
        Me.CellPhoneCarrier = CellPhoneCarrier

    End Sub

    ''' <summary>
    ''' ToObj is ByRef, so a Nothing source sets the caller's variable to Nothing, and a Nothing
    ''' target is replaced by a new Phone before the values are copied.
    ''' </summary>
    Public Shared Sub CopyObject(FromObj As Phone, ByRef ToObj As Phone)
        If FromObj Is Nothing Then
            ToObj = Nothing
        Else
            If ToObj Is Nothing Then
                ToObj = New Phone
            End If
            FromObj.CopyValuesTo(ToObj)
        End If

    End Sub

    ''' <summary>
    ''' Copies ID and the audit fields along with the number data. Any other members of the target,
    ''' such as FamilyID and IsPrimary, keep their values.
    ''' </summary>
    Public Sub CopyValuesTo(TargetPhone As Phone)

        With TargetPhone
            .ID = ID
            .Number = Number
            ' Only the ID is copied, so a Type the target has already resolved and cached stays as
            ' it was.
            .PhoneTypeID = PhoneTypeID
            .IsDoNotCall = IsDoNotCall
            .IsAutoDial = IsAutoDial
            .IsSMS = IsSMS
            ' Reading the source's carrier may resolve it from configuration, and the target
            ' setter then copies its ID. If the carrier is Nothing, the target's
            ' CellPhoneCarrierID is not changed.
            .CellPhoneCarrier = CellPhoneCarrier
            .CreatedByAppUserID = CreatedByAppUserID
            .CreatedByAppUser = CreatedByAppUser
            .CreatedDate = CreatedDate
            .LastModifiedByAppUserID = LastModifiedByAppUserID
            .LastModifiedByAppUser = LastModifiedByAppUser
            .LastModifiedDate = LastModifiedDate
        End With

    End Sub

    ''' <summary>
    ''' Compares only ID, Number, PhoneTypeID and IsDoNotCall. Phone2 must not be Nothing. VB's `=`
    ''' on strings treats Nothing as equal to "", so a Nothing number and an empty number match.
    ''' </summary>
    Public Function IsValueSameAs(Phone2 As Phone) As Boolean

        Return Me.ID = Phone2.ID AndAlso
               Me.Number = Phone2.Number AndAlso
               Me.PhoneTypeID = Phone2.PhoneTypeID AndAlso
               Me.IsDoNotCall = Phone2.IsDoNotCall

    End Function

    ''' <summary>
    ''' A Nothing number becomes "" before trimming. Any exception from the US formatter is
    ''' swallowed, and the trimmed raw text is returned instead; for example, " abc " comes back as
    ''' "abc" if formatting fails.
    ''' </summary>
    Function FormattedPhoneNumber() As String
        ' Get formatted phone number
        Dim Digits As String = If(Me.Number, String.Empty).Trim()
        Try
            FormattedPhoneNumber = Formatting.US.FormatPhoneNumber(Digits)
        Catch
            FormattedPhoneNumber = Digits
        End Try
    End Function


    Private _VendorRepresentatives As List(Of VendorRepresentative)
    ''' <summary>
    ''' Created empty on first read, so callers never receive Nothing unless Nothing was assigned
    ''' through the setter.
    ''' </summary>
    Overridable Property VendorRepresentatives() As List(Of VendorRepresentative)
        Get
            If _VendorRepresentatives Is Nothing Then
                _VendorRepresentatives = New List(Of VendorRepresentative)
            End If
            Return _VendorRepresentatives
        End Get
        Set(ByVal value As List(Of VendorRepresentative))
            _VendorRepresentatives = value
        End Set
    End Property

#Region "Navigation Properties"

    ''' <summary>
    ''' A collection created here is a FixupCollection wired to FixupVendors, so adding or removing
    ''' a vendor updates that vendor's Phone link. In the setter, the ReferenceEquals check stops
    ''' the same collection from getting the handler twice. A replacement that is not a
    ''' FixupCollection gets no handler, and changes to it do no fixups.
    ''' </summary>
    Public Overridable Property Vendors() As ICollection(Of Vendor)
        Get
            If _Vendors Is Nothing Then
                Dim newCollection = New FixupCollection(Of Vendor)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupVendors
                _Vendors = newCollection
            End If
            Return _Vendors
        End Get
        Set(ByVal value As ICollection(Of Vendor))

            If (Not Object.ReferenceEquals(_Vendors, value)) Then
                Dim previousCollection = TryCast(_Vendors, FixupCollection(Of Vendor))

                If (Not previousCollection Is Nothing) Then
                    RemoveHandler previousCollection.CollectionChanged, AddressOf FixupVendors

                End If

                _Vendors = value
                Dim newCollection = TryCast(value, FixupCollection(Of Vendor))

                If (Not newCollection Is Nothing) Then
                    AddHandler newCollection.CollectionChanged, AddressOf FixupVendors

                End If

            End If
        End Set
    End Property

    Private _Vendors As ICollection(Of Vendor)

    ''' <summary>
    ''' Same pattern as Vendors, but the handler maintains each vendor's Phone1 link instead of
    ''' Phone.
    ''' </summary>
    Public Overridable Property Vendors1() As ICollection(Of Vendor)
        Get
            If _Vendors1 Is Nothing Then
                Dim newCollection = New FixupCollection(Of Vendor)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupVendors1
                _Vendors1 = newCollection
            End If
            Return _Vendors1
        End Get
        Set(ByVal value As ICollection(Of Vendor))

            If (Not Object.ReferenceEquals(_Vendors1, value)) Then
                Dim previousCollection = TryCast(_Vendors1, FixupCollection(Of Vendor))

                If (Not previousCollection Is Nothing) Then
                    RemoveHandler previousCollection.CollectionChanged, AddressOf FixupVendors1

                End If

                _Vendors1 = value
                Dim newCollection = TryCast(value, FixupCollection(Of Vendor))

                If (Not newCollection Is Nothing) Then
                    AddHandler newCollection.CollectionChanged, AddressOf FixupVendors1

                End If

            End If
        End Set
    End Property

    Private _Vendors1 As ICollection(Of Vendor)

    Public Overridable Property AppUser As WICStaff
        Get
            Return Me._AppUser
        End Get
        Set(ByVal value As WICStaff)

            ' The reference check avoids running the fixup when the same staff member is assigned
            ' again. The previous value is kept so FixupAppUser can remove this phone from that
            ' member's list.
            If (Not Object.ReferenceEquals(_AppUser, value)) Then
                Dim previousValue = _AppUser
                _AppUser = value
                FixupAppUser(previousValue)

            End If
        End Set
    End Property

    Private _AppUser As WICStaff

    Public Overridable Property AppUser1() As WICStaff
        Get
            Return Me._AppUser1
        End Get
        Set(ByVal value As WICStaff)

            If (Not Object.ReferenceEquals(_AppUser1, value)) Then
                Dim previousValue = _AppUser1
                _AppUser1 = value
                FixupAppUser1(previousValue)

            End If
        End Set
    End Property

    Private _AppUser1 As WICStaff


#End Region

    ''' <summary>
    ''' New vendors are pointed at this phone. Removed vendors are cleared only while they still
    ''' point here, so a vendor already moved to another phone keeps its new link.
    ''' </summary>
    Private Sub FixupVendors(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)

        If (Not e.NewItems Is Nothing) Then

            For Each item As Vendor In e.NewItems
                item.Phone = Me
            Next

        End If

        If (Not e.OldItems Is Nothing) Then

            For Each item As Vendor In e.OldItems

                If (Object.ReferenceEquals(item.Phone, Me)) Then
                    item.Phone = Nothing
                End If
            Next
        End If
    End Sub


    Private Sub FixupVendors1(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)

        If (Not e.NewItems Is Nothing) Then

            For Each item As Vendor In e.NewItems
                item.Phone1 = Me
            Next

        End If

        If (Not e.OldItems Is Nothing) Then

            For Each item As Vendor In e.OldItems

                If (Object.ReferenceEquals(item.Phone1, Me)) Then
                    item.Phone1 = Nothing
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same new-item and old-item rules as FixupVendors, applied to each representative's Phone
    ''' link.
    ''' </summary>
    Private Sub FixupVendorRepresentatives(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)

        If (Not e.NewItems Is Nothing) Then

            For Each item As VendorRepresentative In e.NewItems
                item.Phone = Me
            Next

        End If

        If (Not e.OldItems Is Nothing) Then

            For Each item As VendorRepresentative In e.OldItems

                If (Object.ReferenceEquals(item.Phone, Me)) Then
                    item.Phone = Nothing
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Removes this phone from the previous member's Phones and adds it to the new member's list,
    ''' using Contains to avoid duplicates. It also sets CreatedByAppUserID to the new member's ID.
    ''' Assigning Nothing only removes the phone from the old list and leaves CreatedByAppUserID
    ''' unchanged.
    ''' </summary>
    Private Sub FixupAppUser(ByVal previousValue As WICStaff)

        If (Not previousValue Is Nothing) AndAlso previousValue.Phones.Contains(Me) Then
            previousValue.Phones.Remove(Me)
        End If

        If (Not AppUser Is Nothing) Then

            If (Not AppUser.Phones.Contains(Me)) Then
                AppUser.Phones.Add(Me)
            End If

            If (Not Object.Equals(Me.CreatedByAppUserID, AppUser.ID)) Then
                Me.CreatedByAppUserID = AppUser.ID
            End If

        End If
    End Sub

    ''' <summary>
    ''' Mirrors FixupAppUser for the second staff link: it maintains Phones1 and sets
    ''' LastModifiedByAppUserID instead.
    ''' </summary>
    Private Sub FixupAppUser1(ByVal previousValue As WICStaff)

        If (Not previousValue Is Nothing) AndAlso previousValue.Phones1.Contains(Me) Then
            previousValue.Phones1.Remove(Me)
        End If

        If (Not AppUser1 Is Nothing) Then

            If (Not AppUser1.Phones1.Contains(Me)) Then
                AppUser1.Phones1.Add(Me)
            End If

            If (Not Object.Equals(Me.LastModifiedByAppUserID, AppUser1.ID)) Then
                Me.LastModifiedByAppUserID = AppUser1.ID
            End If

        End If
    End Sub

    ''' <summary>
    ''' Loads go through the security data service, while InsertOrUpdatePhone below saves through
    ''' the vendor data service.
    ''' </summary>
    Public Shared Function GetPhone(PhoneID As Integer) As Phone

        Return DataServicesFactory.GetSecurityDataservice().GetPhone(PhoneID)

    End Function

    ''' <summary>
    ''' Returns the Integer the vendor data service gives back for the saved phone. The Phone object
    ''' passed in is not updated here.
    ''' </summary>
    Public Shared Function InsertOrUpdatePhone(Phone As Phone) As Integer

        Return DataServicesFactory.GetVendorDataservice().InsertOrUpdatePhone(Phone)

    End Function

End Class
