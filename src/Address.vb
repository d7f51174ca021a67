' Holds one postal address as a serializable data-contract model. String setters trim non-empty
' input, and the State and zip-code details are resolved lazily from configuration, a cache or a
' data service. Copying and cloning both go through CopyValuesTo. Two staff references and a
' vendor collection are kept in step with their reverse-side collections by the Fixup routines,
' which run whenever a reference is replaced or the collection raises a change. GetFullAddress
' builds a one-line display string and adds separators only between non-empty parts.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Collections.Specialized
Imports System.Linq
Imports System.Runtime.Serialization

<Serializable>
<DataContract>
Public Class Address
    Inherits ModelBase
    Implements ICloneable

#Region "Property Overloads"

    Private m_StreetAddress1 As String = String.Empty
    <DataMember>
    Public Overloads Property StreetAddress1() As String
        Get
            Return m_StreetAddress1
        End Get
        Set(ByVal value As String)
            ' Nothing and empty strings are stored as given, so the field can become Nothing even
            ' though it starts empty. Any other value is trimmed, so "  12 Main St " is stored as
            ' "12 Main St".
            If Not String.IsNullOrEmpty(value) Then
                m_StreetAddress1 = value.Trim
            Else
                m_StreetAddress1 = value
            End If
        End Set
    End Property

    Private m_StreetAddress2 As String = String.Empty
    <DataMember>
    Public Overloads Property StreetAddress2() As String
        Get
            Return m_StreetAddress2
        End Get
        Set(ByVal value As String)
            If Not String.IsNullOrEmpty(value) Then
                m_StreetAddress2 = value.Trim
            Else
                m_StreetAddress2 = value
            End If
        End Set
    End Property

    Private m_City As String = String.Empty
    <DataMember>
    Public Overloads Property City() As String
        Get
            ' The field keeps the caller's casing and is only upper-cased on read. The
            ' null-conditional returns Nothing rather than throwing when the setter stored
            ' Nothing.
            Return m_City?.ToUpper
        End Get
        Set(ByVal value As String)
            If Not String.IsNullOrEmpty(value) Then
                m_City = value.Trim
            Else
                m_City = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Caches the last zip lookup made by GetZipCodeData. The list below is the zip set loaded once
    ''' for the selected state agency.
    ''' </summary>
    Private m_ZipCodeData As ZipCode
    Private m_StateZipCodes As IList(Of ZipCode)

    Private _CountyID As Integer
    <DataMember>
    Public Overloads Property CountyID As Integer
        Get
            Return _CountyID
        End Get
        Set(ByVal value As Integer)
            _CountyID = value
        End Set
    End Property

    Private _ctStateID As Integer
    ''' <summary>
    ''' Kept apart from StateID; CopyValuesTo fills each of the two from the other when only one of
    ''' them is non-zero.
    ''' </summary>
    <DataMember>
    Public Overloads Property ctStateID() As Integer
        Get
            Return _ctStateID
        End Get
        Set(ByVal value As Integer)
            _ctStateID = value
        End Set
    End Property

    Private m_County As County
    <DataMember>
    Public Overloads Property County() As County
        Get
            Return m_County
        End Get
        Set(ByVal value As County)
            m_County = value
            ' Assigning Nothing leaves the previous CountyID in place; only a real County
            ' overwrites it.
            If value IsNot Nothing Then
                Me.CountyID = value.ID
            End If
        End Set
    End Property

    Private _StateID As Integer
    <DataMember>
    Public Overloads Property StateID() As Integer
        Get
            Return _StateID
        End Get
        Set(ByVal value As Integer)
            _StateID = value
        End Set
    End Property

    Private m_State As Lookup.State
    ''' <summary>
    ''' Not a DataMember, so only StateID crosses serialization. The getter rebuilds the object from
    ''' StateID on first read.
    ''' </summary>
    Public Overloads Property State() As Lookup.State
        Get
            If m_State Is Nothing Then
                ' SingleOrDefault gives Nothing when no configured state has this ID, for example
                ' StateID 0, and throws if two share it. A Nothing result is not cached, so the
                ' lookup repeats on each read until a match exists.
                m_State = (From x In Configuration.Current.AddressStates Where x.ID = StateID).SingleOrDefault
            End If
            Return m_State
        End Get
        Set(ByVal value As Lookup.State)
            m_State = value
            If m_State IsNot Nothing Then
                Me.StateID = m_State.ID
            Else
                Me.StateID = 0 'Added to save zip code with foreign state
            End If
        End Set
    End Property

    Private m_ZipCode As String = String.Empty
    <DataMember>
    Public Overloads Property ZipCode() As String
        Get
            Return m_ZipCode
        End Get
        Set(ByVal value As String)
            ' Only trimming is applied, no format check. A nine-digit value such as "627011234" is
            ' kept whole and hyphenated only by GetFullAddress.
            If Not String.IsNullOrEmpty(value) Then
                m_ZipCode = value.Trim
            Else
                m_ZipCode = value
            End If
        End Set
    End Property

    Private _Latitude As Decimal?
    <DataMember>
    Public Overloads Property Latitude As Decimal?
        Get
            Return _Latitude
        End Get
        Set(ByVal value As Decimal?)
            _Latitude = value
        End Set
    End Property

    Private _Longitude As Decimal?
    <DataMember>
    Public Overloads Property Longitude As Decimal?
        Get
            Return _Longitude
        End Get
        Set(ByVal value As Decimal?)
            _Longitude = value
        End Set
    End Property

    Private _AppUser As WICStaff
    Public Overloads Overridable Property AppUser() As WICStaff
        Get
            Return _AppUser
        End Get
        Set(ByVal value As WICStaff)
            ' The reference check skips the fixup when the same instance is assigned again. The
            ' old value is passed along so FixupAppUser can detach this address from it.
            If Not Object.ReferenceEquals(_AppUser, value) Then
                Dim previousValue As WICStaff = _AppUser
                _AppUser = value
                FixupAppUser(previousValue)
            End If
        End Set
    End Property

    Private _AppUser1 As WICStaff
    Public Overloads Overridable Property AppUser1() As WICStaff
        Get
            Return _AppUser1
        End Get
        Set(ByVal value As WICStaff)
            If Not Object.ReferenceEquals(_AppUser1, value) Then
                Dim previousValue As WICStaff = _AppUser1
                _AppUser1 = value
                FixupAppUser1(previousValue)
            End If
        End Set
    End Property

    Private _Vendors As ICollection(Of Vendor)
    Public Overloads Overridable Property Vendors() As ICollection(Of Vendor)
        Get
            ' The lazily created collection is wired to FixupVendors, so adding or removing a
            ' vendor updates that vendor's Address.
            If _Vendors Is Nothing Then
                Dim newCollection As FixupCollection(Of Vendor) = New FixupCollection(Of Vendor)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupVendors
                _Vendors = newCollection
            End If

            Return _Vendors
        End Get
        Set(ByVal value As ICollection(Of Vendor))
            ' The discarded collection is unhooked so it stops driving this address. A replacement
            ' that is not a FixupCollection is stored without any fixup. Vendors already inside an
            ' assigned collection are not re-pointed, because no change event fires for them.
            If Not Object.ReferenceEquals(_Vendors, value) Then
                Dim previousCollection As FixupCollection(Of Vendor) = TryCast(_Vendors, FixupCollection(Of Vendor))
                If previousCollection IsNot Nothing Then
                    RemoveHandler previousCollection.CollectionChanged, AddressOf FixupVendors
                End If
                _Vendors = value
                Dim newCollection As FixupCollection(Of Vendor) = TryCast(value, FixupCollection(Of Vendor))
                If newCollection IsNot Nothing Then
                    AddHandler newCollection.CollectionChanged, AddressOf FixupVendors
                End If
            End If
        End Set
    End Property

    Private _VendorRepresentatives As List(Of VendorRepresentative)
    Public Overloads Overridable Property VendorRepresentatives() As List(Of VendorRepresentative)
        Get
            ' A plain list with no fixups. Assigning Nothing just makes the next read create a
            ' fresh empty list.
            If _VendorRepresentatives Is Nothing Then
                _VendorRepresentatives = New List(Of VendorRepresentative)
            End If
            Return _VendorRepresentatives
        End Get
        Set(ByVal value As List(Of VendorRepresentative))
            _VendorRepresentatives = value
        End Set
    End Property

    Public Function Clone() As Object Implements ICloneable.Clone
        ' The copy gets the fields handled by CopyValuesTo and shares the same County object.
        ' AppUser, AppUser1, Vendors, VendorRepresentatives and the cached zip data are not
        ' carried over.
        Dim newAddress As New Address
        CopyObject(Me, newAddress)
        Return newAddress
    End Function

