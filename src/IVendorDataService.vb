Imports System.ServiceModel
Partial Public Interface IVendorDataService

    ''' <summary>
    ''' Gets the count of Customer Service Issues if any.
    ''' </summary>
    ''' <param name="SearchCriteria"></param>
    ''' <returns></returns>
    <OperationContract()>
    Function GetCustomerServiceIssueCount(ByVal SearchCriteria As CustomerServiceIssueSearchCriteria) As Integer

End Interface
