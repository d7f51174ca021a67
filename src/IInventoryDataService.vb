Imports Tormevo.Common.Logging
Imports System.ServiceModel
''' <summary>
''' Default SOAP actions are built from this namespace, the interface name and each method name,
''' so renaming any of them breaks clients built against the old contract.
''' </summary>
<ServiceContract(Namespace:="www.fns.usda.gov/WIC/Tormevo")> 'Namespace is to identify the service 
Public Interface IInventoryDataService
    Inherits Common.WebServices.IServiceContract

#Region "ItemsListing"
    ''' <summary>
    ''' Takes no arguments, so the Integer returned depends only on server-side state at the moment
    ''' of the call.
    ''' </summary>
    <OperationContract()>
    Function GetTheNextAvailableTypeIdentifier() As Integer

#End Region

#Region "Add Or Update Items"

#Region "CheckDuplicate "
    ''' <summary>
    ''' Only the name is sent. IsManufacturerNameAvailable also takes a nullable record ID, but this
    ''' check has no ID to set aside the record being edited.
    ''' </summary>
    <OperationContract>
    Function IsProductNameAvailable(TypeName As String) As Boolean
    ''' <summary>
    ''' Gives back only the warehouse key as a plain Integer. GetWarehouseByClinicID takes the same
    ''' ClinicID and returns the whole Warehouse object.
    ''' </summary>
    <OperationContract()>
    Function GetWareHouseIDByClinicID(ClinicID As Integer) As Integer
    ''' <summary>
    ''' Every filter is Nullable, so callers may send Nothing for any of them.
    ''' </summary>
    <OperationContract()>
    Function SearchInventoryTransferRequests(ToWarehouseID As Integer?, FromWarehouseID As Integer?, ctInventoryTransferRequestStatusID As Integer?, IsOrder As Boolean?, ProductTypeID As Integer?) As List(Of InventoryTransferRequestResult)
    ''' <summary>
    ''' The serial number travels as a String here. The redemption contract's serial-number lookups
    ''' take a Decimal instead.
    ''' </summary>
    <OperationContract()>
    Function ISSerialNumberAvailable(serialNr As String) As Boolean

    ''' <summary>
    ''' Both a subcategory and a warehouse are required, so each call answers for one warehouse and
    ''' never across all of them.
    ''' </summary>
    <OperationContract()>
    Function IsFoodSubcategoryInInventory(FoodSubcategoryID As Integer, WarehouseID As Integer) As Boolean

    ''' <summary>
    ''' Quantity is a signed Integer and the only other qualifier is TransactionTypeID. The contract
    ''' itself does not restrict the quantity to positive values.
    ''' </summary>
    <OperationContract()>
    Function TransactNonSerializedProduct(ProductID As Integer, ClinicID As Integer, TransactionTypeID As Integer, Quantity As Integer) As Boolean

    ''' <summary>
    ''' Not marked IsOneWay, so the caller still waits for the reply and receives any fault even
    ''' though nothing is returned.
    ''' </summary>
    <OperationContract()>
    Sub UpdateWarehouseInventorySummary(WarehouseID As Integer, ProductID As Integer, TransactionTypeID As Integer, ChangeAmount As Integer)

    ''' <summary>
    ''' The ID list is sent as a plain collection; a generated proxy may expose it as an array
    ''' rather than a List.
    ''' </summary>
    <OperationContract()>
   Function ReturnWarehouseSerializedItems(WarehouseID As Integer, ItemIDs As List(Of Integer)) As Boolean

    ''' <summary>
    ''' Takes the same WarehouseID and ItemIDs as ReturnWarehouseSerializedItems and adds a family
    ''' and a single ProductID. Every item in one call is therefore tied to one product.
    ''' </summary>
    <OperationContract()>
   Function IsFarmersMarketBookletsIssuanceSuccessful(FamilyID As Integer, WarehouseID As Integer, ProductID As Integer, ItemIDs As List(Of Integer)) As Boolean

    ''' <summary>
    ''' Transfer counterpart of TransactNonSerializedProduct. It names a source and a destination
    ''' warehouse in place of a clinic and a transaction type.
    ''' </summary>
    <OperationContract()>
    Function TransactNonSerializedProductTransfer(ProductID As Integer, FromWarehouseID As Integer, ToWarehouseID As Integer, Quantity As Integer) As Boolean
    ''' <summary>
    ''' Five Integer keys together identify the transaction to remove. Apart from a fault, the
    ''' Boolean reply is the caller's only report of the outcome.
    ''' </summary>
    <OperationContract()>
    Function DeleteInventoryTransaction(FamilyID As Integer, IndividualID As Integer, WarehouseID As Integer, ProductID As Integer, ItemID As Integer) As Boolean
    ''' <summary>
    ''' The range bounds are Strings, not numbers, so nothing in the contract checks that the start
    ''' precedes the end or that both have the same length.
    ''' </summary>
    <OperationContract>
    Function CheckforExsistingSerialNumber(startingSerialnr As String, endingSerialnr As String, ProductID As Integer) As Boolean

    ''' <summary>
    ''' Parameter names such as InvoceDate become element names in the request message. Renaming any
    ''' parameter breaks existing clients just as renaming the method does.
    ''' </summary>
    <OperationContract>
    Function GetNumberOfItems(PreviousInvoiceDate As DateTime, InvoceDate As DateTime, ProductTypeID As Integer, TransactionType As Integer, StateAgencyID As Integer) As Integer

    ''' <summary>
    ''' Keyed by family alone and returns the card number as a String.
    ''' </summary>
    <OperationContract>
    Function GetEBTCardNumberbyFamilyId(familyId As Integer) As String

    ''' <summary>
    ''' Receives only the name. Unlike the ID-then-name duplicate checks in the security contract,
    ''' there is no ID to exclude the record being edited.
    ''' </summary>
    <OperationContract>
    Function DuplicateOutreachCheck(OutreachName As String) As Boolean

    ''' <summary>
    ''' Removal is keyed on the link row's own ID, not on an organization or clinic ID.
    ''' </summary>
    <OperationContract>
    Sub DeleteOutreachOrganizationToClinic(OutreachOrganizationToClinicID As Integer)

    ''' <summary>
    ''' Keyed on the site row's own ID. The site's contact persons and addresses are not named in
    ''' the call.
    ''' </summary>
    <OperationContract>
    Sub DeleteOutreachOrganizationSite(OutreachOrganizationSiteID As Integer)

    ''' <summary>
    ''' Takes a contact-person ID. DeleteOutreachOrganizationContactPerson, declared later, removes
    ''' a contact by passing the whole OutreachOrganizationContactPerson object instead.
    ''' </summary>
    <OperationContract>
    Sub DeleteOutreachOrganizationSiteContactPerson(OutreachOrganizationContactPersonID As Integer)
    ''' <summary>
    ''' The check is scoped by ProductTypeID as well as by the card number.
    ''' </summary>
    <OperationContract>
    Function IsCardNumberAlreadyUsed(CardNumber As String, ProductTypeID As Integer) As Boolean
    ''' <summary>
    ''' Tuple items carry no names on the wire, only position, so changing the order or types of
    ''' the four items changes the contract for every caller.
    ''' </summary>
    <OperationContract()>
    Function GetMockParticipantsActiveCardDetails(IsEducationBuy As Boolean) As List(Of Tuple(Of Integer, Integer, String, DateTime))
    ''' <summary>
    ''' Only a cutoff DateTime is sent. Which reservations count as expired relative to it is
    ''' decided by the implementation.
    ''' </summary>
    <OperationContract()>
    Function CancelExpiredReservations(ExpirationDate As DateTime) As Boolean
    ''' <summary>
    ''' The directory is a String path that is used where the service runs, not on the calling
    ''' machine.
    ''' </summary>
    <OperationContract()>
    Function GetMCHProductInventoryFromFTP(FTPDate As DateTime, FileDirectory As String) As Boolean
    ''' <summary>
    ''' Takes no arguments. Short of a fault, the Boolean reply is the only success signal the
    ''' caller receives.
    ''' </summary>
    <OperationContract()>
    Function PerformCAPOrderFTPTransfer() As Boolean
    ''' <summary>
    ''' Scoped to one warehouse per call, so checking several warehouses needs one round trip each.
    ''' </summary>
    <OperationContract()>
    Function CheckForLowInventory(WarehouseID As Integer) As Boolean
    ''' <summary>
    ''' WICFamilyID is a String, while the other family keys in this contract are Integer. Date here
    ''' is the same System.DateTime type that other operations declare as DateTime.
    ''' </summary>
    <OperationContract()>
    Function GetAllIssuedFormulaByWarehouses(WarehouseIDs As List(Of Integer), WICFamilyID As String, StartDate As Date, EndDate As Date) As List(Of FormulaIssued)
    ''' <summary>
    ''' ID is Nullable, so the check can be made with or without a record ID.
    ''' </summary>
    <OperationContract()>
    Function IsManufacturerNameAvailable(ID As Integer?, Name As String) As Boolean
