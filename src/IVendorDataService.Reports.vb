' Adds two report operations to the vendor data service contract, each callable by service
' clients.
Imports System.ServiceModel
Partial Public Interface IVendorDataService
#Region "Reports"
    <OperationContract()>
    Function VendorBatch_MonitoringVisitRoutineNotification() As Integer

    ''' <summary>
    ''' Takes separate due-day thresholds for annual and mandatory training, plus a list of local
    ''' agency IDs.
    ''' </summary>
    <OperationContract()>
    Function VendorTrainingComplianceSearch(ByVal AnnualTrainingDueDays As Integer, ByVal MandatoryTrainingDueDays As Integer, ByVal LocalAgencyIDs As List(Of Integer)) As List(Of VendorTrainingComplianceSearchResult)

#End Region
End Interface
