Imports System.ServiceModel
Partial Public Interface IVendorDataService

    ''' <summary>
    ''' Generates Vendor Authorization PDF.
    ''' </summary>
    ''' <param name="VendorAuthorizationID">Vendor Authorization ID to use for PDF generation.</param>
    ''' <returns>PDF.</returns>
    <OperationContract()>
    Function GetVendorAuthorizationPrintout(ByVal VendorAuthorizationID As Integer) As Byte()

#Region "Offline retrieval"
    ''' <summary>
    ''' Generates Vendor Authorization PDF.
    ''' </summary>
    ''' <param name="model">Vendor Information for Vendor Authorization from model</param>
    ''' <returns>PDF.</returns>
    <OperationContract()>
    Function GetVendorAuthorizationPrintoutByModel(ByVal model As VendorInformation) As Byte()
#End Region

End Interface
