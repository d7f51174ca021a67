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
    <OperationContract()>
    Function GetTheNextAvailableTypeIdentifier() As Integer

#End Region

#Region "Add Or Update Items"

#Region "CheckDuplicate "
    <OperationContract>
    Function IsProductNameAvailable(TypeName As String) As Boolean
    <OperationContract()>
    Function GetWareHouseIDByClinicID(ClinicID As Integer) As Integer
    ''' <summary>
    ''' Every filter is Nullable, so callers may send Nothing for any of them.
    ''' </summary>
    <OperationContract()>
    Function SearchInventoryTransferRequests(ToWarehouseID As Integer?, FromWarehouseID As Integer?, ctInventoryTransferRequestStatusID As Integer?, IsOrder As Boolean?, ProductTypeID As Integer?) As List(Of InventoryTransferRequestResult)
    <OperationContract()>
    Function ISSerialNumberAvailable(serialNr As String) As Boolean

    <OperationContract()>
    Function IsFoodSubcategoryInInventory(FoodSubcategoryID As Integer, WarehouseID As Integer) As Boolean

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

    <OperationContract()>
   Function IsFarmersMarketBookletsIssuanceSuccessful(FamilyID As Integer, WarehouseID As Integer, ProductID As Integer, ItemIDs As List(Of Integer)) As Boolean

    <OperationContract()>
    Function TransactNonSerializedProductTransfer(ProductID As Integer, FromWarehouseID As Integer, ToWarehouseID As Integer, Quantity As Integer) As Boolean
    <OperationContract()>
    Function DeleteInventoryTransaction(FamilyID As Integer, IndividualID As Integer, WarehouseID As Integer, ProductID As Integer, ItemID As Integer) As Boolean
    <OperationContract>
    Function CheckforExsistingSerialNumber(startingSerialnr As String, endingSerialnr As String, ProductID As Integer) As Boolean

    <OperationContract>
    Function GetNumberOfItems(PreviousInvoiceDate As DateTime, InvoceDate As DateTime, ProductTypeID As Integer, TransactionType As Integer, StateAgencyID As Integer) As Integer

    <OperationContract>
    Function GetEBTCardNumberbyFamilyId(familyId As Integer) As String

    <OperationContract>
    Function DuplicateOutreachCheck(OutreachName As String) As Boolean

    <OperationContract>
    Sub DeleteOutreachOrganizationToClinic(OutreachOrganizationToClinicID As Integer)

    <OperationContract>
    Sub DeleteOutreachOrganizationSite(OutreachOrganizationSiteID As Integer)

    <OperationContract>
    Sub DeleteOutreachOrganizationSiteContactPerson(OutreachOrganizationContactPersonID As Integer)
    <OperationContract>
    Function IsCardNumberAlreadyUsed(CardNumber As String, ProductTypeID As Integer) As Boolean
    ''' <summary>
    ''' Tuple items carry no names on the wire, only position, so changing the order or types of
    ''' the four items changes the contract for every caller.
    ''' </summary>
    <OperationContract()>
    Function GetMockParticipantsActiveCardDetails(IsEducationBuy As Boolean) As List(Of Tuple(Of Integer, Integer, String, DateTime))
    <OperationContract()>
    Function CancelExpiredReservations(ExpirationDate As DateTime) As Boolean
    <OperationContract()>
    Function GetMCHProductInventoryFromFTP(FTPDate As DateTime, FileDirectory As String) As Boolean
    <OperationContract()>
    Function PerformCAPOrderFTPTransfer() As Boolean
    <OperationContract()>
    Function CheckForLowInventory(WarehouseID As Integer) As Boolean
    <OperationContract()>
    Function GetAllIssuedFormulaByWarehouses(WarehouseIDs As List(Of Integer), WICFamilyID As String, StartDate As Date, EndDate As Date) As List(Of FormulaIssued)
    <OperationContract()>
    Function IsManufacturerNameAvailable(ID As Integer?, Name As String) As Boolean
#End Region

#End Region

End Interface
