Imports System.ServiceModel
Partial Public Interface IVendorDataService
    ''' <summary>
    ''' GetNewTipReportFileName is exposed as a WCF service operation, like every member of this
    ''' interface, and returns the file name as a String.
    ''' </summary>
    <OperationContract()>
    Function GetNewTipReportFileName(ByVal FiscalYear As Integer) As String

    ''' <summary>
    ''' FiscalYear is a String here but an Integer in GetNewTipReportFileName.
    ''' </summary>
    <OperationContract()>
    Function CreateTIPReportDetails(ByVal FiscalYear As String, ByVal TIPReportID As Integer, ByVal AgencyCode As String) As Boolean


    ''' <summary>
    ''' Deletion is keyed only by the report ID, with no fiscal year or agency code as
    ''' CreateTIPReportDetails takes, and reports the outcome as a Boolean.
    ''' </summary>
    <OperationContract()>
    Function DeleteTIPReportDetails(ByVal TIPReportID As Integer) As Boolean

    <OperationContract()>
    Function GetTIPReport(ByVal TIPReportID As Integer) As TIPReport

    ''' <summary>
    ''' Returns the detail rows as a list, separately from the report header that GetTIPReport
    ''' returns.
    ''' </summary>
    <OperationContract()>
    Function GetTIPReportDetails(ByVal TIPReportID As Integer) As List(Of TIPReportDetail)

    ''' <summary>
    ''' One operation covers both insert and update and hands back a TIPReport.
    ''' </summary>
    <OperationContract()>
    Function InsertOrUpdateTipReport(ByVal TIPReport As TIPReport) As TIPReport

    <OperationContract()>
    Function SaveTipReportDetail(ByVal TIPReportDetail As TIPReportDetail) As Boolean

End Interface
