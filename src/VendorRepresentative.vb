' Models a vendor representative as a serializable data contract whose navigation properties keep
' their key fields and the other side of each relationship in step. Setting Phone, Address,
' AppUser or AppUser1 stores the new reference and then calls a matching Fixup method with the old
' one. The lazily created FixupCollection properties call their Fixup handler from
' CollectionChanged. The PhoneID and AddressID setters raise the shared _settingFK flag so that
' dropping a mismatched navigation object does not also clear the key being written. Shared
' methods load and save representatives through the vendor data service, and Clone builds a
' shallow copy.
Option Strict On
Imports Tormevo.Service.Model
Imports System.Collections.Specialized
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports System.ServiceModel.Description

<DataContract()>
Public Class VendorRepresentative
    Inherits ModelBase
    Implements IComparable, ICloneable

    ''' <summary>
    ''' True only while the PhoneID or AddressID setter runs. FixupPhone and FixupAddress read it so
    ''' that dropping a navigation object from inside those setters leaves the key for the setter to
    ''' write.
    ''' </summary>
    Private _settingFK As Boolean = False

    <DataMember()>
    Public Overridable Property Title As String
    <DataMember()>
    Public Overridable Property FirstName As String
    <DataMember()>
    Public Overridable Property LastName As String

    ''' <summary>
    ''' Joins the two names with one space. A Nothing name concatenates as empty, so FirstName "A"
    ''' with no LastName gives "A ". CompareTo sorts on this value, so ordering is by first name
    ''' first.
    ''' </summary>
    Public ReadOnly Property FullName As String
        Get
            Return FirstName & " " & LastName
        End Get
    End Property

    <DataMember()>
    Public Overridable Property PhoneID As Integer
        Get
            Return _PhoneID
        End Get
        Set(value As Integer)
            ' When the key changes and the loaded Phone has a different ID, Phone is set to
            ' Nothing so the navigation and the key cannot disagree. A Phone whose ID already
            ' equals the new value is kept. Finally resets _settingFK even if a fixup throws.
            Try
                _settingFK = True
                If Not Object.Equals(_PhoneID, value) Then
                    If Me.Phone IsNot Nothing AndAlso Not Object.Equals(Me.Phone.ID, value) Then
                        Me.Phone = Nothing
                    End If
                    _PhoneID = value
                End If
            Finally
                _settingFK = False
            End Try
        End Set
    End Property
    Private _PhoneID As Integer
    <DataMember()>
    Public Overridable Property EmailAddress As String
    <DataMember()>
    Public Overridable Property AddressID As Integer?
        Get
            Return _AddressID
        End Get
        Set(value As Integer?)
            ' Same pattern as PhoneID but on a nullable key. Object.Equals treats Nothing and
            ' Nothing as equal, so assigning Nothing over a set key is a real change and drops any
            ' loaded Address.
            Try
                _settingFK = True
                If Not Object.Equals(_AddressID, value) Then
                    If Me.Address IsNot Nothing AndAlso Not Object.Equals(Me.Address.ID, value) Then
                        Me.Address = Nothing
                    End If
                    _AddressID = value
                End If
            Finally
                _settingFK = False
            End Try
        End Set
    End Property
    Private _AddressID As Integer?
    <DataMember()>
    Public Overridable Property Comment As String
    <DataMember()>
    Public Overridable Property Address As Address
        Get
            Return _Address
        End Get
        Set(value As Address)
            ' Only a different reference triggers FixupAddress, so assigning the same object again
            ' does nothing. The old value is captured before the field changes and passed on,
            ' although FixupAddress works only from the new one.
            If Not Object.ReferenceEquals(_Address, value) Then
                Dim previousValue As Address = _Address
                _Address = value
                FixupAddress(previousValue)
            End If
        End Set
    End Property
    Private _Address As Address
    ''' <summary>
    ''' Builds a one-line address for display. It is empty when no Address is loaded. Otherwise it
    ''' joins street, second street line, city and state abbreviation with commas and puts two
    ''' spaces before the ZIP code. A blank or whitespace StreetAddress2 is left out, so no empty
    ''' comma slot appears.
    ''' </summary>
    Public ReadOnly Property ViewAddress As String
        Get
            If IsNothing(_Address) Then
                Return String.Empty
            Else
                If String.IsNullOrWhiteSpace(_Address.StreetAddress2) Then
                    Return String.Format("{0}, {1}, {2}  {3}", _Address.StreetAddress1, _Address.City, _Address.State.Abbreviation, _Address.ZipCode)
                Else
                    Return String.Format("{0}, {1}, {2}, {3}  {4}", _Address.StreetAddress1, _Address.StreetAddress2, _Address.City, _Address.State.Abbreviation, _Address.ZipCode)
                End If
            End If
        End Get
    End Property
    <DataMember()>
    Public Overridable Property Phone As Phone
        Get
            Return _Phone
        End Get
        Set(value As Phone)
            If Not Object.ReferenceEquals(_Phone, value) Then
                Dim previousValue As Phone = _Phone
                _Phone = value
                FixupPhone(previousValue)
            End If
        End Set
    End Property
    Private _Phone As Phone

    ''' <summary>
    ''' A 10-character Number such as "1234567890" is shown as "(123) 456-7890". Any other length is
    ''' returned unchanged, including a Nothing Number, for which Len returns 0.
    ''' </summary>
    Public ReadOnly Property ViewPhone As String
        Get
            If IsNothing(_Phone) Then
                Return String.Empty
            ElseIf Len(_Phone.Number) = 10 Then
                Return String.Format("({0}) {1}-{2}", _Phone.Number.Substring(0, 3), _Phone.Number.Substring(3, 3), _Phone.Number.Substring(6, 4))
            Else
                Return _Phone.Number
            End If
        End Get
    End Property

    ''' <summary>
    ''' The getter replaces a Nothing field with a new empty list, so readers always get a list even
    ''' after Nothing is assigned. A plain List raises no change events, so adding an appeal here
    ''' does not update the appeal's side.
    ''' </summary>
    Public Overridable Property VendorAppeals() As List(Of VendorAppeal)
        Get
            If _VendorAppeals Is Nothing Then
                _VendorAppeals = New List(Of VendorAppeal)
            End If
            Return _VendorAppeals
        End Get
        Set(value As List(Of VendorAppeal))
            _VendorAppeals = value
        End Set
    End Property
    Private _VendorAppeals As List(Of VendorAppeal)

    ''' <summary>
    ''' Starts as a new empty plain list for each instance and is not a data member.
    ''' </summary>
    Public Overridable Property StaffEvents As New List(Of StaffEvent)

    Public Overridable Property AppUser As WICStaff
        Get
            Return _AppUser
        End Get
        Set(value As WICStaff)
            ' Replacing the user lets FixupAppUser move this representative from the old user's
            ' VendorRepresentatives to the new user's and copy the new user's ID into
            ' CreatedByAppUserID.
            If Not Object.ReferenceEquals(_AppUser, value) Then
                Dim previousValue As WICStaff = _AppUser
                _AppUser = value
                FixupAppUser(previousValue)
            End If
        End Set
    End Property
    Private _AppUser As WICStaff

    Public Overridable Property AppUser1 As WICStaff
        Get
            Return _AppUser1
        End Get
        Set(value As WICStaff)
            ' Replacing this second user link runs FixupAppUser1, which updates
            ' VendorRepresentatives1 on both users and LastModifiedByAppUserID.
            If Not Object.ReferenceEquals(_AppUser1, value) Then
                Dim previousValue As WICStaff = _AppUser1
                _AppUser1 = value
                FixupAppUser1(previousValue)
            End If
        End Set
    End Property
    Private _AppUser1 As WICStaff

    Public Overridable Property StaffEventToVendorRepresentatives As IList(Of StaffEventToVendorRepresentative)
        Get
            ' Created on first read as a FixupCollection hooked to
            ' FixupStaffEventToVendorRepresentatives, so a link added through this list is pointed
            ' back at this representative.
            If m_StaffEventToVendorRepresentatives Is Nothing Then
                Dim newCollection = New FixupCollection(Of StaffEventToVendorRepresentative)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupStaffEventToVendorRepresentatives
                m_StaffEventToVendorRepresentatives = newCollection
            End If

            Return m_StaffEventToVendorRepresentatives
        End Get
        Set
            ' On replacement the handler moves from the old collection to the new one. Only
            ' FixupCollection instances are hooked, so any other IList is stored without fixup,
            ' and the old collection stops updating links.
            If Not Object.ReferenceEquals(m_StaffEventToVendorRepresentatives, Value) Then
                Dim oldCollection = TryCast(m_StaffEventToVendorRepresentatives, FixupCollection(Of StaffEventToVendorRepresentative))
                If oldCollection IsNot Nothing Then
                    RemoveHandler oldCollection.CollectionChanged, AddressOf FixupStaffEventToVendorRepresentatives
                End If

                m_StaffEventToVendorRepresentatives = Value
                Dim newCollection = TryCast(Value, FixupCollection(Of StaffEventToVendorRepresentative))
                If newCollection IsNot Nothing Then
                    AddHandler newCollection.CollectionChanged, AddressOf FixupStaffEventToVendorRepresentatives
                End If
            End If
        End Set
    End Property
    Private m_StaffEventToVendorRepresentatives As IList(Of StaffEventToVendorRepresentative)

    <DataMember()>
    Public Overridable Property VendorToVendorRepresentatives As ICollection(Of VendorToVendorRepresentative)
        Get
            ' Same lazy FixupCollection and handler hand-over as
            ' StaffEventToVendorRepresentatives, but this collection is a data member and its
            ' handler is FixupVendorToVendorRepresentatives.
            If _VendorToVendorRepresentatives Is Nothing Then
                Dim newCollection = New FixupCollection(Of VendorToVendorRepresentative)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupVendorToVendorRepresentatives
                _VendorToVendorRepresentatives = newCollection
            End If

            Return _VendorToVendorRepresentatives
        End Get
        Set
            If Not Object.ReferenceEquals(_VendorToVendorRepresentatives, Value) Then
                Dim oldCollection = TryCast(_VendorToVendorRepresentatives, FixupCollection(Of VendorToVendorRepresentative))
                If oldCollection IsNot Nothing Then
                    RemoveHandler oldCollection.CollectionChanged, AddressOf FixupVendorToVendorRepresentatives
                End If

                _VendorToVendorRepresentatives = Value
                Dim newCollection = TryCast(Value, FixupCollection(Of VendorToVendorRepresentative))
                If newCollection IsNot Nothing Then
                    AddHandler newCollection.CollectionChanged, AddressOf FixupVendorToVendorRepresentatives
                End If
            End If
        End Set
    End Property
    Private _VendorToVendorRepresentatives As ICollection(Of VendorToVendorRepresentative)

    Public Overridable Property Vendors As ICollection(Of Vendor)
        Get
            ' Many-to-many side toward vendors: FixupVendors mirrors each add or remove into the
            ' vendor's own VendorRepresentatives collection, and the setter below hands that
            ' handler to a replacement FixupCollection.
            If _Vendors Is Nothing Then
                Dim newCollection = New FixupCollection(Of Vendor)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupVendors
                _Vendors = newCollection
            End If

            Return _Vendors
        End Get
        Set(value As ICollection(Of Vendor))
            If Not Object.ReferenceEquals(_Vendors, value) Then
                Dim oldCollection = TryCast(_Vendors, FixupCollection(Of Vendor))
                If oldCollection IsNot Nothing Then
                    RemoveHandler oldCollection.CollectionChanged, AddressOf FixupVendors
                End If

                _Vendors = value
                Dim newCollection = TryCast(value, FixupCollection(Of Vendor))
                If newCollection IsNot Nothing Then
                    AddHandler newCollection.CollectionChanged, AddressOf FixupVendors
                End If
            End If
        End Set
    End Property
    Private _Vendors As ICollection(Of Vendor)

    ''' <summary>
    ''' Runs after Address changes. A non-null Address writes its ID into AddressID through the
    ''' setter, which keeps the Address because the IDs now match, so no loop follows. When Address
    ''' becomes Nothing outside a key setter, AddressID is cleared too. Inside the AddressID setter,
    ''' the key is left for that setter to write.
    ''' </summary>
    Private Sub FixupAddress(previousValue As Address)
        If Me.Address IsNot Nothing Then
            If Not Object.Equals(AddressID, Me.Address.ID) Then
                AddressID = Me.Address.ID
            End If
        ElseIf Not _settingFK Then
            AddressID = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Mirrors FixupAddress for the non-nullable PhoneID. Clearing Phone outside a key setter
    ''' assigns Nothing, which VB converts to 0 for an Integer, so PhoneID becomes 0.
    ''' </summary>
    Private Sub FixupPhone(previousValue As Phone)
        If Me.Phone IsNot Nothing Then
            If Not Object.Equals(PhoneID, Me.Phone.ID) Then
                PhoneID = Me.Phone.ID
            End If
        ElseIf Not _settingFK Then
            PhoneID = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Change handler that keeps StaffEvent.VendorRepresentatives in step. For an added event, this
    ''' representative is appended by assigning a new list copied from the event's current one. For
    ''' a removed event, it is removed in place. The Contains checks stop duplicates and make a
    ''' repeated call harmless.
    ''' </summary>
    Private Sub FixupStaffEvents(sender As Object, e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As StaffEvent In e.NewItems
                If Not item.VendorRepresentatives.Contains(Me) Then
                    Dim newCollection = item.VendorRepresentatives.ToList()
                    newCollection.Add(Me)
                    item.VendorRepresentatives = newCollection
                End If
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As StaffEvent In e.OldItems
                If item.VendorRepresentatives.Contains(Me) Then
                    item.VendorRepresentatives.Remove(Me)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Detaches this representative from the previous user's VendorRepresentatives, then joins the
    ''' new user's list and copies that user's ID into CreatedByAppUserID. Setting AppUser to
    ''' Nothing only detaches; CreatedByAppUserID keeps its last value.
    ''' </summary>
    Private Sub FixupAppUser(previousValue As WICStaff)
        If previousValue IsNot Nothing AndAlso previousValue.VendorRepresentatives.Contains(Me) Then
            previousValue.VendorRepresentatives.Remove(Me)
        End If

        If Me.AppUser IsNot Nothing Then
            If Not Me.AppUser.VendorRepresentatives.Contains(Me) Then
                Me.AppUser.VendorRepresentatives.Add(Me)
            End If

            If Not Object.Equals(CreatedByAppUserID, Me.AppUser.ID) Then
                CreatedByAppUserID = Me.AppUser.ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same steps as FixupAppUser for the second WICStaff link, using VendorRepresentatives1 and
    ''' LastModifiedByAppUserID.
    ''' </summary>
    Private Sub FixupAppUser1(previousValue As WICStaff)
        If previousValue IsNot Nothing AndAlso previousValue.VendorRepresentatives1.Contains(Me) Then
            previousValue.VendorRepresentatives1.Remove(Me)
        End If

        If AppUser1 IsNot Nothing Then
            If Not AppUser1.VendorRepresentatives1.Contains(Me) Then
                AppUser1.VendorRepresentatives1.Add(Me)
            End If

            If Not Object.Equals(LastModifiedByAppUserID, AppUser1.ID) Then
                LastModifiedByAppUserID = AppUser1.ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Added links get this representative as their VendorRepresentative. A removed link is cleared
    ''' only while it still points here, so a link already reassigned to another representative
    ''' keeps its new owner.
    ''' </summary>
    Private Sub FixupStaffEventToVendorRepresentatives(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As StaffEventToVendorRepresentative In e.NewItems
                item.VendorRepresentative = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As StaffEventToVendorRepresentative In e.OldItems
                If ReferenceEquals(item.VendorRepresentative, Me) Then
                    item.VendorRepresentative = Nothing
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same rule for VendorToVendorRepresentative links. Setting item.VendorRepresentative runs
    ''' that class's FixupVendorRepresentative, which copies this representative's ID into the
    ''' link's VendorRepresentativeID and adds the link here only when it is absent.
    ''' </summary>
    Private Sub FixupVendorToVendorRepresentatives(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As VendorToVendorRepresentative In e.NewItems
                item.VendorRepresentative = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As VendorToVendorRepresentative In e.OldItems
                If ReferenceEquals(item.VendorRepresentative, Me) Then
                    item.VendorRepresentative = Nothing
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Mirrors adds and removes into each vendor's VendorRepresentatives. The Contains checks stop
    ''' the reverse side from getting a duplicate or from removing an entry that is already gone.
    ''' </summary>
    Private Sub FixupVendors(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As Vendor In e.NewItems
                If Not item.VendorRepresentatives.Contains(Me) Then
                    item.VendorRepresentatives.Add(Me)
                End If
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As Vendor In e.OldItems
                If item.VendorRepresentatives.Contains(Me) Then
                    item.VendorRepresentatives.Remove(Me)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Reachable only through IComparable. It orders by FullName with the culture-sensitive
    ''' String.CompareTo. obj must be a VendorRepresentative, or DirectCast throws
    ''' InvalidCastException.
    ''' </summary>
    Private Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
        Dim tempObject As VendorRepresentative = DirectCast(obj, VendorRepresentative)
        Return Me.FullName.CompareTo(tempObject.FullName)
    End Function

    ''' <summary>
    ''' Passes the representative to the vendor data service and returns whatever object the service
    ''' gives back, so callers should continue with the returned object.
    ''' </summary>
    Public Shared Function Save(VendorRepresentative As VendorRepresentative) As VendorRepresentative
        Return DataServicesFactory.GetVendorDataservice.InsertOrUpdateAppealRepresentative(VendorRepresentative)
    End Function

    ''' <summary>
    ''' Loads one representative by its ID through the vendor data service; the shared methods that
    ''' follow fetch all representatives or those tied to one vendor appeal.
    ''' </summary>
    Public Shared Function GetVendorRepresentative(VendorRepresentativeID As Integer) As VendorRepresentative
        Dim VendorRepresentative As VendorRepresentative = DataServicesFactory.GetVendorDataservice.GetVendorAppealRepresentative(VendorRepresentativeID)
        Return VendorRepresentative
    End Function

    Public Shared Function GetAllRepresentatives() As List(Of VendorRepresentative)
        Dim VendorRepresentatives As List(Of VendorRepresentative) = DataServicesFactory.GetVendorDataservice.GetAllRepresentatives
        Return VendorRepresentatives
    End Function

    Public Shared Function GetVendorAppealRepresentatives(VendorAppealID As Integer) As List(Of VendorRepresentative)
        Dim VendorRepresentatives As List(Of VendorRepresentative) = DataServicesFactory.GetVendorDataservice.GetVendorAppealRepresentatives(VendorAppealID)
        Return VendorRepresentatives
    End Function

    ''' <summary>
    ''' Builds a shallow copy. Names, contact fields, keys and the created and modified fields are
    ''' copied, Phone and Address are shared references, and collections and AppUser links are not
    ''' copied. Keys are set before navigations, so assigning Phone or Address then runs the fixups,
    ''' which keep each key equal to the shared object's ID. When Phone or Address is Nothing, its
    ''' setter does nothing and the copied key stays.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim representative As New VendorRepresentative
        representative.ID = ID
        representative.Title = Title
        representative.FirstName = FirstName
        representative.LastName = LastName
        representative.Comment = Comment
        representative.EmailAddress = EmailAddress
        representative.PhoneID = PhoneID
        representative.AddressID = AddressID
        representative.Phone = Phone
        representative.Address = Address
        representative.CreatedByAppUserID = CreatedByAppUserID
        representative.CreatedDate = CreatedDate
        representative.LastModifiedByAppUserID = LastModifiedByAppUserID
        representative.LastModifiedDate = LastModifiedDate
        Return representative
    End Function
End Class
