Imports DataServices

''' <summary>
''' Card issuance look-ups, warehouses, stock movements and
''' breast-pump stock. Data kept through the in-memory data service uses IDs of the 881xxx range
''' and names starting with "LM ".
''' </summary>
Public Class StockTests

    ''' <summary>
    ''' Pairs a label with a card issuance, with the label following the "LM " naming rule for kept
    ''' data; for example, Issuance(881031, #1/1/2024#) gives ("LM 881031", an issuance with ID
    ''' 881031 created on 1 January 2024 and no guardian).
    ''' </summary>
    Private Shared Function Issuance(id As Integer, created As Date, Optional guardianID As Integer? = Nothing) As Tuple(Of String, CardIssuance)
        Return Tuple.Create("LM " & id, New CardIssuance With {.ID = id, .CreatedDate = created, .ParentGuardianCareTakerID = guardianID})
    End Function

    ' the newest issuance; with MustBeActive, deactivated ones drop out unless put on hold
    <Fact>
    Public Sub LatestCardIssuanceSkipsDeactivatedCardsOnlyWhenItMustBeActive()
        ' The first configured on-hold reason is used as the on-hold case, and the test relies on
        ' onHold + 100 not being a configured on-hold reason, so it serves as an ordinary
        ' deactivation.
        Dim onHold = SystemConfiguration.Current.EBTOnHoldDeactivationReasonIDs()(0)
        ' The issuances are listed in January, March, February order, so the winner must come from
        ' comparing CreatedDate and not from list position. Only 881033, the March one, is
        ' deactivated, and its reason is not an on-hold reason.
        Dim response As New EBTCardIssuanceSearchResponse With {
            .CardIssuances = New List(Of Tuple(Of String, CardIssuance)) From {Issuance(881031, #1/1/2024#), Issuance(881033, #3/1/2024#), Issuance(881032, #2/1/2024#)},
            .CardDeactivations = New List(Of CardDeactivation) From {New CardDeactivation With {.CardIssuanceID = 881033, .lkDeactivateReasonID = onHold + 100}}}

        ' Without MustBeActive the deactivation is not consulted, so the March issuance 881033 is
        ' returned.
        Assert.Equal(881033, CardIssuance.GetLatestCardIssuance(response).Item2.ID)
        ' With MustBeActive, 881033 drops out and the next newest, February's 881032, is returned.
        Assert.Equal(881032, CardIssuance.GetLatestCardIssuance(response, True).Item2.ID)

        ' Once February is deactivated too, only the January issuance 881031 is left as active.
        response.CardDeactivations.Add(New CardDeactivation With {.CardIssuanceID = 881032, .lkDeactivateReasonID = onHold + 100})
        Assert.Equal(881031, CardIssuance.GetLatestCardIssuance(response, True).Item2.ID)

        ' Switching 881033's reason to an on-hold reason makes it count as active again, so the
        ' March issuance wins despite still having a deactivation row.
        response.CardDeactivations(0).lkDeactivateReasonID = onHold
        Assert.Equal(881033, CardIssuance.GetLatestCardIssuance(response, True).Item2.ID)

        ' An empty issuance list yields Nothing rather than an exception.
        Assert.Null(CardIssuance.GetLatestCardIssuance(New EBTCardIssuanceSearchResponse With {.CardIssuances = New List(Of Tuple(Of String, CardIssuance))}))
    End Sub

    ''' <summary>
    ''' The issuance's guardian ID is matched against the family's three slot IDs. An unmatched
    ''' non-zero ID such as 99 falls back to ParentGuardian1, while 0 gives no guardian.
    ''' </summary>
    <Theory>
    <InlineData(11, "first")>
    <InlineData(12, "second")>
    <InlineData(13, "caretaker")>
    <InlineData(99, "first")>
    <InlineData(0, Nothing)>
    Public Sub LatestGuardianIsTheFamilySlotWithTheIssuancesGuardianID(guardianID As Integer, expected As String)
        ' Each slot's ID matches its object's ID, and the distinct first names show which slot was
        ' returned.
        Dim family As New Family With {.ParentGuardian1ID = 11, .ParentGuardian2ID = 12, .CareTakerID = 13,
            .ParentGuardian1 = New ParentGuardianCareTaker With {.ID = 11, .FirstName = "first"},
            .ParentGuardian2 = New ParentGuardianCareTaker With {.ID = 12, .FirstName = "second"},
            .CareTaker = New ParentGuardianCareTaker With {.ID = 13, .FirstName = "caretaker"}}

        ' guardianID is passed as an Integer? holding a value, so the 0 case is a real 0 and not
        ' Nothing.
        Dim guardian = CardIssuance.GetLatestGuardian(Issuance(881034, Date.Today, guardianID), family)

        ' The null check lets the 0 case compare against an expected Nothing.
        Assert.Equal(expected, If(guardian Is Nothing, Nothing, guardian.FirstName))
    End Sub

    <Fact>
    Public Sub DeactivationIsOnHoldOnlyForTheConfiguredReasons()
        ' Both deactivation kinds apply the same rule: on hold only when the reason ID is in the
        ' configured list.
        Dim onHold = SystemConfiguration.Current.EBTOnHoldDeactivationReasonIDs()(0)
        Assert.True(New CardDeactivation With {.lkDeactivateReasonID = onHold}.IsOnHold())
        Assert.False(New CardDeactivation With {.lkDeactivateReasonID = onHold + 100}.IsOnHold())
        Assert.True(New FarmersMarketCardDeactivation With {.lkDeactivateReasonID = onHold}.IsOnHold())
        Assert.False(New FarmersMarketCardDeactivation With {.lkDeactivateReasonID = onHold + 100}.IsOnHold())
    End Sub

    ' a multi-user pump (product type 3) back in stock adds one to the product's first inventory
    <Fact>
    Public Sub MultiUserPumpReturnAddsOneToOnHand()
        ' The inventory is saved first so that there is a row for the adjustment to change; the
        ' warehouse ID plays no part in the lookup by product.
        Dim inventory As New ProductInventory With {.ProductID = 881070, .WarehouseID = 881001, .QuantityOnHand = 2}
        ProductInventory.SaveOrUpdateProductInventory(inventory)

        ' Product type 3 raises on-hand from 2 to 3.
        BreastPumpIssuanceContact.AdjustMultiUserPumpInventory(New ProductType With {.ID = 3}, 881070)
        Assert.Equal(3, ProductInventory.GetProductInventories(881070).Single().QuantityOnHand)

        ' Any other type, here 4, leaves the count at 3. The Single call also shows that no second
        ' inventory row was created.
        BreastPumpIssuanceContact.AdjustMultiUserPumpInventory(New ProductType With {.ID = 4}, 881070)
        Assert.Equal(3, ProductInventory.GetProductInventories(881070).Single().QuantityOnHand)
    End Sub

    <Fact>
    Public Sub ScreeningAnswersAreSavedWithTheirIDs()
        Dim contact As New BreastPumpIssuanceContact With {.ID = 881071}
        ' The first answer picks answer option 2; the second is free-form and leaves its answer
        ' option ID unset.
        Dim first As New BreastPumpIssuanceAnswer With {.BreastPumpIssuanceContactID = 881071, .BreastPumpIssuanceQuestionID = 1, .BreastPumpIssuanceQuestionAnswerID = 2}
        Dim second As New BreastPumpIssuanceAnswer With {.BreastPumpIssuanceContactID = 881071, .BreastPumpIssuanceQuestionID = 3, .FreeFormAnswerText = "LM six weeks"}
        contact.AddBreastPumpIssuanceAnswer(first)
        contact.AddBreastPumpIssuanceAnswer(second)

        ' Saving writes fresh, distinct, non-zero IDs back onto the answer objects themselves.
        contact.SaveBreastPumpIssuanceAnswers()

        Assert.NotEqual(0, first.ID)
        Assert.NotEqual(first.ID, second.ID)
        ' Answers read back through the care plan data service come in the order they were added:
        ' question 1, then question 3.
        Dim saved = DataServicesFactory.GetCarePlanDataService().GetBreastPumpIssuanceAnswers(881071)
        Assert.Equal({1, 3}, saved.Select(Function(a) a.BreastPumpIssuanceQuestionID).ToArray())
        Assert.Equal("LM six weeks", saved(1).FreeFormAnswerText)

        ' the second answer is taken off and put back before the contact is saved again
        contact.RemoveBreastPumpIssuanceAnswer(second)
        ' After removing and re-adding the second answer, saving again must not duplicate it, so
        ' exactly two answers remain.
        contact.AddBreastPumpIssuanceAnswer(second)
        contact.SaveBreastPumpIssuanceAnswers()

        saved = DataServicesFactory.GetCarePlanDataService().GetBreastPumpIssuanceAnswers(881071)
        Assert.Equal({1, 3}, saved.Select(Function(a) a.BreastPumpIssuanceQuestionID).ToArray())
        ' The free-form answer reads back with answer option 0, the default for the field it never
        ' set.
        Assert.Equal({2, 0}, saved.Select(Function(a) a.BreastPumpIssuanceQuestionAnswerID).ToArray())
    End Sub

    <Fact>
    Public Sub SavedWarehouseIsFoundByIDAndClinic()
        ' A warehouse with only a clinic ID is enough to save, and Save returns the new ID.
        Dim warehouse As New Warehouse With {.ClinicID = 881090}
        Dim id = warehouse.Save()

        Assert.NotEqual(0, id)
        ' Lookup by ID returns the very instance that was saved.
        Assert.Same(warehouse, Warehouse.GetWarehouse(id))
        Assert.Equal(id, Warehouse.GetWarehouseByClinicID(881090).ID)
        ' only a local agency's warehouse sees the other clinics' inventories
        Assert.Null(warehouse.GetProductInventoriesForAllClinicsByProductID(881091))
        ' a state agency's warehouse is named after the agency
        InMemoryDataService.Keep(New StateAgency With {.ID = 881092, .StateAgencyName = "LM State"})
        ' Name is read from the state agency kept under StateAgencyID 881092.
        Assert.Equal("LM State", New Warehouse With {.StateAgencyID = 881092}.Name)
    End Sub

    ' ordering raises on-order; receiving lowers it, never below zero
    <Fact>
    Public Sub OrderRaisesOnOrderAndReceivingLowersItToZeroAtMost()
        ' No inventory exists yet for product 881101 in warehouse 881100; the first order creates
        ' it.
        Dim warehouse As New Warehouse With {.ID = 881100}

        ' On-order accumulates: 5, then 5 + 3 = 8.
        Assert.Equal(5, warehouse.OrderProductInventory(881101, 5).QuantityOnOrder)
        Assert.Equal(8, warehouse.OrderProductInventory(881101, 3).QuantityOnOrder)
        ' Receiving 7 gives 8 − 7 = 1; receiving another 7 is clamped to 0 rather than going to
        ' −6.
        Assert.Equal(1, warehouse.DecrementProductInventory(881101, 7).QuantityOnOrder)
        Assert.Equal(0, warehouse.DecrementProductInventory(881101, 7).QuantityOnOrder)
        ' The clamped value is what was stored, not just what was returned.
        Assert.Equal(0, ProductInventory.GetProductInventoryByProductID(881101, 881100).QuantityOnOrder)
    End Sub

    <Fact>
    Public Sub StockMovesNeedAWarehouseAnItemAndAQuantity()
        ' A new warehouse has ID 0, which each stock move rejects with its own exact message.
        Dim noWarehouse As New Warehouse
        Assert.Equal("Warehouse ID cannot be 0 to order product.", Assert.Throws(Of Exception)(Function() noWarehouse.OrderProductInventory(881101, 1)).Message)
        Assert.Equal("Warehouse ID cannot be 0 to issue an item from its inventory.", Assert.Throws(Of Exception)(Function() noWarehouse.IssueItemFromInventory(1, 1, 1, 1, Nothing, Nothing)).Message)

        Dim warehouse As New Warehouse With {.ID = 881100}
        ' ItemID 0 fails even when a quantity is given; with ItemID 5 set, a missing quantity
        ' fails next.
        Assert.Equal("InventoryTransaction.ItemID is required, but was not found.",
            Assert.Throws(Of Exception)(Function() warehouse.ExecuteInventoryTransaction(New InventoryTransaction, New InventoryTransactionDetail With {.Quantity = 1})).Message)
        Assert.Equal("InventoryTransactionDetail.Quantity is required, but was not found.",
            Assert.Throws(Of Exception)(Function() warehouse.ExecuteInventoryTransaction(New InventoryTransaction With {.ItemID = 5}, New InventoryTransactionDetail)).Message)
    End Sub

    ' a non-serialized product never counts as already in stock
    <Fact>
    Public Sub NonSerializedProductIsNeverAlreadyInStock()
        ' The product type is kept with IsSerialized False, and the product points at it through
        ' ProductTypeID.
        InMemoryDataService.Keep(New ProductType With {.ID = 881110, .Name = "LM Bottles", .IsSerialized = False},
                                 New Product With {.ID = 881111, .Name = "LM Bottle", .ProductTypeID = 881110})
        ' For this non-serialized product, both the inventory check and the manufacturer serial
        ' number check return False whatever values are passed.
        Assert.False(Warehouse.CheckSerializedExistsInCurrentInventory(881111, 5))
        Assert.False(Warehouse.CheckforManufacturerSlNo(881111, 12345UL, False))
    End Sub

    <Fact>
    Public Sub TransactionDetailAndSetAreRecordedAndReadBack()
        ' Saving returns a detail with a non-zero ID, and lookup by transaction ID 881140 finds it
        ' with its quantity of 4.
        Dim detail = InventoryTransactionDetail.SaveOrUpdateInventoryTransactionDetail(New InventoryTransactionDetail With {.InventoryTransactionID = 881140, .Quantity = 4, .ItemID = 881141})
        Assert.Equal(4, InventoryTransactionDetail.GetInventoryTransactionDetailByInventoryTransactionID(881140).Quantity)
        Assert.NotEqual(0, detail.ID)

        ' The returned set carries the new ID used for the read-back.
        Dim transactionSet = InventoryTransactionSet.InsertOrUpdateInventoryTransactionSet(New InventoryTransactionSet With {.InventoryOrderID = 881142})
        Assert.Equal(881142, InventoryTransactionSet.GetInventoryTransactionSet(transactionSet.ID).InventoryOrderID)

        Dim transaction As New InventoryTransaction With {.ItemID = 881141, .ctTransactionTypeID = TransactionTypes.Inventory_Debit}
        ' The returned ID is also written onto the transaction object.
        Dim id = InventoryTransaction.SaveOrUpdateInventoryTransaction(transaction)
        Assert.Equal(id, transaction.ID)
        ' The transaction type is read back as a number and cast to TransactionTypes for the
        ' comparison.
        Assert.Equal(TransactionTypes.Inventory_Debit, CType(InventoryTransaction.GetInventoryTransaction(id).ctTransactionTypeID, TransactionTypes))
    End Sub

    ' products, on-hand counts, issuances, manufacturers, bulk items
    <Fact>
    Public Sub ProductCatalogueKeepsProductsStockAndIssuances()
        Dim product As New Product With {.Name = "LM Pump Kit", .ProductTypeID = 881200}
        ' Save returns a non-zero ID, which also lands on product.ID and is used below.
        Assert.NotEqual(0, product.Save())
        Assert.Equal({"LM Pump Kit"}, Product.GetProducts(881200).Select(Function(p) p.Name).ToArray())

        ProductInventory.SaveOrUpdateProductInventory(New ProductInventory With {.ProductID = product.ID, .WarehouseID = 881201, .QuantityOnHand = 9})
        ' UpdateOnHand replaces 9 with 4, rather than subtracting to get 5 or adding to get 13,
        ' and returns the new value.
        Assert.Equal(4, ProductInventory.UpdateOnHand(product.ID, 881201, 4))
        Assert.Equal(4, ProductInventory.GetProductInventoryByProductID(product.ID, 881201).QuantityOnHand)

        ProductItemIssuance.InsertOrUpdateProductItemIssuance(New ProductItemIssuance With {.ItemID = 881202, .FamilyID = 881203, .Quantity = 2})
        Assert.Equal(2, ProductItemIssuance.GetProductItemIssuanceByItemID(881202).Quantity)

        Dim manufacturer As New Manufacturer With {.Name = "LM Pumps Inc"}
        ' Inserting returns the manufacturer's new non-zero ID.
        Assert.NotEqual(0, Manufacturer.InsertOrUpdateManufacturer(manufacturer))
        Assert.Contains(Manufacturer.GetAllManufacturers(), Function(m) m.Name = "LM Pumps Inc")

        ' AddMultipleItem returns the added items (Count 2), and lookup by product gives their
        ' serial numbers in insertion order.
        Dim items = New MultipleItems().AddMultipleItem(New List(Of Item) From {New Item With {.ProductID = product.ID, .WICSerialNumber = "LM-1"}, New Item With {.ProductID = product.ID, .WICSerialNumber = "LM-2"}})
        Assert.Equal(2, items.Count)
        Assert.Equal({"LM-1", "LM-2"}, Item.GetItems(product.ID).Select(Function(i) i.WICSerialNumber).ToArray())
    End Sub

    ' a UPC saved with its authorization, then found by ID and subcategory
    <Fact>
    Public Sub UpcIsSavedWithItsAuthorizationAndFoundBySubcategory()
        ' complete enough for the UPC download file, which lists every kept UPC
        Dim subcategory As New FoodSubcategory With {.ID = 881230, .SubcategoryCode = "002", .Description = "LM Cereal",
            .FoodCategory = New FoodCategory With {.CategoryCode = "05", .Description = "LM Grains"}}
        ' The 12-digit code matches CodeLength 12, and the authorization set in the initializer is
        ' saved together with the UPC.
        Dim upc As New UPC With {.Code = "000008812301", .CodeLength = 12, .Description = "LM Oats", .ShortDescription = "LM OATS",
            .FoodSubcategory = subcategory, .UpcAuthorization = New UpcAuthorization With {.StartDate = #6/1/2024#}}
        ' AddOrUpdateUpc returns True and assigns the UPC its ID.
        Assert.True(upc.AddOrUpdateUpc())
        Assert.NotEqual(0, upc.ID)
        Assert.Equal("LM Oats", UPC.GetUpc(upc.ID).Description)
        ' The UPC is found under its subcategory 881230, and only that one UPC.
        Assert.Equal({upc.ID}, UPC.GetBySubcategoryID(881230).Select(Function(u) u.ID).ToArray())

        Dim authorization As New UpcAuthorization With {.StartDate = #6/1/2024#}
        ' A separately added authorization gets its own ID and a back-reference to the UPC it was
        ' added to.
        Assert.True(upc.AddOrUpdateAuthorization(authorization))
        Assert.NotEqual(0, authorization.ID)
        Assert.Same(upc, authorization.Upc)

        ' The question only needs its food category, 881231, in order to be saved and given an ID.
        Dim question As New UpcNutritionAssessmentQuestion With {.FoodCategory = New FoodCategory With {.ID = 881231}}
        Assert.True(UPC.AddOrUpdateNutritionAssessmentQuestion(question))
        Assert.NotEqual(0, question.ID)
    End Sub

End Class
