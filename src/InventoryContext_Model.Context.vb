' Exposes a database-first Entity Framework model as one context. Each mapped entity type is a
' DbSet property, and each search is a typed call to a named function import. Entity Framework
' fills the sets when the context starts, and LINQ queries and new entities begin from them. The
' search methods skip LINQ and run imports through the underlying ObjectContext. Every search
' method follows one pattern: it wraps each argument in an ObjectParameter, sends a typed NULL
' when a value is missing, and then calls ExecuteFunction with the import's name. Results come
' back as ObjectResult sequences, which can be enumerated only once.
Option Strict On
Option Explicit On

Imports System.Data.Entity
Imports System.Data.Entity.Infrastructure
Imports System.Data.Entity.Core.Objects
Imports Tormevo.Framework

Partial Public Class InventoryContext
    Inherits ContextBase

    ''' <summary>
    ''' Entity Framework calls this only when it would build the model from Code First conventions.
    ''' This context expects its model from the mapping metadata named in the connection string, so
    ''' reaching this method means that metadata was not supplied.
    ''' </summary>
    Protected Overrides Sub OnModelCreating(modelBuilder As DbModelBuilder)
        ' Throwing stops Entity Framework from quietly inferring a model that need not match the
        ' database. Mapping changes belong in the model metadata, not in code here.
        Throw New UnintentionalCodeFirstException()
    End Sub

    ''' <summary>
    ''' Entity Framework's set discovery assigns this property when the context initialises, which
    ''' is why it has a public setter. Overridable lets a proxy or test double supply a different
    ''' set. Every set below follows the same getter and setter pattern and differs only in its
    ''' entity type.
    ''' </summary>
    Public Overridable Property CardIssuances() As DbSet(Of CardIssuance)
        Get
            Return _CardIssuances
        End Get
        Set
            _CardIssuances = Value
        End Set
    End Property
    Private _CardIssuances As DbSet(Of CardIssuance)

    ''' <summary>
    ''' Queries and inserts for FarmersMarketCardIssuance entities start from this set, which is a
    ''' separate property from CardIssuances.
    ''' </summary>
    Public Overridable Property FarmersMarketCardIssuances() As DbSet(Of FarmersMarketCardIssuance)
        Get
            Return _FarmersMarketCardIssuances
        End Get
        Set
            _FarmersMarketCardIssuances = Value
        End Set
    End Property
    Private _FarmersMarketCardIssuances As DbSet(Of FarmersMarketCardIssuance)

    ''' <summary>
    ''' Adding an InventoryTransaction here and saving writes it through the model's mapping. None
    ''' of the search methods below write data.
    ''' </summary>
    Public Overridable Property InventoryTransactions() As DbSet(Of InventoryTransaction)
        Get
            Return _InventoryTransactions
        End Get
        Set
            _InventoryTransactions = Value
        End Set
    End Property
    Private _InventoryTransactions As DbSet(Of InventoryTransaction)

    ''' <summary>
    ''' How detail rows relate to InventoryTransaction comes from the model metadata, not from
    ''' anything in this class.
    ''' </summary>
    Public Overridable Property InventoryTransactionDetails() As DbSet(Of InventoryTransactionDetail)
        Get
            Return _InventoryTransactionDetails
        End Get
        Set
            _InventoryTransactionDetails = Value
        End Set
    End Property
    Private _InventoryTransactionDetails As DbSet(Of InventoryTransactionDetail)

    Public Overridable Property CardDeactivations() As DbSet(Of CardDeactivation)
        Get
            Return _CardDeactivations
        End Get
        Set
            _CardDeactivations = Value
        End Set
    End Property
    Private _CardDeactivations As DbSet(Of CardDeactivation)

    Public Overridable Property FarmersMarketCardDeactivations() As DbSet(Of FarmersMarketCardDeactivation)
        Get
            Return _FarmersMarketCardDeactivations
        End Get
        Set
            _FarmersMarketCardDeactivations = Value
        End Set
    End Property
    Private _FarmersMarketCardDeactivations As DbSet(Of FarmersMarketCardDeactivation)

    ''' <summary>
    ''' Item entities are reached through this set. ProductInventoryItemSearch returns its own
    ''' result type, not entities from this set.
    ''' </summary>
    Public Overridable Property Items() As DbSet(Of Item)
        Get
            Return _Items
        End Get
        Set
            _Items = Value
        End Set
    End Property
    Private _Items As DbSet(Of Item)

    Public Overridable Property Manufacturers() As DbSet(Of Manufacturer)
        Get
            Return _Manufacturers
        End Get
        Set
            _Manufacturers = Value
        End Set
    End Property
    Private _Manufacturers As DbSet(Of Manufacturer)

    ''' <summary>
    ''' Product is also the type that ProductSearch returns. With the default merge, a searched
    ''' product that was already loaded through this set comes back as the same tracked instance,
    ''' and its in-memory values are kept.
    ''' </summary>
    Public Overridable Property Products() As DbSet(Of Product)
        Get
            Return _Products
        End Get
        Set
            _Products = Value
        End Set
    End Property
    Private _Products As DbSet(Of Product)

    ''' <summary>
    ''' ProductInventorySearch returns ProductInventorySearchResult rows, not ProductInventory
    ''' entities. Editing a stored inventory record therefore starts from this set.
    ''' </summary>
    Public Overridable Property ProductInventories() As DbSet(Of ProductInventory)
        Get
            Return _ProductInventories
        End Get
        Set
            _ProductInventories = Value
        End Set
    End Property
    Private _ProductInventories As DbSet(Of ProductInventory)

    Public Overridable Property ProductTypes() As DbSet(Of ProductType)
        Get
            Return _ProductTypes
        End Get
        Set
            _ProductTypes = Value
        End Set
    End Property
    Private _ProductTypes As DbSet(Of ProductType)

    Public Overridable Property ScannedDocuments() As DbSet(Of ScannedDocument)
        Get
            Return _ScannedDocuments
        End Get
        Set
            _ScannedDocuments = Value
        End Set
    End Property
    Private _ScannedDocuments As DbSet(Of ScannedDocument)

    ''' <summary>
    ''' The warehouse ID arguments of the search methods below are plain integers. They are not
    ''' checked against this set before the call.
    ''' </summary>
    Public Overridable Property Warehouses() As DbSet(Of Warehouse)
        Get
            Return _Warehouses
        End Get
        Set
            _Warehouses = Value
        End Set
    End Property
    Private _Warehouses As DbSet(Of Warehouse)

    Public Overridable Property Addresses() As DbSet(Of Address)
        Get
            Return _Addresses
        End Get
        Set
            _Addresses = Value
        End Set
    End Property
    Private _Addresses As DbSet(Of Address)

    Public Overridable Property OutreachOrganizationToClinics() As DbSet(Of OutreachOrganizationToClinic)
        Get
            Return _OutreachOrganizationToClinics
        End Get
        Set
            _OutreachOrganizationToClinics = Value
        End Set
    End Property
    Private _OutreachOrganizationToClinics As DbSet(Of OutreachOrganizationToClinic)

    Public Overridable Property OutreachOrganizationSites() As DbSet(Of OutreachOrganizationSite)
        Get
            Return _OutreachOrganizationSites
        End Get
        Set
            _OutreachOrganizationSites = Value
        End Set
    End Property
    Private _OutreachOrganizationSites As DbSet(Of OutreachOrganizationSite)

    Public Overridable Property Phones() As DbSet(Of Phone)
        Get
            Return _Phones
        End Get
        Set
            _Phones = Value
        End Set
    End Property
    Private _Phones As DbSet(Of Phone)

    Public Overridable Property OutreachOrganizationHoursOfOperations() As DbSet(Of OutreachOrganizationHoursOfOperation)
        Get
            Return _OutreachOrganizationHoursOfOperations
        End Get
        Set
            _OutreachOrganizationHoursOfOperations = Value
        End Set
    End Property
    Private _OutreachOrganizationHoursOfOperations As DbSet(Of OutreachOrganizationHoursOfOperation)

    Public Overridable Property OutreachOrganizationToAddresses() As DbSet(Of OutreachOrganizationToAddress)
        Get
            Return _OutreachOrganizationToAddresses
        End Get
        Set
            _OutreachOrganizationToAddresses = Value
        End Set
    End Property
    Private _OutreachOrganizationToAddresses As DbSet(Of OutreachOrganizationToAddress)

    Public Overridable Property OutreachOrganizations() As DbSet(Of OutreachOrganization)
        Get
            Return _OutreachOrganizations
        End Get
        Set
            _OutreachOrganizations = Value
        End Set
    End Property
    Private _OutreachOrganizations As DbSet(Of OutreachOrganization)

    ''' <summary>
    ''' OutreachCampaign is the same type that OutreachCampaignSearch returns. Searched campaigns
    ''' and campaigns loaded here share identity in the context, unless a merge option such as
    ''' NoTracking is chosen.
    ''' </summary>
    Public Overridable Property OutreachCampaigns() As DbSet(Of OutreachCampaign)
        Get
            Return _OutreachCampaigns
        End Get
        Set
            _OutreachCampaigns = Value
        End Set
    End Property
    Private _OutreachCampaigns As DbSet(Of OutreachCampaign)

    Public Overridable Property OutreachCampaignActivities() As DbSet(Of OutreachCampaignActivity)
        Get
            Return _OutreachCampaignActivities
        End Get
        Set
            _OutreachCampaignActivities = Value
        End Set
    End Property
    Private _OutreachCampaignActivities As DbSet(Of OutreachCampaignActivity)

    Public Overridable Property ProductItemIssuances() As DbSet(Of ProductItemIssuance)
        Get
            Return _ProductItemIssuances
        End Get
        Set
            _ProductItemIssuances = Value
        End Set
    End Property
    Private _ProductItemIssuances As DbSet(Of ProductItemIssuance)

    ''' <summary>
    ''' This is the set for InventoryTransactionSet entities, a separate type from the
    ''' InventoryTransaction entities in InventoryTransactions.
    ''' </summary>
    Public Overridable Property InventoryTransactionSets() As DbSet(Of InventoryTransactionSet)
        Get
            Return _InventoryTransactionSets
        End Get
        Set
            _InventoryTransactionSets = Value
        End Set
    End Property
    Private _InventoryTransactionSets As DbSet(Of InventoryTransactionSet)

    ''' <summary>
    ''' The set is named People while its entity type is Person. LINQ code refers to People, and new
    ''' objects are created as Person.
    ''' </summary>
    Public Overridable Property People() As DbSet(Of Person)
        Get
            Return _People
        End Get
        Set
            _People = Value
        End Set
    End Property
    Private _People As DbSet(Of Person)

    Public Overridable Property OutreachOrganizationSiteToAddresses() As DbSet(Of OutreachOrganizationSiteToAddress)
        Get
            Return _OutreachOrganizationSiteToAddresses
        End Get
        Set
            _OutreachOrganizationSiteToAddresses = Value
        End Set
    End Property
    Private _OutreachOrganizationSiteToAddresses As DbSet(Of OutreachOrganizationSiteToAddress)

    ''' <summary>
    ''' InventoryTransferRequestSearch returns InventoryTransferRequestResult rows rather than
    ''' entities from this set. Loading a request to change and save it goes through this set.
    ''' </summary>
    Public Overridable Property InventoryTransferRequests() As DbSet(Of InventoryTransferRequest)
        Get
            Return _InventoryTransferRequests
        End Get
        Set
            _InventoryTransferRequests = Value
        End Set
    End Property
    Private _InventoryTransferRequests As DbSet(Of InventoryTransferRequest)

    ''' <summary>
    ''' Items and products of a transfer request are separate entity types with separate sets. How
    ''' they relate to InventoryTransferRequest is defined in the model metadata.
    ''' </summary>
    Public Overridable Property InventoryTransferRequestItems() As DbSet(Of InventoryTransferRequestItem)
        Get
            Return _InventoryTransferRequestItems
        End Get
        Set
            _InventoryTransferRequestItems = Value
        End Set
    End Property
    Private _InventoryTransferRequestItems As DbSet(Of InventoryTransferRequestItem)

    Public Overridable Property InventoryTransferRequestProducts() As DbSet(Of InventoryTransferRequestProduct)
        Get
            Return _InventoryTransferRequestProducts
        End Get
        Set
            _InventoryTransferRequestProducts = Value
        End Set
    End Property
    Private _InventoryTransferRequestProducts As DbSet(Of InventoryTransferRequestProduct)

    Public Overridable Property OutreachOrganizationContactPersons() As DbSet(Of OutreachOrganizationContactPerson)
        Get
            Return _OutreachOrganizationContactPersons
        End Get
        Set
            _OutreachOrganizationContactPersons = Value
        End Set
    End Property
    Private _OutreachOrganizationContactPersons As DbSet(Of OutreachOrganizationContactPerson)

    Public Overridable Property OutreachCampaignToLocations() As DbSet(Of OutreachCampaignToLocation)
        Get
            Return _OutreachCampaignToLocations
        End Get
        Set
            _OutreachCampaignToLocations = Value
        End Set
    End Property
    Private _OutreachCampaignToLocations As DbSet(Of OutreachCampaignToLocation)

    ''' <summary>
    ''' MCHProductInventory is a different entity type from ProductInventory, and the two sets are
    ''' queried independently.
    ''' </summary>
    Public Overridable Property MCHProductInventories() As DbSet(Of MCHProductInventory)
        Get
            Return _MCHProductInventories
        End Get
        Set
            _MCHProductInventories = Value
        End Set
    End Property
    Private _MCHProductInventories As DbSet(Of MCHProductInventory)

    ''' <summary>
    ''' The plural name CAPOrderDatas is part of the context's public surface. Renaming it breaks
    ''' every caller that queries this set.
    ''' </summary>
    Public Overridable Property CAPOrderDatas() As DbSet(Of CAPOrderData)
        Get
            Return _CAPOrderDatas
        End Get
        Set
            _CAPOrderDatas = Value
        End Set
    End Property
    Private _CAPOrderDatas As DbSet(Of CAPOrderData)

    ''' <summary>
    ''' Runs the GetOutreachCampaignTotalFamilies import and returns each row as an
    ''' OutreachCampaignStatisticResult. The ObjectResult can be enumerated only once, so a caller
    ''' that needs the rows twice must copy them to a list first.
    ''' </summary>
    Public Overridable Function GetOutreachCampaignTotalFamilies(campaignID As Nullable(Of Integer)) As ObjectResult(Of OutreachCampaignStatisticResult)
        ' A campaignID of 7 becomes a CampaignID parameter holding 7. Nothing becomes a CampaignID
        ' parameter typed Integer with no value, which reaches the database as NULL while still
        ' matching the import's integer parameter.
        Dim campaignIDParameter As ObjectParameter = If(campaignID.HasValue, New ObjectParameter("CampaignID", campaignID), New ObjectParameter("CampaignID", GetType(Integer)))

        ' DbContext implements IObjectContextAdapter explicitly, and Option Strict is on, so the
        ' DirectCast is needed to reach ObjectContext. ExecuteFunction looks up the import by this
        ' exact name in the model.
        Return DirectCast(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of OutreachCampaignStatisticResult)("GetOutreachCampaignTotalFamilies", campaignIDParameter)
    End Function

    ''' <summary>
    ''' Runs the ProductSearch import and materialises each row as a Product entity using AppendOnly
    ''' merging. Rows already tracked by this context keep their current in-memory values rather
    ''' than being refreshed.
    ''' </summary>
    Public Overridable Function ProductSearch(productID As Nullable(Of Integer), productName As String, productTypeIDs As String) As ObjectResult(Of Product)
        Dim productIDParameter As ObjectParameter = If(productID.HasValue, New ObjectParameter("ProductID", productID), New ObjectParameter("ProductID", GetType(Integer)))

        ' Only Nothing becomes a typed NULL. Any other string, including an empty one, is sent as
        ' a value, so the import receives an empty string rather than NULL.
        Dim productNameParameter As ObjectParameter = If(productName IsNot Nothing, New ObjectParameter("ProductName", productName), New ObjectParameter("ProductName", GetType(String)))

        ' productTypeIDs is passed on as one string. This method does no splitting or checking, so
        ' the caller must format any list of IDs.
        Dim productTypeIDsParameter As ObjectParameter = If(productTypeIDs IsNot Nothing, New ObjectParameter("ProductTypeIDs", productTypeIDs), New ObjectParameter("ProductTypeIDs", GetType(String)))

        Return DirectCast(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of Product)("ProductSearch", productIDParameter, productNameParameter, productTypeIDsParameter)
    End Function

    ''' <summary>
    ''' Does the same call as the overload above, but lets the caller choose how returned Product
    ''' rows merge with tracked entities. For example, OverwriteChanges refreshes tracked products
    ''' from the database, and NoTracking leaves the results untracked.
    ''' </summary>
    Public Overridable Function ProductSearch(productID As Nullable(Of Integer), productName As String, productTypeIDs As String, mergeOption As MergeOption) As ObjectResult(Of Product)
        Dim productIDParameter As ObjectParameter = If(productID.HasValue, New ObjectParameter("ProductID", productID), New ObjectParameter("ProductID", GetType(Integer)))

        Dim productNameParameter As ObjectParameter = If(productName IsNot Nothing, New ObjectParameter("ProductName", productName), New ObjectParameter("ProductName", GetType(String)))

        Dim productTypeIDsParameter As ObjectParameter = If(productTypeIDs IsNot Nothing, New ObjectParameter("ProductTypeIDs", productTypeIDs), New ObjectParameter("ProductTypeIDs", GetType(String)))

        ' mergeOption comes before the parameters in ExecuteFunction. The parameter building above
        ' duplicates the other overload, so any change to one must be copied to the other.
        Return DirectCast(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of Product)("ProductSearch", mergeOption, productIDParameter, productNameParameter, productTypeIDsParameter)
    End Function

    ''' <summary>
    ''' Runs ProductInventorySearch with twelve optional filters and returns
    ''' ProductInventorySearchResult rows. Calling it with every argument Nothing sends twelve typed
    ''' NULLs, so all filtering is left to how the import treats NULL.
    ''' </summary>
    Public Overridable Function ProductInventorySearch(productID As Nullable(Of Integer), productName As String, productTypeIDs As String, warehouseID As Nullable(Of Integer), stateAgencyID As Nullable(Of Integer), localAgencyID As Nullable(Of Integer), clinicID As Nullable(Of Integer), isAllLocation As Nullable(Of Boolean), isSerialized As Nullable(Of Boolean), notIsSerialized As Nullable(Of Boolean), isBothSearchType As Nullable(Of Boolean), isOnlyLowInventory As Nullable(Of Boolean)) As ObjectResult(Of ProductInventorySearchResult)
        Dim productIDParameter As ObjectParameter = If(productID.HasValue, New ObjectParameter("ProductID", productID), New ObjectParameter("ProductID", GetType(Integer)))

        Dim productNameParameter As ObjectParameter = If(productName IsNot Nothing, New ObjectParameter("ProductName", productName), New ObjectParameter("ProductName", GetType(String)))

        Dim productTypeIDsParameter As ObjectParameter = If(productTypeIDs IsNot Nothing, New ObjectParameter("ProductTypeIDs", productTypeIDs), New ObjectParameter("ProductTypeIDs", GetType(String)))

        ' Warehouse, state agency, local agency and clinic are separate single integers here. This
        ' method does not require any of them or check that they agree with each other.
        Dim warehouseIDParameter As ObjectParameter = If(warehouseID.HasValue, New ObjectParameter("WarehouseID", warehouseID), New ObjectParameter("WarehouseID", GetType(Integer)))

        Dim stateAgencyIDParameter As ObjectParameter = If(stateAgencyID.HasValue, New ObjectParameter("StateAgencyID", stateAgencyID), New ObjectParameter("StateAgencyID", GetType(Integer)))

        Dim localAgencyIDParameter As ObjectParameter = If(localAgencyID.HasValue, New ObjectParameter("LocalAgencyID", localAgencyID), New ObjectParameter("LocalAgencyID", GetType(Integer)))

        Dim clinicIDParameter As ObjectParameter = If(clinicID.HasValue, New ObjectParameter("ClinicID", clinicID), New ObjectParameter("ClinicID", GetType(Integer)))

        ' Boolean flags follow the same rule: False is a real value and is sent as False, and only
        ' Nothing becomes NULL. False and Nothing are therefore different arguments to the import.
        Dim isAllLocationParameter As ObjectParameter = If(isAllLocation.HasValue, New ObjectParameter("IsAllLocation", isAllLocation), New ObjectParameter("IsAllLocation", GetType(Boolean)))

        Dim isSerializedParameter As ObjectParameter = If(isSerialized.HasValue, New ObjectParameter("IsSerialized", isSerialized), New ObjectParameter("IsSerialized", GetType(Boolean)))

        ' isSerialized, notIsSerialized and isBothSearchType are independent parameters. This
        ' method passes whatever combination it receives without checking it.
        Dim notIsSerializedParameter As ObjectParameter = If(notIsSerialized.HasValue, New ObjectParameter("NotIsSerialized", notIsSerialized), New ObjectParameter("NotIsSerialized", GetType(Boolean)))

        Dim isBothSearchTypeParameter As ObjectParameter = If(isBothSearchType.HasValue, New ObjectParameter("IsBothSearchType", isBothSearchType), New ObjectParameter("IsBothSearchType", GetType(Boolean)))

        Dim isOnlyLowInventoryParameter As ObjectParameter = If(isOnlyLowInventory.HasValue, New ObjectParameter("IsOnlyLowInventory", isOnlyLowInventory), New ObjectParameter("IsOnlyLowInventory", GetType(Boolean)))

        ' The name strings in the ObjectParameters are what ties each value to the import's
        ' parameters. If a parameter is renamed in the model, its string here must change to
        ' match.
        Return DirectCast(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of ProductInventorySearchResult)("ProductInventorySearch", productIDParameter, productNameParameter, productTypeIDsParameter, warehouseIDParameter, stateAgencyIDParameter, localAgencyIDParameter, clinicIDParameter, isAllLocationParameter, isSerializedParameter, notIsSerializedParameter, isBothSearchTypeParameter, isOnlyLowInventoryParameter)
    End Function

    ''' <summary>
    ''' Item-level search that takes the same product, location and serialisation filters as
    ''' ProductInventorySearch. It adds filters for item ID, quantities, inventory status, item
    ''' name, serial numbers and expiration date, and returns ProductInventoryItemSearchResult rows.
    ''' </summary>
    Public Overridable Function ProductInventoryItemSearch(productID As Nullable(Of Integer), productName As String, productTypeIDs As String, warehouseID As Nullable(Of Integer), itemID As Nullable(Of Integer), itemQuantityCurrent As Nullable(Of Integer), itemQuantityOnHand As Nullable(Of Integer), itemQuantityIssued As Nullable(Of Integer), itemQuantityReserved As Nullable(Of Integer), itemQuantityOutForMaintenance As Nullable(Of Integer), isAllLocation As Nullable(Of Boolean), stateAgencyID As Nullable(Of Integer), localAgencyID As Nullable(Of Integer), clinicID As Nullable(Of Integer), isSerialized As Nullable(Of Boolean), notIsSerialized As Nullable(Of Boolean), isBothSearchType As Nullable(Of Boolean), inventoryStatusID As Nullable(Of Integer), itemName As String, wICSerialNumber As String, manufacturerSerialNumber As String, manufacturerExpirationDate As Nullable(Of Date), isOnlyLowInventory As Nullable(Of Boolean)) As ObjectResult(Of ProductInventoryItemSearchResult)
        Dim productIDParameter As ObjectParameter = If(productID.HasValue, New ObjectParameter("ProductID", productID), New ObjectParameter("ProductID", GetType(Integer)))

        Dim productNameParameter As ObjectParameter = If(productName IsNot Nothing, New ObjectParameter("ProductName", productName), New ObjectParameter("ProductName", GetType(String)))

        Dim productTypeIDsParameter As ObjectParameter = If(productTypeIDs IsNot Nothing, New ObjectParameter("ProductTypeIDs", productTypeIDs), New ObjectParameter("ProductTypeIDs", GetType(String)))

        Dim warehouseIDParameter As ObjectParameter = If(warehouseID.HasValue, New ObjectParameter("WarehouseID", warehouseID), New ObjectParameter("WarehouseID", GetType(Integer)))

        Dim itemIDParameter As ObjectParameter = If(itemID.HasValue, New ObjectParameter("ItemID", itemID), New ObjectParameter("ItemID", GetType(Integer)))

        ' Quantity filters are plain integers. A value of 0 is sent as 0, so only Nothing leaves a
        ' quantity filter as NULL.
        Dim itemQuantityCurrentParameter As ObjectParameter = If(itemQuantityCurrent.HasValue, New ObjectParameter("ItemQuantityCurrent", itemQuantityCurrent), New ObjectParameter("ItemQuantityCurrent", GetType(Integer)))

        Dim itemQuantityOnHandParameter As ObjectParameter = If(itemQuantityOnHand.HasValue, New ObjectParameter("ItemQuantityOnHand", itemQuantityOnHand), New ObjectParameter("ItemQuantityOnHand", GetType(Integer)))

        Dim itemQuantityIssuedParameter As ObjectParameter = If(itemQuantityIssued.HasValue, New ObjectParameter("ItemQuantityIssued", itemQuantityIssued), New ObjectParameter("ItemQuantityIssued", GetType(Integer)))

        Dim itemQuantityReservedParameter As ObjectParameter = If(itemQuantityReserved.HasValue, New ObjectParameter("ItemQuantityReserved", itemQuantityReserved), New ObjectParameter("ItemQuantityReserved", GetType(Integer)))

        Dim itemQuantityOutForMaintenanceParameter As ObjectParameter = If(itemQuantityOutForMaintenance.HasValue, New ObjectParameter("ItemQuantityOutForMaintenance", itemQuantityOutForMaintenance), New ObjectParameter("ItemQuantityOutForMaintenance", GetType(Integer)))

        Dim isAllLocationParameter As ObjectParameter = If(isAllLocation.HasValue, New ObjectParameter("IsAllLocation", isAllLocation), New ObjectParameter("IsAllLocation", GetType(Boolean)))

        Dim stateAgencyIDParameter As ObjectParameter = If(stateAgencyID.HasValue, New ObjectParameter("StateAgencyID", stateAgencyID), New ObjectParameter("StateAgencyID", GetType(Integer)))

        Dim localAgencyIDParameter As ObjectParameter = If(localAgencyID.HasValue, New ObjectParameter("LocalAgencyID", localAgencyID), New ObjectParameter("LocalAgencyID", GetType(Integer)))

        Dim clinicIDParameter As ObjectParameter = If(clinicID.HasValue, New ObjectParameter("ClinicID", clinicID), New ObjectParameter("ClinicID", GetType(Integer)))

        Dim isSerializedParameter As ObjectParameter = If(isSerialized.HasValue, New ObjectParameter("IsSerialized", isSerialized), New ObjectParameter("IsSerialized", GetType(Boolean)))

        Dim notIsSerializedParameter As ObjectParameter = If(notIsSerialized.HasValue, New ObjectParameter("NotIsSerialized", notIsSerialized), New ObjectParameter("NotIsSerialized", GetType(Boolean)))

        Dim isBothSearchTypeParameter As ObjectParameter = If(isBothSearchType.HasValue, New ObjectParameter("IsBothSearchType", isBothSearchType), New ObjectParameter("IsBothSearchType", GetType(Boolean)))

        ' inventoryStatusID is passed as a raw integer. No lookup against a status table happens
        ' in this method.
        Dim inventoryStatusIDParameter As ObjectParameter = If(inventoryStatusID.HasValue, New ObjectParameter("InventoryStatusID", inventoryStatusID), New ObjectParameter("InventoryStatusID", GetType(Integer)))

        Dim itemNameParameter As ObjectParameter = If(itemName IsNot Nothing, New ObjectParameter("ItemName", itemName), New ObjectParameter("ItemName", GetType(String)))

        ' The parameter string is WICSerialNumber while the VB argument is wICSerialNumber. The
        ' import matches on the string, not on the VB name.
        Dim wICSerialNumberParameter As ObjectParameter = If(wICSerialNumber IsNot Nothing, New ObjectParameter("WICSerialNumber", wICSerialNumber), New ObjectParameter("WICSerialNumber", GetType(String)))

        Dim manufacturerSerialNumberParameter As ObjectParameter = If(manufacturerSerialNumber IsNot Nothing, New ObjectParameter("ManufacturerSerialNumber", manufacturerSerialNumber), New ObjectParameter("ManufacturerSerialNumber", GetType(String)))

        ' A Date is sent as given, time part included, and Nothing becomes NULL typed as Date.
        ' Whether the import compares whole dates or exact times is up to the import.
        Dim manufacturerExpirationDateParameter As ObjectParameter = If(manufacturerExpirationDate.HasValue, New ObjectParameter("ManufacturerExpirationDate", manufacturerExpirationDate), New ObjectParameter("ManufacturerExpirationDate", GetType(Date)))

        Dim isOnlyLowInventoryParameter As ObjectParameter = If(isOnlyLowInventory.HasValue, New ObjectParameter("IsOnlyLowInventory", isOnlyLowInventory), New ObjectParameter("IsOnlyLowInventory", GetType(Boolean)))

        ' ObjectResult reads rows from an open data reader as they are enumerated. The connection
        ' stays busy until enumeration finishes or the result is disposed.
        Return DirectCast(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of ProductInventoryItemSearchResult)("ProductInventoryItemSearch", productIDParameter, productNameParameter, productTypeIDsParameter, warehouseIDParameter, itemIDParameter, itemQuantityCurrentParameter, itemQuantityOnHandParameter, itemQuantityIssuedParameter, itemQuantityReservedParameter, itemQuantityOutForMaintenanceParameter, isAllLocationParameter, stateAgencyIDParameter, localAgencyIDParameter, clinicIDParameter, isSerializedParameter, notIsSerializedParameter, isBothSearchTypeParameter, inventoryStatusIDParameter, itemNameParameter, wICSerialNumberParameter, manufacturerSerialNumberParameter, manufacturerExpirationDateParameter, isOnlyLowInventoryParameter)
    End Function

    ''' <summary>
    ''' Runs OutreachCampaignSearch and materialises OutreachCampaign entities with AppendOnly
    ''' merging. stateAgencyID is a single integer, while local agencies and clinics arrive as
    ''' strings.
    ''' </summary>
    Public Overridable Function OutreachCampaignSearch(campaignID As Nullable(Of Integer), name As String, description As String, startDate As Nullable(Of Date), stateAgencyID As Nullable(Of Integer), localAgencyIDs As String, clinicIDs As String) As ObjectResult(Of OutreachCampaign)
        Dim campaignIDParameter As ObjectParameter = If(campaignID.HasValue, New ObjectParameter("CampaignID", campaignID), New ObjectParameter("CampaignID", GetType(Integer)))

        Dim nameParameter As ObjectParameter = If(name IsNot Nothing, New ObjectParameter("Name", name), New ObjectParameter("Name", GetType(String)))

        Dim descriptionParameter As ObjectParameter = If(description IsNot Nothing, New ObjectParameter("Description", description), New ObjectParameter("Description", GetType(String)))

        ' A startDate of Nothing sends NULL typed as Date. Otherwise the full Date value, time
        ' included, is sent unchanged.
        Dim startDateParameter As ObjectParameter = If(startDate.HasValue, New ObjectParameter("StartDate", startDate), New ObjectParameter("StartDate", GetType(Date)))

        Dim stateAgencyIDParameter As ObjectParameter = If(stateAgencyID.HasValue, New ObjectParameter("StateAgencyID", stateAgencyID), New ObjectParameter("StateAgencyID", GetType(Integer)))

        ' localAgencyIDs and clinicIDs go through as single strings with no splitting, so the
        ' caller formats them.
        Dim localAgencyIDsParameter As ObjectParameter = If(localAgencyIDs IsNot Nothing, New ObjectParameter("LocalAgencyIDs", localAgencyIDs), New ObjectParameter("LocalAgencyIDs", GetType(String)))

        Dim clinicIDsParameter As ObjectParameter = If(clinicIDs IsNot Nothing, New ObjectParameter("ClinicIDs", clinicIDs), New ObjectParameter("ClinicIDs", GetType(String)))

        Return DirectCast(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of OutreachCampaign)("OutreachCampaignSearch", campaignIDParameter, nameParameter, descriptionParameter, startDateParameter, stateAgencyIDParameter, localAgencyIDsParameter, clinicIDsParameter)
    End Function

    ''' <summary>
    ''' Overload that takes a MergeOption, such as NoTracking for campaigns that are only displayed.
    ''' Its parameters are built exactly as in the overload above and must stay in step with it.
    ''' </summary>
    Public Overridable Function OutreachCampaignSearch(campaignID As Nullable(Of Integer), name As String, description As String, startDate As Nullable(Of Date), stateAgencyID As Nullable(Of Integer), localAgencyIDs As String, clinicIDs As String, mergeOption As MergeOption) As ObjectResult(Of OutreachCampaign)
        Dim campaignIDParameter As ObjectParameter = If(campaignID.HasValue, New ObjectParameter("CampaignID", campaignID), New ObjectParameter("CampaignID", GetType(Integer)))

        Dim nameParameter As ObjectParameter = If(name IsNot Nothing, New ObjectParameter("Name", name), New ObjectParameter("Name", GetType(String)))

        Dim descriptionParameter As ObjectParameter = If(description IsNot Nothing, New ObjectParameter("Description", description), New ObjectParameter("Description", GetType(String)))

        Dim startDateParameter As ObjectParameter = If(startDate.HasValue, New ObjectParameter("StartDate", startDate), New ObjectParameter("StartDate", GetType(Date)))

        Dim stateAgencyIDParameter As ObjectParameter = If(stateAgencyID.HasValue, New ObjectParameter("StateAgencyID", stateAgencyID), New ObjectParameter("StateAgencyID", GetType(Integer)))

        Dim localAgencyIDsParameter As ObjectParameter = If(localAgencyIDs IsNot Nothing, New ObjectParameter("LocalAgencyIDs", localAgencyIDs), New ObjectParameter("LocalAgencyIDs", GetType(String)))

        Dim clinicIDsParameter As ObjectParameter = If(clinicIDs IsNot Nothing, New ObjectParameter("ClinicIDs", clinicIDs), New ObjectParameter("ClinicIDs", GetType(String)))

        Return DirectCast(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of OutreachCampaign)("OutreachCampaignSearch", mergeOption, campaignIDParameter, nameParameter, descriptionParameter, startDateParameter, stateAgencyIDParameter, localAgencyIDsParameter, clinicIDsParameter)
    End Function

    ''' <summary>
    ''' Runs OutreachOrganizationSearch and returns rows typed OutreachOrganizationSearchResults.
    ''' This is a different type from the OutreachOrganization entities held in
    ''' OutreachOrganizations.
    ''' </summary>
    Public Overridable Function OutreachOrganizationSearch(outreachOrganizationID As Nullable(Of Integer), outreachOrganizationTypeID As Nullable(Of Integer), outreachOrganizationName As String, stateAgencyID As Nullable(Of Integer), localAgencyIDs As String, clinicIDs As String) As ObjectResult(Of OutreachOrganizationSearchResults)
        Dim outreachOrganizationIDParameter As ObjectParameter = If(outreachOrganizationID.HasValue, New ObjectParameter("OutreachOrganizationID", outreachOrganizationID), New ObjectParameter("OutreachOrganizationID", GetType(Integer)))

        Dim outreachOrganizationTypeIDParameter As ObjectParameter = If(outreachOrganizationTypeID.HasValue, New ObjectParameter("OutreachOrganizationTypeID", outreachOrganizationTypeID), New ObjectParameter("OutreachOrganizationTypeID", GetType(Integer)))

        Dim outreachOrganizationNameParameter As ObjectParameter = If(outreachOrganizationName IsNot Nothing, New ObjectParameter("OutreachOrganizationName", outreachOrganizationName), New ObjectParameter("OutreachOrganizationName", GetType(String)))

        ' stateAgencyID is a single integer, while the local agency and clinic filters below are
        ' strings. Nothing in any of them sends a typed NULL.
        Dim stateAgencyIDParameter As ObjectParameter = If(stateAgencyID.HasValue, New ObjectParameter("StateAgencyID", stateAgencyID), New ObjectParameter("StateAgencyID", GetType(Integer)))

        Dim localAgencyIDsParameter As ObjectParameter = If(localAgencyIDs IsNot Nothing, New ObjectParameter("LocalAgencyIDs", localAgencyIDs), New ObjectParameter("LocalAgencyIDs", GetType(String)))

        Dim clinicIDsParameter As ObjectParameter = If(clinicIDs IsNot Nothing, New ObjectParameter("ClinicIDs", clinicIDs), New ObjectParameter("ClinicIDs", GetType(String)))

        Return DirectCast(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of OutreachOrganizationSearchResults)("OutreachOrganizationSearch", outreachOrganizationIDParameter, outreachOrganizationTypeIDParameter, outreachOrganizationNameParameter, stateAgencyIDParameter, localAgencyIDsParameter, clinicIDsParameter)
    End Function

    ''' <summary>
    ''' Runs InventoryTransferRequestSearch with optional destination warehouse, source warehouse,
    ''' status, order flag and product type filters, and returns InventoryTransferRequestResult
    ''' rows.
    ''' </summary>
    Public Overridable Function InventoryTransferRequestSearch(toWarehouseID As Nullable(Of Integer), fromWarehouseID As Nullable(Of Integer), ctInventoryTransferRequestStatusID As Nullable(Of Integer), isOrder As Nullable(Of Boolean), productTypeID As Nullable(Of Integer)) As ObjectResult(Of InventoryTransferRequestResult)
        Dim toWarehouseIDParameter As ObjectParameter = If(toWarehouseID.HasValue, New ObjectParameter("ToWarehouseID", toWarehouseID), New ObjectParameter("ToWarehouseID", GetType(Integer)))

        Dim fromWarehouseIDParameter As ObjectParameter = If(fromWarehouseID.HasValue, New ObjectParameter("FromWarehouseID", fromWarehouseID), New ObjectParameter("FromWarehouseID", GetType(Integer)))

        ' This parameter string keeps its lowercase ct prefix. It must match the import's
        ' parameter name as written, unlike the capitalised names used elsewhere.
        Dim ctInventoryTransferRequestStatusIDParameter As ObjectParameter = If(ctInventoryTransferRequestStatusID.HasValue, New ObjectParameter("ctInventoryTransferRequestStatusID", ctInventoryTransferRequestStatusID), New ObjectParameter("ctInventoryTransferRequestStatusID", GetType(Integer)))

        ' An isOrder of False is sent as False, and only Nothing becomes NULL, so False and
        ' Nothing are different filters to the import.
        Dim isOrderParameter As ObjectParameter = If(isOrder.HasValue, New ObjectParameter("IsOrder", isOrder), New ObjectParameter("IsOrder", GetType(Boolean)))

        Dim productTypeIDParameter As ObjectParameter = If(productTypeID.HasValue, New ObjectParameter("ProductTypeID", productTypeID), New ObjectParameter("ProductTypeID", GetType(Integer)))

        ' Like every search here, this method returns a single-use ObjectResult. Enumerating it a
        ' second time throws instead of running the import again.
        Return DirectCast(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of InventoryTransferRequestResult)("InventoryTransferRequestSearch", toWarehouseIDParameter, fromWarehouseIDParameter, ctInventoryTransferRequestStatusIDParameter, isOrderParameter, productTypeIDParameter)
    End Function

End Class