#End Region

#Region " Constructors "

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Constructor for Address class
    ''' </summary>
    ''' <param name="streetAddress1">Street address line 1</param>
    ''' <param name="streetAddress2">Street address line 2</param>
    ''' <param name="city">Address city</param>
    ''' <param name="state">State abbreviation</param>
    ''' <param name="zipCode">Zip code</param>
    Public Sub New(ByVal streetAddress1 As String, ByVal streetAddress2 As String, ByVal city As String, ByVal state As Lookup.State, ByVal zipCode As String)
        ' Going through the properties applies trimming. Passing a Nothing state leaves StateID at
        ' 0 through the State setter.
        Me.StreetAddress1 = streetAddress1
        Me.StreetAddress2 = streetAddress2
        Me.City = city
        Me.State = state
        Me.ZipCode = zipCode
    End Sub

    ''' <summary>
    ''' Constructor for Address class
    ''' </summary>
    ''' <param name="streetAddress1">Street address line 1</param>
    ''' <param name="streetAddress2">Street address line 2</param>
    ''' <param name="city">Address city</param>
    ''' <param name="state">State abbreviation</param>
    ''' <param name="zipCode">Zip code</param>
    Public Sub New(ByVal streetAddress1 As String, ByVal streetAddress2 As String, ByVal city As String, ByVal state As Lookup.State, ByVal zipCode As String, ByVal latitude As Decimal, ByVal longitude As Decimal)
        Me.StreetAddress1 = streetAddress1
        Me.StreetAddress2 = streetAddress2
        Me.City = city
        Me.State = state
        Me.ZipCode = zipCode
        ' The Decimal arguments widen to Decimal?, so this overload always leaves both coordinates
        ' set.
        Me.Latitude = latitude
        Me.Longitude = longitude
    End Sub

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Copy the values into the ToObj
    ''' from the FromObj
    ''' </summary>
    ''' <param name="FromObj">Object to copy from</param>
    ''' <param name="ToObj">Object to copy to</param>
    ''' <remarks>
    ''' NOTE: This functionality was added for callers that cannot copy this object using the 
    ''' CopyValuesTo() method in this class.
    ''' </remarks>
    Public Shared Sub CopyObject(ByVal FromObj As Address, ByRef ToObj As Address)
        ' Only copy if there is a from object
        If FromObj IsNot Nothing Then
            ' If there is no object to copy to then create one
            If ToObj Is Nothing Then
                ' ToObj is ByRef, so the instance created here replaces the caller's Nothing
                ' variable.
                ToObj = New Address
            End If

            ' Copy values from one to another
            FromObj.CopyValuesTo(ToObj)
        Else
            ' A missing source clears the caller's target variable instead of leaving stale data
            ' in it.
            ToObj = Nothing
        End If
    End Sub


    ''' <summary>
    ''' TargetAddress must not be Nothing. Strings are read from the private fields, so City keeps
    ''' its stored casing rather than the upper-cased getter value, and the target's setters trim
    ''' again.
    ''' </summary>
    Public Sub CopyValuesTo(ByVal TargetAddress As Address)

        With TargetAddress
            .ID = Me.ID
            .StreetAddress1 = Me.m_StreetAddress1
            .StreetAddress2 = Me.m_StreetAddress2
            .City = Me.m_City
            .CountyID = Me.CountyID
            ' Assigned after CountyID, so a non-Nothing County overwrites the target's CountyID
            ' with County.ID. The County object wins if the two disagree.
            .County = Me.m_County
            ' StateID 0 with ctStateID 12 gives the target 12 for both. StateID 7 with ctStateID 0
            ' gives 7 for both. When both are non-zero or both are zero, each is copied unchanged.
            If Me.StateID = 0 AndAlso Me.ctStateID > 0 Then ' Updating other copy location protections
                .StateID = ctStateID
            Else
                .StateID = Me.StateID
            End If
            If Me.ctStateID = 0 AndAlso Me.StateID > 0 Then
                .ctStateID = StateID
            Else
                .ctStateID = Me.ctStateID
            End If
            .ZipCode = Me.m_ZipCode
            .Latitude = Me.Latitude
            .Longitude = Me.Longitude
            .CreatedByAppUserID = Me.CreatedByAppUserID
            .CreatedByAppUser = Me.CreatedByAppUser
            .CreatedDate = Me.CreatedDate
            .LastModifiedByAppUserID = Me.LastModifiedByAppUserID
            .LastModifiedByAppUser = Me.LastModifiedByAppUser
            .LastModifiedDate = Me.LastModifiedDate
        End With
    End Sub

#End Region

#Region "Public Methods"

    Public Overrides Sub ClearModelFields(Optional ByVal TreatAsNew As Boolean = True)
        ' The base reset runs first. Dropping the two cached objects afterwards makes State
        ' resolve again from StateID on its next read, while County stays Nothing until it is
        ' assigned.
        MyBase.ClearModelFields(TreatAsNew)

        m_County = Nothing
        m_State = Nothing
    End Sub

#End Region

#Region " Public Methods "

    Public Function GetFullAddress() As String

        ' Without a resolvable State the result is empty even when the street and city are set.
        ' Reading State here may trigger the configuration lookup.
        If Me.State Is Nothing Then
            Return String.Empty
        End If

        ' Example: "12 Main St", "Apt 4", "Springfield", "IL", "627011234" produces "12 Main St
        ' Apt 4, SPRINGFIELD, IL 62701-1234". With both street lines empty it produces
        ' "SPRINGFIELD, IL 62701-1234", because each separator needs text on both sides.
        Dim Ret As String = String.Concat(Me.StreetAddress1, If(Not String.IsNullOrEmpty(Me.StreetAddress1) AndAlso Not String.IsNullOrEmpty(Me.StreetAddress2), " ", ""), Me.StreetAddress2)
        Ret = String.Concat(Ret, If(Not String.IsNullOrEmpty(Ret) AndAlso Not String.IsNullOrEmpty(Me.City), ", ", ""), Me.City?.ToUpper)
        Ret = String.Concat(Ret, If(Not String.IsNullOrEmpty(Ret) AndAlso Not String.IsNullOrEmpty(Me.State.Abbreviation), ", ", ""), Me.State.Abbreviation)
        ' A zip of five or fewer characters is shown as is. A longer one is split after the fifth
        ' character, and Mid returns everything from position six on.
        Ret = String.Concat(Ret, If(Not String.IsNullOrEmpty(Ret) AndAlso Not String.IsNullOrEmpty(Me.ZipCode), " ", ""), If(Me.ZipCode Is Nothing OrElse Me.ZipCode.Length <= 5, Me.ZipCode, String.Concat(Left(Me.ZipCode, 5), "-", Mid(Me.ZipCode, 6))))

        Return Ret

    End Function

    ''' <summary>
    ''' Lookup order is the cached selected-state list first, then the common data service when no
    ''' match was found. Each search uses the first five characters of the stored zip. The result is
    ''' kept in m_ZipCodeData and returned unchanged while the zip is empty.
    ''' </summary>
    Public Function GetZipCodeData() As ZipCode

        'Safe One Time Load Stagger
        If m_StateZipCodes Is Nothing AndAlso Global.Tormevo.Model.AppUser.SelectedStateAgency IsNot Nothing Then

            ' Keyed by the signed-in agency's state, not this address's StateID. If no agency is
            ' selected, the list stays Nothing, loading is retried on the next call, and the data
            ' service is used instead.
            m_StateZipCodes = Cache.RetrieveList(Of ZipCode)(Global.Tormevo.Model.AppUser.SelectedStateAgency.StateID)

        End If

        'Find Zip Code Data in Selected State Zip Code Cache 
        If Not String.IsNullOrEmpty(m_ZipCode) AndAlso (m_ZipCodeData Is Nothing OrElse Not m_ZipCode.Equals(m_ZipCodeData.Code)) AndAlso m_StateZipCodes IsNot Nothing Then
            m_ZipCodeData = m_StateZipCodes.SingleOrDefault(Function(_ZC) _ZC.Code = m_ZipCode.Substring(0, 5))

        End If

        'Find Zip Code Data in Other State´s Zip Code Cache 
        If Not String.IsNullOrEmpty(m_ZipCode) AndAlso (m_ZipCodeData Is Nothing OrElse Not m_ZipCode.Equals(m_ZipCodeData.Code)) Then
            'Get Zip from DB Data Service
            m_ZipCodeData = DataServicesFactory.GetCommonDataservice.GetZipCodeData(Me.ZipCode.Substring(0, 5))
        End If

        'Return 
        Return m_ZipCodeData

    End Function

    ''' <summary>
    ''' Moves this address from the old staff member's Addresses to the new one's, with Contains
    ''' guarding against duplicates. CreatedByAppUserID then follows the new AppUser.ID. Clearing
    ''' AppUser only removes the address and leaves the ID as it was.
    ''' </summary>
    Private Sub FixupAppUser(ByVal previousValue As WICStaff)
        If (previousValue IsNot Nothing AndAlso previousValue.Addresses.Contains(Me)) Then
            previousValue.Addresses.Remove(Me)
        End If

        If ((Me.AppUser IsNot Nothing) AndAlso Not Me.AppUser.Addresses.Contains(Me)) Then
            Me.AppUser.Addresses.Add(Me)
        End If

        If ((Me.AppUser IsNot Nothing) AndAlso Not Object.Equals(Me.CreatedByAppUserID, Me.AppUser.ID)) Then
            Me.CreatedByAppUserID = Me.AppUser.ID
        End If
    End Sub

    ''' <summary>
    ''' Mirrors FixupAppUser, but for AppUser1, its Addresses1 list and LastModifiedByAppUserID.
    ''' </summary>
    Private Sub FixupAppUser1(ByVal previousValue As WICStaff)
        If (previousValue IsNot Nothing AndAlso previousValue.Addresses1.Contains(Me)) Then
            previousValue.Addresses1.Remove(Me)
        End If

        If ((Me.AppUser1 IsNot Nothing) AndAlso Not Me.AppUser1.Addresses1.Contains(Me)) Then
            Me.AppUser1.Addresses1.Add(Me)
        End If

        If ((Me.AppUser1 IsNot Nothing) AndAlso Not Object.Equals(Me.LastModifiedByAppUserID, Me.AppUser1.ID)) Then
            Me.LastModifiedByAppUserID = Me.AppUser1.ID
        End If
    End Sub
    
    ''' <summary>
    ''' Added vendors are pointed at this address. A removed vendor is cleared only if it still
    ''' points here, so one already moved to another address keeps its new link.
    ''' </summary>
    Private Sub FixupVendors(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As Vendor In e.NewItems
                item.Address = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As Vendor In e.OldItems
                If item.Address Is Me Then
                    item.Address = Nothing
                End If
            Next
        End If
    End Sub

#End Region
End Class
