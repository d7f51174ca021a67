Imports System.ServiceModel
Partial Public Interface IVendorDataService


    ''' <summary>
    ''' Gets all redemption rows based on a given date range.
    ''' </summary>
    ''' <param name="filter">Inventory Audit Redemption Filter to contain vendor ID and date range.</param>
    ''' <returns>All redemption based on given date range.</returns>  
    <OperationContract()>
    Function GetInventoryAuditRedemptionData(ByVal filter As InventoryAuditRedemptionFilter) As List(Of InventoryAuditRedemptionRow)

    <OperationContract()>
    Function GetInventoryAuditUPCList(ByVal filter As InventoryAuditRedemptionFilter) As List(Of UPC)

    <OperationContract()>
    Function InsertOrUpdateInventoryAudit(ByVal InvestigationID As Integer, ByVal InventoryAudit As InventoryAudit) As InventoryAudit

End Interface
