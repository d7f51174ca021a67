' Models a stock location owned by a clinic, a local agency or a state agency, and records each
' movement of its stock as inventory transactions through the inventory data service. The three
' owner IDs are serialized fields. The matching owner objects and the warehouse's product
' inventories are fetched on first read and then cached. Most stock operations build an
' InventoryTransaction with an InventoryTransactionDetail and pass them through
' ExecuteInventoryTransaction, which checks required values and stamps this warehouse's ID before
' calling the data service. Issuances and reservations save a transaction set, the transaction and
' a ProductItemIssuance in a fixed order so that each record can carry the IDs of the others.
Imports System.Runtime.Serialization


''' <summary>
''' Used to represent Warehouse functionality throughout application
''' </summary>
<DataContract()>
Partial Public Class Warehouse
    Inherits ModelBase
    ''' <summary>
    ''' Clinic owner ID; when it has a value, Name uses the clinic and ignores both agency IDs.
    ''' </summary>
    <DataMember()>
    Public Property ClinicID As Integer?

    ''' <summary>
    ''' Local agency owner ID; it is also the scope used by
    ''' GetProductInventoriesForAllClinicsByProductID, and that method returns Nothing when it is
    ''' empty.
    ''' </summary>
    <DataMember()>
    Public Property LocalAgencyID As Integer?

    ''' <summary>
    ''' State agency owner ID; Name uses it only when neither ClinicID nor LocalAgencyID has a
    ''' value.
    ''' </summary>
    <DataMember()>
    Public Property StateAgencyID As Integer?

    ''' <summary>
    ''' Cache behind StateAgency. Nothing clears it, so changing StateAgencyID after the first
    ''' successful load keeps returning the agency loaded first.
    ''' </summary>
    Private m_StateAgency As StateAgency
    Public ReadOnly Property StateAgency As StateAgency
        Get
            ' The lookup runs only while the cache is empty and an ID is present. A lookup that
            ' returns Nothing is therefore retried on the next read, and a missing StateAgencyID
            ' yields Nothing without any lookup.
            If m_StateAgency Is Nothing And StateAgencyID.HasValue Then
                m_StateAgency = Model.StateAgency.GetStateAgencyByID(StateAgencyID.Value)
            End If
            Return m_StateAgency
        End Get
    End Property

    ''' <summary>
    ''' Cache behind LocalAgency, filled and kept by the same rules as the state agency cache.
    ''' </summary>
    Private m_LocalAgency As LocalAgency
    Public ReadOnly Property LocalAgency As LocalAgency
        Get
            ' Loads only while empty and LocalAgencyID has a value; a later change to
            ' LocalAgencyID does not refresh an already loaded agency.
            If m_LocalAgency Is Nothing And LocalAgencyID.HasValue Then
                m_LocalAgency = Model.LocalAgency.GetLocalAgency(LocalAgencyID.Value)
            End If
            Return m_LocalAgency
        End Get
    End Property

    ''' <summary>
    ''' Cache behind Clinic, filled and kept by the same rules as the agency caches.
    ''' </summary>
    Private m_Clinic As Clinic
    Public ReadOnly Property Clinic As Clinic
        Get
            ' Loads only while empty and ClinicID has a value; without an ID the property returns
            ' Nothing.
            If m_Clinic Is Nothing And ClinicID.HasValue Then
                m_Clinic = Model.Clinic.GetClinic(ClinicID.Value)
            End If
            Return m_Clinic
        End Get
    End Property

    Private m_Name As String
    Public ReadOnly Property Name As String
        Get
            ' Priority is clinic, then local agency, then state agency, and the name is recomputed
            ' on each read. For example, a warehouse with both ClinicID and StateAgencyID set
            ' reports the clinic's DisplayName. The owner objects come from the lazy properties
            ' above.
            If ClinicID.HasValue Then
                m_Name = Clinic.DisplayName
            ElseIf LocalAgencyID.HasValue Then
                m_Name = LocalAgency.DisplayName
            ElseIf StateAgencyID.HasValue Then
                m_Name = StateAgency.StateAgencyName
            End If
            ' When none of the three IDs has a value, no branch runs and the name computed by an
            ' earlier read is returned, which is Nothing on a fresh instance.
            Return m_Name
        End Get
    End Property


    Private m_ProductInventories As IList(Of ProductInventory)
    Public ReadOnly Property ProductInventories As IList(Of ProductInventory)
        Get
            ' The list is loaded once, keyed by the ID at the time of the first read. Later
            ' transactions posted through this instance are not reflected, and reading it before
            ' Save caches the result for the unsaved ID.
            If m_ProductInventories Is Nothing Then
                m_ProductInventories = ProductInventory.GetProductInventoriesByWarehouseID(Me.ID)
            End If
            Return m_ProductInventories
        End Get
    End Property


    Public Shared Function GetWarehouse(WarehouseID As Integer) As Warehouse
        Return DataServicesFactory.GetInventoryDataservice.GetWarehouseByWarehouseID(WarehouseID)
    End Function

    ''' <summary>
    ''' Resolves the warehouse for the signed-in user's current location context, using the clinic,
    ''' the clinic's local agency or the selected state agency.
    ''' </summary>
    Public Shared Function GetLoggedInWarehouse() As Warehouse
        Try
            Select Case AppUser.LocationContext
                Case LocationContext.Clinic
                    ' In clinic context the warehouse is looked up by the current clinic's own ID.
                    If Not Clinic.Current Is Nothing Then
                        Return GetWarehouseByClinicID(Clinic.Current.ID)
                    End If
                Case LocationContext.LocalAgency
                    ' Local agency context still needs a current clinic, because that clinic's
                    ' LocalAgencyID selects the warehouse. Without a current clinic the method
                    ' falls through and returns Nothing.
                    If Not Clinic.Current Is Nothing Then
                        Return GetWarehouseByLocalAgencyID(Clinic.Current.LocalAgencyID)
                    End If
                Case LocationContext.StateAgency
                    ' State context depends on the user's selected state agency, not on the
                    ' current clinic.
                    If Not AppUser.SelectedStateAgency Is Nothing Then
                        Return GetWarehouseByStateID(AppUser.SelectedStateAgency.ID)
                    End If
            End Select

        Catch ex As Exception
            ' Any exception from the context or the lookups produces Nothing, so callers cannot
            ' tell a failure from a context with no warehouse.
            Return Nothing
        End Try
        ' Reached when the context matches no case or the needed clinic or agency is absent.
        Return Nothing

    End Function

    Public Shared Function GetAllWarehouses() As List(Of Warehouse)
        Return DataServicesFactory.GetInventoryDataservice().GetAllWarehouses()
    End Function

    Public Shared Function GetWarehouseByClinicID(ClinicID As Integer) As Warehouse
        Return DataServicesFactory.GetInventoryDataservice().GetWarehouseByClinicID(ClinicID)
    End Function

    Public Shared Function GetWarehouseByLocalAgencyID(LocalAgencyID As Integer) As Warehouse
        Return DataServicesFactory.GetInventoryDataservice().GetWarehouseByLocalAgencyID(LocalAgencyID)
    End Function

    Public Shared Function GetWarehouseByStateID(StateID As Integer) As Warehouse
        Return DataServicesFactory.GetInventoryDataservice().GetWarehouseByStateID(StateID)
    End Function

    ''' <summary>
    ''' Searches across the clinics of this warehouse's local agency, keyed by LocalAgencyID rather
    ''' than by this warehouse's ID.
    ''' </summary>
    Public Function GetProductInventoriesForAllClinicsByProductID(ProductID As Integer) As IList(Of ProductInventory)
        ' A warehouse without a local agency returns Nothing rather than an empty list, so callers
        ' must check for Nothing.
        If LocalAgencyID Is Nothing Then
            Return Nothing
        End If
        Return DataServicesFactory.GetInventoryDataservice().GetProductInventoriesForAllClinicsByProductID(LocalAgencyID.Value, ProductID)
    End Function

    Public Function Save() As Integer
        ' The ID returned by the data service replaces this instance's ID. Every transaction
        ' method below refuses to run while the ID is still zero, so a new warehouse must be saved
        ' first.
        Me.ID = DataServicesFactory.GetInventoryDataservice.AddOrUpdateWarehouse(Me)
        Return Me.ID
    End Function

    Public Function IsFoodSubcategoryInInventory(FoodSubcategoryID As Integer) As Boolean
        ' The check is scoped to this warehouse by passing its own ID along with the subcategory.
        Return DataServicesFactory.GetInventoryDataservice().IsFoodSubcategoryInInventory(FoodSubcategoryID, ID)
    End Function
    ''' <summary>
    ''' Validates and stamps every entry of a batch, then hands the whole batch to the data service
    ''' in a single call, returning that call's result.
    ''' </summary>
    Public Function ExecuteMultipleInventoryTransaction(MultipleInventoryTransactionAndDetail As MultipleInventoryTransactionAndDetail) As Boolean
        For Each eachTransaction As InventoryTransactionAndDetail In MultipleInventoryTransactionAndDetail
            ' Each entry needs both a transaction and a detail; the first entry that fails a check
            ' throws before anything is sent.
            If eachTransaction.inventoryTransaction Is Nothing Then Throw New Exception("InventoryTransaction is required, but was not found.")
            If eachTransaction.inventoryTransactionDetail Is Nothing Then Throw New Exception("InventoryTransactionDetail is required, but was not found.")
            ' An ItemID or Quantity equal to Nothing fails these checks; for a plain numeric type
            ' that means zero, so a quantity of 0 is rejected as missing.
            If eachTransaction.inventoryTransaction.ItemID = Nothing Then Throw New Exception("InventoryTransaction.ItemID is required, but was not found.")
            If eachTransaction.inventoryTransactionDetail.Quantity = Nothing Then Throw New Exception("InventoryTransactionDetail.Quantity is required, but was not found.")
            ' The warehouse ID check sits inside the loop, so an empty batch skips all checks and
            ' is still passed to the data service.
            If ID = Nothing Then Throw New Exception("Warehouse.ID is required, but was not found.")
            ' Entries that passed before a later failure keep this warehouse's ID already stamped
            ' on their transaction.
            eachTransaction.inventoryTransaction.WarehouseID = ID
        Next

        Return DataServicesFactory.GetInventoryDataservice.MultipleInventoryTransactionDataService(MultipleInventoryTransactionAndDetail)
    End Function

    ''' <summary>
    ''' Core path for every posting here: it checks the required values, assigns this warehouse as
    ''' the transaction's WarehouseID, and returns whatever transaction the data service returns.
    ''' </summary>
    Public Function ExecuteInventoryTransaction(InventoryTransaction As InventoryTransaction, InventoryTransactionDetail As InventoryTransactionDetail, Optional DoNotModifyOnHand As Nullable(Of Boolean) = False) As InventoryTransaction
        If InventoryTransaction Is Nothing Then Throw New Exception("InventoryTransaction is required, but was not found.")
        If InventoryTransactionDetail Is Nothing Then Throw New Exception("InventoryTransactionDetail is required, but was not found.")
        ' Equality with Nothing means the type's default value, so for a numeric ItemID or
        ' Quantity a value of 0 is treated as absent.
        If InventoryTransaction.ItemID = Nothing Then Throw New Exception("InventoryTransaction.ItemID is required, but was not found.")
        If InventoryTransactionDetail.Quantity = Nothing Then Throw New Exception("InventoryTransactionDetail.Quantity is required, but was not found.")
        If ID = Nothing Then Throw New Exception("Warehouse.ID is required, but was not found.")
        ' This overwrites any WarehouseID the caller set, so transactions are always recorded
        ' against this warehouse.
        InventoryTransaction.WarehouseID = Me.ID

        ' The flag is nullable so that an explicit Nothing from a caller is treated the same as
        ' False.
        If DoNotModifyOnHand.HasValue Then
            Return DataServicesFactory.GetInventoryDataservice.WareHouseInventoryTransactionDataService(InventoryTransaction, InventoryTransactionDetail, DoNotModifyOnHand.Value)
        Else
            Return DataServicesFactory.GetInventoryDataservice.WareHouseInventoryTransactionDataService(InventoryTransaction, InventoryTransactionDetail, False)
        End If
    End Function
    ''' <summary>
    ''' Convenience overload that builds a transaction and detail from plain values. It is private,
    ''' so public callers must build the objects themselves.
    ''' </summary>
    Private Function ExecuteInventoryTransaction(ProductID As Integer, ItemID As Integer, TransactionTypeID As TransactionTypes, Quantity As Integer, Optional DoNotChangeOnHand As Boolean = False) As InventoryTransaction
        Dim InventoryTransaction As New InventoryTransaction() With {
            .ItemID = ItemID,
            .ctTransactionTypeID = TransactionTypeID
        }

        Dim InventoryTransactionDetail As New InventoryTransactionDetail() With {
            .Quantity = Quantity
        }

        ' The first two arguments are objects, so this call resolves to the public overload above,
        ' which performs the validation and the data service call.
        Return ExecuteInventoryTransaction(InventoryTransaction, InventoryTransactionDetail, DoNotChangeOnHand)
    End Function

    ''' <summary>
    ''' Some products, like formula, have substitutes by design.  When Formula is issued, we KNOW that it took formula as well as formula in lieu.
    ''' To record this behavior we do two inventory transactions - Return, Issue
    ''' This matches the UI by three actions. 1. User knows we are out - so scans the substitute item in on the UI.  By scanning the replacement, the product dialog
    ''' is triggered 2. The product dialog for substitute (formula in lieu) asks for an issuance (return formula) and makes two inv transactions.  3. The user will then
    ''' possibly have to issue the actual product (formula) using the product dialog again, but we should not replace the item with itself.
    ''' </summary>
    ''' <param name="ProductID"></param>
    ''' <param name="quantity"></param>
    ''' <returns></returns>
    Public Function FormulaReturn(ProductID As Integer, ItemID As Integer, quantity As Integer) As InventoryTransaction
        ' The credit is posted first and its result discarded; if it throws, the debit is never
        ' posted. Only the second, Issue_Debit transaction is returned.
        ExecuteInventoryTransaction(ProductID, ItemID, TransactionTypes.Issue_Credit, quantity)
        Return ExecuteInventoryTransaction(ProductID, ItemID, TransactionTypes.Issue_Debit, quantity)
    End Function
    Public Function IssueProductFromInventory(ProductID As Integer, Quantity As Integer, TransactionType As TransactionTypes) As Boolean
        Dim ToInventoryTransaction As InventoryTransaction = Nothing

        Dim WIC As Item

        ' Candidate items for the product; only the first one is ever used.
        Dim WICIssued As IList(Of Item) = Item.GetItems(ProductID)

        ' With no items (Nothing or an empty list) no transaction is posted and the method returns
        ' False.
        If Not WICIssued Is Nothing AndAlso WICIssued.Count <> 0 Then

            ' Fetches the list a second time and takes index 0; the result is assumed to match the
            ' list checked above.
            WIC = Item.GetItems(ProductID)(0)

            ToInventoryTransaction = ExecuteInventoryTransaction(ProductID, WIC.ID, TransactionType, Quantity)
        End If

        ' True only when the data service returned a transaction. For example, product 12 with two
        ' items issues from the first item only and returns True.
        Return If(ToInventoryTransaction Is Nothing, False, True)
    End Function

    Public Function IssueBreastPump(bpContact As BreastPumpIssuanceContact,
                                    Transactiontype As Lookup.TransactionType,
                                    IndividualID As Integer,
                                    ItemID As Integer,
                                    ExpectedReturnDate As Nullable(Of Date),
                                    Quantity As Integer,
                                    Optional IsIssued As Boolean = False) As Integer


        ' The item supplies the ProductID for the inventory search and the reservation. FamilyID
        ' is resolved from the individual before branching, because both the issuance and the
        ' cleanup delete need it.
        Dim BP As Item = Item.GetItem(ItemID)
        Dim FamilyID As Integer = Family.GetFamilyByIndividualId(IndividualID).ID
        Dim ReturnTransaction As InventoryTransaction = Nothing
        ' Only the transaction type IDs listed in the cases post anything; any other type leaves
        ' ReturnTransaction as Nothing, and the method returns 0.
        Select Case Transactiontype.ID
            Case 1, 7

                'Issue full amount
                ReturnTransaction = IssueItemFromInventory(ItemID, Quantity, FamilyID, IndividualID, ExpectedReturnDate, Nothing)

                ' After the issue, the item is looked up in this warehouse's inventory for its
                ' product to read how much of it now counts as issued.
                Dim cr As New ProductInventorySearchCriteria With {
                    .IsAllLocation = False,
                    .IsSerialized = False,
                    .NotIsSerialized = False,
                    .IsBothSearchType = True,
                    .ProductID = BP.ProductID,
                    .WarehouseID = ID,
                    .ItemID = ItemID
                }
                Dim results As List(Of ProductInventorySearchResult) = ProductInventorySearchResult.SearchProductInventoriesAndItems(cr)
                If results.Count > 0 Then
                    If results(0).ItemSearchResults.Count > 0 Then
                        ' When the first matching item reports more than one unit issued, the
                        ' transaction for this family, individual, warehouse, product and item is
                        ' deleted. The method then returns 0 without saving the contact.
                        If results(0).ItemSearchResults(0).ItemQuantityIssued > 1 Then
                            DataServicesFactory.GetInventoryDataservice().DeleteInventoryTransaction(FamilyID,
                                                                IndividualID,
                                                                ID,
                                                                BP.ProductID,
                                                                ItemID)
                            Return 0
                        End If
                    End If
                End If

            Case 2

                ' IsIssued is passed as the flag that stops the data service from changing on-hand
                ' quantity for this reservation.
                ReturnTransaction = ExecuteInventoryTransaction(BP.ProductID, ItemID, TransactionTypes.Reserved, Quantity, IsIssued)
                If Not ReturnTransaction Is Nothing Then

                    ' The reservation is recorded as an issuance linked to the new transaction's
                    ' ID, with the issue date set to the application's current time.
                    Dim pi As New ProductItemIssuance()
                    pi.ItemID = ItemID
                    pi.FamilyID = FamilyID
                    pi.IndividualID = IndividualID
                    pi.Quantity = Quantity
                    pi.IssuedDate = TormevoDateTime.Now
                    pi.ExpectedReturnDate = ExpectedReturnDate
                    pi.InventoryTransactionID = ReturnTransaction.ID
                    ProductItemIssuance.InsertOrUpdateProductItemIssuance(pi)
                End If
        End Select
        ' The result is the value from saving the contact, which is stamped with the transaction
        ' ID. Without a contact, or without a transaction, the method returns 0.
        If Not ReturnTransaction Is Nothing Then
            If Not bpContact Is Nothing Then
                bpContact.InventoryTransactionID = ReturnTransaction.ID
                Return bpContact.AddorUpdateBreastPumpIssuanceContact(IndividualID)
            End If
        Else
            Return 0
        End If
        Return 0
    End Function

    Public Function ReturnBreastPumpToInventory(Transactiontype As Lookup.TransactionType, Item As Item, Quantity As Integer, IsReturningToInventory As Boolean, ActualReturnDate As Nullable(Of Date)) As InventoryTransaction

        ' An Issue_Credit for the returned quantity is posted first in every case, with
        ' IsReturningToInventory as the flag that leaves on-hand unchanged. Its result is not
        ' kept.
        ExecuteInventoryTransaction(Item.ProductID, Item.ID, TransactionTypes.Issue_Credit, Quantity, IsReturningToInventory)
        If ActualReturnDate.HasValue Then
            ' The return date is written only to an existing issuance for the item, one with a
            ' positive ID; if none is found, this step is skipped.
            Dim pii As ProductItemIssuance = ProductItemIssuance.GetProductItemIssuanceByItemID(Item.ID)
            If Not pii Is Nothing AndAlso pii.ID > 0 Then
                pii.ActualReturnDate = ActualReturnDate.Value
                ProductItemIssuance.InsertOrUpdateProductItemIssuance(pii)
            End If
        End If

        ' The transaction type decides the follow-up posting. For any type other than those
        ' listed, the credit above stands alone and Nothing is returned.
        Select Case Transactiontype.ID
            Case 7, 18 'Transaction was Reserve, then they want to Issue it.
                Return ExecuteInventoryTransaction(Item.ProductID, Item.ID, TransactionTypes.Issue_Debit, Quantity)
            Case 2
                Return ExecuteInventoryTransaction(Item.ProductID, Item.ID, TransactionTypes.Reserved, Quantity)
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Posts an Issue_Credit for the item's product, passing ReturningToReserved as the flag that
    ''' leaves on-hand unchanged.
    ''' </summary>
    Public Function ReturnItemFromIssuedToAvailable(ItemID As Integer, Quantity As Integer, ReturningToReserved As Boolean) As InventoryTransaction
        Dim ReturnInventoryTransaction As InventoryTransaction
        Dim returnedItem As Item = Item.GetItem(ItemID)
        ReturnInventoryTransaction = ExecuteInventoryTransaction(returnedItem.ProductID, ItemID, TransactionTypes.Issue_Credit, Quantity, ReturningToReserved)
        Return ReturnInventoryTransaction
    End Function
    ''' <summary>
    ''' Posts a Reservation_Cancelled transaction and returns it.
    ''' </summary>
    Public Function CancelReservation(ItemID As Integer, Quantity As Integer, GoingBackToIssued As Boolean) As InventoryTransaction
        Dim CancelReservationTransaction As InventoryTransaction
        Dim reservedItem As Item = Item.GetItem(ItemID)
        Dim reservedProduct As Product = Product.GetProduct(reservedItem.ProductID)
        ' GoingBackToIssued is forwarded as the flag that keeps on-hand quantity unchanged for the
        ' cancel.
        CancelReservationTransaction = ExecuteInventoryTransaction(reservedItem.ProductID, ItemID, TransactionTypes.Reservation_Cancelled, Quantity, GoingBackToIssued)

        ' For non-serialized products, the cancel is followed by a type
        ' Inventory_Debit record that does not modify on-hand. Only the
        ' cancel transaction is returned.
        If Not reservedProduct.ProductType.IsSerialized Then
            ExecuteInventoryTransaction(reservedItem.ProductID, ItemID, TransactionTypes.Inventory_Debit, Quantity, True)
        End If

        Return CancelReservationTransaction
    End Function

    ''' <summary>
    ''' Adds one unit to the on-hand quantity of the first inventory record returned for the
    ''' product, but only for the product type with ID 3. The record is not filtered by warehouse in
    ''' this call.
    ''' </summary>
    Public Shared Sub AdjustMultiUserPumpInventory(ProductType As ProductType, ProductID As Integer)

        Dim NewProductInventory As New ProductInventory
        ' The record is read by index 0, so a product with no inventory records throws here. This
        ' read happens before the type check.
        NewProductInventory = ProductInventory.GetProductInventories(ProductID)(0)
        If ProductType.ID = 3 Then
            ' The increment is a single unit regardless of any other quantity. For example,
            ' on-hand 4 becomes 5 and is then saved.
            NewProductInventory.QuantityOnHand = NewProductInventory.QuantityOnHand + 1
            ProductInventory.SaveOrUpdateProductInventory(NewProductInventory)
        End If


    End Sub

    ''' <summary>
    ''' Same adjustment as the multi-user pump method, applied only for the product type with ID 5;
    ''' it reads no state from this instance.
    ''' </summary>
    Public Sub AdjustEBTCardInventory(ProductType As ProductType, ProductID As Integer)

        Dim NewProductInventory As New ProductInventory
        ' The first inventory record is read even when the type does not match, so an empty result
        ' throws before the check.
        NewProductInventory = ProductInventory.GetProductInventories(ProductID)(0)
        If ProductType.ID = 5 Then
            NewProductInventory.QuantityOnHand = NewProductInventory.QuantityOnHand + 1
            ProductInventory.SaveOrUpdateProductInventory(NewProductInventory)
        End If
    End Sub

    ''' <summary>
    ''' Issues the requested quantity by drawing from this warehouse's items of the product in the
    ''' order the search returns them. It returns how many units were actually issued.
    ''' </summary>
    Public Function IssueBreastPumpSupplies(ProductID As Integer, Quantity As Integer,
                                            IndividualID As Integer) As Integer
        Dim IssueInventoryTransaction As InventoryTransaction
        Dim pis As New ProductInventorySearchResult With {
            .ProductID = ProductID,
            .WarehouseID = ID
        }
        ' Loads the item-level results for the product and warehouse set on the search object; the
        ' loop reads ItemSearchResults.
        pis.GetItems(1)
        Dim tempQty As Integer
        Dim tempTotalIssued As Integer = 0
        For Each i As ProductInventoryItemSearchResult In pis.ItemSearchResults
            tempQty = i.QuantityOnHand
            ' Stops once the running total reaches the request. Each item contributes at most its
            ' on-hand quantity or the remaining need, whichever is smaller.
            If tempTotalIssued < Quantity Then
                ' Example: a request of 5 against items with 3 and 4 on hand issues 3, then min(4,
                ' 2) = 2, and exits on the third item with a total of 5.
                If tempQty > (Quantity - tempTotalIssued) Then
                    tempQty = Quantity - tempTotalIssued
                End If

                ' Each draw is a separate issuance, and the family is looked up again for every
                ' item.
                IssueInventoryTransaction = IssueItemFromInventory(i.ItemID,
                                                                   tempQty,
                                                                   Family.GetFamilyByIndividualId(IndividualID).ID,
                                                                   IndividualID,
                                                                   Nothing,
                                                                   Nothing)
                tempTotalIssued = tempTotalIssued + tempQty
            Else
                Exit For
            End If
        Next i
        ' If stock runs short the total is less than requested, for example 3 when only one item
        ' with 3 on hand exists; callers must compare.
        Return tempTotalIssued
    End Function


    ''' <summary>
    ''' Posts a Transfer_Debit of exactly one unit for the card item.
    ''' </summary>
    Public Function IssueIDCard(ItemID As Integer) As InventoryTransaction

        Dim cardItem As New Item
        cardItem = Item.GetItem(ItemID)
        Dim TransferInventoryTransaction As InventoryTransaction
        TransferInventoryTransaction = ExecuteInventoryTransaction(cardItem.ProductID, ItemID, TransactionTypes.Transfer_Debit, 1)
        Return TransferInventoryTransaction
    End Function


    ''' <summary>
    ''' Posts a Deactivate_Debit of exactly one unit for the card item.
    ''' </summary>
    Public Function DeactivateIDCard(ItemID As Integer) As InventoryTransaction

        Dim cardItem As New Item
        cardItem = Item.GetItem(ItemID)
        Dim DeactivateInventoryTransaction As InventoryTransaction
        DeactivateInventoryTransaction = ExecuteInventoryTransaction(cardItem.ProductID, ItemID, TransactionTypes.Deactivate_Debit, 1)
        Return DeactivateInventoryTransaction
    End Function

    ''' <summary>
    ''' Adds stock with no source transaction, posting an Inventory_Debit, the type this class uses
    ''' when adding units to inventory.
    ''' </summary>
    Public Function AddItemToInventoryFromNoWhere(ProductID As Integer, ItemID As Integer, Quantity As Integer) As InventoryTransaction
        If ID = 0 Then Throw New Exception("Warehouse ID cannot be 0 to add an item to its inventory.")
        ' The duplicate check applies only to serialized products; for non-serialized products it
        ' returns False, so any quantity is added.
        If (Not CheckSerializedExistsInCurrentInventory(ProductID, ItemID, False)) Then
            Return ExecuteInventoryTransaction(ProductID, ItemID, TransactionTypes.Inventory_Debit, Quantity)
        Else
            ' A serialized item already present in the search results cannot be added a second
            ' time.
            Throw New Exception("Item already exists in CURRENT inventory.")
        End If
    End Function

    ''' <summary>
    ''' Same posting as AddItemToInventoryFromNoWhere but without the existence check, so callers
    ''' must have verified the item themselves.
    ''' </summary>
    Public Function AddSerializeCheckedItemToInventoryFromNoWhere(ProductID As Integer, ItemID As Integer, Quantity As Integer) As InventoryTransaction
        If ID = 0 Then Throw New Exception("Warehouse ID cannot be 0 to add an item to its inventory.")
        Try
            Return ExecuteInventoryTransaction(ProductID, ItemID, TransactionTypes.Inventory_Debit, Quantity)


        Catch ex As Exception
            ' The failure is rethrown as a plain Exception carrying only the original message.
            Throw New Exception(ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Receives stock against an order directly into inventory. The order's transaction set groups
    ''' the new transaction with the others for that order.
    ''' </summary>
    Public Function AddItemToInventoryFromOrder(ProductID As Integer, ItemID As Integer, Quantity As Integer, InventoryTransferRequestID As Integer, Optional IsSerialized As Boolean = False, Optional manufacturerSlNo As ULong = 0) As InventoryTransaction
        If ID = 0 Then Throw New Exception("Warehouse ID cannot be 0 to add an item to its inventory.")
        Dim InventoryTransaction As New InventoryTransaction()
        Dim AddItemInventoryTransactionDetail As New InventoryTransactionDetail()

        ' A transaction set must already exist for the request ID, because its ID is read below.
        Dim ts As InventoryTransactionSet = InventoryTransactionSet.GetInventoryTransactionSetByOrderId(InventoryTransferRequestID)

        ' On-order is reduced before the posting, so if the posting throws, the on-order reduction
        ' has already been saved.
        DecrementProductInventory(ProductID, Quantity)

        InventoryTransaction.InventoryTransactionSetID = ts.ID
        InventoryTransaction.ItemID = ItemID
        AddItemInventoryTransactionDetail.Quantity = Quantity
        InventoryTransaction.ctTransactionTypeID = TransactionTypes.Inventory_Debit

        Return ExecuteInventoryTransaction(InventoryTransaction, AddItemInventoryTransactionDetail)
    End Function
    ''' <summary>
    ''' Receives ordered stock onto the dock rather than into inventory, reducing on-order and
    ''' posting a ReceivedAtDock_Debit.
    ''' </summary>
    Public Function AddItemToAtDockFromOrder(ProductID As Integer, ItemID As Integer, Quantity As Integer, InventoryTransferRequestID As Integer) As InventoryTransaction
        If ID = 0 Then Throw New Exception("Warehouse ID cannot be 0 to AddItemToAtDockFromOrder.")


        ' For serialized products, an item already found in inventory is rejected before on-order
        ' is touched.
        If (Not CheckSerializedExistsInCurrentInventory(ProductID, ItemID)) Then
            DecrementProductInventory(ProductID, Quantity)
            Return ExecuteInventoryTransaction(ProductID, ItemID, TransactionTypes.ReceivedAtDock_Debit, Quantity)
        Else
            Throw New Exception("Item already exists in CURRENT inventory.")
        End If
    End Function

    ''' <summary>
    ''' Moves stock from the dock into inventory as a pair of transactions, and returns the
    ''' Inventory_Debit.
    ''' </summary>
    Public Function AddItemToInventoryFromDock(ProductID As Integer, ItemID As Integer, Quantity As Integer) As InventoryTransaction
        If ID = 0 Then Throw New Exception("Warehouse ID cannot be 0 to add an item to its inventory.")

        If (Not CheckSerializedExistsInCurrentInventory(ProductID, ItemID, False)) Then
            ' The dock credit is posted first; if the inventory debit then fails, the dock credit
            ' stays recorded.
            ExecuteInventoryTransaction(ProductID, ItemID, TransactionTypes.ReceivedAtDock_Credit, Quantity)
            Return ExecuteInventoryTransaction(ProductID, ItemID, TransactionTypes.Inventory_Debit, Quantity)
        Else
            Throw New Exception("Item already exists in CURRENT inventory.")
        End If
    End Function

    ''' <summary>
    ''' Deactivates stock as two postings: a Deactivate_Debit carrying the dispose reason and
    ''' comment thread, then an Inventory_Credit for the same quantity. The second posting is
    ''' returned.
    ''' </summary>
    Public Function DeactivateItemInInventory(ItemID As Integer, Quantity As Integer, lkDisposeReasonID As Nullable(Of Integer), CommentThreadID As Nullable(Of Integer), Optional DoNotModifyOnHand As Boolean = False) As InventoryTransaction
        If ID = 0 Then Throw New Exception("Warehouse ID cannot be 0 to deactive an item in its inventory.")
        Dim InventoryTransaction As New InventoryTransaction()
        Dim DeactivateItemInventoryTransactionDetail As New InventoryTransactionDetail()
        InventoryTransaction.ItemID = ItemID
        InventoryTransaction.ctTransactionTypeID = TransactionTypes.Deactivate_Debit
        DeactivateItemInventoryTransactionDetail.Quantity = Quantity
        DeactivateItemInventoryTransactionDetail.lkDisposeReasonID = lkDisposeReasonID
        DeactivateItemInventoryTransactionDetail.CommentThreadID = CommentThreadID
        ' The first posting's result is not kept; only its side effect in the data service
        ' matters.
        ExecuteInventoryTransaction(InventoryTransaction, DeactivateItemInventoryTransactionDetail)


        ' Fresh objects are built because the first transaction object was already stamped and
        ' sent.
        InventoryTransaction = New InventoryTransaction
        DeactivateItemInventoryTransactionDetail = New InventoryTransactionDetail
        InventoryTransaction.ItemID = ItemID

        DeactivateItemInventoryTransactionDetail.Quantity = Quantity
        InventoryTransaction.ctTransactionTypeID = TransactionTypes.Inventory_Credit
        Return ExecuteInventoryTransaction(InventoryTransaction, DeactivateItemInventoryTransactionDetail)
    End Function

    ''' <summary>
    ''' Issues an item to a family or individual and records a ProductItemIssuance for it.
    ''' Serialized and non-serialized products follow different paths, and the warehouse ID must be
    ''' nonzero.
    ''' </summary>
    Public Function IssueItemFromInventory(ItemID As Integer, Quantity As Integer, FamilyID As Integer, IndividualID As Integer, ExpectedReturnDate As Nullable(Of Date), CommentThreadID As Nullable(Of Integer)) As InventoryTransaction

        If ID = 0 Then Throw New Exception("Warehouse ID cannot be 0 to issue an item from its inventory.")
        Dim InventoryTransaction As New InventoryTransaction()
        Dim IssueItemInventoryTransactionDetail As New InventoryTransactionDetail()
        Dim pi As New ProductItemIssuance()

        Dim ToIssueItem As Item = Item.GetItem(ItemID)
        Dim ToIssueProduct As Product = Product.GetProduct(ToIssueItem.ProductID)
        Dim ProductType As ProductType = ProductType.GetProductTypeByEnum(ToIssueProduct.ProductTypeID)

        ' The product type name is matched case-insensitively, so any type whose name contains
        ' that phrase also consumes a pending food instrument.
        If ProductType.Name.ToUpper.Contains("FORMULA IN LIEU") Then
            ' Find a FI to deduct a FIL 
            Dim AllFI As List(Of FoodInstrument) = DataServicesFactory.GetFoodDataService().GetAllFoodInstrumentsBySearchCriteria(FamilyID, Nothing, Nothing, Nothing, Nothing, Nothing)
            ' Only the family's food instruments in the Pending creation status are candidates.
            Dim VerifiedFI As List(Of FoodInstrument) = AllFI.Where(Function(_FI) _FI.ctFICreationStatusID = CInt(Lookup.FICreationStatusEnum.Pending)).ToList
            For Each _FI As FoodInstrument In VerifiedFI
                _FI.FoodInstrumentDetails = FoodIssuance.GetFoodInstrumentDetails(_FI.ID)
            Next

            ' A candidate qualifies when any of its details has a subcategory description exactly
            ' equal to the product's name.
            Dim FIwithFormulaORFIL = VerifiedFI.
                Where(Function(_FI) _FI.FoodInstrumentDetails.Where(Function(_FID) _FID.FoodSubCategoryDescription = ToIssueProduct.Name).Count > 0) ' Filter anything with ProdSubCat = Formula In Lieu
            ' When several qualify, the one with the highest ID is chosen.
            Dim FIwithFormula As FoodInstrument = FIwithFormulaORFIL.OrderByDescending(Function(_FI) _FI.ID).FirstOrDefault
            'before using FI, we marked it as issued
            If FIwithFormula IsNot Nothing Then
                FIwithFormula.ctFICreationStatusID = Lookup.FICreationStatusEnum.Issued
                ' The chosen food instrument is saved as Issued before any inventory posting. With
                ' no match, nothing is marked and issuing still continues.
                FIwithFormula.Save(0D)
            End If
        End If

        If ProductType.IsSerialized Then

            pi.ItemID = ItemID
            ' A family or individual ID of zero or less is stored as Nothing rather than as a
            ' number.
            If FamilyID > 0 Then
                pi.FamilyID = FamilyID
            Else
                pi.FamilyID = Nothing
            End If
            If IndividualID > 0 Then
                pi.IndividualID = IndividualID
            Else
                pi.IndividualID = Nothing
            End If
            pi.Quantity = Quantity
            pi.IssuedDate = TormevoDateTime.Now
            pi.ExpectedReturnDate = ExpectedReturnDate
            pi.CommentThreadID = CommentThreadID

            'SERIAL - Will be using with InventoryTransactionDetail
            Dim its As New InventoryTransactionSet
            ' The set is saved first so that its ID exists for the transaction. Once the
            ' transaction and the issuance are saved, the set is saved again with the issuance ID,
            ' making the links circular.
            its = InventoryTransactionSet.InsertOrUpdateInventoryTransactionSet(its) 'Need to save first to return ID

            ' For types whose name contains this phrase, the new transaction takes the ID of the
            ' first existing transaction for the item instead of starting with a fresh one.
            If ProductType.Name.ToLower.Contains("farmers market") Then
                Dim InventoryToUpdate = InventoryTransaction.GetInventoryTransactionByItemID(ItemID).FirstOrDefault
                If Not InventoryToUpdate Is Nothing Then
                    InventoryTransaction.ID = InventoryToUpdate.ID
                End If
            End If

            InventoryTransaction.ItemID = ItemID
            InventoryTransaction.ctTransactionTypeID = TransactionTypes.Issue_Debit ' Transfer (Serialized items transfer to the client and on the backend we mark item as issued)
            InventoryTransaction.InventoryTransactionSetID = its.ID '20160824 added inventorytranasctionSetID to fix >1 issuance from the same IT
            IssueItemInventoryTransactionDetail.Quantity = Quantity

            ' The posted transaction replaces the local object, so the ID recorded on the issuance
            ' comes from the data service.
            InventoryTransaction = ExecuteInventoryTransaction(InventoryTransaction, IssueItemInventoryTransactionDetail)
            If Not ProductType.IsSerialized Then
                DeactivateItemInInventory(ItemID, Quantity, Nothing, Nothing, True)
            End If

            pi.InventoryTransactionID = InventoryTransaction.ID
            ' The issuance is saved and reloaded to obtain its ID, which is then stored back on
            ' the transaction set.
            pi = ProductItemIssuance.InsertOrUpdateProductItemIssuance(pi) 'Need to save first to return ID

            its.ProductItemIssuanceID = pi.ID
            InventoryTransactionSet.InsertOrUpdateInventoryTransactionSet(its)

        Else  'NOT SERIALiZED
            ' Non-serialized stock is issued through a fresh item record (ID 0) that copies the
            ' original item's name, product, serial numbers and expiration date.
            Dim NewItemId = DataServicesFactory.GetInventoryDataservice().AddOrUpdateItem(
                New Tormevo.Model.Item With {.ID = 0,
                .Name = ToIssueItem.Name,
                .ProductID = ToIssueItem.ProductID,
                .WICSerialNumber = ToIssueItem.WICSerialNumber,
                .ManufacturerSerialNumber = ToIssueItem.ManufacturerSerialNumber,
                .ManufacturerExpirationDate = ToIssueItem.ManufacturerExpirationDate})

            ' The clone's ID set here is later overwritten with the original ItemID before the
            ' issuance is saved.
            pi.ItemID = NewItemId
            pi.FamilyID = FamilyID
            pi.Quantity = Quantity
            pi.IssuedDate = TormevoDateTime.Now
            pi.CommentThreadID = Nothing
            ' The clone is first added to inventory; for a non-serialized product the existence
            ' check never rejects it.
            AddItemToInventoryFromNoWhere(ToIssueItem.ProductID, NewItemId, Quantity)
            InventoryTransaction = New InventoryTransaction With {
                .ItemID = NewItemId,
                .ctTransactionTypeID = TransactionTypes.Inventory_Credit, ' issue out of inventory
                .TransactionDatetime = TormevoDateTime.Now,
                .WarehouseID = Me.ID
            }

            IssueItemInventoryTransactionDetail = New InventoryTransactionDetail With {
                .Quantity = Quantity,
                .InventoryTransactionID = InventoryTransaction.ID,
                .ItemID = NewItemId
            }
            ' Takes the clone back out of inventory with an Inventory_Credit.
            ExecuteInventoryTransaction(InventoryTransaction, IssueItemInventoryTransactionDetail)

            InventoryTransaction = New InventoryTransaction With {
                    .ItemID = NewItemId,
                    .ctTransactionTypeID = TransactionTypes.Issue_Debit, ' transfer into client hand
                    .TransactionDatetime = TormevoDateTime.Now,
                    .WarehouseID = Me.ID
                }
            IssueItemInventoryTransactionDetail = New InventoryTransactionDetail With {
                    .Quantity = Quantity,
                    .InventoryTransactionID = InventoryTransaction.ID,
                    .ItemID = InventoryTransaction.ItemID
                }

            ' The Issue_Debit to the client is posted with on-hand left unchanged, and its result
            ' supplies the issuance's transaction ID.
            InventoryTransaction = ExecuteInventoryTransaction(InventoryTransaction, IssueItemInventoryTransactionDetail, True)

            'BELOW IS PRETTY MUCH ALL COPY AND PASTE FROM BY ABOVE SERIAL IF STATEMENT FOR THE SLIGHTLY CUSTOM NON-SERIAL ADD ITEM NEEDS
            pi.ItemID = ItemID

            ' The family and individual rules are the same as in the serialized path: values of
            ' zero or less are stored as Nothing.
            If FamilyID > 0 Then
                pi.FamilyID = FamilyID
            Else
                pi.FamilyID = Nothing
            End If
            If IndividualID > 0 Then
                pi.IndividualID = IndividualID
            Else
                pi.IndividualID = Nothing
            End If
            pi.Quantity = Quantity
            pi.IssuedDate = TormevoDateTime.Now
            pi.ExpectedReturnDate = ExpectedReturnDate
            pi.CommentThreadID = CommentThreadID

            ' Same set, issuance and set update order as the serialized path, so the set ends up
            ' pointing at the issuance.
            Dim its As New InventoryTransactionSet
            its = InventoryTransactionSet.InsertOrUpdateInventoryTransactionSet(its)

            pi.InventoryTransactionID = InventoryTransaction.ID
            pi = ProductItemIssuance.InsertOrUpdateProductItemIssuance(pi)

            its.ProductItemIssuanceID = pi.ID
            InventoryTransactionSet.InsertOrUpdateInventoryTransactionSet(its)

            ' A Deactivate_Debit for the clone follows. The object built here is what the method
            ' returns for non-serialized products; the data service's result at the next posting
            ' is not kept.
            InventoryTransaction = New InventoryTransaction With {
                .ItemID = NewItemId,
                .ctTransactionTypeID = TransactionTypes.Deactivate_Debit, ' Make sure it removes the product
                .TransactionDatetime = TormevoDateTime.Now,
                .WarehouseID = Me.ID
            }

            Dim DeactivateItemInventoryTransactionDetail As New InventoryTransactionDetail With {
                .Quantity = Quantity,
                .InventoryTransactionID = InventoryTransaction.ID,
                .ItemID = InventoryTransaction.ItemID}
            ExecuteInventoryTransaction(InventoryTransaction, DeactivateItemInventoryTransactionDetail)

            ' The original item is deactivated as well, adding its own Deactivate_Debit and
            ' Inventory_Credit for the same quantity.
            DeactivateItemInInventory(ItemID, Quantity, Nothing, Nothing, False)
        End If

        Return InventoryTransaction
    End Function

    ''' <summary>
    ''' Reserves an item for a family. Serialized products reserve the item itself, while
    ''' non-serialized products reserve a cloned item and credit the original out of inventory.
    ''' </summary>
    Public Function ReserveItemFromInventory(ItemID As Integer, Quantity As Integer, FamilyID As Integer, CommentThreadID As Nullable(Of Integer), Optional IsIssuedSerial As Boolean = False) As InventoryTransaction
        If ID = 0 Then Throw New Exception("Warehouse ID cannot be 0 to reserve an item from its inventory.")
        Dim InventoryTransaction As New InventoryTransaction()
        Dim ReserveItemInventoryTransactionDetail As New InventoryTransactionDetail()
        Dim pi As New ProductItemIssuance()

        ' The product type is found through item, then product, then type; a missing item or
        ' product throws here.
        Dim ProductType As ProductType = ProductType.GetProductTypeByEnum(Product.GetProduct(Item.GetItem(ItemID).ProductID).ProductTypeID)

        If ProductType.IsSerialized Then

            pi.ItemID = ItemID
            pi.FamilyID = FamilyID

            pi.Quantity = Quantity
            pi.IssuedDate = TormevoDateTime.Now
            pi.CommentThreadID = CommentThreadID

            'SERIAL - Will be using with InventoryTransactionDetail
            Dim its As New InventoryTransactionSet
            its = InventoryTransactionSet.InsertOrUpdateInventoryTransactionSet(its) 'Need to save first to return ID

            InventoryTransaction.ItemID = ItemID
            InventoryTransaction.ctTransactionTypeID = TransactionTypes.Reserved ' Reserve
            InventoryTransaction.InventoryTransactionSetID = its.ID

            ReserveItemInventoryTransactionDetail.Quantity = Quantity
            ' IsIssuedSerial becomes the flag that leaves on-hand unchanged for the reservation.
            InventoryTransaction = ExecuteInventoryTransaction(InventoryTransaction, ReserveItemInventoryTransactionDetail, IsIssuedSerial)

            pi.InventoryTransactionID = InventoryTransaction.ID
            pi = ProductItemIssuance.InsertOrUpdateProductItemIssuance(pi) 'Need to save first to return ID

            its.ProductItemIssuanceID = pi.ID
            InventoryTransactionSet.InsertOrUpdateInventoryTransactionSet(its)

        Else  'NOT SERIALiZED
            Dim item1 As Item = Item.GetItem(ItemID)
            ' As in issuing, a fresh item record copying the original's fields receives the
            ' reservation.
            Dim NewItemId = DataServicesFactory.GetInventoryDataservice().AddOrUpdateItem(New Tormevo.Model.Item With {.ID = 0,
                .Name = item1.Name,
                .ProductID = item1.ProductID,
                .WICSerialNumber = item1.WICSerialNumber,
                .ManufacturerSerialNumber = item1.ManufacturerSerialNumber,
                .ManufacturerExpirationDate = item1.ManufacturerExpirationDate})

            pi.ItemID = NewItemId
            pi.FamilyID = FamilyID
            pi.Quantity = Quantity
            pi.IssuedDate = TormevoDateTime.Now
            pi.CommentThreadID = CommentThreadID

            Dim its As New InventoryTransactionSet
            its = InventoryTransactionSet.InsertOrUpdateInventoryTransactionSet(its) 'Need to save first to return ID
            InventoryTransaction.ItemID = NewItemId
            InventoryTransaction.ctTransactionTypeID = TransactionTypes.Reserved ' Reserve
            InventoryTransaction.InventoryTransactionSetID = its.ID
            ReserveItemInventoryTransactionDetail.Quantity = Quantity

            ' The clone's reservation is posted with on-hand left unchanged, then linked through
            ' the set and the issuance in the usual order.
            InventoryTransaction = ExecuteInventoryTransaction(InventoryTransaction, ReserveItemInventoryTransactionDetail, True)
            pi.InventoryTransactionID = InventoryTransaction.ID
            pi = ProductItemIssuance.InsertOrUpdateProductItemIssuance(pi) 'Need to save first to return ID
            its.ProductItemIssuanceID = pi.ID
            InventoryTransactionSet.InsertOrUpdateInventoryTransactionSet(its)

            ' A second, separate transaction set groups the original item's Inventory_Credit,
            ' which is not linked to any issuance.
            its = New InventoryTransactionSet
            its = InventoryTransactionSet.InsertOrUpdateInventoryTransactionSet(its) 'Need to save first to return ID
            InventoryTransaction = New InventoryTransaction
            InventoryTransaction.ItemID = ItemID
            InventoryTransaction.ctTransactionTypeID = TransactionTypes.Inventory_Credit
            InventoryTransaction.InventoryTransactionSetID = its.ID
            ReserveItemInventoryTransactionDetail.Quantity = Quantity
            ' The same detail object is reused with the same quantity. For non-serialized
            ' products, this credit is the transaction the method returns.
            InventoryTransaction = ExecuteInventoryTransaction(InventoryTransaction, ReserveItemInventoryTransactionDetail, True)

        End If

        Return InventoryTransaction
    End Function


    ''' <summary>
    ''' Returns stock from a recorded issuance. The item comes from the issuance, not from the
    ''' caller, and the issuance is updated with the actual return date.
    ''' </summary>
    Public Function ReturnItemFromIssuanceToInventory(ProductItemIssuanceID As Integer, Quantity As Integer, ActualReturnDate As Date, lkInventoryReturnStatusID As Nullable(Of Integer), CommentThreadID As Nullable(Of Integer), ReturnToReservation As Boolean) As InventoryTransaction
        If ID = 0 Then Throw New Exception("Warehouse ID cannot be 0 to return an item to its inventory.")
        Dim PI As ProductItemIssuance = Model.ProductItemIssuance.GetProductItemIssuance(ProductItemIssuanceID)
        ' A missing issuance, or one with ID 0, stops the return before any posting.
        If PI Is Nothing OrElse PI.ID = 0 Then Throw New Exception("Tried to return Inventory Item, but couldn't not find the required ProductInventoryIssuance.")
        Dim I As Item = Item.GetItem(PI.ItemID)
        Dim Product As Product = Product.GetProduct(I.ProductID)
        Dim ProductType As ProductType = ProductType.GetProductTypeByEnum(Product.ProductTypeID)

        Dim ReturnItemInventoryTransaction As New InventoryTransaction
        Dim ReturnItemInventoryTransactionDetail As New InventoryTransactionDetail
        If PI IsNot Nothing AndAlso PI.ID > 0 Then

            ReturnItemInventoryTransaction.ItemID = PI.ItemID
            ReturnItemInventoryTransaction.ctTransactionTypeID = TransactionTypes.Issue_Credit ' Return
            ReturnItemInventoryTransactionDetail.Quantity = Quantity
            ReturnItemInventoryTransactionDetail.lkInventoryReturnStatusID = lkInventoryReturnStatusID
            ReturnItemInventoryTransactionDetail.CommentThreadID = CommentThreadID
            ' Products whose type requires maintenance mark the return detail so that the data
            ' service knows maintenance is due now.
            If ProductType.IsMaintenanceRequired Then
                ReturnItemInventoryTransactionDetail.IsMaintenanceRequiredNow = True
            Else
                ReturnItemInventoryTransactionDetail.IsMaintenanceRequiredNow = False
            End If


            ' ReturnToReservation is passed as the flag that leaves on-hand unchanged for the
            ' return credit.
            ReturnItemInventoryTransaction = ExecuteInventoryTransaction(ReturnItemInventoryTransaction, ReturnItemInventoryTransactionDetail, ReturnToReservation)

            ' For those products, the returned item goes straight to maintenance, and the
            ' Maintenance_Debit replaces the return credit as the method's result.
            If ProductType.IsMaintenanceRequired Then
                ReturnItemInventoryTransaction = IssueItemForMaintenance(ReturnItemInventoryTransaction.ItemID, ReturnItemInventoryTransactionDetail.Quantity)
            End If

            ' The actual return date is saved regardless of which transaction is returned.
            PI.ActualReturnDate = ActualReturnDate

            PI = Model.ProductItemIssuance.InsertOrUpdateProductItemIssuance(PI)
        End If

        Return ReturnItemInventoryTransaction

    End Function

    ''' <summary>
    ''' Sends an item to maintenance with a Maintenance_Debit; ReturnItemFromMaintenanceToInventory
    ''' posts the matching credit.
    ''' </summary>
    Public Function IssueItemForMaintenance(ItemID As Integer, Quantity As Integer) As InventoryTransaction
        If ID = 0 Then Throw New Exception("Warehouse ID cannot be 0 to issue an item from its inventory.")
        Dim InventoryTransaction As New InventoryTransaction()
        Dim IssueItemInventoryTransactionDetail As New InventoryTransactionDetail()
        InventoryTransaction.ItemID = ItemID
        InventoryTransaction.ctTransactionTypeID = TransactionTypes.Maintenance_Debit ' IssueForMaintenance
        IssueItemInventoryTransactionDetail.Quantity = Quantity
        Return ExecuteInventoryTransaction(InventoryTransaction, IssueItemInventoryTransactionDetail)
    End Function

    ''' <summary>
    ''' Brings an item back from maintenance with a Maintenance_Credit, pairing with
    ''' IssueItemForMaintenance.
    ''' </summary>
    Public Function ReturnItemFromMaintenanceToInventory(ItemID As Integer, Quantity As Integer) As InventoryTransaction
        If ID = 0 Then Throw New Exception("Warehouse ID cannot be 0 to return an item to its inventory.")
        Dim InventoryTransaction As New InventoryTransaction()
        Dim ReturnItemMaintenance As New InventoryTransactionDetail()
        InventoryTransaction.ItemID = ItemID
        InventoryTransaction.ctTransactionTypeID = TransactionTypes.Maintenance_Credit ' ReturnToInventoryFromMaintenance
        ReturnItemMaintenance.Quantity = Quantity
        Return ExecuteInventoryTransaction(InventoryTransaction, ReturnItemMaintenance)
    End Function

    Public Function OrderProductInventory(ProductID As Integer, Quantity As Integer) As ProductInventory
        If ID = 0 Then Throw New Exception("Warehouse ID cannot be 0 to order product.")
        Dim pi As ProductInventory
        ' The inventory record is keyed by product and this warehouse.
        pi = ProductInventory.GetProductInventoryByProductID(ProductID, ID)
        If pi Is Nothing Then
            ' A missing record starts with zero on hand and zero reserved; its on-order starts
            ' from the property's default.
            pi = New ProductInventory With {.ProductID = ProductID, .WarehouseID = ID, .QuantityOnHand = 0, .QuantityReserved = 0}
        End If

        ' Adds to on-order and saves, for example on-order 4 plus an order of 6 becomes 10.
        pi.QuantityOnOrder = pi.QuantityOnOrder + Quantity
        pi.Save()
        Return pi
    End Function

    ''' <summary>
    ''' Reduces the quantity on order for a product at this warehouse when ordered stock arrives;
    ''' the order receiving methods call it.
    ''' </summary>
    Public Function DecrementProductInventory(ProductID As Integer, Quantity As Integer) As ProductInventory
        If ID = 0 Then Throw New Exception("Warehouse ID cannot be 0 to order product.")
        Dim pi As ProductInventory
        pi = ProductInventory.GetProductInventoryByProductID(ProductID, ID)
        If pi Is Nothing Then
            pi = New ProductInventory With {.ProductID = ProductID, .WarehouseID = ID, .QuantityOnHand = 0, .QuantityReserved = 0}
        End If

        ' The result is clamped at zero. For example, on-order 3 with 5 received gives -2, which
        ' is saved as 0.
        pi.QuantityOnOrder = pi.QuantityOnOrder - Quantity
        If pi.QuantityOnOrder < 0 Then
            pi.QuantityOnOrder = 0
        End If
        pi.Save()
        Return pi
    End Function

    ''' <summary>
    ''' Sends stock to another warehouse as a Transfer_Debit naming the destination, then removes it
    ''' from this warehouse's inventory with an Inventory_Credit. The credit is returned.
    ''' </summary>
    Public Function TransferOut(ItemID As Integer, Quantity As Integer, ToWarehouseID As Integer) As InventoryTransaction
        Dim InventoryTransaction As New InventoryTransaction()
        Dim TransferOutItemInventoryTransactionDetail As New InventoryTransactionDetail()
        InventoryTransaction.ItemID = ItemID
        InventoryTransaction.ctTransactionTypeID = TransactionTypes.Transfer_Debit
        ' The destination is recorded on the debit only; the receiving warehouse posts its own
        ' entries through TransferIn.
        InventoryTransaction.TransferToWarehouseID = ToWarehouseID
        TransferOutItemInventoryTransactionDetail.Quantity = Quantity
        ExecuteInventoryTransaction(InventoryTransaction, TransferOutItemInventoryTransactionDetail)


        InventoryTransaction = New InventoryTransaction
        TransferOutItemInventoryTransactionDetail = New InventoryTransactionDetail
        InventoryTransaction.ItemID = ItemID
        ' Setting WarehouseID here has no lasting effect, because the posting path always stamps
        ' this warehouse's ID.
        InventoryTransaction.WarehouseID = ID
        TransferOutItemInventoryTransactionDetail.Quantity = Quantity
        InventoryTransaction.ctTransactionTypeID = TransactionTypes.Inventory_Credit
        Return ExecuteInventoryTransaction(InventoryTransaction, TransferOutItemInventoryTransactionDetail)
    End Function

    ''' <summary>
    ''' Receiving side of a transfer: a Transfer_Credit naming this warehouse, then an
    ''' Inventory_Debit that adds the stock. The debit is returned.
    ''' </summary>
    Public Function TransferIn(ItemID As Integer, Quantity As Integer) As InventoryTransaction
        Dim InventoryTransactionIn As New InventoryTransaction()
        Dim TransferInItemInventoryTransactionDetail As New InventoryTransactionDetail()
        InventoryTransactionIn.ItemID = ItemID
        InventoryTransactionIn.ctTransactionTypeID = TransactionTypes.Transfer_Credit
        ' TransferToWarehouseID is this warehouse, matching the destination that TransferOut
        ' records on the sending side.
        InventoryTransactionIn.TransferToWarehouseID = ID


        TransferInItemInventoryTransactionDetail.Quantity = Quantity
        ExecuteInventoryTransaction(InventoryTransactionIn, TransferInItemInventoryTransactionDetail)

        Dim InventoryTransaction As New InventoryTransaction()
        Dim AddItemInventoryTransactionDetail As New InventoryTransactionDetail()
        InventoryTransaction.ItemID = ItemID
        AddItemInventoryTransactionDetail.Quantity = Quantity
        InventoryTransaction.ctTransactionTypeID = TransactionTypes.Inventory_Debit
        Return ExecuteInventoryTransaction(InventoryTransaction, AddItemInventoryTransactionDetail)

    End Function

    ''' <summary>
    ''' Reports whether a serialized item already appears in inventory search results.
    ''' Non-serialized products always yield False, so duplicates are checked only for serialized
    ''' stock.
    ''' </summary>
    Public Shared Function CheckSerializedExistsInCurrentInventory(ProductID As Integer, ItemID As Integer, Optional IsSerialized As Boolean = False) As Boolean

        Dim isValidated As Boolean

        ' Passing True skips the product lookup and treats the product as serialized; passing
        ' False reads the product type.
        If (IsSerialized = False) Then
            Dim cr As Product = Product.GetProduct(ProductID)
            isValidated = cr.ProductType.IsSerialized
        Else
            isValidated = True
        End If

        If isValidated Then

            Dim Pisp As New ProductInventorySearchCriteria
            Pisp.ItemID = ItemID
            ' The search criteria carry only the ItemID, so any result at all counts as the item
            ' being present.
            Dim searchresults As List(Of ProductInventorySearchResult) = ProductInventorySearchResult.SearchProductInventoriesAndItems(Pisp)
            If (Not searchresults Is Nothing AndAlso searchresults.Count > 0) Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Compares the manufacturer serial number as its decimal text, for example 12345 becomes
    ''' "12345", within the given product's inventory.
    ''' </summary>
    Public Shared Function CheckforManufacturerSlNo(ProductID As Integer, manufacturerStSlNo As ULong, IsSerialized As Boolean) As Boolean

        If (IsSerialized = True) Then
            ' The manufacturer's serial number is in stock when any inventory item of the product carries it.
            Dim Pisp As New ProductInventorySearchCriteria With {.ProductID = ProductID, .ManufacturerSerialNumber = manufacturerStSlNo.ToString()}
            Dim searchresults As List(Of ProductInventorySearchResult) = ProductInventorySearchResult.SearchProductInventoriesAndItems(Pisp)
            Return searchresults IsNot Nothing AndAlso searchresults.Count > 0
        End If
        ' Non-serialized products skip the search and report False.
        Return False

    End Function

End Class
