Imports System.ServiceModel
''' <summary>
'''  Contract for the VendorDataService
''' </summary>
<ServiceContract(Namespace:="www.fns.usda.gov/WIC/Tormevo")>
Partial Public Interface IVendorDataService
    Inherits Tormevo.Common.WebServices.IServiceContract

    ''' <summary>
    ''' Both lists hold Integers. Overpayment values are Decimal?, so a key can map to Nothing.
    ''' </summary>
    <OperationContract()>
    Function SaveFoodInstrumentsCommunication(ByVal UserID As Integer?, ByVal StateAgencyID As Integer?, ByVal SentList As List(Of Integer), ByVal EmailList As List(Of Integer), ByVal OverpaymentAmounts As Dictionary(Of Integer, Decimal?)) As Boolean

    <OperationContract()>
    Function GetVendorsWithOutstandingMandatoryTrainingByTrainingEvent(ByVal StaffEventID As Integer) As List(Of MandatoryTrainingVendor)

    ''' <summary>
    ''' Returns two summary lists in a Tuple, read as Item1 and Item2.
    ''' </summary>
    <OperationContract()>
    Function GetPriceSurveyFoodBasketAnalysisStatistics(ByVal VendorId As Integer, ByVal FoodBasketID As Integer, ByVal MinimumDaysRequired As Integer, ByVal MaximumDaysToAnalyze As Integer) As Tuple(Of List(Of FoodAnalysisSummaryItem), List(Of FoodAnalysisSummaryItem))

    ''' <summary>
    ''' Takes the same inputs and returns the same result shape as
    ''' GetPriceSurveyFoodBasketAnalysisStatistics.
    ''' </summary>
    <OperationContract()>
    Function GetPeerFoodBasketAnalysisStatistics(ByVal VendorId As Integer, ByVal FoodBasketID As Integer, ByVal MinimumDaysRequired As Integer, ByVal MaximumDaysToAnalyze As Integer) As Tuple(Of List(Of FoodAnalysisSummaryItem), List(Of FoodAnalysisSummaryItem))

    <OperationContract()>
    Function SNAPIDCheck(ByVal SNAPID As String, ByVal VendorID As Integer) As Boolean

    ''' <summary>
    ''' Matches on first and last name only. The parent-owner search below returns the same
    ''' DuplicateOwner type.
    ''' </summary>
    <OperationContract()>
    Function DuplicateVendorOwnerSearch(ByVal FirstName As String, ByVal LastName As String) As List(Of DuplicateOwner)

    <OperationContract()>
    Function DuplicateVendorParentOwnerSearch(ByVal FirstName As String, ByVal LastName As String) As List(Of DuplicateOwner)

    ''' <summary>
    ''' TransactionFlow Allowed lets a caller's transaction flow in when the binding supports it.
    ''' Calls without one still work.
    ''' </summary>
    <OperationContract()>
    <TransactionFlow(TransactionFlowOption.Allowed)>
    Function UpdateVendorCommentThreadID(ByVal VendorId As Integer, ByVal CommentThreadID As Integer?) As Integer

    ''' <summary>
    ''' This is a Sub, so callers learn of a failure only through a fault.
    ''' </summary>
    <OperationContract()>
    Sub AddNewVendorWicID(ByVal VendorID As Integer, ByVal WicId As String)

    ''' <summary>
    ''' Dictionary keys are unique, so each String key maps to exactly one Integer.
    ''' </summary>
    <OperationContract()>
    Function GetVendorDictionary() As Dictionary(Of String, Integer)

    ''' <summary>
    ''' No argument limits what this deletes. It can join a caller's transaction.
    ''' </summary>
    <OperationContract()>
    <TransactionFlow(TransactionFlowOption.Allowed)>
    Sub DeleteUnapprovedAndUnassociatedVendorParents()

    <OperationContract()>
    Function GetVendorParentVendorSortFields(ByVal VendorParentID As Integer) As List(Of String)

    <OperationContract()>
    <TransactionFlow(TransactionFlowOption.Allowed)>
    Sub DeleteVendorContactPerson(ByVal VendorContactPersonID As Integer)

    ''' <summary>
    ''' This delete has no TransactionFlow attribute, so it never joins a caller's transaction. It
    ''' needs both the link ID and the owner ID.
    ''' </summary>
    <OperationContract()>
    Sub DeleteVendorOwner(ByVal VendorToVendorOwnerID As Integer, ByVal VendorOwnerID As Integer)

    <OperationContract()>
    <TransactionFlow(TransactionFlowOption.Allowed)>
    Sub DeleteVendorParentOwner(ByVal VendorParentOwnerID As Integer)

    <OperationContract()>
    Function GetVendorSearchCount(ByVal filter As VendorSearchFilter) As Integer

    <OperationContract()>
    Function UPCExistsInMinimumInventoryDefinition(ByVal UPCId As Integer) As Boolean

    <OperationContract()>
    Function UPCExistsInPriceSurvey(ByVal UPCId As Integer) As Boolean

    ''' <summary>
    ''' Checks several vendors in one call. EffectiveDate is nullable.
    ''' </summary>
    <OperationContract()>
    Function ValidatePriceSurveyEffectiveDateUnique(ByVal VendorIDs As List(Of Integer), ByVal PriceSurveyId As Integer, ByVal EffectiveDate As Date?) As Boolean

    ''' <summary>
    ''' SoftDeletePriceSurvey and DeletePriceSurvey take the same ID, and both can join a caller's
    ''' transaction.
    ''' </summary>
    <OperationContract()>
    <TransactionFlow(TransactionFlowOption.Allowed)>
    Sub SoftDeletePriceSurvey(ByVal priceSurveyID As Integer)

    <OperationContract()>
    <TransactionFlow(TransactionFlowOption.Allowed)>
    Sub DeletePriceSurvey(ByVal priceSurveyID As Integer)

    <OperationContract()>
    Function IsCategoryMinimum(ByVal PeerGroupID As Integer, ByVal FoodSubCategoryID As Integer) As Boolean

    ''' <summary>
    ''' Unlike the other deletes here, this one reports its outcome as a Boolean.
    ''' </summary>
    <OperationContract()>
    <TransactionFlow(TransactionFlowOption.Allowed)>
    Function DeleteInventorySurvey(ByVal InventorySurveyID As Integer) As Boolean

    <OperationContract()>
    <TransactionFlow(TransactionFlowOption.Allowed)>
    Sub DeleteGeographicArea(ByVal GeographicAreaID As Integer)

    <OperationContract()>
    <TransactionFlow(TransactionFlowOption.Allowed)>
    Sub DeleteGeographicAreaDefinition(ByVal GeographicAreaDefinitionID As Integer)

    <OperationContract()>
    Function GetNumberOfVendorsInGeographicArea(ByVal GeographicAreaID As Integer) As Integer

    <OperationContract()>
    Function GetNumberOfParticipantsInGeographicArea(ByVal GeographicAreaID As Integer) As Integer

    ''' <summary>
    ''' These parameterless Subs have no TransactionFlow attribute, so they run outside any caller's
    ''' transaction.
    ''' </summary>
    <OperationContract()>
    Sub UpdateFoodBasketActiveStatus()

    <OperationContract()>
    Sub UpdateGeographicAreaParticipantsToVendors()

    ''' <summary>
    ''' Returns a String rather than a Boolean.
    ''' </summary>
    <OperationContract()>
    Function CheckGeographicAreaForPeerGroup(ByVal GeographicAreaID As Integer) As String

    <OperationContract()>
    Function DuplicatePeerGroupCheck(ByVal _Name As String) As Boolean

    <OperationContract()>
    Function GetPeerGroupCount() As Integer

    <OperationContract()>
    Function GetVendorCountByPeerGroup(ByVal PeerGroupID As Integer) As Integer

    <OperationContract()>
    <TransactionFlow(TransactionFlowOption.Allowed)>
    Sub DeleteFoodBasketDetail(ByVal FoodBasketDetailID As Integer)

    <OperationContract()>
    <TransactionFlow(TransactionFlowOption.Allowed)>
    Sub DeleteFoodBasket(ByVal FoodBasketID As Integer)

    <OperationContract()>
    Function GetIsFoodBasketUsed(ByVal FoodBasketId As Integer) As Boolean

    <OperationContract()>
    <TransactionFlow(TransactionFlowOption.Allowed)>
    Sub DeleteVendorMonitoringVisit(ByVal VendorMonitoringVisitID As Integer)

    <OperationContract()>
    Function GetTheNextAvailableIssueIdentifier() As Integer

    <OperationContract()>
    Function IsInvestigationClosed(ByVal InvestigationID As Integer) As Boolean

    <OperationContract()>
    <TransactionFlow(TransactionFlowOption.Allowed)>
    Sub DeleteVendorInvestigation(ByVal VendorInvestigationID As Integer)

    ''' <summary>
    ''' New and latest case numbers are separate calls, each per vendor, and both return Strings.
    ''' </summary>
    <OperationContract()>
    Function GetNewInvestigationCaseNumber(ByVal VendorID As Integer) As String

    <OperationContract()>
    Function GetLatestInvestigationCaseNumber(ByVal VendorID As Integer) As String

    ''' <summary>
    ''' A single call covers every vendor in the list under one risk analysis ID.
    ''' </summary>
    <OperationContract()>
    Sub CreateNewInvestigationsFromRiskAnalysis(ByVal VendorIDs As List(Of Integer), ByVal VendorRiskAnalysisID As Integer)

    <OperationContract()>
    Function GetVendorContractPeriod(ByVal VendorID As Integer) As String

    ''' <summary>
    ''' The return type is a plain Integer, so it cannot be Nothing.
    ''' </summary>
    <OperationContract()>
    Function GetOpenInvestigationIDByVendorID(ByVal VendorID As Integer) As Integer

    ''' <summary>
    ''' Unassessed violations are deleted per monitoring visit, compliance buy or inventory audit.
    ''' The call after this one removes one violation by ID.
    ''' </summary>
    <OperationContract()>
    Sub DeleteUnassessedVendorViolationsForMonitorVisit(ByVal MonitoringVisitID As Integer)

    <OperationContract()>
    Sub DeleteVendorViolationForMonitorVisit(ByVal MonitoringVisitID As Integer, ByVal VendorViolationID As Integer)

    <OperationContract()>
    Sub DeleteUnassessedVendorViolationsForComplianceBuy(ByVal ComplianceBuyID As Integer)

    <OperationContract()>
    Sub DeleteUnassessedVendorViolationsForInventoryAudit(ByVal InventoryAuditID As Integer)

    <OperationContract()>
    Function GetIsViolationUsed(ByVal ViolationId As Integer) As Boolean

    <OperationContract()>
    <TransactionFlow(TransactionFlowOption.Allowed)>
    Sub SoftDeleteViolation(ByVal ViolationId As Integer)

    ''' <summary>
    ''' The SystemConfig values come from the caller, so the service uses whatever the caller sends.
    ''' </summary>
    <OperationContract()>
    Function GetTotalCurrentSantionPoints(ByVal VendorId As Integer, ByVal SystemConfigContractExpiresViolations As Boolean, ByVal SystemConfigSanctionPointLifetimeDays As Integer) As Integer

    ''' <summary>
    ''' Adds the disqualification threshold to the same three inputs as
    ''' GetTotalCurrentSantionPoints.
    ''' </summary>
    <OperationContract()>
    Function GetTotalSuggestedSanctionPointDisqualificationDays(ByVal VendorId As Integer, ByVal SystemConfigContractExpiresViolations As Boolean, ByVal SystemConfigSanctionPointLifetimeDays As Integer, ByVal SystemConfigSanctionPointDisqualificationThreshold As Integer) As Integer

    <OperationContract()>
    Function GetNextViolationID() As Integer

    <OperationContract()>
    Function GetMockParticipantIDByWicID(ByVal wicID As String) As Integer

    ''' <summary>
    ''' InventoryAuditAndSummaryData loads three ways: the open audit by vendor, by filter, or by
    ''' audit ID.
    ''' </summary>
    <OperationContract()>
    Function GetOpenedInventoryAudit(ByVal VendorID As Integer) As InventoryAuditAndSummaryData

    <OperationContract()>
    Function GetInventoryAuditValidationSummaryData(ByVal filter As InventoryAuditRedemptionFilter) As InventoryAuditAndSummaryData

    <OperationContract()>
    Function GetInventoryAudit(ByVal InventoryAuditID As Integer) As InventoryAuditAndSummaryData

    <OperationContract()>
    Function GetInventoryAuditReportContentById(ByVal InventoryAuditReportID As Integer) As Byte()

    <OperationContract()>
    Function GetFoodBasketAnalyses(ByVal VendorID As Integer) As List(Of FoodBasketAnalyses)

    <OperationContract()>
    Function GetArchiveTextFile(ByVal ID As Integer) As String

    <OperationContract()>
    Function GetArchivePDFFile(ByVal ID As Integer) As Byte()

    <OperationContract()>
    Function GetVendorEmailAddressByID(ByVal ID As Integer) As String

    <OperationContract()>
    Function GetCountOfAllVendors() As Integer

    <OperationContract()>
    Function GetCountOfAllAuthorizedVendors(ByVal StateID As Integer) As Integer

    ''' <summary>
    ''' VendorID is nullable, so Nothing is an accepted input.
    ''' </summary>
    <OperationContract()>
    Sub VendorBatch_UpdateHighRisk(ByVal VendorID As Integer?)

    <OperationContract()>
    Function HasExistingOpenComplianceBuy(ByVal VendorID As Integer) As Boolean

    <OperationContract()>
    Function HasExistingOpenMonitoringVisit(ByVal VendorID As Integer) As Boolean

    <OperationContract()>
    Function HasExistingOpenInventoryAudit(ByVal VendorID As Integer) As Boolean

    <OperationContract()>
    Function HasExistingOpenInvestigation(ByVal VendorID As Integer) As Boolean

    ''' <summary>
    ''' Takes the whole import as one String and returns a String.
    ''' </summary>
    <OperationContract()>
    Function ImportFarmersAndMarkets(ByVal text As String) As String

    <OperationContract()>
    <TransactionFlow(TransactionFlowOption.Allowed)>
    Sub DeleteManageVendorForms(ByVal ManageVendorFormsID As Integer)

    ''' <summary>
    ''' StatusSelection is a Boolean, so only two states can be requested.
    ''' </summary>
    <OperationContract()>
    Function GetAllVendorFormSelection(ByVal StatusSelection As Boolean) As List(Of VendorForms)

    <OperationContract()>
    Function GetManageVendorForms(ByVal StatusSelection As Boolean) As List(Of ManageVendorFormStatus)

    <OperationContract()>
    Function GetVendorFormByID(ByVal ID As Integer) As List(Of VendorPDFForms)

    ''' <summary>
    ''' VenFrm is passed as an Integer alongside the ID, as in the next three calls.
    ''' </summary>
    <OperationContract()>
    Function GetVendorDocsByID(ByVal ID As Integer, ByVal VenFrm As Integer) As List(Of VendorPrintableDocsSharedInfo)

    <OperationContract()>
    Function GetVendorMonitorVisitDocsPrintout(ByVal VendorID As Integer, ByVal VenFrm As Integer) As Byte()

    <OperationContract()>
    Function GetVendorMonitorVisitDocsPrintoutByModel(ByVal model As VendorMonitoringVisitInformation, ByVal VenFrm As Integer) As Byte()

    <OperationContract()>
    Function GetVendorMonitorVisitObservationByID(ByVal ID As Integer) As List(Of VendorMonitoringVisitObservation)

    <OperationContract()>
    Function GetVendorPortalFormByID(ByVal ID As Integer, ByVal VenFrm As Integer) As List(Of VendorManagementFormSelection)

    <OperationContract()>
    Function SaveAttestationForm(ByVal VendorAuthID As Integer, ByVal FileName As String, ByVal Title As String, ByVal FileType As Integer, ByVal UserId As Integer) As Boolean

    ''' <summary>
    ''' VendorID is nullable here too, as in VendorBatch_UpdateHighRisk.
    ''' </summary>
    <OperationContract()>
    Function VendorBatch_UpdateVendorStatus(ByVal VendorID As Integer?) As Boolean

    <OperationContract()>
    Function VendorBatch_SystemAlert(ByVal VendorID As Integer?) As Boolean

    <OperationContract()>
    Function PrirerelCustomerServiceSystemFTPFileTransfer() As Boolean

    <OperationContract()>
    Function GetVendorNameByID(ByVal vendorID As Integer) As String

    <OperationContract()>
    Function CreateOrUpdateVendorInEBT(ByVal request As EBTUpdateVendorRequest) As EBTResponseMessage

    ''' <summary>
    ''' Each Tuple holds two Dates, read as Item1 and Item2.
    ''' </summary>
    <OperationContract()>
    Function GetUnExpiredIssuedFoodInstrumentUseDates(ByVal MockParticipantID As Integer) As List(Of Tuple(Of Date, Date))

    ''' <summary>
    ''' The list holds Integer?, so its entries may be Nothing.
    ''' </summary>
    <OperationContract()>
    Function GetStoreTypesForPeerGroupCriteria(ByVal PeerGroupCriteriaID As Integer) As List(Of Integer?)

    ''' <summary>
    ''' Both the input and the result are nullable.
    ''' </summary>
    <OperationContract()>
    Function GetFirstAuthorizationEffectiveDate(ByVal VendorID As Integer?) As DateTime? 

End Interface
