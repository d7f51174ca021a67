' Holds one vendor's store operation for the data contract: store size, sales figures, suppliers,
' scanning flags and the Percent50 answers, plus three child collections. Each collection getter
' creates a FixupCollection on first read and wires its CollectionChanged event to a handler. The
' handler points each added child's VendorOperation at this object and clears it on removed
' children that still point here. Save, PeerGroupAssignment and GetAuthorizedStates reach storage
' through the vendor data service. IsEqualTo compares two instances property by property through
' reflection.
Imports System.Runtime.Serialization
<DataContract>
Public Class VendorOperation
    Inherits ModelBase
    <DataMember>
    Public Overridable Property VendorID As Integer

    <DataMember>
    Public Overridable Property NumberOfRegisters As Integer

    <DataMember>
    Public Overridable Property SquareFootage As Integer

    <DataMember>
    Public Overridable Property ShoppingRadius As Integer?

    <DataMember>
    Public Overridable Property SalesYear As String

    <DataMember>
    Public Overridable Property ActualSNAPSales As Decimal?

    <DataMember>
    Public Overridable Property ProjectedSNAPSales As Decimal?

    <DataMember>
    Public Overridable Property ActualTotalSales As Decimal?

    <DataMember>
    Public Overridable Property ProjectedTotalSales As Decimal?

    <DataMember>
    Public Overridable Property SecondaryGrocerySupplier As String

    <DataMember>
    Public Overridable Property SecondaryFormulaSupplier As String

    <DataMember>
    Public Overridable Property HasScanningCapability As Boolean

    <DataMember>
    Public Overridable Property HasWICScanningCapability As Boolean

    <DataMember>
    Public Overridable Property IsAuthorizedByOtherStates As Boolean

    <DataMember>
    Public Overridable Property IsCompliantWithUnemployment As Boolean?

    <DataMember>
    Public Overridable Property WICSalesMoreThan50Percent As Boolean?

    <DataMember>
    Public Overridable Property Percent50OwnAuthStore As Boolean?

    <DataMember>
    Public Overridable Property Percent50WICAuthRequired As Boolean?

    <DataMember>
    Public Overridable Property Percent50InveInvoAvail As Boolean?

    <DataMember>
    Public Overridable Property Percent50InveInvo6Month As Boolean?

    <DataMember>
    Public Overridable Property Percent50MinInveInStock As Boolean?


    <DataMember>
    Public Overridable Property Percent50WICPercent As Integer? '0-100

    <DataMember>
    Public Overridable Property Percent50SNAPPercent As Integer? '0-100

    <DataMember>
    Public Overridable Property Percent50CASHPercent As Integer? '0-100

    <DataMember>
    Public Overridable Property Percent50CredDebPercent As Integer? '0-100

    <DataMember>
    Public Overridable Property Percent50InveInvoMon As Integer? 'number of months value 0-.....

    <DataMember>
    Public Overridable Property Percent50VendorAnalysis As Boolean?

    <DataMember>
    Public Overridable Property IsActive As Boolean

    <DataMember>
    Public Overridable Property FormulaSupplierID As Integer?

    <DataMember>
    Public Overridable Property GrocerySupplierID As Integer?

    ''' <summary>
    ''' The getters replace a Nothing field with a new handled collection, so reading a collection
    ''' property never returns Nothing, even after its setter was given Nothing.
    ''' </summary>
    Private _HoursOfOperations As ICollection(Of HoursOfOperation)
    Private _PeerGroupAssignments As ICollection(Of PeerGroupAssignment)
    Private _VendorOperationToStates As ICollection(Of VendorOperationToState)

    <DataMember>
    Public Overridable Property HoursOfOperations As ICollection(Of HoursOfOperation)
        Get
            If _HoursOfOperations Is Nothing Then
                Dim newCollection = New FixupCollection(Of HoursOfOperation)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupHoursOfOperations
                _HoursOfOperations = newCollection
            End If
            Return _HoursOfOperations
        End Get
        Set(ByVal value As ICollection(Of HoursOfOperation))
            ' The reference check skips re-wiring when the same collection is assigned again.
            ' Unhooking the old collection stops later edits to a discarded collection from
            ' rewriting back-references. A value that is not a FixupCollection gets no handler, so
            ' items added to it keep their VendorOperation unchanged. Items already in the new
            ' collection are not fixed up here either.
            If Not _HoursOfOperations Is value Then
                Dim oldCollection = TryCast(_HoursOfOperations, FixupCollection(Of HoursOfOperation))
                If oldCollection IsNot Nothing Then
                    RemoveHandler oldCollection.CollectionChanged, AddressOf FixupHoursOfOperations
                End If
                _HoursOfOperations = value
                Dim newCollection = TryCast(value, FixupCollection(Of HoursOfOperation))
                If newCollection IsNot Nothing Then
                    AddHandler newCollection.CollectionChanged, AddressOf FixupHoursOfOperations
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unlike HoursOfOperations, this property and VendorOperationToStates have no DataMember
    ''' attribute, so the data contract serializer leaves them out.
    ''' </summary>
    Public Overridable Property PeerGroupAssignments As ICollection(Of PeerGroupAssignment)
        Get
            If _PeerGroupAssignments Is Nothing Then
                Dim newCollection = New FixupCollection(Of PeerGroupAssignment)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupPeerGroupAssignments
                _PeerGroupAssignments = newCollection
            End If
            Return _PeerGroupAssignments
        End Get
        Set(ByVal value As ICollection(Of PeerGroupAssignment))
            If Not _PeerGroupAssignments Is value Then
                Dim oldCollection = TryCast(_PeerGroupAssignments, FixupCollection(Of PeerGroupAssignment))
                If oldCollection IsNot Nothing Then
                    RemoveHandler oldCollection.CollectionChanged, AddressOf FixupPeerGroupAssignments
                End If
                _PeerGroupAssignments = value
                Dim newCollection = TryCast(value, FixupCollection(Of PeerGroupAssignment))
                If newCollection IsNot Nothing Then
                    AddHandler newCollection.CollectionChanged, AddressOf FixupPeerGroupAssignments
                End If
            End If
        End Set
    End Property
    Public Overridable Property VendorOperationToStates As ICollection(Of VendorOperationToState) 'in admin, there will be a multi-select
        Get
            If _VendorOperationToStates Is Nothing Then
                Dim newCollection = New FixupCollection(Of VendorOperationToState)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupVendorOperationToStates
                _VendorOperationToStates = newCollection
            End If
            Return _VendorOperationToStates
        End Get
        Set(ByVal value As ICollection(Of VendorOperationToState))
            If Not _VendorOperationToStates Is value Then
                Dim oldCollection = TryCast(_VendorOperationToStates, FixupCollection(Of VendorOperationToState))
                If oldCollection IsNot Nothing Then
                    RemoveHandler oldCollection.CollectionChanged, AddressOf FixupVendorOperationToStates
                End If
                _VendorOperationToStates = value
                Dim newCollection = TryCast(value, FixupCollection(Of VendorOperationToState))
                If newCollection IsNot Nothing Then
                    AddHandler newCollection.CollectionChanged, AddressOf FixupVendorOperationToStates
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Runs on every change to HoursOfOperations. A replace event carries both NewItems and
    ''' OldItems, so it attaches the new children and detaches the old ones in one pass.
    ''' </summary>
    Private Sub FixupHoursOfOperations(sender As Object, e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As HoursOfOperation In e.NewItems
                item.VendorOperation = Me
            Next
        End If
        If e.OldItems IsNot Nothing Then
            For Each item As HoursOfOperation In e.OldItems
                ' The Is Me test leaves alone a removed child that already belongs to another
                ' VendorOperation.
                If item.VendorOperation Is Me Then
                    item.VendorOperation = Nothing
                End If
            Next
        End If
    End Sub

    Private Sub FixupPeerGroupAssignments(sender As Object, e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As PeerGroupAssignment In e.NewItems
                item.VendorOperation = Me
            Next
        End If
        If e.OldItems IsNot Nothing Then
            For Each item As PeerGroupAssignment In e.OldItems
                If item.VendorOperation Is Me Then
                    item.VendorOperation = Nothing
                End If
            Next
        End If
    End Sub

    Private Sub FixupVendorOperationToStates(sender As Object, e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            ' Setting the back-reference runs VendorOperationToState's own fixup. When the item is
            ' already in this collection, that fixup does not add it again, and it copies this
            ' object's ID into the item's VendorOperationID.
            For Each item As VendorOperationToState In e.NewItems
                item.VendorOperation = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As VendorOperationToState In e.OldItems
                If item.VendorOperation Is Me Then
                    item.VendorOperation = Nothing
                End If

            Next
        End If
    End Sub

    ''' <summary>
    ''' Only ID is changed here: it is overwritten with whatever InsertOrUpdateVendorOperation
    ''' returns.
    ''' </summary>
    Public Sub Save()
        Me.ID = DataServicesFactory.GetVendorDataservice.InsertOrUpdateVendorOperation(Me)
    End Sub

    ''' <summary>
    ''' The assignment is fetched by VendorID, not ID, on the first read and cached. A later change
    ''' to VendorID does not refresh it. If the service returns Nothing, each read asks again.
    ''' </summary>
    Private m_CurrentPeerGroupAssignment As PeerGroupAssignment
    Public ReadOnly Property PeerGroupAssignment As PeerGroupAssignment
        Get
            If m_CurrentPeerGroupAssignment Is Nothing Then
                m_CurrentPeerGroupAssignment = GetCurrentPeerGroupAssignment()
            End If
            Return m_CurrentPeerGroupAssignment
        End Get
    End Property

    Private Function GetCurrentPeerGroupAssignment() As PeerGroupAssignment
        Return DataServicesFactory.GetVendorDataservice.GetCurrentPeerGroupAssignment(Me.VendorID)
    End Function

    ''' <summary>
    ''' Queries the service by ID rather than reading the in-memory VendorOperationToStates
    ''' collection.
    ''' </summary>
    Public Function GetAuthorizedStates() As List(Of VendorOperationToState)
        Return DataServicesFactory.GetVendorDataservice.GetAuthorizedStates(Me.ID)
    End Function

    ''' <summary>
    ''' Each StateID is looked up in Configuration.Current.AddressStates, and IDs with no match are
    ''' dropped. The names are sorted and joined with ", ", so states named Texas and Ohio give
    ''' "Ohio, Texas". An empty collection gives an empty string.
    ''' </summary>
    Public Function GetAuthorizedStatesString() As String
        If VendorOperationToStates Is Nothing Then
            Return String.Empty
        End If

        Dim allSTates As List(Of Lookup.State) = New List(Of Lookup.State)

        For Each vots As VendorOperationToState In VendorOperationToStates
            'add in stateID
            Dim tmpState As Lookup.State = Nothing
            tmpState = Queries.GetStateByID(vots.StateID, Configuration.Current.AddressStates)
            If tmpState IsNot Nothing Then
                allSTates.Add(tmpState)
            End If
        Next

        Dim retVal As String = String.Empty
        allSTates.OrderBy(Function(s) s.Name).ToList.ForEach(Sub(e)
                                                                 retVal &= If(String.IsNullOrWhiteSpace(retVal),
                                      e.Name,
                                      ", " & e.Name)
                                                             End Sub)

        Return retVal
    End Function

    ''' <summary>
    ''' Only properties that are not Nothing on ModelIn are checked. A Nothing there counts as a
    ''' match, so a.IsEqualTo(b) can differ from b.IsEqualTo(a). The loop stops at the first
    ''' mismatch.
    ''' </summary>
    Public Function IsEqualTo(ModelIn As VendorOperation) As Boolean
        Dim retVal As Boolean = True

        ' The list includes inherited and read-only properties. Reading them calls their getters,
        ' so PeerGroupAssignment may hit the data service and empty collection properties get
        ' created.
        Dim FieldsIn As List(Of Reflection.PropertyInfo) = Me.GetType().GetProperties().ToList()

        For Each field As Reflection.PropertyInfo In FieldsIn
            Dim ValueTocheck As Object = field.GetValue(ModelIn, Nothing)
            Dim original As Object = field.GetValue(Me, Nothing)

            If ValueTocheck IsNot Nothing Then
                If original Is Nothing Then
                    retVal = False
                    Exit For
                End If

                Dim ValueTocheckString As String = ValueTocheck.ToString()
                Dim originalString As String = original.ToString()

                'will cover int32, decimal, Date
                If TypeOf ValueTocheck Is Decimal Then
                    ValueTocheckString = Convert.ToDecimal(ValueTocheck).ToString("0.00")
                    originalString = Convert.ToDecimal(original).ToString("0.00")
                End If

                If Not ValueTocheckString = originalString Then
                    retVal = False
                    Exit For
                End If
            End If
        Next

        Return retVal
    End Function

End Class
