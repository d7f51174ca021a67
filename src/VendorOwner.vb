' Holds a vendor owner with ID keys and object references for its Person, Phone and residential
' Address, plus a VendorToVendorOwners collection. Each reference setter copies the new object's
' ID into the matching key. Each key setter drops a reference whose ID no longer matches. The
' _settingFK flag keeps the residential address key from being reset while its own setter is
' clearing the Address. The shared methods pass straight through to the vendor data service.
Imports System.Runtime.Serialization
<DataContract>
Public Class VendorOwner
    Inherits ModelBase

    ''' <summary>
    ''' The flag is True only inside a key setter's Try block, and Finally restores it even if the
    ''' setter throws. Only FixupAddress reads it.
    ''' </summary>
    Private _settingFK As Boolean = False
    Private m_PersonID As Integer
    Private m_ResidentialAddressID As Nullable(Of Integer)
    Private m_PhoneID As Integer
    Private m_Address As Address
    Private m_Person As Person
    Private m_Phone As Phone
    Private m_VendorToVendorOwners As ICollection(Of VendorToVendorOwner)

    <DataMember>
    Public Property PercentOwned As Integer

    <DataMember>
    Public Property IsActive As Boolean

    <DataMember>
    Public Overridable Property PersonID As Integer
        Get
            Return m_PersonID
        End Get
        Set(value As Integer)
            Try
                _settingFK = True
                If Not Object.Equals(m_PersonID, value) Then
                    If Me.Person IsNot Nothing AndAlso Not Object.Equals(Me.Person.ID, value) Then
                        Me.Person = Nothing
                    End If
                    m_PersonID = value
                End If
            Finally
                _settingFK = False
            End Try
        End Set
    End Property
    <DataMember>
    Public Overridable Property ResidentialAddressID As Nullable(Of Integer)
        Get
            Return m_ResidentialAddressID
        End Get
        Set(value As Nullable(Of Integer))
            ' Example: with an Address of ID 5 attached, setting this to 7 clears Address.
            ' FixupAddress then sees Nothing with _settingFK True, so it leaves the key alone, and
            ' 7 is stored afterwards.
            Try
                _settingFK = True
                If Not Object.Equals(m_ResidentialAddressID, value) Then
                    If Me.Address IsNot Nothing AndAlso Not Object.Equals(Me.Address.ID, value) Then
                        Me.Address = Nothing
                    End If
                    m_ResidentialAddressID = value
                End If
            Finally
                _settingFK = False
            End Try
        End Set
    End Property
    <DataMember>
    Public Overridable Property PhoneID As Integer
        Get
            Return m_PhoneID
        End Get
        Set(value As Integer)
            Try
                _settingFK = True
                If Not Object.Equals(m_PhoneID, value) Then
                    If Me.Phone IsNot Nothing AndAlso Not Object.Equals(Me.Phone.ID, value) Then
                        Me.Phone = Nothing
                    End If
                    m_PhoneID = value
                End If
            Finally
                _settingFK = False
            End Try
        End Set
    End Property

    <DataMember>
    Public Overridable Property Address As Address
        Get
            Return m_Address
        End Get
        Set(ByVal value As Address)
            If Not m_Address Is value Then
                Dim previousValue As Address = m_Address
                m_Address = value
                FixupAddress(previousValue)
            End If
        End Set
    End Property
    <DataMember>
    Public Overridable Property Person As Person
        Get
            Return m_Person
        End Get
        Set(ByVal value As Person)
            If Not m_Person Is value Then
                Dim previousValue As Person = m_Person
                m_Person = value
                FixupPerson(previousValue)
            End If
        End Set
    End Property
    <DataMember>
    Public Overridable Property Phone As Phone
        Get
            Return m_Phone
        End Get
        Set(ByVal value As Phone)
            If Not m_Phone Is value Then
                Dim previousValue As Phone = m_Phone
                m_Phone = value
                FixupPhone(previousValue)
            End If
        End Set
    End Property
    Public Overridable Property VendorToVendorOwners As ICollection(Of VendorToVendorOwner)
        Get
            If m_VendorToVendorOwners Is Nothing Then
                Dim newCollection = New FixupCollection(Of VendorToVendorOwner)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupVendorToVendorOwners
                m_VendorToVendorOwners = newCollection
            End If
            Return m_VendorToVendorOwners
        End Get
        Set(ByVal value As ICollection(Of VendorToVendorOwner))
            If Not m_VendorToVendorOwners Is value Then
                Dim oldCollection = TryCast(m_VendorToVendorOwners, FixupCollection(Of VendorToVendorOwner))
                If oldCollection IsNot Nothing Then
                    RemoveHandler oldCollection.CollectionChanged, AddressOf FixupVendorToVendorOwners
                End If
                m_VendorToVendorOwners = value
                Dim newCollection = TryCast(value, FixupCollection(Of VendorToVendorOwner))
                If newCollection IsNot Nothing Then
                    AddHandler newCollection.CollectionChanged, AddressOf FixupVendorToVendorOwners
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Assigning Address = Nothing directly, outside a key setter, also clears
    ''' ResidentialAddressID. FixupPerson and FixupPhone have no such branch, so clearing Person or
    ''' Phone keeps the Integer keys PersonID and PhoneID.
    ''' </summary>
    Private Sub FixupAddress(ByVal previousValue As Address)
        If Me.Address IsNot Nothing Then
            If Not Object.Equals(ResidentialAddressID, Me.Address.ID) Then
                ' The key setter sees that Address.ID already equals the new value, so the
                ' reference just assigned is kept.
                ResidentialAddressID = Me.Address.ID
            End If
        ElseIf Not _settingFK Then
            ResidentialAddressID = Nothing
        End If
    End Sub

    Private Sub FixupPerson(ByVal previousValue As Person)
        If Me.Person IsNot Nothing Then
            If Not Object.Equals(PersonID, Me.Person.ID) Then
                PersonID = Me.Person.ID
            End If
        End If
    End Sub

    Private Sub FixupPhone(ByVal previousValue As Phone)
        If Me.Phone IsNot Nothing Then
            If Not Object.Equals(PhoneID, Me.Phone.ID) Then
                PhoneID = Me.Phone.ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same wiring as the VendorOperation collections: added links point at this owner, and removed
    ''' links are cleared only if they still point here.
    ''' </summary>
    Private Sub FixupVendorToVendorOwners(ByVal sender As Object, ByVal e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As VendorToVendorOwner In e.NewItems
                item.VendorOwner = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As VendorToVendorOwner In e.OldItems
                If item.VendorOwner Is Me Then
                    item.VendorOwner = Nothing
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' The first and last names are passed unchanged to the service's duplicate search.
    ''' </summary>
    Public Shared Function FindDuplicates(FirstName As String, LastName As String) As List(Of DuplicateOwner)
        Return DataServicesFactory.GetVendorDataservice.DuplicateVendorOwnerSearch(FirstName, LastName)
    End Function

    Public Shared Function GetOwner(ID As Integer) As VendorOwner
        Return DataServicesFactory.GetVendorDataservice.GetVendorOwner(ID)
    End Function

End Class
