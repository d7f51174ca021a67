' Models a warehouse-to-warehouse transfer request, or an order from outside when there is no
' source warehouse, together with its product lines and item lines. Save loads the stored copy
' through GetByID, compares it with the in-memory values and moves stock through Warehouse methods
' before it writes the request through the inventory data service. CloseOutOnOrderCounts works
' only from the stored copy and reverses on-order counts and approved quantities that were never
' received. CreateCopyProxyOrder builds a child request. Save later finds that child through
' GetProxyOrderByParentOrderID to choose how received stock enters the destination. Fixup handlers
' stamp this request's ID on each added product.
Imports System.Runtime.Serialization
Imports Tormevo.Framework

''' <summary>
''' Only members marked DataMember are serialized, so IsOrder, the status name and both warehouse
''' name properties are recomputed on the receiving side rather than carried.
''' </summary>
<DataContract()>
Public Class InventoryTransferRequest

    Inherits ModelBase

    ''' <summary>
    ''' Nothing or a value of 0 or less means there is no source warehouse. IsOrder derives from
    ''' this, and Save looks up a source warehouse only when a value is present.
    ''' </summary>
    <DataMember()>
    Public Property FromWarehouseID As System.Nullable(Of Integer)

    <DataMember()>
    Public Property ToWarehouseID As Integer

    <DataMember()>
    Public Property RequestAppUserID As Integer

    ''' <summary>
    ''' Defaults to the date at construction with a midnight time, so a new request or proxy copy is
    ''' dated today unless it is overwritten.
    ''' </summary>
    <DataMember()>
    Public Property RequestDate As DateTime = Date.Today

    <DataMember()>
    Public Property ApprovalAppUserID As System.Nullable(Of Integer)

    <DataMember()>
    Public Property ApprovalDate As System.Nullable(Of DateTime)

    <DataMember()>
    Public Property FamilyID As System.Nullable(Of Integer)

    <DataMember()>
    Public Property FamilyName As String

    <DataMember()>
    Public Property CommentThreadID As System.Nullable(Of Integer)

    ''' <summary>
    ''' Holds an InventoryTransferRequestStatus value. Save acts only on RequestClosed and
    ''' RequestFulfilled, and a value of 0 or less displays as "New or N/A".
    ''' </summary>
    <DataMember()>
    Public Property ctInventoryTransferRequestStatusID As Integer

    <DataMember()>
    Public Property ctInventoryTransferRequestSubmitToTypeID As System.Nullable(Of Integer)

    ''' <summary>
    ''' CreateCopyProxyOrder sets this to the parent's ID, and GetProxyOrderByParentOrderID looks
    ''' the child up by it.
    ''' </summary>
    <DataMember()>
    Public Property ParentInventoryTransferRequestID As System.Nullable(Of Integer)

    <DataMember()>
    Public Property SingleOrMultipleProduct As String

    <DataMember()>
    Public Property FromWarehouse As Warehouse
    <DataMember()>
    Public Property ToWarehouse As Warehouse

    ''' <summary>
    ''' An explicit override of IsOrder. While it is Nothing, IsOrder is derived from
    ''' FromWarehouseID.
    ''' </summary>
    Private m_IsOrder As System.Nullable(Of Boolean)

    Public Property IsOrder As System.Nullable(Of Boolean)
        Get
            ' With no override, FromWarehouseID Nothing gives True, 0 gives True and 5 gives
            ' False. Setting the property to True or False pins the result, and setting it back to
            ' Nothing restores the derived value.
            Return If(m_IsOrder IsNot Nothing, m_IsOrder, (Not FromWarehouseID.HasValue OrElse FromWarehouseID.Value <= 0))
        End Get
        Set(value As System.Nullable(Of Boolean))
            m_IsOrder = value
        End Set
    End Property


    Private m_ProductTypeID As System.Nullable(Of Integer)

    <DataMember()>
    Public Property ProductTypeID As System.Nullable(Of Integer)
        Get
            Return m_ProductTypeID
        End Get
        Set(value As System.Nullable(Of Integer))
            m_ProductTypeID = value
        End Set
    End Property

    Private m_inventoryTransferRequestProducts As IList(Of InventoryTransferRequestProduct)
    <DataMember()>
    Public Overridable Property InventoryTransferRequestProducts As IList(Of InventoryTransferRequestProduct)
        Get
            ' Lazily creates a FixupCollection and hooks the handler, so products added through
            ' this getter get this request's ID.
            If m_inventoryTransferRequestProducts Is Nothing Then
                Dim newCollection = New FixupCollection(Of InventoryTransferRequestProduct)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupInventoryTransferRequestProducts
                m_inventoryTransferRequestProducts = newCollection
            End If

            Return m_inventoryTransferRequestProducts
        End Get
        Set(value As IList(Of InventoryTransferRequestProduct))
            ' Moves the handler from the old FixupCollection to the new one. A collection of
            ' another type, such as a plain List, gets no handler, so products added to it are not
            ' stamped.
            If Not ReferenceEquals(m_inventoryTransferRequestProducts, value) Then
                Dim previousValue = TryCast(m_inventoryTransferRequestProducts, FixupCollection(Of InventoryTransferRequestProduct))

                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupInventoryTransferRequestProducts
                End If

                m_inventoryTransferRequestProducts = value

                Dim newValue = TryCast(value, FixupCollection(Of InventoryTransferRequestProduct))

                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupInventoryTransferRequestProducts
                End If
            End If
        End Set
    End Property


    Public ReadOnly Property InventoryTransferRequestStatusName() As String
        Get
            ' Status values of 0 or less skip the enum cast and show "New or N/A".
            Return If(ctInventoryTransferRequestStatusID > 0,
                      StringValue(CType(ctInventoryTransferRequestStatusID, InventoryTransferRequestStatus)),
                      "New or N/A")
        End Get
    End Property

    ''' <summary>
    ''' Backing list for ScannedDocuments. The getter always creates it before use, which
    ''' RemoveScannedDocument relies on when it touches the field directly.
    ''' </summary>
    Private m_ScannedDocuments As List(Of InventoryTransferRequestToScannedDocument)
    <DataMember()>
    Public Property ScannedDocuments As IList(Of InventoryTransferRequestToScannedDocument)
        Get
            If m_ScannedDocuments Is Nothing Then
                m_ScannedDocuments = New List(Of InventoryTransferRequestToScannedDocument)()
            End If
            Return m_ScannedDocuments
        End Get
        Private Set(value As IList(Of InventoryTransferRequestToScannedDocument))
            ' ToList builds a new list, so later changes to the list that was passed in do not
            ' reach this request.
            m_ScannedDocuments = value.ToList()
        End Set
    End Property

    Public ReadOnly Property ToWarehouseName As String
        Get
            ' Depends on the loaded ToWarehouse object, not on ToWarehouseID, so it returns an
            ' empty string when only the ID is set.
            Return If(ToWarehouse IsNot Nothing, ToWarehouse.Name, "")
        End Get
    End Property

    Public ReadOnly Property FromWarehouseName As String
        Get
            ' Returns "Outside Agency" whenever the FromWarehouse object is not loaded, even if
            ' FromWarehouseID has a value.
            Return If(FromWarehouse IsNot Nothing, FromWarehouse.Name, "Outside Agency")
        End Get
    End Property

    ''' <summary>
    ''' Stamps the current ID on each added product. While the request is unsaved its ID is 0, so
    ''' products added then get 0.
    ''' </summary>
    Private Sub FixupInventoryTransferRequestProducts(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs)

        If (e.NewItems IsNot Nothing) Then
            For Each item As InventoryTransferRequestProduct In e.NewItems
                item.InventoryTransferRequestID = Me.ID
            Next
        End If

        If (e.OldItems IsNot Nothing) Then
            For Each item As InventoryTransferRequestProduct In e.OldItems
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the same value as ID.
    ''' </summary>
    Public Function GetITRMID() As Integer
        Return Me.ID
    End Function

    ''' <summary>
    ''' Applies stock changes for this save, then writes the request. RequestClosed applies
    ''' approval and receipt deltas. RequestFulfilled keeps stored receipts. A request with no stored
    ''' copy adds its requested quantities to on-order counts.
    ''' </summary>
    Public Sub Save()
        Dim ltoInventoryTransferRequestDB As InventoryTransferRequest = Nothing
        Dim lodtlInventoryTransferRequestProductDB As List(Of InventoryTransferRequestProduct) = Nothing
        Dim lotInventoryTransferRequestItemDB As New List(Of InventoryTransferRequestItem)


        ' An ID above 0 means a stored copy exists. Its items from every product are flattened
        ' into one list so that each edited item can be matched by ItemID alone.
        If Me.ID > 0 Then 'execute these lines below when do not have ID of 0 to be able to compare DB values with in-memory objects values
            ltoInventoryTransferRequestDB = GetByID(Me.ID) ' this is in the database
            lodtlInventoryTransferRequestProductDB = ltoInventoryTransferRequestDB.InventoryTransferRequestProducts.ToList
            For Each lodtlInventoryTransferRequestProduct As InventoryTransferRequestProduct In lodtlInventoryTransferRequestProductDB
                For Each lotInventoryTransferRequestItem As InventoryTransferRequestItem In lodtlInventoryTransferRequestProduct.InventoryTransferRequestItems
                    lotInventoryTransferRequestItemDB.Add(lotInventoryTransferRequestItem)
                Next lotInventoryTransferRequestItem
            Next lodtlInventoryTransferRequestProduct
        End If

        ' The destination is reloaded by ID on every save; the ToWarehouse property is not used
        ' here.
        Dim lotToWarehouse As Warehouse = Model.Warehouse.GetWarehouse(ToWarehouseID)
        ' Stays Nothing when there is no source ID. The RequestClosed branch reaches the source
        ' only after checking for it when the request is an order.
        Dim lotFromWarehouse As Warehouse = If(FromWarehouseID Is Nothing OrElse Not FromWarehouseID.HasValue, Nothing, Model.Warehouse.GetWarehouse(FromWarehouseID))
        ' This is true whenever ID is above 0, so the new-request branch below runs only for an ID
        ' of 0 or less.
        If (ltoInventoryTransferRequestDB IsNot Nothing AndAlso lodtlInventoryTransferRequestProductDB IsNot Nothing) Then
            If (Me.ctInventoryTransferRequestStatusID = InventoryTransferRequestStatus.RequestClosed) Then
                'Me.QuantityReceived is not set at the form creation on the presentation layer until the transfer request becomes closed
                For Each lodtlInventoryTransferRequestProduct As InventoryTransferRequestProduct In InventoryTransferRequestProducts
                    For Each lotInventoryTransferRequestItem As InventoryTransferRequestItem In lodtlInventoryTransferRequestProduct.InventoryTransferRequestItems
                        ' Matches across all stored products by ItemID. SingleOrDefault throws if
                        ' two stored items share an ItemID, so ItemIDs must be unique within a
                        ' request.
                        Dim lotInventoryTransferRequestItemDB1 = lotInventoryTransferRequestItemDB.SingleOrDefault(Function(x) x.ItemID = lotInventoryTransferRequestItem.ItemID)
                        ' Only the increase in approval moves stock. For example, stored 3 and now
                        ' 5 transfers 2 out, and stored 5 and now 5 moves nothing. An item with no
                        ' stored match moves its full approved amount, and a stored value of
                        ' Nothing counts as 0. A lower approval gives a negative delta, which is
                        ' ignored.
                        If (lotInventoryTransferRequestItem.QuantityApproved IsNot Nothing) Then
                            Dim lnQuantityAdjustment As Integer = 0
                            If (lotInventoryTransferRequestItemDB1 Is Nothing) Then
                                lnQuantityAdjustment = lotInventoryTransferRequestItem.QuantityApproved
                            Else
                                lnQuantityAdjustment = (lotInventoryTransferRequestItem.QuantityApproved - If(lotInventoryTransferRequestItemDB1.QuantityApproved Is Nothing, 0, lotInventoryTransferRequestItemDB1.QuantityApproved))
                            End If
                            '!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!
                            'ADJUST SOURCE FOR TRANSFER ON APPROVAL >0
                            '!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!
                            If (lnQuantityAdjustment > 0) Then
                                ' An order moves stock out only when it has a real source
                                ' warehouse (ID above 0). An order from outside takes nothing from
                                ' any source.
                                If IsOrder Then
                                    If ((Not lotFromWarehouse Is Nothing) AndAlso (lotFromWarehouse.ID > 0)) Then
                                        lotFromWarehouse.TransferOut(lotInventoryTransferRequestItem.ItemID, lnQuantityAdjustment, lotToWarehouse.ID)
                                    End If
                                Else
                                    lotFromWarehouse.TransferOut(lotInventoryTransferRequestItem.ItemID, lnQuantityAdjustment, lotToWarehouse.ID)
                                End If
                            End If
                        End If

                        ' Receipts use the same delta rule. For example, stored received 4 and now
                        ' 10 moves 6 into the destination.
                        If (lotInventoryTransferRequestItem.QuantityReceived IsNot Nothing) Then
                            Dim lnQuantityAdjustment As Integer = 0
                            If (lotInventoryTransferRequestItemDB1 Is Nothing) Then
                                lnQuantityAdjustment = lotInventoryTransferRequestItem.QuantityReceived
                            Else
                                lnQuantityAdjustment = (lotInventoryTransferRequestItem.QuantityReceived - If(lotInventoryTransferRequestItemDB1.QuantityReceived Is Nothing, 0, lotInventoryTransferRequestItemDB1.QuantityReceived))
                            End If
                            ' The proxy lookup runs for every item that has a received value, even
                            ' when its delta turns out to be 0.
                            Dim lotProxyOrder As InventoryTransferRequest = GetProxyOrderByParentOrderID(Me.ID)

                            '!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!
                            'ADJUST DESTINATION FOR TRANSFER RECEIVED >0
                            '!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!
                            If (lnQuantityAdjustment > 0) Then
                                If IsOrder Then
                                    ' The Item is reloaded because AddItemToInventoryFromOrder
                                    ' needs its ProductID. Assigning it keeps ItemID unchanged,
                                    ' since the IDs match.
                                    lotInventoryTransferRequestItem.Item = Model.Item.GetItem(lotInventoryTransferRequestItem.ItemID)

                                    ' A closed proxy child means the stock was already handled
                                    ' through that child, so the parent only transfers it in.
                                    If lotProxyOrder IsNot Nothing AndAlso lotProxyOrder.ctInventoryTransferRequestStatusID = InventoryTransferRequestStatus.RequestClosed Then
                                        'this is NOT customer order flow
                                        lotToWarehouse.TransferIn(lotInventoryTransferRequestItem.ItemID, lnQuantityAdjustment)
                                    Else
                                        'this is customer order flow
                                        lotToWarehouse.AddItemToInventoryFromOrder(lotInventoryTransferRequestItem.Item.ProductID, lotInventoryTransferRequestItem.ItemID, lnQuantityAdjustment, Me.ID, False, 0UL)
                                    End If

                                Else
                                    lotToWarehouse.TransferIn(lotInventoryTransferRequestItem.ItemID, lnQuantityAdjustment)
                                End If
                            End If
                        End If

                    Next lotInventoryTransferRequestItem 'ENUMERATE INTO INVENTORY REQUEST ITEMS
                Next lodtlInventoryTransferRequestProduct 'ENUMERATE PRODUCTS

            ElseIf (Me.ctInventoryTransferRequestStatusID = InventoryTransferRequestStatus.RequestFulfilled) Then
                ' While a request is fulfilled, no stock moves. For items with approved and
                ' received both above 0, the received value is reset to the stored one, so an edit
                ' from 2 to 7 is saved as 2. That stored value stays the baseline for the received
                ' delta when the request closes. Items with no stored match keep their edited
                ' value.
                For Each lodtlInventoryTransferRequestProduct As InventoryTransferRequestProduct In InventoryTransferRequestProducts
                    For Each lotInventoryTransferRequestItem As InventoryTransferRequestItem In lodtlInventoryTransferRequestProduct.InventoryTransferRequestItems
                        If (lotInventoryTransferRequestItem.QuantityApproved IsNot Nothing AndAlso lotInventoryTransferRequestItem.QuantityApproved > 0) Then
                            If (lotInventoryTransferRequestItem.QuantityReceived IsNot Nothing AndAlso lotInventoryTransferRequestItem.QuantityReceived > 0) Then
                                Dim lotInventoryTransferRequestItemDB1 As InventoryTransferRequestItem = lotInventoryTransferRequestItemDB.SingleOrDefault(Function(x) x.ItemID = lotInventoryTransferRequestItem.ItemID)
                                If (lotInventoryTransferRequestItemDB1 IsNot Nothing) Then
                                    lotInventoryTransferRequestItem.QuantityReceived = lotInventoryTransferRequestItemDB1.QuantityReceived
                                End If
                            End If
                        End If
                    Next lotInventoryTransferRequestItem 'ENUMERATE INTO INVENTORY REQUEST ITEMS
                Next lodtlInventoryTransferRequestProduct 'ENUMERATE PRODUCTS
            Else

            End If

        Else
            ' Counts on-order per product from QuantityRequested, not per item, and does so before
            ' the first write.
            For Each lodtlInventoryTransferRequestProduct As InventoryTransferRequestProduct In Me.InventoryTransferRequestProducts
                lotToWarehouse.OrderProductInventory(lodtlInventoryTransferRequestProduct.ProductID, lodtlInventoryTransferRequestProduct.QuantityRequested)
            Next
        End If

        ' The data service returns the new ID. Only after that can the InventoryTransactionSet be
        ' linked to the request through InventoryOrderID. Stock changes above are always applied
        ' before this write.
        If ID = 0 Then
            ' Save by passing the object to the service -- this is used for inserts
            Me.ID = DataServicesFactory.GetInventoryDataservice().SaveInventoryTransferRequest(Me)
            Dim lotTransactionSet As New InventoryTransactionSet
            lotTransactionSet.InventoryOrderID = Me.ID
            lotTransactionSet = InventoryTransactionSet.InsertOrUpdateInventoryTransactionSet(lotTransactionSet)
        Else
            Me.ID = DataServicesFactory.GetInventoryDataservice().SaveInventoryTransferRequest(Me)
        End If

    End Sub

    ''' <summary>
    ''' Reads only the stored copy, so unsaved edits are ignored. With an ID of 0 the stored item
    ''' list stays empty and nothing changes.
    ''' </summary>
    Public Sub CloseOutOnOrderCounts()
        Dim ltoInventoryTransferRequestDB As InventoryTransferRequest = Nothing
        Dim lodtlInventoryTransferRequestProductDB As List(Of InventoryTransferRequestProduct) = Nothing
        Dim lotInventoryTransferRequestItemDB As New List(Of InventoryTransferRequestItem)

        Dim lotToWarehouse As Warehouse = Model.Warehouse.GetWarehouse(ToWarehouseID)
        If Me.ID > 0 Then 'execute these lines below when do not have ID of 0 to be able to compare DB values with in-memory objects values
            ltoInventoryTransferRequestDB = GetByID(Me.ID) ' this is in the database
            lodtlInventoryTransferRequestProductDB = ltoInventoryTransferRequestDB.InventoryTransferRequestProducts.ToList
            For Each lodtlInventoryTransferRequestProduct As InventoryTransferRequestProduct In lodtlInventoryTransferRequestProductDB
                For Each lotInventoryTransferRequestItem As InventoryTransferRequestItem In lodtlInventoryTransferRequestProduct.InventoryTransferRequestItems
                    lotInventoryTransferRequestItemDB.Add(lotInventoryTransferRequestItem)
                Next lotInventoryTransferRequestItem ' ENUMERATE IN INVENTORY REQUEST ITEMS
                'DEACTIVATE THE QUANTITY ORDERED THAT WAS NOT SET AS RECEIVED
                If (lodtlInventoryTransferRequestProduct.QuantityRequested > 0 And lodtlInventoryTransferRequestProduct.InventoryTransferRequestItems.Count = 0) Then
                    Dim lotCustomerOrderProductInventory As ProductInventory = ProductInventory.GetProductInventoryByProductID(lodtlInventoryTransferRequestProduct.ProductID, lotToWarehouse.ID)
                    lotCustomerOrderProductInventory.QuantityOnOrder -= lodtlInventoryTransferRequestProduct.QuantityRequested
                    lotCustomerOrderProductInventory.Save()
                End If
            Next lodtlInventoryTransferRequestProduct ' ENUMERATE PODUCTS
        End If

        '!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!
        'ADJUST DESTINATION FOR TRANSFER RECEIVED >0
        '!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!
        For Each lotInventoryTransferRequestItem As InventoryTransferRequestItem In lotInventoryTransferRequestItemDB
            ' Outstanding is approved minus received, with Nothing counted as 0. For example,
            ' approved 10 and received 7 leaves 3; received at or above approved leaves nothing to
            ' do.
            Dim lnQuantityApproved = If(lotInventoryTransferRequestItem.QuantityApproved Is Nothing, 0, lotInventoryTransferRequestItem.QuantityApproved)
            Dim lnQuantityReceived = If(lotInventoryTransferRequestItem.QuantityReceived Is Nothing, 0, lotInventoryTransferRequestItem.QuantityReceived)
            If (lnQuantityApproved > lnQuantityReceived) Then
                ' An order from outside deactivates the outstanding amount at the destination. A
                ' transfer instead moves it from the destination back to the source, taking it out
                ' before adding it in.
                If ((IsNothing(FromWarehouseID) OrElse FromWarehouseID <= 0)) Then
                    lotToWarehouse.DeactivateItemInInventory(lotInventoryTransferRequestItem.ItemID, (lnQuantityApproved - lnQuantityReceived), 1, Nothing, False)
                Else
                    Dim lotFromWarehouse As Warehouse = Model.Warehouse.GetWarehouse(FromWarehouseID)
                    'transfer back unreceived quanities from the floor to the stock
                    lotToWarehouse.TransferOut(lotInventoryTransferRequestItem.ItemID, (lnQuantityApproved - lnQuantityReceived), FromWarehouseID)
                    lotFromWarehouse.TransferIn(lotInventoryTransferRequestItem.ItemID, (lnQuantityApproved - lnQuantityReceived))
                End If
                'Decrement the quanity on order; all orders involve items by the item; products are just used as consolidators for easier data entry
                Dim lotProductInventory As ProductInventory = ProductInventory.GetProductInventoryByProductID(lotInventoryTransferRequestItem.Item.ProductID, lotToWarehouse.ID)
                lotProductInventory.QuantityOnOrder -= (lnQuantityApproved - lnQuantityReceived)
                lotProductInventory.Save()
            End If
        Next lotInventoryTransferRequestItem  ' ENUMERATE INTO INVENTORY REQUEST ITEMS
    End Sub

    ''' <summary>
    ''' Builds an unsaved new copy that points to this request as parent and targets the
    ''' proxy warehouse. Approval, comments, submit type and requester are cleared.
    ''' </summary>
    Public Function CreateCopyProxyOrder(ProxyWarehouse As Warehouse) As InventoryTransferRequest
        ' Fields not set below keep their defaults. FromWarehouseID stays Nothing, so the copy
        ' derives IsOrder as True. RequestDate is today, and FamilyID, FamilyName,
        ' SingleOrMultipleProduct and ProductTypeID are not copied.
        Dim lotInventoryTransferRequest As New InventoryTransferRequest
        lotInventoryTransferRequest.ID = 0 ' reset, this will be saved as new
        lotInventoryTransferRequest.ParentInventoryTransferRequestID = Me.ID 'set the value of the parent transfer request
        lotInventoryTransferRequest.ctInventoryTransferRequestSubmitToTypeID = Nothing 'reset
        lotInventoryTransferRequest.ctInventoryTransferRequestStatusID = InventoryTransferRequestStatus.RequestNew
        lotInventoryTransferRequest.ApprovalAppUserID = Nothing 'reset
        lotInventoryTransferRequest.ApprovalDate = Nothing 'reset
        lotInventoryTransferRequest.CommentThreadID = Nothing 'reset
        lotInventoryTransferRequest.RequestAppUserID = 0 'reset
        lotInventoryTransferRequest.FromWarehouse = Nothing
        lotInventoryTransferRequest.ToWarehouse = Nothing
        lotInventoryTransferRequest.ToWarehouseID = ProxyWarehouse.ID
        ' Only ProductID and QuantityRequested are copied; items, approvals and receipts are not.
        ' Because the copy's ID is 0, saving it takes the new-request path and adds on-order
        ' counts at the proxy warehouse.
        For Each lodtlInventoryTransferRequestProduct As InventoryTransferRequestProduct In Me.InventoryTransferRequestProducts
            Dim lotInventoryTransferRequestProduct As New InventoryTransferRequestProduct
            lotInventoryTransferRequestProduct.ID = 0 'reset
            lotInventoryTransferRequestProduct.ProductID = lodtlInventoryTransferRequestProduct.ProductID
            lotInventoryTransferRequestProduct.QuantityRequested = lodtlInventoryTransferRequestProduct.QuantityRequested
            lotInventoryTransferRequest.InventoryTransferRequestProducts.Add(lotInventoryTransferRequestProduct)
        Next lodtlInventoryTransferRequestProduct 'ENUMERATE INTO INVENTORY REQUEST PRODUCTS
        Return lotInventoryTransferRequest
    End Function

    Public Shared Function GetByID(InventoryTransferRequestID As Integer) As InventoryTransferRequest
        Return DataServicesFactory.GetInventoryDataservice().GetInventoryTransferRequest(InventoryTransferRequestID)
    End Function

    ''' <summary>
    ''' Returns the child made from CreateCopyProxyOrder. Save uses its status to choose between
    ''' TransferIn and AddItemToInventoryFromOrder.
    ''' </summary>
    Public Shared Function GetProxyOrderByParentOrderID(ParentInventoryTransferRequestID As Integer) As InventoryTransferRequest
        Return DataServicesFactory.GetInventoryDataservice().GetProxyOrderByParentOrderID(ParentInventoryTransferRequestID)
    End Function

    Public Shared Function GetAllInventoryTransferRequests() As IList(Of InventoryTransferRequest)
        Return DataServicesFactory.GetInventoryDataservice().GetAllInventoryTransferRequests()
    End Function

    Public Shared Function SearchInventoryTransferRequests(ToWarehouseID As Nullable(Of Integer), FromWarehouseID As Nullable(Of Integer), ctInventoryTransferRequestStatusID As Nullable(Of Integer), IsOrder As Nullable(Of Boolean), ProductTypeID As Nullable(Of Integer)) As List(Of InventoryTransferRequestResult)
        Return DataServicesFactory.GetInventoryDataservice().SearchInventoryTransferRequests(ToWarehouseID, FromWarehouseID, ctInventoryTransferRequestStatusID, IsOrder, ProductTypeID)
    End Function

    ''' <summary>
    ''' Stamps the current ID, which is 0 while the request is unsaved.
    ''' </summary>
    Public Overridable Sub AddScannedDocument(scannedDoc As InventoryTransferRequestToScannedDocument)
        scannedDoc.InventoryTransferRequestID = Me.ID
        ScannedDocuments.Add(scannedDoc)
    End Sub

    Public Sub RemoveScannedDocument(scannedDoc As InventoryTransferRequestToScannedDocument)
        ' Nothing and documents that are not in the list are ignored. The field can be used
        ' directly because the Contains call goes through the getter, which creates the list
        ' first.
        If (scannedDoc IsNot Nothing AndAlso ScannedDocuments.Contains(scannedDoc)) Then
            m_ScannedDocuments.Remove(scannedDoc)
        End If
    End Sub

End Class