#End Region

#End Region

    ''' <summary>
    ''' Returns a list for one warehouse.
    ''' </summary>
    <OperationContract()>
    Function GetBreastPumpIssuanceInventoryByWarehouseID(WarehouseID As Integer) As List(Of BreastPumpIssuanceInventory)
    ''' <summary>
    ''' Despite the plural name, it takes one ID and returns a single ProductType.
    ''' GetProductTypesByStatus returns the list form.
    ''' </summary>
    <OperationContract()>
    Function GetProductTypes(ProductTypeID As Integer) As ProductType
    ''' <summary>
    ''' The caller gets only an Integer back, not the saved CAPOrderData object.
    ''' </summary>
    <OperationContract()>
    Function AddOrInsertCAPOrderData(CAPOrder As CAPOrderData) As Integer
    ''' <summary>
    ''' Batch lookup: one call covers a whole list of food instrument IDs and returns a list of
    ''' orders rather than one order per ID.
    ''' </summary>
    <OperationContract()>
    Function GetCAPOrderDataByFoodInstrumentIDList(FoodInstrumentIDList As List(Of Integer)) As List(Of CAPOrderData)
    ''' <summary>
    ''' Looks up by serial number within a product type. GetItembySerialNumber takes a ProductID for
    ''' the same purpose.
    ''' </summary>
    <OperationContract()>
    Function GetItemByProductType(SerialNumber As String, ProductTypeID As Integer) As Item
    ''' <summary>
    ''' Family variant of GetFosterCardDeactivations. Only the first key differs; the product type
    ''' and the two Boolean flags are shared.
    ''' </summary>
    <OperationContract()>
    Function GetCardDeactivationsByFamily(FamilyID As Integer, ProductTypeID As Integer, IsEBTEnabled As Boolean, IsDisconnected As Boolean) As List(Of CardDeactivation)
    ''' <summary>
    ''' Foster counterpart of GetCardDeactivationsByFamily, keyed by IndividualID instead of
    ''' FamilyID.
    ''' </summary>
    <OperationContract()>
    Function GetFosterCardDeactivations(IndividualID As Integer, ProductTypeID As Integer, IsEBTEnabled As Boolean, IsDisconnected As Boolean) As List(Of CardDeactivation)
    ''' <summary>
    ''' Single transaction by its own key. GetInventoryTransactionByItemID returns every transaction
    ''' for an item.
    ''' </summary>
    <OperationContract()>
    Function GetInventoryTransaction(InventoryTransactionID As Integer) As InventoryTransaction
    ''' <summary>
    ''' Single item by key. GetItems returns all items of a product.
    ''' </summary>
    <OperationContract()>
    Function GetItem(ItemID As Integer) As Item
    ''' <summary>
    ''' Same four IDs as SaveCardDeactivation, except the first, which names a foster individual
    ''' instead of a family. The saved record comes back in the reply.
    ''' </summary>
    <OperationContract()>
    Function SaveFosterCardDeactivation(FosterIndividualID As Integer, CardIssuanceID As Integer, InventoryTransactionID As Integer, lkDeactivateReasonID As Integer) As CardDeactivation
    ''' <summary>
    ''' Family counterpart of SaveFosterCardDeactivation, with the same reason, issuance and
    ''' transaction IDs.
    ''' </summary>
    <OperationContract()>
    Function SaveCardDeactivation(FamilyID As Integer, CardIssuanceID As Integer, InventoryTransactionID As Integer, lkDeactivateReasonID As Integer) As CardDeactivation
    ''' <summary>
    ''' ProductType is sent as the ProductTypes enum here, while the deactivation lookups take an
    ''' Integer ProductTypeID. Enum values travel by member name, so adding or renaming a member
    ''' changes the contract.
    ''' </summary>
    <OperationContract()>
    Function GetActiveCardHolders(FamilyID As Integer, ProductType As ProductTypes, IsEBTEnabled As Boolean, IsDisconnected As Boolean) As List(Of CardIssuance)
    ''' <summary>
    ''' Foster counterpart of GetActiveCardHolders, keyed by IndividualID with the same enum and
    ''' flags.
    ''' </summary>
    <OperationContract()>
    Function GetActiveFosterChildCardHolders(IndividualID As Integer, ProductType As ProductTypes, IsEBTEnabled As Boolean, IsDisconnected As Boolean) As List(Of CardIssuance)
    ''' <summary>
    ''' The issuance and its owner key travel separately. The foster variant takes IndividualID
    ''' where SaveCardIssuance takes FamilyID.
    ''' </summary>
    <OperationContract()>
    Function SaveFosterCardIssuance(CardIssuance As CardIssuance, IndividualID As Integer) As CardIssuance
    ''' <summary>
    ''' Returns the saved CardIssuance, so the caller can read back values assigned on the server,
    ''' such as the record's key.
    ''' </summary>
    <OperationContract()>
    Function SaveCardIssuance(CardIssuance As CardIssuance, FamilyID As Integer) As CardIssuance
    ''' <summary>
    ''' Builds the item from three scalar values instead of an Item object, unlike AddOrUpdateItem,
    ''' and returns the resulting Item.
    ''' </summary>
    <OperationContract()>
    Function SaveItem(ProductID As Integer, CardNumber As String, ItemName As String) As Item
    ''' <summary>
    ''' Takes the issuance with no owner key at all, unlike SaveCardIssuance and
    ''' SaveFosterCardIssuance.
    ''' </summary>
    <OperationContract()>
    Function SaveCardIssuanceNoFamily(CardIssuance As CardIssuance) As CardIssuance
    ''' <summary>
    ''' Mirrors SaveFosterCardDeactivation but names its last parameter DeactivateReasonID.
    ''' Parameter names are message element names, so the two operations are not interchangeable on
    ''' the wire.
    ''' </summary>
    <OperationContract()>
    Function SaveFarmersMarketFosterCardDeactivation(FosterIndividualID As Integer, CardIssuanceID As Integer, InventoryTransactionID As Integer, DeactivateReasonID As Integer) As FarmersMarketCardDeactivation
    ''' <summary>
    ''' Family form of SaveFarmersMarketFosterCardDeactivation, returning a
    ''' FarmersMarketCardDeactivation.
    ''' </summary>
    <OperationContract()>
    Function SaveFarmersMarketCardDeactivation(FamilyID As Integer, CardIssuanceID As Integer, InventoryTransactionID As Integer, DeactivateReasonID As Integer) As FarmersMarketCardDeactivation
    ''' <summary>
    ''' Same argument list as GetCardDeactivationsByFamily but returns the
    ''' FarmersMarketCardDeactivation type.
    ''' </summary>
    <OperationContract()>
    Function GetFarmersMarketCardDeactivationsByFamily(FamilyID As Integer, ProductTypeID As Integer, IsEBTEnabled As Boolean, IsDisconnected As Boolean) As List(Of FarmersMarketCardDeactivation)
    ''' <summary>
    ''' Foster form of GetFarmersMarketCardDeactivationsByFamily, keyed by IndividualID.
    ''' </summary>
    <OperationContract()>
    Function GetFarmersMarketFosterCardDeactivations(IndividualID As Integer, ProductTypeID As Integer, IsEBTEnabled As Boolean, IsDisconnected As Boolean) As List(Of FarmersMarketCardDeactivation)
    ''' <summary>
    ''' Takes the ProductTypes enum like GetActiveCardHolders and returns FarmersMarketCardIssuance
    ''' records.
    ''' </summary>
    <OperationContract()>
    Function GetFarmersMarketActiveCardHolders(FamilyID As Integer, ProductType As ProductTypes, IsEBTEnabled As Boolean, IsDisconnected As Boolean) As List(Of FarmersMarketCardIssuance)
    ''' <summary>
    ''' Foster counterpart of GetFarmersMarketActiveCardHolders.
    ''' </summary>
    <OperationContract()>
    Function GetFarmersMarketActiveFosterChildCardHolders(IndividualID As Integer, ProductType As ProductTypes, IsEBTEnabled As Boolean, IsDisconnected As Boolean) As List(Of FarmersMarketCardIssuance)
    ''' <summary>
    ''' Foster form; the owner key is IndividualID.
    ''' </summary>
    <OperationContract()>
    Function SaveFarmersMarketFosterCardIssuance(FarmersMarketCardIssuance As FarmersMarketCardIssuance, IndividualID As Integer) As FarmersMarketCardIssuance
    ''' <summary>
    ''' Family form; the owner key is FamilyID.
    ''' </summary>
    <OperationContract()>
    Function SaveFarmersMarketCardIssuance(FarmersMarketCardIssuance As FarmersMarketCardIssuance, FamilyID As Integer) As FarmersMarketCardIssuance
    ''' <summary>
    ''' No owner key, matching SaveCardIssuanceNoFamily.
    ''' </summary>
    <OperationContract()>
    Function SaveFarmersMarketCardIssuanceNoFamily(FarmersMarketCardIssuance As FarmersMarketCardIssuance) As FarmersMarketCardIssuance
    ''' <summary>
    ''' Single product by key. GetProducts and SearchProducts return lists.
    ''' </summary>
    <OperationContract()>
    Function GetProduct(ProductID As Integer) As Product
    ''' <summary>
    ''' Returns every transaction recorded for one item as a list.
    ''' </summary>
    <OperationContract()>
    Function GetInventoryTransactionByItemID(ItemID As Integer) As List(Of InventoryTransaction)
    ''' <summary>
    ''' Returns only an Integer. SaveOrUpdateInventoryTransactionDetail, by contrast, returns the
    ''' saved object.
    ''' </summary>
    <OperationContract()>
    Function SaveOrUpdateInventoryTransaction(InventoryTransaction As InventoryTransaction) As Integer
    ''' <summary>
    ''' A Sub taking an IList of items and one warehouse, so every item in the call is applied
    ''' against the same WarehouseID.
    ''' </summary>
    <OperationContract()>
    Sub UpdateInventoryTransaction(Items As IList(Of Item), WarehouseID As Integer)
    ''' <summary>
    ''' The transaction and its detail are sent together with DoNotModifyOnHand. That flag is the
    ''' only input in this contract that says whether on-hand counts may change, and the updated
    ''' transaction is returned.
    ''' </summary>
    <OperationContract()>
    Function WareHouseInventoryTransactionDataService(InventoryTransaction As InventoryTransaction, InventoryTransactionDetail As InventoryTransactionDetail, DoNotModifyOnHand As Boolean) As InventoryTransaction
    ''' <summary>
    ''' Returns one detail, not a list, for a transaction ID.
    ''' </summary>
    <OperationContract()>
    Function GetInventoryTransactionDetailByInventoryTransactionID(InventoryTransactionID As Integer) As InventoryTransactionDetail
    ''' <summary>
    ''' Returns the saved detail object rather than an ID.
    ''' </summary>
    <OperationContract()>
    Function SaveOrUpdateInventoryTransactionDetail(InventoryTransactionDetail As InventoryTransactionDetail) As InventoryTransactionDetail
    ''' <summary>
    ''' Set lookup by the set's own key.
    ''' </summary>
    <OperationContract()>
    Function GetInventoryTransactionSet(InventoryTransactionSetID As Integer) As InventoryTransactionSet
    ''' <summary>
    ''' Set lookup by transfer request ID, the same key passed to GetInventoryTransferRequest.
    ''' </summary>
    <OperationContract()>
    Function GetInventoryTransactionSetByOrderId(InventoryTransferRequestID As Integer) As InventoryTransactionSet
    ''' <summary>
    ''' Returns the stored set object.
    ''' </summary>
    <OperationContract()>
    Function InsertOrUpdateInventoryTransactionSet(InventoryTransactionSet As InventoryTransactionSet) As InventoryTransactionSet
    ''' <summary>
    ''' Returns only an Integer. The full record is read back through GetInventoryTransferRequest.
    ''' </summary>
    <OperationContract()>
    Function SaveInventoryTransferRequest(InventoryTransferRequest As InventoryTransferRequest) As Integer
    ''' <summary>
    ''' Single request by its own key.
    ''' </summary>
    <OperationContract()>
    Function GetInventoryTransferRequest(InventoryTransferRequestID As Integer) As InventoryTransferRequest
    ''' <summary>
    ''' Looks up by the parent request's ID and returns a single request, not a list.
    ''' </summary>
    <OperationContract()>
    Function GetProxyOrderByParentOrderID(ParentInventoryTransferRequestID As Integer) As InventoryTransferRequest
    ''' <summary>
    ''' Takes no filters. SearchInventoryTransferRequests offers nullable ones.
    ''' </summary>
    <OperationContract()>
    Function GetAllInventoryTransferRequests() As List(Of InventoryTransferRequest)
    ''' <summary>
    ''' Count is an Integer alongside TransactionTypeID. The affected serialized items come back as
    ''' a list of Item objects.
    ''' </summary>
    <OperationContract()>
    Function UpdateWarehouseSerializedProduct(WarehouseID As Integer, ProductID As Integer, TransactionTypeID As Integer, Count As Integer) As List(Of Item)
    ''' <summary>
    ''' The count limits how many items are requested from the warehouse.
    ''' </summary>
    <OperationContract()>
    Function GetAllAvailableSerialNumbers(warehouseID As Integer, count As Integer) As List(Of Item)
    ''' <summary>
    ''' No count parameter, unlike GetAllAvailableSerialNumbers.
    ''' </summary>
    <OperationContract()>
    Function GetAllAvailableFarmersMarketBookletSerialNumbers(warehouseID As Integer) As List(Of Item)
    ''' <summary>
    ''' Serial number plus ProductID. GetItemByProductType pairs the serial number with a
    ''' ProductTypeID instead.
    ''' </summary>
    <OperationContract()>
    Function GetItembySerialNumber(SerialNr As String, ProductID As Integer) As Item
    ''' <summary>
    ''' Returns an Integer rather than the saved Item.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateItem(Item As Item) As Integer
    ''' <summary>
    ''' All items for one product.
    ''' </summary>
    <OperationContract()>
    Function GetItems(ProductID As Integer) As List(Of Item)
    ''' <summary>
    ''' Takes no filter arguments.
    ''' </summary>
    <OperationContract()>
    Function GetAllMCHProductInventory() As List(Of MCHProductInventory)
    ''' <summary>
    ''' Takes no filter arguments.
    ''' </summary>
    <OperationContract()>
    Function GetAllManufacturers() As List(Of Manufacturer)
    ''' <summary>
    ''' Returns an Integer rather than the stored Manufacturer.
    ''' </summary>
    <OperationContract()>
    Function InsertOrUpdateManufacturer(Manufacturer As Manufacturer) As Integer
    ''' <summary>
    ''' Accepts an IList and replies with a List of the added items.
    ''' </summary>
    <OperationContract()>
    Function AddMultipleItem(ItemsToBeAdded As IList(Of Item)) As List(Of Item)
    ''' <summary>
    ''' Filtered by the caller's current clinic.
    ''' </summary>
    <OperationContract()>
    Function GetValidOutreachCampaigns(CurrentClinicID As Integer) As List(Of OutreachCampaign)
    ''' <summary>
    ''' Single campaign by key.
    ''' </summary>
    <OperationContract()>
    Function GetOutreachCampaignByID(OutreachCampaignID As Integer) As OutreachCampaign
    ''' <summary>
    ''' All filters travel inside one criteria object.
    ''' </summary>
    <OperationContract()>
    Function SearchOutreachCampaigns(SearchCriteria As OutreachCampaignSearchCriteria) As List(Of OutreachCampaign)
    ''' <summary>
    ''' Returns the stored campaign object.
    ''' </summary>
    <OperationContract()>
    Function InsertOrUpdateOutreachCampaign(OutreachCampaign As OutreachCampaign) As OutreachCampaign
    ''' <summary>
    ''' Despite the singular name, it returns a list of statistic rows for one campaign.
    ''' </summary>
    <OperationContract()>
    Function GetOutreachCampaignTotalFamilies(OutreachCampaignID As Integer) As List(Of OutreachCampaignStatisticResult)
    ''' <summary>
    ''' A single Date is the only input, with no location filter.
    ''' </summary>
    <OperationContract()>
    Function GetCertificationsBeforeOutreachCampaign(OutreachCampaignStarteDate As Date) As List(Of Certification)
    ''' <summary>
    ''' Single activity by key.
    ''' </summary>
    <OperationContract()>
    Function GetOutreachCampaignActivityByID(OutreachCampaignActivityID As Integer) As OutreachCampaignActivity
    ''' <summary>
    ''' Returns the stored activity.
    ''' </summary>
    <OperationContract()>
    Function InsertOrUpdateOutreachCampaignActivity(OutreachCampaignActivity As OutreachCampaignActivity) As OutreachCampaignActivity
    ''' <summary>
    ''' Address of one organization by the organization's key.
    ''' </summary>
    <OperationContract()>
    Function GetOutreachOrganizationPhysicalAddress(OutreachOrganizationID As Integer) As Address
    ''' <summary>
    ''' Takes a whole Address plus a name and returns every matching organization as a list.
    ''' </summary>
    <OperationContract()>
    Function FindDuplicateOutreachs(Address As Address, Name As String) As List(Of OutreachOrganization)
    ''' <summary>
    ''' All six parts of an organization are sent in one request. LocalAgencies and Clinics share
    ''' the OutreachOrganizationToClinic type and are told apart only by which parameter carries
    ''' them.
    ''' </summary>
    <OperationContract()>
    Function InsertOrUpdateOutreachOrganization(OutreachOrganization As OutreachOrganization, OutreachOrganizationContactPersons As List(Of OutreachOrganizationContactPerson), PhysicalAddress As Address, HoursOfOperation As List(Of OutreachOrganizationHoursOfOperation), LocalAgencies As List(Of OutreachOrganizationToClinic), Clinics As List(Of OutreachOrganizationToClinic)) As OutreachOrganization
    ''' <summary>
    ''' Single organization by key.
    ''' </summary>
    <OperationContract()>
    Function GetOutreachOrganizationById(OutreachOrganizationID As Integer) As OutreachOrganization
    ''' <summary>
    ''' Takes no arguments.
    ''' </summary>
    <OperationContract()>
    Function GetOutreachOrganizationTypes() As List(Of Lookup.OutreachOrganizationType)
    ''' <summary>
    ''' Takes no filter arguments.
    ''' </summary>
    <OperationContract()>
    Function GetAllOutreachOrganizations() As List(Of OutreachOrganization)
    ''' <summary>
    ''' The scalar filters are Nullable and the agency and clinic filters are Integer lists, so any
    ''' filter can be sent as Nothing.
    ''' </summary>
    <OperationContract()>
    Function SearchOutreachOrganization(OutreachOrganizationId As Integer?, OutreachOrganizationTypeId As Integer?, OutreachOrganizationName As String, StateAgencyID As Integer?, LocalAgencies As List(Of Integer), Clinics As List(Of Integer)) As List(Of OutreachOrganizationSearchResults)
    ''' <summary>
    ''' Takes the whole contact object, unlike the ID-based
    ''' DeleteOutreachOrganizationSiteContactPerson.
    ''' </summary>
    <OperationContract()>
    Sub DeleteOutreachOrganizationContactPerson(ContactPerson As OutreachOrganizationContactPerson)
    ''' <summary>
    ''' Single site by key.
    ''' </summary>
    <OperationContract()>
    Function GetOutreachOrganizationSiteById(OutreachOrganizationSiteID As Integer) As OutreachOrganizationSite
    ''' <summary>
    ''' Single contact by key.
    ''' </summary>
    <OperationContract()>
    Function GetOutreachOrganizationContactPerson(OutreachOrganizationContactPersonID As Integer) As OutreachOrganizationContactPerson
    ''' <summary>
    ''' Site-level counterpart of GetOutreachOrganizationPhysicalAddress.
    ''' </summary>
    <OperationContract()>
    Function GetOutreachOrganizationSitePhysicalAddress(OutreachOrganizationSiteID As Integer) As Address
    ''' <summary>
    ''' Site counterpart of InsertOrUpdateOutreachOrganization with four parts; it has no agency or
    ''' clinic lists.
    ''' </summary>
    <OperationContract()>
    Function InsertOrUpdateOutreachOrganizationSite(OutreachOrganizationSite As OutreachOrganizationSite, OutreachOrganizationSiteContactPersons As List(Of OutreachOrganizationContactPerson), PhysicalAddress As Address, HoursOfOperation As List(Of OutreachOrganizationHoursOfOperation)) As OutreachOrganizationSite
    ''' <summary>
    ''' Every site of one organization.
    ''' </summary>
    <OperationContract()>
    Function GetOutreachOrganizationSitesByOutreachOrgId(OutreachOrganizationID As Integer) As List(Of OutreachOrganizationSite)
    ''' <summary>
    ''' The organization key is required, while the agency and clinic filters are Nullable.
    ''' </summary>
    <OperationContract()>
    Function GetOutreachOrganizationToClinics(OutreachOrganizationID As Integer, LocalAgencyID As Integer?, ClinicID As Integer?) As List(Of OutreachOrganizationToClinic)
    ''' <summary>
    ''' Single manufacturer by key.
    ''' </summary>
    <OperationContract()>
    Function GetManufacturer(ManufacturerID As Integer) As Manufacturer
    ''' <summary>
    ''' Products for one product type.
    ''' </summary>
    <OperationContract()>
    Function GetProducts(ProductTypeID As Integer) As List(Of Product)
    ''' <summary>
    ''' ProductID is Nullable, so a search can run on the name and type list alone.
    ''' </summary>
    <OperationContract()>
    Function SearchProducts(ProductID As Integer?, ProductName As String, ProductTypeIDs As List(Of Integer)) As List(Of Product)
    ''' <summary>
    ''' Returns an Integer key rather than the saved Product.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateProduct(Product As Product) As Integer
    ''' <summary>
    ''' Every inventory row for one product.
    ''' </summary>
    <OperationContract()>
    Function GetProductInventories(ProductID As Integer) As List(Of ProductInventory)
    ''' <summary>
    ''' Product and warehouse together select a single inventory row.
    ''' </summary>
    <OperationContract()>
    Function GetProductInventoryByProductID(ProductID As Integer, WareHouseID As Integer) As ProductInventory
    ''' <summary>
    ''' Single inventory row by its own key.
    ''' </summary>
    <OperationContract()>
    Function GetProductInventory(ProductInventoryID As Integer) As ProductInventory
    ''' <summary>
    ''' Same input as AddOrUpdateProductInventory but returns the saved object instead of an
    ''' Integer.
    ''' </summary>
    <OperationContract()>
    Function SaveOrUpdateProductInventory(ProductInventory As ProductInventory) As ProductInventory
    ''' <summary>
    ''' Every inventory row for one warehouse.
    ''' </summary>
    <OperationContract()>
    Function GetProductInventoriesByWarehouseID(WarehouseID As Integer) As List(Of ProductInventory)
    ''' <summary>
    ''' Returns an Integer key. SaveOrUpdateProductInventory returns the object.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateProductInventory(ProductInventory As ProductInventory) As Integer
    ''' <summary>
    ''' Whole warehouse by key.
    ''' </summary>
    <OperationContract()>
    Function GetWarehouseByWarehouseID(WarehouseID As Integer) As Warehouse
    ''' <summary>
    ''' Same criteria type as SearchProductInventories, but returns item-level results.
    ''' </summary>
    <OperationContract()>
    Function SearchProductInventoryItems(SearchCriteria As ProductInventorySearchCriteria) As List(Of ProductInventoryItemSearchResult)
    ''' <summary>
    ''' Limited to the listed products as held by the source warehouse.
    ''' </summary>
    <OperationContract()>
    Function GetTransferRequestProducts(ProductIDs As List(Of Integer), FromWarehouseID As Integer) As List(Of ProductInventorySearchResult)
    ''' <summary>
    ''' Returns the product-level result type that GetTransferRequestProducts also returns.
    ''' </summary>
    <OperationContract()>
    Function SearchProductInventories(SearchCriteria As ProductInventorySearchCriteria) As List(Of ProductInventorySearchResult)
    ''' <summary>
    ''' Returns the stored issuance.
    ''' </summary>
    <OperationContract()>
    Function InsertOrUpdateProductItemIssuance(ProductItemIssuance As ProductItemIssuance) As ProductItemIssuance
    ''' <summary>
    ''' Single issuance by its own key.
    ''' </summary>
    <OperationContract()>
    Function GetProductItemIssuance(ProductItemIssuanceID As Integer) As ProductItemIssuance
    ''' <summary>
    ''' Single issuance looked up by item.
    ''' </summary>
    <OperationContract()>
    Function GetProductItemIssuanceByItemID(ItemID As Integer) As ProductItemIssuance
    ''' <summary>
    ''' Returns the same result type as SearchProductInventoryItems, keyed by family.
    ''' </summary>
    <OperationContract()>
    Function GetItemsCurrentlyIssued(FamilyID As Integer) As List(Of ProductInventoryItemSearchResult)
    ''' <summary>
    ''' Returns issuance records for a family, where GetItemsCurrentlyIssued returns search results.
    ''' </summary>
    <OperationContract()>
    Function GetCurrentProductItemIssuancesForFamily(FamilyID As Integer) As List(Of ProductItemIssuance)
    ''' <summary>
    ''' Single issuance looked up by transaction.
    ''' </summary>
    <OperationContract()>
    Function GetProductItemIssuanceByInventoryTransactionID(InventoryTransactionID As Integer) As ProductItemIssuance
    ''' <summary>
    ''' No arguments; returns ProductType records.
    ''' </summary>
    <OperationContract()>
    Function GetBreastPumps() As List(Of ProductType)
    ''' <summary>
    ''' Same shape as GetBreastPumps.
    ''' </summary>
    <OperationContract()>
    Function GetBreastPumpSupplies() As List(Of ProductType)
    ''' <summary>
    ''' Returns the stored ProductType.
    ''' </summary>
    <OperationContract()>
    Function InsertOrUpdateProductType(ProductType As ProductType) As ProductType
    ''' <summary>
    ''' The only input is the IsAll flag.
    ''' </summary>
    <OperationContract()>
    Function GetProductTypesByStatus(IsAll As Boolean) As List(Of ProductType)
    ''' <summary>
    ''' Also takes no arguments and returns ProductType records, like GetBreastPumps.
    ''' </summary>
    <OperationContract()>
    Function GetProductTypesByIsBreastPump() As List(Of ProductType)
    ''' <summary>
    ''' Takes no filter arguments.
    ''' </summary>
    <OperationContract()>
    Function GetAllWarehouses() As List(Of Warehouse)
    ''' <summary>
    ''' Returns the whole Warehouse, where GetWareHouseIDByClinicID returns only its key.
    ''' </summary>
    <OperationContract()>
    Function GetWarehouseByClinicID(ClinicID As Integer) As Warehouse
    ''' <summary>
    ''' Local agency counterpart of GetWarehouseByClinicID.
    ''' </summary>
    <OperationContract()>
    Function GetWarehouseByLocalAgencyID(LocalAgencyID As Integer) As Warehouse
    ''' <summary>
    ''' State-level counterpart of GetWarehouseByClinicID.
    ''' </summary>
    <OperationContract()>
    Function GetWarehouseByStateID(StateID As Integer) As Warehouse
    ''' <summary>
    ''' The agency and product keys together select rows across that agency's clinics.
    ''' </summary>
    <OperationContract()>
    Function GetProductInventoriesForAllClinicsByProductID(LocalAgencyID As Integer, ProductID As Integer) As List(Of ProductInventory)
    ''' <summary>
    ''' Returns an Integer key.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateWarehouse(Warehouse As Warehouse) As Integer
    ''' <summary>
    ''' Several transactions and details travel in one wrapper object. A Boolean is the whole reply.
    ''' </summary>
    <OperationContract()>
    Function MultipleInventoryTransactionDataService(MultipleInventoryTransactionAndDetail As MultipleInventoryTransactionAndDetail) As Boolean

End Interface
