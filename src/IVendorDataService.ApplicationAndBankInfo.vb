Imports System.ServiceModel
Partial Public Interface IVendorDataService


    ''' <summary>
    ''' Check If vendor has SubmittedOneApplication already
    ''' </summary>
    ''' <returns>Boolean indicating whether vendor submitted or not</returns>
    <OperationContract()>
    Function HasSubmittedOneApplication(ByVal VendorID As Integer?) As Boolean

    ''' <summary>
    ''' Delete the Corporate or Bank Information of the Vendor and other Info that come with it.
    ''' </summary>
    ''' <param name="CorporateBankInfoID">potential Corporate or Bank Info primary key to delete.</param>
    ''' <returns>Boolean indicating whether delete successful or not.</returns>
    <OperationContract()>
    Function DeleteCorporateBankInfo(ByVal CorporateBankInfoID As Integer) As Boolean

    ''' <summary>
    ''' Checks whether the vendor application information has been updated in the database or not
    ''' </summary>
    ''' <param name="model">Vendor Application model with updated information</param>
    ''' <returns>Boolean indicating whether data updated or out of date</returns>
    <OperationContract()>
    Function IsVendorApplicationUpdated(ByVal model As VendorInformation) As Boolean

    <OperationContract()>
    Function GetCorporateBankInfo(ByVal VendorParentID As Integer) As CorporateBankInfo

    <OperationContract()>
    Function InsertOrUpdateCorporateBankInfo(ByVal CorporateBankInfo As CorporateBankInfo) As Integer

    <OperationContract()>
    Function GetAllVendorBankInfo() As List(Of VendorBankInfo)

    <OperationContract()>
    Function GetVendorBankInfo(ByVal VendorID As Integer) As VendorBankInfo

    <OperationContract()>
    Function InsertOrUpdateVendorBankInfo(ByVal VendorBankInfo As VendorBankInfo) As Integer

End Interface
