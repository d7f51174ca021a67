Imports System.ServiceModel
Partial Public Interface IVendorDataService

    ''' <summary>
    ''' Gets the count of Customer Service Issues if any.
    ''' </summary>
    ''' <param name="SearchCriteria"></param>
    ''' <returns></returns>
    <OperationContract()>
    Function GetCustomerServiceIssueCount(ByVal SearchCriteria As CustomerServiceIssueSearchCriteria) As Integer

    ''' <summary>
    ''' Declared as a Sub with a default OperationContract, which is not one-way, so a WCF caller
    ''' still waits for the reply and receives any fault; the whole list of issues goes in one call.
    ''' </summary>
    <OperationContract()>
    Sub AssociateVendorComplaintsWithInvestigation(ByVal VendorComplaints As List(Of CustomerServiceIssue))

    ''' <summary>
    ''' Looks up a single issue by an Integer key; the contract sets no rule for an ID that matches
    ''' nothing.
    ''' </summary>
    <OperationContract()>
    Function GetCustomerServiceIssue(ByVal IssueID As Integer) As CustomerServiceIssue

    <OperationContract()>
    Function GetCustomerServiceIssueAssignmentByID(ByVal IssueAssignmentID As Integer) As CustomerServiceIssueAssignment

    <OperationContract()>
    Function GetCustomerServiceIssueParties(ByVal VendorID As Integer) As List(Of CustomerServiceIssueParty)

    <OperationContract()>
    Function GetCustomerServiceIssuePartyByID(ByVal CustomerServicePartyID As Integer) As CustomerServiceIssueParty

    ''' <summary>
    ''' The ID filters are Integer? so each can be Nothing, while ReportedByAnonymous is a plain
    ''' Boolean and always carries True or False.
    ''' </summary>
    <OperationContract()>
    Function GetCustomerServiceIssueToBeAssociated(ByVal ReportedByFamilyID As Integer?, _
                                                   ByVal ReportedByVendorID As Integer?, _
                                                   ByVal ReportedByWICStaffID As Integer?, _
                                                   ByVal ReportedByOther As String, _
                                                   ByVal ReportedByAnonymous As Boolean, _
                                                   ByVal ReportedAboutFamilyID As Integer?, _
                                                   ByVal ReportedAboutVendorID As Integer?, _
                                                   ByVal ReportedAboutWICStaffID As Integer?, _
                                                   ByVal ReportedAboutOther As String, _
                                                   ByVal ReportedAboutPolicyAndProcedure As String, _
                                                   ByVal ReportedAboutStateID As Integer?, _
                                                   ByVal ReportedAboutLocalAgencyID As Integer?, _
                                                   ByVal ReportedAboutClinicID As Integer?) As List(Of CustomerServiceIssue)

    ''' <summary>
    ''' Under WCF the argument is serialized, so the service does not change the caller's object;
    ''' anything set on the server side comes back only in the returned CustomerServiceIssue.
    ''' </summary>
    <OperationContract()>
    Function InsertOrUpdateCustomerServiceIssue(ByVal CustomerServiceIssue As CustomerServiceIssue) As CustomerServiceIssue

    ''' <summary>
    ''' As with issues, the caller sees server-side changes to the assignment only through the
    ''' returned object.
    ''' </summary>
    <OperationContract()>
    Function InsertOrUpdateCustomerServiceIssueAssignment(ByVal CustomerServiceIssueAssignment As CustomerServiceIssueAssignment) As CustomerServiceIssueAssignment

    <OperationContract()>
    Function InsertOrUpdateCustomerServiceIssueParty(ByVal CustomerServiceIssueParty As CustomerServiceIssueParty) As CustomerServiceIssueParty

    ''' <summary>
    ''' Takes the link object between an issue and a scanned document and returns nothing.
    ''' </summary>
    <OperationContract()>
    Sub SaveCustomerServiceIssueScannedFileInformation(ByVal ScannedDocument As CustomerServiceIssueToScannedDocument)

    ''' <summary>
    ''' Uses the same CustomerServiceIssueSearchCriteria type as GetCustomerServiceIssueCount, but
    ''' returns the list itself rather than an Integer.
    ''' </summary>
    <OperationContract()>
    Function SearchCustomerServiceIssue(ByVal SearchCriteria As CustomerServiceIssueSearchCriteria) As List(Of CustomerServiceIssue)

    ''' <summary>
    ''' Both IDs are plain Integer, not Integer?, so a caller must always supply a vendor and an
    ''' investigation.
    ''' </summary>
    <OperationContract()>
    Function GetVendorCompliants(ByVal VendorID As Integer, ByVal InvestigationID As Integer) As List(Of CustomerServiceIssue)

End Interface
