Imports System.ServiceModel
Partial Public Interface IVendorDataService

    ''' <summary>
    ''' Gets the total unique people served by the given vendor. 
    ''' </summary>
    ''' <param name="VendorID">Vendor ID to be used for searching.</param>
    ''' <returns>Search result.</returns>
    <OperationContract()>
    Function GetUniqueParticipanctsServed(ByVal VendorID As Integer) As Integer

End Interface
