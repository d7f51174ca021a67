Imports System.Runtime.Serialization
<Serializable()>
<DataContract()>
Partial Public Class VendorParentOwner
    Inherits ModelBase
    ''' <summary>
    ''' Backing store for PersonID; it is written only by the PersonID setter, and FixupPerson
    ''' reaches it through that setter.
    ''' </summary>
    Private m_PersonID As Integer
    ''' <summary>
    ''' True only while one of the ID setters runs. FixupAddress reads it to tell a clear made by
    ''' ResidentialAddressID's setter from a direct clear of ResidentialAddress.
    ''' </summary>
    Private _settingFK As Boolean
    ''' <summary>
    ''' Same pattern as the vendor parent's ID setters: an unchanged value does nothing, and a bound
    ''' Person with a different ID is dropped.
    ''' </summary>
    <DataMember()>
    Public Overridable Property PersonID As Integer
        Get
            Return Me.m_PersonID
        End Get
        Set(value As Integer)
            Try
                ' The Try/Finally resets the flag even if reading Person or its ID throws, so a
                ' later direct clear of an address is not mistaken for an ID-driven one.
                Me._settingFK = True
                If Not Object.Equals(Me.m_PersonID, value) Then
                    ' This check stops the round trip from Person's setter from undoing itself.
                    ' For example, assigning a Person with ID 5 calls FixupPerson, which sets
                    ' PersonID to 5; here Person.ID equals 5, so the Person is kept.
                    If Me.Person IsNot Nothing AndAlso Not Object.Equals(Me.Person.ID, value) Then
                        ' This runs FixupPerson with Nothing, which changes no ID, so the new
                        ' value is then stored below.
                        Me.Person = Nothing
                    End If
                    Me.m_PersonID = value
                End If
            Finally
                Me._settingFK = False
            End Try
        End Set
    End Property
    Private m_VendorParentID As Integer
    <DataMember()>
    Public Overridable Property VendorParentID As Integer
        Get
            Return Me.m_VendorParentID
        End Get
        Set(value As Integer)
            Try
                Me._settingFK = True
                If Not Object.Equals(Me.m_VendorParentID, value) Then
                    ' This is the same round-trip guard as for Person. VendorParent's setter never
                    ' calls back into this property, so only a direct ID change reaches this
                    ' branch.
                    If Me.VendorParent IsNot Nothing AndAlso Not Object.Equals(Me.VendorParent.ID, value) Then
                        Me.VendorParent = Nothing
                    End If
                    Me.m_VendorParentID = value
                End If
            Finally
                Me._settingFK = False
            End Try
        End Set
    End Property
    Private m_PhoneID As Integer
    <DataMember()>
    Public Overridable Property PhoneID As Integer
        Get
            Return Me.m_PhoneID
        End Get
        Set(value As Integer)
            Try
                Me._settingFK = True
                If Not Object.Equals(Me.m_PhoneID, value) Then
                    If Me.Phone IsNot Nothing AndAlso Not Object.Equals(Me.Phone.ID, value) Then
                        Me.Phone = Nothing
                    End If
                    Me.m_PhoneID = value
                End If
            Finally
                Me._settingFK = False
            End Try
        End Set
    End Property
    Private m_ResidentialAddressID As System.Nullable(Of Integer)
    <DataMember()>
    Public Overridable Property ResidentialAddressID As System.Nullable(Of Integer)
        Get
            Return Me.m_ResidentialAddressID
        End Get
        Set(value As System.Nullable(Of Integer))
            Try
                Me._settingFK = True
                ' Nothing and 0 are different values here, so moving between them counts as a
                ' change.
                If Not Object.Equals(Me.m_ResidentialAddressID, value) Then
                    ' Object.Equals boxes the nullable value. With value 7 and an address whose ID
                    ' is 7, they match and the address is kept. With value Nothing, the boxed
                    ' value is Nothing, no ID matches it, and the address is dropped.
                    If Me.ResidentialAddress IsNot Nothing AndAlso Not Object.Equals(Me.ResidentialAddress.ID, value) Then
                        ' This reaches FixupAddress while _settingFK is True, so FixupAddress does
                        ' not null the ID and the new value is stored on the next step.
                        Me.ResidentialAddress = Nothing
                    End If
                    Me.m_ResidentialAddressID = value
                End If
            Finally
                Me._settingFK = False
            End Try
        End Set
    End Property
    Private m_PercentOwned As Integer
    ''' <summary>
    ''' The setter accepts any integer and enforces no range here.
    ''' </summary>
    <DataMember()>
    Public Overridable Property PercentOwned() As Integer
        Get
            Return Me.m_PercentOwned
        End Get
        Set(value As Integer)
            Me.m_PercentOwned = value
        End Set
    End Property

    Private m_ResidentialAddress As Address
    <DataMember()>
    Public Overridable Property ResidentialAddress() As Address
        Get
            Return Me.m_ResidentialAddress
        End Get
        Set(value As Address)
            ' The test is by reference, so a different Address instance with the same ID still
            ' counts as a change and runs the fixup.
            If Not ((Me.m_ResidentialAddress) Is value) Then
                Dim previousValue As Address = Me.m_ResidentialAddress
                Me.m_ResidentialAddress = value
                ' The reference is stored before the fixup because FixupAddress reads the new
                ' ResidentialAddress through the property.
                Me.FixupAddress(previousValue)
            End If
        End Set
    End Property

    Private m_IsActive As Boolean
    <DataMember()>
    Public Overridable Property IsActive() As Boolean
        Get
            Return Me.m_IsActive
        End Get
        Set(value As Boolean)
            Me.m_IsActive = value
        End Set
    End Property

    Private m_Person As Person
    <DataMember()>
    Public Overridable Property Person() As Person
        Get
            Return Me.m_Person
        End Get
        Set(value As Person)
            ' Person uses the same reference test as ResidentialAddress. FixupPerson then copies
            ' the new Person's ID into PersonID.
            If Not ((Me.m_Person) Is value) Then
                Dim previousValue As Person = Me.m_Person
                Me.m_Person = value
                Me.FixupPerson(previousValue)
            End If
        End Set
    End Property

    Private m_Phone As Phone
    <DataMember()>
    Public Overridable Property Phone() As Phone
        Get
            Return Me.m_Phone
        End Get
        Set(value As Phone)
            If Not ((Me.m_Phone) Is value) Then
                Dim previousValue As Phone = Me.m_Phone
                Me.m_Phone = value
                Me.FixupPhone(previousValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' VendorParent has no DataMember attribute, so data-contract serialization carries only
    ''' VendorParentID and not this reference.
    ''' </summary>
    Private m_VendorParent As VendorParent
    ''' <summary>
    ''' This setter only stores the reference. VendorParentID is not changed by it, so set the ID
    ''' separately.
    ''' </summary>
    Public Overridable Property VendorParent() As VendorParent
        Get
            Return Me.m_VendorParent
        End Get
        Set(value As VendorParent)
            If Not ((Me.m_VendorParent) Is value) Then
                Me.m_VendorParent = value
            End If
        End Set
    End Property


    ''' <summary>
    ''' The residential address is nullable. A direct clear sets the ID to Nothing, but a clear made
    ''' by the ID setter (with _settingFK True) keeps the newly set ID.
    ''' </summary>
    Private Sub FixupAddress(ByVal previousValue As Address)
        If (Not Me.ResidentialAddress Is Nothing) Then
            ' For example, an address with ID 12 and an ID of Nothing make the ID setter store 12.
            ' That setter sees ResidentialAddress.ID equal to 12 and keeps the reference.
            If Not Object.Equals(Me.ResidentialAddressID, Me.ResidentialAddress.ID) Then
                Me.ResidentialAddressID = Me.ResidentialAddress.ID
            End If
        ElseIf Not Me._settingFK Then
            ' This goes through the ID setter. ResidentialAddress is already Nothing there, so no
            ' further fixup runs.
            Me.ResidentialAddressID = Nothing
        End If
    End Sub

    ''' <summary>
    ''' PersonID is non-nullable, so clearing Person leaves PersonID as it was.
    ''' </summary>
    Private Sub FixupPerson(ByVal previousValue As Person)
        If (Not Me.Person Is Nothing) Then
            If Not Object.Equals(Me.PersonID, Me.Person.ID) Then
                ' Going through the setter keeps the round-trip guard. Person.ID already equals
                ' the new value, so Person stays bound.
                Me.PersonID = Me.Person.ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clearing Phone also leaves PhoneID unchanged, because there is no branch for Nothing.
    ''' </summary>
    Private Sub FixupPhone(ByVal previousValue As Phone)
        If (Not Me.Phone Is Nothing) Then
            If Not Object.Equals(Me.PhoneID, Me.Phone.ID) Then
                Me.PhoneID = Me.Phone.ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' FixupVendorParent copies VendorParent.ID into VendorParentID through the ID setter only when
    ''' a parent is present and the IDs differ. It leaves the ID as it is when VendorParent is
    ''' Nothing.
    ''' </summary>
    Private Sub FixupVendorParent(ByVal previousValue As VendorParent)
        If (Not Me.VendorParent Is Nothing) Then
            If Not Object.Equals(Me.VendorParentID, Me.VendorParent.ID) Then
                Me.VendorParentID = Me.VendorParent.ID
            End If
        End If
    End Sub

End Class
