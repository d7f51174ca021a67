Imports System.ServiceModel
Partial Public Interface IVendorDataService
    <OperationContract()>
    Function GetNewTipReportFileName(ByVal FiscalYear As Integer) As String

    ''' <summary>
    ''' FiscalYear is a String here but an Integer in GetNewTipReportFileName.
    ''' </summary>
    <OperationContract()>
    Function CreateTIPReportDetails(ByVal FiscalYear As String, ByVal TIPReportID As Integer, ByVal AgencyCode As String) As Boolean


    <OperationContract()>
    Function DeleteTIPReportDetails(ByVal TIPReportID As Integer) As Boolean

End Interface
