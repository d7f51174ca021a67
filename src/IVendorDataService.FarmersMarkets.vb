Imports System.ServiceModel
Partial Public Interface IVendorDataService
    ''' <summary>
    ''' Gets farmers market information matching the search criteria.
    ''' </summary>
    ''' <param name="FarmerName">Farmer name to use as part of the search criteria.</param>
    ''' <param name="MarketName">Market name to use as part of the search criteria.</param>
    ''' <param name="SeasonID">Season to use as part of the search criteria.</param>
    ''' <returns>Matching farmers market information.</returns>
    <OperationContract()>
    Function GetFarmersMarketInfoByCriteria(ByVal FarmerName As String, ByVal MarketName As String, ByVal SeasonID As Integer) As List(Of FarmersMarketSearch_Result)

    <OperationContract()>
    Function GetAllFarmersMarkets() As List(Of FarmersMarket)

    <OperationContract()>
    Function GetAllFarmersMarketVendors() As List(Of FarmersMarketVendor)

    <OperationContract()>
    Function GetAllFarmersMarketVendorWICIdHistory() As List(Of FarmersMarketVendorWICIdHistory)

    <OperationContract()>
    Function GetFarmersMarketById(ByVal FarmersMarketID As Integer) As FarmersMarket

    <OperationContract()>
    Function GetFarmersMarketVendorbyId(ByVal FarmersMarketVendorID As Integer) As FarmersMarketVendor

    <OperationContract()>
    Function GetFarmersMarketVendorWICIdHistorybyWICId(ByVal FarmersMarketVendorWICId As String) As FarmersMarketVendorWICIdHistory

    <OperationContract()>
    Function GetFMNPVendorBatchFile() As List(Of FMNPVendorForBatchFile)

End Interface
