' Represents a staff user that extends AppUser with schedule lists, lazily loaded name properties
' and twelve two-way navigation collections. The name getters load and cache Me.Person through
' AppUser.GetUser on first read. Each ICollection property creates a FixupCollection on demand and
' subscribes a matching Fixup handler to its CollectionChanged event. That handler keeps the
' AppUser or AppUser1 reference of each added or removed item pointing at this instance.
' Collections come in pairs: the plain one maintains AppUser, and the one ending in 1 maintains
' AppUser1. Shared lookups fetch staff through the appointment data service.
Partial Public Class WICStaff
    Inherits AppUser

    ''' <summary>
    ''' Plain backing field with no lazy creation, so AppointmentSlotTemplates returns Nothing until
    ''' a caller assigns a list. Unlike the ICollection properties further down, adding items here
    ''' sets no back-reference on them.
    ''' </summary>
    Private _AppointmentSlotTemplates As List(Of AppointmentSlotTemplate)
    Property AppointmentSlotTemplates As List(Of AppointmentSlotTemplate)
        Get
            Return _AppointmentSlotTemplates
        End Get
        Set(value As List(Of AppointmentSlotTemplate))
            _AppointmentSlotTemplates = value
        End Set
    End Property

    ''' <summary>
    ''' Same plain pattern: Nothing until assigned, and no fixup of items.
    ''' </summary>
    Private _MasterCalendarSlots As List(Of MasterCalendarSlot)
    Property MasterCalendarSlots As List(Of MasterCalendarSlot)
        Get
            Return _MasterCalendarSlots
        End Get
        Set(value As List(Of MasterCalendarSlot))
            _MasterCalendarSlots = value
        End Set
    End Property

    ''' <summary>
    ''' Plain list with no change tracking; callers must handle Nothing before iterating.
    ''' </summary>
    Private _Appointments As List(Of Appointment)
    Property Appointments As List(Of Appointment)
        Get
            Return _Appointments
        End Get
        Set(value As List(Of Appointment))
            _Appointments = value
        End Set
    End Property

    ''' <summary>
    ''' Plain list; Nothing until set, and items keep whatever references they already had.
    ''' </summary>
    Private _NutritionEducationClasses As List(Of NutritionEducationClass)
    Property NutritionEducationClasses As List(Of NutritionEducationClass)
        Get
            Return _NutritionEducationClasses
        End Get
        Set(value As List(Of NutritionEducationClass))
            _NutritionEducationClasses = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the loaded person's FullName, loading the person first if none is cached. It returns
    ''' Nothing only when the lookup also yields no person.
    ''' </summary>
    Public ReadOnly Property Name As String
        Get
            ' try to lazy load
            If IsNothing(Me.Person) Then
                ' The getter writes to Me.Person, so the first read of Name, FirstName or LastName
                ' does the lookup and later reads of any of the three reuse the cached person. The
                ' lookup is keyed by Me.ID, so ID must be set before any name is read.
                Me.Person = AppUser.GetUser(Me.ID).Person
            End If

            ' A second check is needed because the loaded user may itself have no person attached.
            If IsNothing(Me.Person) Then
                Return Nothing
            Else
                Return Person.FullName
            End If
        End Get
    End Property

    ''' <summary>
    ''' Uses the same lazy path as Name; whichever of the three name getters runs first performs the
    ''' load.
    ''' </summary>
    Public ReadOnly Property FirstName As String
        Get
            ' try to lazy load
            If IsNothing(Me.Person) Then
                Me.Person = AppUser.GetUser(Me.ID).Person
            End If

            If IsNothing(Me.Person) Then
                Return Nothing
            Else
                Return Person.FirstName
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same lazy load as Name and FirstName; it returns Person.LastName once a person is present.
    ''' </summary>
    Public ReadOnly Property LastName As String
        Get
            ' try to lazy load
            If IsNothing(Me.Person) Then
                Me.Person = AppUser.GetUser(Me.ID).Person
            End If

            If IsNothing(Me.Person) Then
                Return Nothing
            Else
                Return Person.LastName
            End If
        End Get
    End Property

    ''' <summary>
    ''' Navigation collection whose items get AppUser set to this staff member. The getter never
    ''' returns Nothing. The setter moves the CollectionChanged subscription from the old
    ''' FixupCollection to the new one, so only the collection currently held drives
    ''' FixupStaffEvents.
    ''' </summary>
    Public Overloads Overridable Property StaffEvents As ICollection(Of StaffEvent)
        Get
            ' The handler is attached before the new collection is stored, so even the first Add
            ' made through the getter fixes up the item.
            If _StaffEvents Is Nothing Then
                Dim newCollection As New FixupCollection(Of StaffEvent)
                AddHandler newCollection.CollectionChanged, AddressOf FixupStaffEvents
                _StaffEvents = newCollection
            End If
            Return _StaffEvents
        End Get
        Set(ByVal value As ICollection(Of StaffEvent))
            ' Assigning the collection already held is a no-op, which leaves its single
            ' subscription untouched.
            If Not ReferenceEquals(_StaffEvents, value) Then
                ' TryCast yields Nothing for any ICollection that is not a FixupCollection, such
                ' as a List. In that case no handler is removed or added, and items added to such
                ' a collection get no back-reference.
                Dim previousValue = TryCast(_StaffEvents, FixupCollection(Of StaffEvent))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupStaffEvents
                End If
                ' Items already inside the assigned collection are not fixed up here; only later
                ' changes raise CollectionChanged. Their AppUser values therefore stay as they
                ' were.
                _StaffEvents = value
                Dim newValue = TryCast(value, FixupCollection(Of StaffEvent))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupStaffEvents
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nothing until the first get or set of StaffEvents.
    ''' </summary>
    Private _StaffEvents As ICollection(Of StaffEvent)

    ''' <summary>
    ''' Same pattern as StaffEvents, but wired to FixupStaffEvents1, which maintains AppUser1. A
    ''' StaffEvent can sit in both collections, one per reference.
    ''' </summary>
    Public Overloads Overridable Property StaffEvents1 As ICollection(Of StaffEvent)
        Get
            If _StaffEvents1 Is Nothing Then
                Dim newCollection As New FixupCollection(Of StaffEvent)
                AddHandler newCollection.CollectionChanged, AddressOf FixupStaffEvents1
                _StaffEvents1 = newCollection
            End If
            Return _StaffEvents1
        End Get
        Set(ByVal value As ICollection(Of StaffEvent))
            If Not ReferenceEquals(_StaffEvents1, value) Then
                Dim previousValue = TryCast(_StaffEvents1, FixupCollection(Of StaffEvent))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupStaffEvents1
                End If
                _StaffEvents1 = value
                Dim newValue = TryCast(value, FixupCollection(Of StaffEvent))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupStaffEvents1
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nothing until StaffEvents1 is first read or assigned.
    ''' </summary>
    Private _StaffEvents1 As ICollection(Of StaffEvent)

    ''' <summary>
    ''' Pairs with FixupVendorRepresentatives to keep each representative's AppUser pointing here;
    ''' lazy creation and handler swapping work as in StaffEvents.
    ''' </summary>
    Public Overloads Overridable Property VendorRepresentatives As ICollection(Of VendorRepresentative)
        Get
            If _VendorRepresentatives Is Nothing Then
                Dim newCollection As New FixupCollection(Of VendorRepresentative)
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
    ''' Mirror of VendorRepresentatives for the AppUser1 reference, driven by
    ''' FixupVendorRepresentatives1.
    ''' </summary>
    Public Overloads Overridable Property VendorRepresentatives1 As ICollection(Of VendorRepresentative)
        Get
            If _VendorRepresentatives1 Is Nothing Then
                Dim newCollection As New FixupCollection(Of VendorRepresentative)
                AddHandler newCollection.CollectionChanged, AddressOf FixupVendorRepresentatives1
                _VendorRepresentatives1 = newCollection
            End If
            Return _VendorRepresentatives1
        End Get
        Set(ByVal value As ICollection(Of VendorRepresentative))
            If Not ReferenceEquals(_VendorRepresentatives1, value) Then
                Dim previousValue = TryCast(_VendorRepresentatives1, FixupCollection(Of VendorRepresentative))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupVendorRepresentatives1
                End If
                _VendorRepresentatives1 = value
                Dim newValue = TryCast(value, FixupCollection(Of VendorRepresentative))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupVendorRepresentatives1
                End If
            End If
        End Set
    End Property
    Private _VendorRepresentatives1 As ICollection(Of VendorRepresentative)

    ''' <summary>
    ''' Keeps each StaffEventStaff's AppUser in step with membership, through FixupStaffEventStaffs.
    ''' </summary>
    Public Overloads Overridable Property StaffEventStaffs As ICollection(Of StaffEventStaff)
        Get
            If _StaffEventStaffs Is Nothing Then
                Dim newCollection As New FixupCollection(Of StaffEventStaff)
                AddHandler newCollection.CollectionChanged, AddressOf FixupStaffEventStaffs
                _StaffEventStaffs = newCollection
            End If
            Return _StaffEventStaffs
        End Get
        Set(ByVal value As ICollection(Of StaffEventStaff))
            If Not ReferenceEquals(_StaffEventStaffs, value) Then
                Dim previousValue = TryCast(_StaffEventStaffs, FixupCollection(Of StaffEventStaff))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupStaffEventStaffs
                End If
                _StaffEventStaffs = value
                Dim newValue = TryCast(value, FixupCollection(Of StaffEventStaff))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupStaffEventStaffs
                End If
            End If
        End Set
    End Property
    Private _StaffEventStaffs As ICollection(Of StaffEventStaff)

    ''' <summary>
    ''' The AppUser1 counterpart of StaffEventStaffs, handled by FixupStaffEventStaffs1.
    ''' </summary>
    Public Overloads Overridable Property StaffEventStaffs1 As ICollection(Of StaffEventStaff)
        Get
            If _StaffEventStaffs1 Is Nothing Then
                Dim newCollection As New FixupCollection(Of StaffEventStaff)
                AddHandler newCollection.CollectionChanged, AddressOf FixupStaffEventStaffs1
                _StaffEventStaffs1 = newCollection
            End If
            Return _StaffEventStaffs1
        End Get
        Set(ByVal value As ICollection(Of StaffEventStaff))
            If Not ReferenceEquals(_StaffEventStaffs1, value) Then
                Dim previousValue = TryCast(_StaffEventStaffs1, FixupCollection(Of StaffEventStaff))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupStaffEventStaffs1
                End If
                _StaffEventStaffs1 = value
                Dim newValue = TryCast(value, FixupCollection(Of StaffEventStaff))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupStaffEventStaffs1
                End If
            End If
        End Set
    End Property
    Private _StaffEventStaffs1 As ICollection(Of StaffEventStaff)

    ''' <summary>
    ''' Vendor items added here get AppUser set to this instance via FixupVendors.
    ''' </summary>
    Public Overloads Overridable Property Vendors As ICollection(Of Vendor)
        Get
            If _Vendors Is Nothing Then
                Dim newCollection As New FixupCollection(Of Vendor)
                AddHandler newCollection.CollectionChanged, AddressOf FixupVendors
                _Vendors = newCollection
            End If
            Return _Vendors
        End Get
        Set(ByVal value As ICollection(Of Vendor))
            If Not ReferenceEquals(_Vendors, value) Then
                Dim previousValue = TryCast(_Vendors, FixupCollection(Of Vendor))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupVendors
                End If
                _Vendors = value
                Dim newValue = TryCast(value, FixupCollection(Of Vendor))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupVendors
                End If
            End If
        End Set
    End Property
    Private _Vendors As ICollection(Of Vendor)

    ''' <summary>
    ''' Vendor collection maintaining AppUser1 through FixupVendors1; a vendor may appear here and
    ''' in Vendors at once.
    ''' </summary>
    Public Overloads Overridable Property Vendors1 As ICollection(Of Vendor)
        Get
            If _Vendors1 Is Nothing Then
                Dim newCollection As New FixupCollection(Of Vendor)
                AddHandler newCollection.CollectionChanged, AddressOf FixupVendors1
                _Vendors1 = newCollection
            End If
            Return _Vendors1
        End Get
        Set(ByVal value As ICollection(Of Vendor))
            If Not ReferenceEquals(_Vendors1, value) Then
                Dim previousValue = TryCast(_Vendors1, FixupCollection(Of Vendor))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupVendors1
                End If
                _Vendors1 = value
                Dim newValue = TryCast(value, FixupCollection(Of Vendor))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupVendors1
                End If
            End If
        End Set
    End Property
    Private _Vendors1 As ICollection(Of Vendor)

    ''' <summary>
    ''' Address items added here get their AppUser back-reference from FixupAddresses; the lazy and
    ''' swap rules match StaffEvents.
    ''' </summary>
    Public Overloads Overridable Property Addresses As ICollection(Of Address)
        Get
            If _Addresses Is Nothing Then
                Dim newCollection As New FixupCollection(Of Address)
                AddHandler newCollection.CollectionChanged, AddressOf FixupAddresses
                _Addresses = newCollection
            End If
            Return _Addresses
        End Get
        Set(ByVal value As ICollection(Of Address))
            If Not ReferenceEquals(_Addresses, value) Then
                Dim previousValue = TryCast(_Addresses, FixupCollection(Of Address))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupAddresses
                End If
                _Addresses = value
                Dim newValue = TryCast(value, FixupCollection(Of Address))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupAddresses
                End If
            End If
        End Set
    End Property
    Private _Addresses As ICollection(Of Address)

    ''' <summary>
    ''' AppUser1 side of the address relation, maintained by FixupAddresses1.
    ''' </summary>
    Public Overloads Overridable Property Addresses1 As ICollection(Of Address)
        Get
            If _Addresses1 Is Nothing Then
                Dim newCollection As New FixupCollection(Of Address)
                AddHandler newCollection.CollectionChanged, AddressOf FixupAddresses1
                _Addresses1 = newCollection
            End If
            Return _Addresses1
        End Get
        Set(ByVal value As ICollection(Of Address))
            If Not ReferenceEquals(_Addresses1, value) Then
                Dim previousValue = TryCast(_Addresses1, FixupCollection(Of Address))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupAddresses1
                End If
                _Addresses1 = value
                Dim newValue = TryCast(value, FixupCollection(Of Address))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupAddresses1
                End If
            End If
        End Set
    End Property
    Private _Addresses1 As ICollection(Of Address)

    ''' <summary>
    ''' Phone items get AppUser set through FixupPhones whenever this collection changes.
    ''' </summary>
    Public Overloads Overridable Property Phones As ICollection(Of Phone)
        Get
            If _Phones Is Nothing Then
                Dim newCollection As New FixupCollection(Of Phone)
                AddHandler newCollection.CollectionChanged, AddressOf FixupPhones
                _Phones = newCollection
            End If
            Return _Phones
        End Get
        Set(ByVal value As ICollection(Of Phone))
            If Not ReferenceEquals(_Phones, value) Then
                Dim previousValue = TryCast(_Phones, FixupCollection(Of Phone))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupPhones
                End If
                _Phones = value
                Dim newValue = TryCast(value, FixupCollection(Of Phone))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupPhones
                End If
            End If
        End Set
    End Property
    Private _Phones As ICollection(Of Phone)

    ''' <summary>
    ''' AppUser1 side of the phone relation, maintained by FixupPhones1.
    ''' </summary>
    Public Overloads Overridable Property Phones1 As ICollection(Of Phone)
        Get
            If _Phones1 Is Nothing Then
                Dim newCollection As New FixupCollection(Of Phone)
                AddHandler newCollection.CollectionChanged, AddressOf FixupPhones1
                _Phones1 = newCollection
            End If
            Return _Phones1
        End Get
        Set(ByVal value As ICollection(Of Phone))
            If Not ReferenceEquals(_Phones1, value) Then
                Dim previousValue = TryCast(_Phones1, FixupCollection(Of Phone))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupPhones1
                End If
                _Phones1 = value
                Dim newValue = TryCast(value, FixupCollection(Of Phone))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupPhones1
                End If
            End If
        End Set
    End Property
    Private _Phones1 As ICollection(Of Phone)

    ''' <summary>
    ''' Runs on every change to the current StaffEvents FixupCollection. Added items are pointed at
    ''' Me, and removed items are cleared only if they still point at Me. An event that carries
    ''' neither list changes nothing. Each item is cast to StaffEvent, so an item of another type
    ''' would throw InvalidCastException.
    ''' </summary>
    Private Sub FixupStaffEvents(ByVal sender As Object, ByVal e As Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As StaffEvent In e.NewItems
                ' This overwrites any previous owner without removing the item from that owner's
                ' collection, so the item can end up listed under two staff members while
                ' referencing only the last.
                item.AppUser = Me
            Next
        End If
        If e.OldItems IsNot Nothing Then
            For Each item As StaffEvent In e.OldItems
                ' Example: phone p joins A's list, then B's, so p.AppUser is B. Removing p from
                ' A's list later leaves p.AppUser as B, because B is not A. Without this check, p
                ' would lose its owner.
                If item.AppUser Is Me Then
                    item.AppUser = Nothing
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same add and remove logic as FixupStaffEvents, applied to AppUser1 for the StaffEvents1
    ''' collection.
    ''' </summary>
    Private Sub FixupStaffEvents1(ByVal sender As Object, ByVal e As Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As StaffEvent In e.NewItems
                item.AppUser1 = Me
            Next
        End If
        If e.OldItems IsNot Nothing Then
            For Each item As StaffEvent In e.OldItems
                If item.AppUser1 Is Me Then
                    item.AppUser1 = Nothing
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Keeps VendorRepresentative.AppUser in step with the VendorRepresentatives collection. It
    ''' assigns on add and clears on remove only when the reference is still Me.
    ''' </summary>
    Private Sub FixupVendorRepresentatives(ByVal sender As Object, ByVal e As Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As VendorRepresentative In e.NewItems
                item.AppUser = Me
            Next
        End If
        If e.OldItems IsNot Nothing Then
            For Each item As VendorRepresentative In e.OldItems
                If item.AppUser Is Me Then
                    item.AppUser = Nothing
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' AppUser1 variant for VendorRepresentatives1; the conditional clear protects items that were
    ''' already reassigned elsewhere.
    ''' </summary>
    Private Sub FixupVendorRepresentatives1(ByVal sender As Object, ByVal e As Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As VendorRepresentative In e.NewItems
                item.AppUser1 = Me
            Next
        End If
        If e.OldItems IsNot Nothing Then
            For Each item As VendorRepresentative In e.OldItems
                If item.AppUser1 Is Me Then
                    item.AppUser1 = Nothing
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Sets StaffEventStaff.AppUser on add and clears it on remove only when it still refers to
    ''' this instance.
    ''' </summary>
    Private Sub FixupStaffEventStaffs(ByVal sender As Object, ByVal e As Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As StaffEventStaff In e.NewItems
                item.AppUser = Me
            Next
        End If
        If e.OldItems IsNot Nothing Then
            For Each item As StaffEventStaff In e.OldItems
                If item.AppUser Is Me Then
                    item.AppUser = Nothing
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' AppUser1 variant for StaffEventStaffs1, with the same ownership check on removal.
    ''' </summary>
    Private Sub FixupStaffEventStaffs1(ByVal sender As Object, ByVal e As Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As StaffEventStaff In e.NewItems
                item.AppUser1 = Me
            Next
        End If
        If e.OldItems IsNot Nothing Then
            For Each item As StaffEventStaff In e.OldItems
                If item.AppUser1 Is Me Then
                    item.AppUser1 = Nothing
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Maintains Vendor.AppUser for the Vendors collection: it assigns on add and clears on remove
    ''' only if still owned here.
    ''' </summary>
    Private Sub FixupVendors(ByVal sender As Object, ByVal e As Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As Vendor In e.NewItems
                item.AppUser = Me
            Next
        End If
        If e.OldItems IsNot Nothing Then
            For Each item As Vendor In e.OldItems
                If item.AppUser Is Me Then
                    item.AppUser = Nothing
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' AppUser1 variant for Vendors1; the removal check leaves vendors claimed by another staff
    ''' member alone.
    ''' </summary>
    Private Sub FixupVendors1(ByVal sender As Object, ByVal e As Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As Vendor In e.NewItems
                item.AppUser1 = Me
            Next
        End If
        If e.OldItems IsNot Nothing Then
            For Each item As Vendor In e.OldItems
                If item.AppUser1 Is Me Then
                    item.AppUser1 = Nothing
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Maintains Address.AppUser for Addresses, with the same assign-on-add and conditional
    ''' clear-on-remove.
    ''' </summary>
    Private Sub FixupAddresses(ByVal sender As Object, ByVal e As Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As Address In e.NewItems
                item.AppUser = Me
            Next
        End If
        If e.OldItems IsNot Nothing Then
            For Each item As Address In e.OldItems
                If item.AppUser Is Me Then
                    item.AppUser = Nothing
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' AppUser1 variant for Addresses1.
    ''' </summary>
    Private Sub FixupAddresses1(ByVal sender As Object, ByVal e As Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As Address In e.NewItems
                item.AppUser1 = Me
            Next
        End If
        If e.OldItems IsNot Nothing Then
            For Each item As Address In e.OldItems
                If item.AppUser1 Is Me Then
                    item.AppUser1 = Nothing
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Maintains Phone.AppUser for Phones; see the worked example in FixupStaffEvents.
    ''' </summary>
    Private Sub FixupPhones(ByVal sender As Object, ByVal e As Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As Phone In e.NewItems
                item.AppUser = Me
            Next
        End If
        If e.OldItems IsNot Nothing Then
            For Each item As Phone In e.OldItems
                If item.AppUser Is Me Then
                    item.AppUser = Nothing
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' AppUser1 variant for Phones1, the last of the twelve handlers.
    ''' </summary>
    Private Sub FixupPhones1(ByVal sender As Object, ByVal e As Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As Phone In e.NewItems
                item.AppUser1 = Me
            Next
        End If
        If e.OldItems IsNot Nothing Then
            For Each item As Phone In e.OldItems
                If item.AppUser1 Is Me Then
                    item.AppUser1 = Nothing
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Requests a fresh appointment data service from DataServicesFactory and returns its list as
    ''' given.
    ''' </summary>
    Public Shared Function GetAllWICStaff() As List(Of WICStaff)
        Dim dataSrv As IAppointmentDataService = DataServicesFactory.GetAppointmentDataService()
        Return dataSrv.GetAllWICStaff()
    End Function

    ''' <summary>
    ''' Delegates to the appointment data service; whatever it returns for an unknown ID is passed
    ''' back unchanged.
    ''' </summary>
    Public Shared Function GetWICStaffByID(ByVal WICStaffID As Integer) As WICStaff
        Dim dataSrv As IAppointmentDataService = DataServicesFactory.GetAppointmentDataService()
        Return dataSrv.GetWICStaffByID(WICStaffID)
    End Function
End Class
