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

    ''' <summary>
    ''' Takes one staff event ID and returns MandatoryTrainingVendor entries, with no vendor filter
    ''' in the signature.
    ''' </summary>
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

    ''' <summary>
    ''' Answers only true or false for a SNAPID String and a VendorID. DuplicateSNAPIDCheck further
    ''' down takes the same two inputs but returns a Vendor.
    ''' </summary>
    <OperationContract()>
    Function SNAPIDCheck(ByVal SNAPID As String, ByVal VendorID As Integer) As Boolean

    ''' <summary>
    ''' Matches on first and last name only. The parent-owner search below returns the same
    ''' DuplicateOwner type.
    ''' </summary>
    <OperationContract()>
    Function DuplicateVendorOwnerSearch(ByVal FirstName As String, ByVal LastName As String) As List(Of DuplicateOwner)

    ''' <summary>
    ''' Like the owner search above, it takes no ID, so this signature cannot limit a match to one
    ''' vendor parent.
    ''' </summary>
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

    ''' <summary>
    ''' Sort fields come back as plain Strings, one per list entry, for a single VendorParentID.
    ''' </summary>
    <OperationContract()>
    Function GetVendorParentVendorSortFields(ByVal VendorParentID As Integer) As List(Of String)

    ''' <summary>
    ''' Takes only the contact person's ID. Through TransactionFlow Allowed, it can delete inside a
    ''' caller's transaction.
    ''' </summary>
    <OperationContract()>
    <TransactionFlow(TransactionFlowOption.Allowed)>
    Sub DeleteVendorContactPerson(ByVal VendorContactPersonID As Integer)

    ''' <summary>
    ''' This delete has no TransactionFlow attribute, so it never joins a caller's transaction. It
    ''' needs both the link ID and the owner ID.
    ''' </summary>
    <OperationContract()>
    Sub DeleteVendorOwner(ByVal VendorToVendorOwnerID As Integer, ByVal VendorOwnerID As Integer)

    ''' <summary>
    ''' Needs a single parent-owner ID, while DeleteVendorOwner above needs both a link ID and an
    ''' owner ID.
    ''' </summary>
    <OperationContract()>
    <TransactionFlow(TransactionFlowOption.Allowed)>
    Sub DeleteVendorParentOwner(ByVal VendorParentOwnerID As Integer)

    ''' <summary>
    ''' Takes the same VendorSearchFilter type as VendorSearch near the end and returns a count in
    ''' place of the result list.
    ''' </summary>
    <OperationContract()>
    Function GetVendorSearchCount(ByVal filter As VendorSearchFilter) As Integer

    ''' <summary>
    ''' The two UPC checks each take one UPCId and return a Boolean, so a caller that needs both
    ''' answers makes two calls.
    ''' </summary>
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

    ''' <summary>
    ''' This is a Sub, so a failed hard delete reaches the caller only as a fault.
    ''' </summary>
    <OperationContract()>
    <TransactionFlow(TransactionFlowOption.Allowed)>
    Sub DeletePriceSurvey(ByVal priceSurveyID As Integer)

    ''' <summary>
    ''' Checks one food subcategory against one peer group. Both IDs are plain Integers, so neither
    ''' can be Nothing.
    ''' </summary>
    <OperationContract()>
    Function IsCategoryMinimum(ByVal PeerGroupID As Integer, ByVal FoodSubCategoryID As Integer) As Boolean

    ''' <summary>
    ''' Unlike the other deletes here, this one reports its outcome as a Boolean.
    ''' </summary>
    <OperationContract()>
    <TransactionFlow(TransactionFlowOption.Allowed)>
    Function DeleteInventorySurvey(ByVal InventorySurveyID As Integer) As Boolean

    ''' <summary>
    ''' Areas and area definitions are deleted through separate operations by their own IDs, and
    ''' each delete allows transaction flow.
    ''' </summary>
    <OperationContract()>
    <TransactionFlow(TransactionFlowOption.Allowed)>
    Sub DeleteGeographicArea(ByVal GeographicAreaID As Integer)

    <OperationContract()>
    <TransactionFlow(TransactionFlowOption.Allowed)>
    Sub DeleteGeographicAreaDefinition(ByVal GeographicAreaDefinitionID As Integer)

    ''' <summary>
    ''' The vendor count and the participant count for an area come from two separate calls that
    ''' take the same GeographicAreaID.
    ''' </summary>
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

    ''' <summary>
    ''' Takes no input, so this signature cannot narrow the update to one area.
    ''' </summary>
    <OperationContract()>
    Sub UpdateGeographicAreaParticipantsToVendors()

    ''' <summary>
    ''' Returns a String rather than a Boolean.
    ''' </summary>
    <OperationContract()>
    Function CheckGeographicAreaForPeerGroup(ByVal GeographicAreaID As Integer) As String

    ''' <summary>
    ''' Takes only a name String, with no ID beside it.
    ''' </summary>
    <OperationContract()>
    Function DuplicatePeerGroupCheck(ByVal _Name As String) As Boolean

    ''' <summary>
    ''' Takes no input and counts peer groups. The next call counts vendors within one peer group.
    ''' </summary>
    <OperationContract()>
    Function GetPeerGroupCount() As Integer

    <OperationContract()>
    Function GetVendorCountByPeerGroup(ByVal PeerGroupID As Integer) As Integer

    ''' <summary>
    ''' Details and baskets are deleted by their own IDs. Both operations allow transaction flow, so
    ''' when the binding flows transactions, a caller can remove details and the basket in one
    ''' transaction.
    ''' </summary>
    <OperationContract()>
    <TransactionFlow(TransactionFlowOption.Allowed)>
    Sub DeleteFoodBasketDetail(ByVal FoodBasketDetailID As Integer)

    <OperationContract()>
    <TransactionFlow(TransactionFlowOption.Allowed)>
    Sub DeleteFoodBasket(ByVal FoodBasketID As Integer)

    ''' <summary>
    ''' Returns a Boolean for one basket. GetIsViolationUsed below follows the same shape for
    ''' violations.
    ''' </summary>
    <OperationContract()>
    Function GetIsFoodBasketUsed(ByVal FoodBasketId As Integer) As Boolean

    ''' <summary>
    ''' Deletes by a single visit ID and can join a caller's transaction.
    ''' </summary>
    <OperationContract()>
    <TransactionFlow(TransactionFlowOption.Allowed)>
    Sub DeleteVendorMonitoringVisit(ByVal VendorMonitoringVisitID As Integer)

    ''' <summary>
    ''' Takes no input and returns a plain Integer, the same shape as GetNextViolationID.
    ''' </summary>
    <OperationContract()>
    Function GetTheNextAvailableIssueIdentifier() As Integer

    ''' <summary>
    ''' This check is keyed by investigation ID, while the HasExistingOpenInvestigation check below
    ''' is keyed by vendor ID.
    ''' </summary>
    <OperationContract()>
    Function IsInvestigationClosed(ByVal InvestigationID As Integer) As Boolean

    ''' <summary>
    ''' Deletes by a single investigation ID and can join a caller's transaction.
    ''' </summary>
    <OperationContract()>
    <TransactionFlow(TransactionFlowOption.Allowed)>
    Sub DeleteVendorInvestigation(ByVal VendorInvestigationID As Integer)

    ''' <summary>
    ''' New and latest case numbers are separate calls, each per vendor, and both return Strings.
    ''' </summary>
    <OperationContract()>
    Function GetNewInvestigationCaseNumber(ByVal VendorID As Integer) As String

    ''' <summary>
    ''' Has the same VendorID input and String result as GetNewInvestigationCaseNumber.
    ''' </summary>
    <OperationContract()>
    Function GetLatestInvestigationCaseNumber(ByVal VendorID As Integer) As String

    ''' <summary>
    ''' A single call covers every vendor in the list under one risk analysis ID.
    ''' </summary>
    <OperationContract()>
    Sub CreateNewInvestigationsFromRiskAnalysis(ByVal VendorIDs As List(Of Integer), ByVal VendorRiskAnalysisID As Integer)

    ''' <summary>
    ''' Returns the contract period as one String, not as a pair of Dates.
    ''' </summary>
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

    ''' <summary>
    ''' Unlike the bulk delete above, this removes a violation named by ID and also needs the visit
    ''' ID.
    ''' </summary>
    <OperationContract()>
    Sub DeleteVendorViolationForMonitorVisit(ByVal MonitoringVisitID As Integer, ByVal VendorViolationID As Integer)

    ''' <summary>
    ''' Has the same single-ID shape as the monitoring-visit version, keyed by compliance buy.
    ''' </summary>
    <OperationContract()>
    Sub DeleteUnassessedVendorViolationsForComplianceBuy(ByVal ComplianceBuyID As Integer)

    ''' <summary>
    ''' Has the same single-ID shape again, keyed by inventory audit.
    ''' </summary>
    <OperationContract()>
    Sub DeleteUnassessedVendorViolationsForInventoryAudit(ByVal InventoryAuditID As Integer)

    ''' <summary>
    ''' Pairs with SoftDeleteViolation below, and both take one violation ID.
    ''' </summary>
    <OperationContract()>
    Function GetIsViolationUsed(ByVal ViolationId As Integer) As Boolean

    ''' <summary>
    ''' A soft delete of one violation that allows transaction flow.
    ''' </summary>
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

    ''' <summary>
    ''' Takes no input, so nothing from the caller shapes the Integer it returns.
    ''' </summary>
    <OperationContract()>
    Function GetNextViolationID() As Integer

    ''' <summary>
    ''' Takes the WIC ID as a String and returns a plain Integer, which cannot be Nothing.
    ''' </summary>
    <OperationContract()>
    Function GetMockParticipantIDByWicID(ByVal wicID As String) As Integer

    ''' <summary>
    ''' InventoryAuditAndSummaryData loads three ways: the open audit by vendor, by filter, or by
    ''' audit ID.
    ''' </summary>
    <OperationContract()>
    Function GetOpenedInventoryAudit(ByVal VendorID As Integer) As InventoryAuditAndSummaryData

    ''' <summary>
    ''' Returns the same InventoryAuditAndSummaryData type as the other two audit loads, chosen here
    ''' by a redemption filter.
    ''' </summary>
    <OperationContract()>
    Function GetInventoryAuditValidationSummaryData(ByVal filter As InventoryAuditRedemptionFilter) As InventoryAuditAndSummaryData

    ''' <summary>
    ''' Loads the audit directly by its own ID.
    ''' </summary>
    <OperationContract()>
    Function GetInventoryAudit(ByVal InventoryAuditID As Integer) As InventoryAuditAndSummaryData

    ''' <summary>
    ''' Report content comes back as a raw Byte array that the caller must interpret.
    ''' </summary>
    <OperationContract()>
    Function GetInventoryAuditReportContentById(ByVal InventoryAuditReportID As Integer) As Byte()

    ''' <summary>
    ''' Returns a list of FoodBasketAnalyses for one vendor, while GetFoodBasketAnalysis below
    ''' returns one analysis by its own ID.
    ''' </summary>
    <OperationContract()>
    Function GetFoodBasketAnalyses(ByVal VendorID As Integer) As List(Of FoodBasketAnalyses)

    ''' <summary>
    ''' Text and PDF archives are fetched by the same kind of Integer ID and returned as a String
    ''' and a Byte array.
    ''' </summary>
    <OperationContract()>
    Function GetArchiveTextFile(ByVal ID As Integer) As String

    <OperationContract()>
    Function GetArchivePDFFile(ByVal ID As Integer) As Byte()

    ''' <summary>
    ''' Returns the address as a single String for one vendor ID.
    ''' </summary>
    <OperationContract()>
    Function GetVendorEmailAddressByID(ByVal ID As Integer) As String

    ''' <summary>
    ''' Takes no input. The next call narrows the count to authorized vendors in one StateID.
    ''' </summary>
    <OperationContract()>
    Function GetCountOfAllVendors() As Integer

    <OperationContract()>
    Function GetCountOfAllAuthorizedVendors(ByVal StateID As Integer) As Integer

    ''' <summary>
    ''' VendorID is nullable, so Nothing is an accepted input.
    ''' </summary>
    <OperationContract()>
    Sub VendorBatch_UpdateHighRisk(ByVal VendorID As Integer?)

    ''' <summary>
    ''' The four HasExistingOpen checks each take one VendorID and return a Boolean, so checking
    ''' every kind of open record takes four calls.
    ''' </summary>
    <OperationContract()>
    Function HasExistingOpenComplianceBuy(ByVal VendorID As Integer) As Boolean

    ''' <summary>
    ''' Has the same VendorID and Boolean shape as the compliance-buy check, for monitoring visits.
    ''' </summary>
    <OperationContract()>
    Function HasExistingOpenMonitoringVisit(ByVal VendorID As Integer) As Boolean

    ''' <summary>
    ''' Has the same shape again, for inventory audits.
    ''' </summary>
    <OperationContract()>
    Function HasExistingOpenInventoryAudit(ByVal VendorID As Integer) As Boolean

    ''' <summary>
    ''' Has the same shape again, for investigations. GetOpenInvestigationIDByVendorID above returns
    ''' the ID instead.
    ''' </summary>
    <OperationContract()>
    Function HasExistingOpenInvestigation(ByVal VendorID As Integer) As Boolean

    ''' <summary>
    ''' Takes the whole import as one String and returns a String.
    ''' </summary>
    <OperationContract()>
    Function ImportFarmersAndMarkets(ByVal text As String) As String

    ''' <summary>
    ''' Deletes by a single ID and can join a caller's transaction.
    ''' </summary>
    <OperationContract()>
    <TransactionFlow(TransactionFlowOption.Allowed)>
    Sub DeleteManageVendorForms(ByVal ManageVendorFormsID As Integer)

    ''' <summary>
    ''' StatusSelection is a Boolean, so only two states can be requested.
    ''' </summary>
    <OperationContract()>
    Function GetAllVendorFormSelection(ByVal StatusSelection As Boolean) As List(Of VendorForms)

    ''' <summary>
    ''' Takes the same Boolean StatusSelection as GetAllVendorFormSelection but returns
    ''' ManageVendorFormStatus items.
    ''' </summary>
    <OperationContract()>
    Function GetManageVendorForms(ByVal StatusSelection As Boolean) As List(Of ManageVendorFormStatus)

    ''' <summary>
    ''' Although it is keyed by one ID, it returns a list of VendorPDFForms.
    ''' </summary>
    <OperationContract()>
    Function GetVendorFormByID(ByVal ID As Integer) As List(Of VendorPDFForms)

    ''' <summary>
    ''' VenFrm is passed as an Integer alongside the ID, as in the next three calls.
    ''' </summary>
    <OperationContract()>
    Function GetVendorDocsByID(ByVal ID As Integer, ByVal VenFrm As Integer) As List(Of VendorPrintableDocsSharedInfo)

    ''' <summary>
    ''' Builds the printout from a VendorID. The next call builds it from a
    ''' VendorMonitoringVisitInformation model and takes the same VenFrm.
    ''' </summary>
    <OperationContract()>
    Function GetVendorMonitorVisitDocsPrintout(ByVal VendorID As Integer, ByVal VenFrm As Integer) As Byte()

    <OperationContract()>
    Function GetVendorMonitorVisitDocsPrintoutByModel(ByVal model As VendorMonitoringVisitInformation, ByVal VenFrm As Integer) As Byte()

    ''' <summary>
    ''' Returns a list of observations for one ID.
    ''' </summary>
    <OperationContract()>
    Function GetVendorMonitorVisitObservationByID(ByVal ID As Integer) As List(Of VendorMonitoringVisitObservation)

    ''' <summary>
    ''' Takes the same ID and VenFrm pair as GetVendorDocsByID but returns
    ''' VendorManagementFormSelection items.
    ''' </summary>
    <OperationContract()>
    Function GetVendorPortalFormByID(ByVal ID As Integer, ByVal VenFrm As Integer) As List(Of VendorManagementFormSelection)

    ''' <summary>
    ''' File name, title, file type and user ID arrive as separate values, and success is reported
    ''' as a Boolean.
    ''' </summary>
    <OperationContract()>
    Function SaveAttestationForm(ByVal VendorAuthID As Integer, ByVal FileName As String, ByVal Title As String, ByVal FileType As Integer, ByVal UserId As Integer) As Boolean

    ''' <summary>
    ''' VendorID is nullable here too, as in VendorBatch_UpdateHighRisk.
    ''' </summary>
    <OperationContract()>
    Function VendorBatch_UpdateVendorStatus(ByVal VendorID As Integer?) As Boolean

    ''' <summary>
    ''' Has the same nullable VendorID input and Boolean result as VendorBatch_UpdateVendorStatus.
    ''' </summary>
    <OperationContract()>
    Function VendorBatch_SystemAlert(ByVal VendorID As Integer?) As Boolean

    ''' <summary>
    ''' Takes no input and reports its outcome only as a Boolean.
    ''' </summary>
    <OperationContract()>
    Function PrirerelCustomerServiceSystemFTPFileTransfer() As Boolean

    ''' <summary>
    ''' Returns the vendor name as a String for one ID.
    ''' </summary>
    <OperationContract()>
    Function GetVendorNameByID(ByVal vendorID As Integer) As String

    ''' <summary>
    ''' Takes one EBTUpdateVendorRequest and returns an EBTResponseMessage, not a Boolean.
    ''' </summary>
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

    ''' <summary>
    ''' Returns an Integer for the saved template. AddOrUpdateVendorTermination has the same shape
    ''' for terminations.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateVendorCommunicationTemplate(ByVal VendorCommunicationTemplate As VendorCommunicationTemplate) As Integer

    <OperationContract()>
    Function AddOrUpdateVendorTermination(ByVal VendorTermination As VendorTermination) As Integer

    ''' <summary>
    ''' Needs both the investigation ID and the whole InvestigationAction object, and can join a
    ''' caller's transaction.
    ''' </summary>
    <OperationContract()>
    <TransactionFlow(TransactionFlowOption.Allowed)>
    Sub DeleteVendorInvestigationAction(ByVal InvestigationID As Integer, ByVal InvestigationAction As InvestigationAction)

    ''' <summary>
    ''' Takes a county ID and a ZIP code String and returns one GeographicArea.
    ''' </summary>
    <OperationContract()>
    Function DetermineGeographicArea(ByVal CountyID As Integer, ByVal ZipCode As String) As GeographicArea

    <OperationContract()>
    Function DuplicateSNAPIDCheck(ByVal SNAPID As String, ByVal VendorID As Integer) As Vendor

    ''' <summary>
    ''' VendorID is nullable, so a call may pass Nothing along with the address and name.
    ''' </summary>
    <OperationContract()>
    Function FindDuplicateVendors(ByVal VendorID As Integer?, ByVal Address As Address, ByVal VendorName As String) As List(Of Vendor)

    ''' <summary>
    ''' Active alternate units of measure. GetAllAlternateUnitOfMeasures below returns the full
    ''' list.
    ''' </summary>
    <OperationContract()>
    Function GetActiveAlternateUnitOfMeasures() As List(Of AlternateUnitOfMeasure)

    ''' <summary>
    ''' Active food baskets. GetAllFoodBaskets below returns them all.
    ''' </summary>
    <OperationContract()>
    Function GetActiveFoodBaskets() As List(Of FoodBasket)

    <OperationContract()>
    Function GetAllAlternateUnitOfMeasures() As List(Of AlternateUnitOfMeasure)

    ''' <summary>
    ''' Authorized vendors only. GetAllVendors below takes no filter either.
    ''' </summary>
    <OperationContract()>
    Function GetAllAuthorizedVendors() As List(Of Vendor)

    ''' <summary>
    ''' Completed inventory surveys for one vendor. GetCurrentInventorySurvey below returns a single
    ''' survey.
    ''' </summary>
    <OperationContract()>
    Function GetAllCompletedInventorySurveys(ByVal VendorID As Integer) As List(Of InventorySurvey)

    ''' <summary>
    ''' Takes no input. The next call limits details to one FoodBasketID.
    ''' </summary>
    <OperationContract()>
    Function GetAllFoodBasketDetails() As List(Of FoodBasketDetail)

    <OperationContract()>
    Function GetAllFoodBasketDetailsByFoodBasket(ByVal FoodBasketID As Integer) As List(Of FoodBasketDetail)

    <OperationContract()>
    Function GetAllFoodBaskets() As List(Of FoodBasket)

    ''' <summary>
    ''' Formula suppliers. GetAllRebateFormulaSuppliers below returns the same FormulaSupplier type.
    ''' </summary>
    <OperationContract()>
    Function GetAllFormulaSuppliers() As List(Of FormulaSupplier)

    ''' <summary>
    ''' Geographic areas. The next call returns their definitions as a separate list.
    ''' </summary>
    <OperationContract()>
    Function GetAllGeographicArea() As List(Of GeographicArea)

    <OperationContract()>
    Function GetAllGeographicAreaDefinition() As List(Of GeographicAreaDefinition)

    ''' <summary>
    ''' Takes no input and returns all grocery suppliers.
    ''' </summary>
    <OperationContract()>
    Function GetAllGrocerySuppliers() As List(Of GrocerySupplier)

    <OperationContract()>
    Function GetAllRebateFormulaSuppliers() As List(Of FormulaSupplier)

    ''' <summary>
    ''' Representatives and contact persons each come back as a full list with no filter.
    ''' </summary>
    <OperationContract()>
    Function GetAllRepresentatives() As List(Of VendorRepresentative)

    <OperationContract()>
    Function GetAllVendorContactPersons() As List(Of VendorContactPerson)

    <OperationContract()>
    Function GetAllVendors() As List(Of Vendor)

    ''' <summary>
    ''' Assessed violations for a compliance buy. The next two calls return them for an inventory
    ''' audit and a monitoring visit.
    ''' </summary>
    <OperationContract()>
    Function GetAssessedVendorViolationsForComplianceBuy(ByVal ComplianceBuyID As Integer) As List(Of VendorViolation)

    <OperationContract()>
    Function GetAssessedVendorViolationsForInventoryAudit(ByVal InventoryAuditID As Integer) As List(Of VendorViolation)

    <OperationContract()>
    Function GetAssessedVendorViolationsForMonitorVisit(ByVal MonitoringVisitID As Integer) As List(Of VendorViolation)

    ''' <summary>
    ''' Returns the states linked to one vendor operation.
    ''' </summary>
    <OperationContract()>
    Function GetAuthorizedStates(ByVal VendorOperationID As Integer) As List(Of VendorOperationToState)

    ''' <summary>
    ''' Shares the ComplianceBuySearchFilter type with GetAvailableComplianceBuyFoodInstruments,
    ''' GetMockParticipants and SearchForComplianceBuySearchItems.
    ''' </summary>
    <OperationContract()>
    Function GetAvailableComplianceBuyEBTRedemptionTransactions(ByVal Filter As ComplianceBuySearchFilter) As List(Of ComplianceBuyEBTRedemptionTransaction)

    <OperationContract()>
    Function GetAvailableComplianceBuyFoodInstruments(ByVal Filter As ComplianceBuySearchFilter) As List(Of ComplianceBuyDetail)

    ''' <summary>
    ''' Templates can be looked up by ID, by name or by type. The type lookup returns a list.
    ''' </summary>
    <OperationContract()>
    Function GetCommunicationTemplateByID(ByVal TemplateID As Integer) As VendorCommunicationTemplate

    <OperationContract()>
    Function GetCommunicationTemplateByName(ByVal Name As String) As VendorCommunicationTemplate

    <OperationContract()>
    Function GetCommunicationTemplatesByType(ByVal TypeID As Integer) As List(Of VendorCommunicationTemplate)

    ''' <summary>
    ''' Loads one compliance buy by ID. GetVendorOpenedComplianceBuy below loads the open one by
    ''' vendor.
    ''' </summary>
    <OperationContract()>
    Function GetComplianceBuy(ByVal ComplianceBuyID As Integer) As ComplianceBuy

    ''' <summary>
    ''' Takes no input and returns MockParticipant entries, as GetEducationalBuyParticipants does.
    ''' </summary>
    <OperationContract()>
    Function GetComplianceBuyParticipants() As List(Of MockParticipant)

    ''' <summary>
    ''' Takes no input. GetFITypesForRiskAnalysisSettings below takes these settings back as input.
    ''' </summary>
    <OperationContract()>
    Function GetCurrentFITypeSettings() As VendorRiskAnalysisFISetting

    ''' <summary>
    ''' Returns current high risks for one vendor. GetHighRiskReasonsByHighRiskID below loads the
    ''' reasons for one of them.
    ''' </summary>
    <OperationContract()>
    Function GetCurrentHighRisksByVendor(ByVal VendorID As Integer) As List(Of VendorHighRisk)

    <OperationContract()>
    Function GetCurrentInventorySurvey(ByVal VendorID As Integer) As InventorySurvey

    ''' <summary>
    ''' Takes no input. GetRiskAnalysisSettingByID below loads a setting by its ID instead.
    ''' </summary>
    <OperationContract()>
    Function GetCurrentRiskAnalysisSetting() As VendorRiskAnalysisSetting

    ''' <summary>
    ''' Current operation by vendor. GetVendorOperation below loads one by operation ID.
    ''' </summary>
    <OperationContract()>
    Function GetCurrentVendorOperation(ByVal VendorID As Integer) As VendorOperation

    ''' <summary>
    ''' Current physical address. GetVendorPhysicalAddressHistory below returns the list of
    ''' addresses.
    ''' </summary>
    <OperationContract()>
    Function GetCurrentVendorPhysicalAddress(ByVal VendorID As Integer) As Address

    ''' <summary>
    ''' Disqualifications can be loaded by their own ID, by investigation, as a list by vendor, or
    ''' as the latest by vendor.
    ''' </summary>
    <OperationContract()>
    Function GetDisqualification(ByVal DisqualificationID As Integer) As VendorDisqualification

    <OperationContract()>
    Function GetDisqualificationByInvestigation(ByVal InvestigationID As Integer) As VendorDisqualification

    <OperationContract()>
    Function GetDisqualifications(ByVal VendorID As Integer) As List(Of VendorDisqualification)

    <OperationContract()>
    Function GetEducationalBuyParticipants() As List(Of MockParticipant)

    ''' <summary>
    ''' Returns one open investigation for a vendor. GetOpenInvestigations below returns a list.
    ''' </summary>
    <OperationContract()>
    Function GetExistingOpenInvestigation(ByVal VendorID As Integer) As Investigation

    ''' <summary>
    ''' Both dates are plain Dates, so neither can be Nothing. GetVendorFIs below adds a VendorID to
    ''' the same range.
    ''' </summary>
    <OperationContract()>
    Function GetFIs(ByVal StartDate As Date, ByVal EndDate As Date) As List(Of FoodInstrument)

    <OperationContract()>
    Function GetFITypesForRiskAnalysisSettings(ByVal FISettings As VendorRiskAnalysisFISetting) As List(Of VendorRiskAnalysisFIType)

    ''' <summary>
    ''' Loads one basket by ID. InsertOrUpdateFoodBasket below returns the saved basket.
    ''' </summary>
    <OperationContract()>
    Function GetFoodBasket(ByVal FoodBasketID As Integer) As FoodBasket

    ''' <summary>
    ''' Loads one analysis by ID. GetLatestFoodBasketAnalysisByPriceSurveyId below finds one through
    ''' a price survey.
    ''' </summary>
    <OperationContract()>
    Function GetFoodBasketAnalysis(ByVal FoodBasketAnalysisID As Integer) As FoodBasketAnalysis

    ''' <summary>
    ''' Loads one formula supplier by ID. InsertOrUpdateFormulaSupplier below returns the saved
    ''' supplier.
    ''' </summary>
    <OperationContract()>
    Function GetFormulaSupplierByID(ByVal FormulaSupplierID As Integer) As FormulaSupplier

    ''' <summary>
    ''' Takes no input. SaveFormulaSupplierToAutomatedProcess below writes one entry of the same
    ''' type.
    ''' </summary>
    <OperationContract()>
    Function GetFormulaSupplierToAutomatedProcess() As List(Of FormulaSupplierToAutomatedProcess)

    ''' <summary>
    ''' Loads one grocery supplier by ID.
    ''' </summary>
    <OperationContract()>
    Function GetGrocerySupplierByID(ByVal GrocerySupplierID As Integer) As GrocerySupplier

    ''' <summary>
    ''' Returns the reasons for one high risk ID.
    ''' </summary>
    <OperationContract()>
    Function GetHighRiskReasonsByHighRiskID(ByVal HighRiskID As Integer) As List(Of VendorHighRiskReason)

    ''' <summary>
    ''' Returns a list for one vendor. InsertOrUpdateHoursOfOperation below saves a single entry.
    ''' </summary>
    <OperationContract()>
    Function GetHoursOfOperation(ByVal VendorID As Integer) As List(Of HoursOfOperation)

    <OperationContract()>
    Function GetInventorySurvey(ByVal InventorySurveyID As Integer) As InventorySurvey

    ''' <summary>
    ''' Items for one survey. GetNewInventorySurveyItems below builds them from a peer group and
    ''' date.
    ''' </summary>
    <OperationContract()>
    Function GetInventorySurveyItems(ByVal InventorySurveyID As Integer) As List(Of InventorySurveyDetail)

    <OperationContract()>
    Function GetInvestigation(ByVal InvestigationID As Integer) As Investigation

    ''' <summary>
    ''' An investigation can also be found through a compliance buy or, in the next call, through an
    ''' inventory audit.
    ''' </summary>
    <OperationContract()>
    Function GetInvestigationByComplianceBuy(ByVal ComplianceBuyID As Integer) As Investigation

    <OperationContract()>
    Function GetInvestigationByInventoryAudit(ByVal InventoryAuditID As Integer) As Investigation

    <OperationContract()>
    Function GetInvestigations(ByVal VendorID As Integer) As List(Of Investigation)

    ''' <summary>
    ''' Takes no input and returns InvestigationPerson entries.
    ''' </summary>
    <OperationContract()>
    Function GetInvestigators() As List(Of InvestigationPerson)

    <OperationContract()>
    Function GetLastestDisqualification(ByVal VendorID As Integer) As VendorDisqualification

    <OperationContract()>
    Function GetLatestFoodBasketAnalysisByPriceSurveyId(ByVal PriceSurveyID As Integer) As FoodBasketAnalysis

    ''' <summary>
    ''' Loads one mock participant by ID.
    ''' </summary>
    <OperationContract()>
    Function GetMockParticipantbyId(ByVal MockParticipantID As Integer) As MockParticipant

    <OperationContract()>
    Function GetMockParticipants(ByVal Filter As ComplianceBuySearchFilter) As List(Of MockParticipant)

    ''' <summary>
    ''' Loads one visit by ID. Its observations come from the next call.
    ''' </summary>
    <OperationContract()>
    Function GetMonitoringVisit(ByVal MonitoringVisitID As Integer) As MonitoringVisit

    <OperationContract()>
    Function GetMonitoringVisitObservationsByMonitoringVisit(ByVal MonitoringVisitID As Integer) As List(Of MonitoringVisitObservation)

    <OperationContract()>
    Function GetMonitoringVisits(ByVal VendorID As Integer) As List(Of MonitoringVisit)

    ''' <summary>
    ''' Takes the same PeerGroupID, nullable EffectiveDate and nullable FoodSubcategoryID as
    ''' GetPriceSurveyUPCs.
    ''' </summary>
    <OperationContract()>
    Function GetNewInventorySurveyItems(ByVal PeerGroupID As Integer, ByVal EffectiveDate As Date?, ByVal FoodSubcategoryID As Integer?) As List(Of InventorySurveyDetail)

    <OperationContract()>
    Function GetOpenInvestigations(ByVal VendorID As Integer) As List(Of Investigation)

    ''' <summary>
    ''' Keyed by a vendor violation ID. The next call uses a violation ID and a VendorID instead.
    ''' </summary>
    <OperationContract()>
    Function GetPriorVendorViolationsAssessed(ByVal VendorViolationID As Integer) As List(Of VendorViolation)

    <OperationContract()>
    Function GetPriorVendorViolationsAssessedByViolation(ByVal CurrentViolationID As Integer, ByVal VendorID As Integer) As List(Of VendorViolation)

    <OperationContract()>
    Function GetRiskAnalysisSettingByID(ByVal VendorRiskAnalysisSettingID As Integer) As VendorRiskAnalysisSetting

    ''' <summary>
    ''' Takes the level as a String name plus a location ID.
    ''' </summary>
    <OperationContract()>
    Function GetSurveyDistributionList(ByVal SampleLevelName As String, ByVal SampleLevelLocationID As Integer) As List(Of SurveyDistributionList)

    ''' <summary>
    ''' Unassessed violations come in the same three flavours as the assessed ones above, keyed the
    ''' same way.
    ''' </summary>
    <OperationContract()>
    Function GetUnassessedVendorViolationsForComplianceBuy(ByVal ComplianceBuyID As Integer) As List(Of VendorViolation)

    <OperationContract()>
    Function GetUnassessedVendorViolationsForInventoryAudit(ByVal InventoryAuditID As Integer) As List(Of VendorViolation)

    <OperationContract()>
    Function GetUnassessedVendorViolationsForMonitorVisit(ByVal MonitoringVisitID As Integer) As List(Of VendorViolation)

    ''' <summary>
    ''' Loads one vendor by ID.
    ''' </summary>
    <OperationContract()>
    Function GetVendor(ByVal VendorID As Integer) As Vendor

    ''' <summary>
    ''' Appeals can be loaded by ID, by investigation, or as a list by vendor.
    ''' </summary>
    <OperationContract()>
    Function GetVendorAppeal(ByVal VendorAppealID As Integer) As VendorAppeal

    <OperationContract()>
    Function GetVendorAppealByInvestigation(ByVal InvestigationID As Integer) As VendorAppeal

    ''' <summary>
    ''' Hearings, representatives and reversed violations are each listed by VendorAppealID.
    ''' </summary>
    <OperationContract()>
    Function GetVendorAppealHearings(ByVal VendorAppealID As Integer) As List(Of VendorAppealHearing)

    <OperationContract()>
    Function GetVendorAppealRepresentative(ByVal VendorRepresentativeID As Integer) As VendorRepresentative

    <OperationContract()>
    Function GetVendorAppealRepresentatives(ByVal VendorAppealID As Integer) As List(Of VendorRepresentative)

    <OperationContract()>
    Function GetVendorAppeals(ByVal VendorID As Integer) As List(Of VendorAppeal)

    <OperationContract()>
    Function GetVendorAppealViolationsReverseds(ByVal VendorAppealID As Integer) As List(Of VendorAppealViolationsReversed)

    ''' <summary>
    ''' Loads a vendor by SNAPID as a String.
    ''' </summary>
    <OperationContract()>
    Function GetVendorBySNAPID(ByVal SNAPID As String) As Vendor

    ''' <summary>
    ''' GetVendorByWicID and GetVendorOnlyByWicID below take the same WicID String and return the
    ''' same Vendor type.
    ''' </summary>
    <OperationContract()>
    Function GetVendorByWicID(ByVal WicID As String) As Vendor

    ''' <summary>
    ''' Loads one communication by ID.
    ''' </summary>
    <OperationContract()>
    Function GetVendorCommunication(ByVal VendorCommunicationID As Integer) As VendorCommunication

    ''' <summary>
    ''' A contact person can be found by its own ID, by PersonID, or as a list by VendorID.
    ''' </summary>
    <OperationContract()>
    Function GetVendorContactPerson(ByVal VendorContactPersonID As Integer) As VendorContactPerson

    <OperationContract()>
    Function GetVendorContactPersonByPerson(ByVal PersonID As Integer) As VendorContactPerson

    <OperationContract()>
    Function GetVendorContactPersons(ByVal VendorID As Integer) As List(Of VendorContactPerson)

    ''' <summary>
    ''' Adds a VendorID to the plain Date range that GetFIs takes.
    ''' </summary>
    <OperationContract()>
    Function GetVendorFIs(ByVal VendorID As Integer, ByVal StartDate As Date, ByVal EndDate As Date) As List(Of FoodInstrument)

    ''' <summary>
    ''' Both dates are nullable, so either end of the range may be Nothing.
    ''' </summary>
    <OperationContract()>
    Function GetVendorFoodInstrumentOverpayment(ByVal StartDate As Date?, ByVal EndDate As Date?) As List(Of VendorPriceSurveyOverpayment)

    <OperationContract()>
    Function GetVendorOnlyByWicID(ByVal WicID As String) As Vendor

    <OperationContract()>
    Function GetVendorOpenedComplianceBuy(ByVal VendorID As Integer) As ComplianceBuy

    <OperationContract()>
    Function GetVendorOperation(ByVal VendorOperationID As Integer) As VendorOperation

    ''' <summary>
    ''' Owners can be loaded by owner ID or listed by VendorID. GetVendorToVendorOwners lists the
    ''' link records.
    ''' </summary>
    <OperationContract()>
    Function GetVendorOwner(ByVal VendorOwnerID As Integer) As VendorOwner

    <OperationContract()>
    Function GetVendorOwners(ByVal VendorID As Integer) As List(Of VendorOwner)

    ''' <summary>
    ''' Parents can be loaded by ID, listed in full, matched against one parent, or expanded into
    ''' their vendors.
    ''' </summary>
    <OperationContract()>
    Function GetVendorParent(ByVal VendorParentID As Integer) As VendorParent

    <OperationContract()>
    Function GetVendorParentAll() As List(Of VendorParent)

    <OperationContract()>
    Function GetVendorParentExistingMatches(ByVal VendorParentID As Integer) As List(Of VendorParent)

    <OperationContract()>
    Function GetVendorParentVendors(ByVal VendorParentID As Integer) As List(Of Vendor)

    <OperationContract()>
    Function GetVendorPhysicalAddressHistory(ByVal VendorID As Integer) As List(Of Address)

    ''' <summary>
    ''' Loads one risk analysis by ID. GetVendorToVendorRiskAnalysisByRiskAnalysisID below needs a
    ''' VendorID too.
    ''' </summary>
    <OperationContract()>
    Function GetVendorRiskAnalysisByID(ByVal VendorRiskAnalysisID As Integer) As VendorRiskAnalysis

    ''' <summary>
    ''' Loads one termination by ID.
    ''' </summary>
    <OperationContract()>
    Function GetVendorTermination(ByVal VendorTerminationID As Integer) As VendorTermination

    <OperationContract()>
    Function GetVendorToVendorOwners(ByVal VendorID As Integer) As List(Of VendorToVendorOwner)

    <OperationContract()>
    Function GetVendorToVendorRiskAnalysisByRiskAnalysisID(ByVal RiskAnalysisID As Integer, ByVal VendorID As Integer) As VendorToVendorRiskAnalysis

    ''' <summary>
    ''' Violations can be loaded by ID, by vendor, by investigation, or by vendor from a plain start
    ''' Date.
    ''' </summary>
    <OperationContract()>
    Function GetVendorViolation(ByVal VendorViolationID As Integer) As VendorViolation

    <OperationContract()>
    Function GetVendorViolations(ByVal VendorID As Integer) As List(Of VendorViolation)

    <OperationContract()>
    Function GetVendorViolationsForInvestigation(ByVal InvestigationID As Integer) As List(Of VendorViolation)

    <OperationContract()>
    Function GetVendorViolationsForVendorHistory(ByVal VendorID As Integer, ByVal SearchStartDate As Date) As List(Of VendorViolation)

    ''' <summary>
    ''' Takes a review period definition ID and a Boolean that are also passed to the next call.
    ''' </summary>
    <OperationContract()>
    Function GetVendorViolationToAssess(ByVal VendorViolationID As Integer, ByVal ViolationReviewPeriodDefinitionID As Integer, ByVal ContractExpirationExpiresViolations As Boolean) As VendorViolation

    ''' <summary>
    ''' Takes seven inputs that describe the triggering event and the review rules, and returns one
    ''' VendorViolation.
    ''' </summary>
    <OperationContract()>
    Function GetVendorViolationToAssessForNewVendorViolation(ByVal ViolationID As Integer, _
                                                             ByVal VendorID As Integer, _
                                                             ByVal TriggeringEventTypeID As Integer, _
                                                             ByVal TriggeringEventID As Integer, _
                                                             ByVal TriggeringEventDate As Date, _
                                                             ByVal ViolationReviewPeriodDefinitionID As Integer, _
                                                             ByVal ContractExpirationExpiresViolations As Boolean) As VendorViolation

    ''' <summary>
    ''' Both ends of the date range are nullable.
    ''' </summary>
    <OperationContract()>
    Function GetVendorWicIdHistory(ByVal VendorID As Integer, ByVal StartDate As Date?, ByVal EndDate As Date?) As List(Of VendorWICIdHistory)

    <OperationContract()>
    Function GetViolation(ByVal ViolationID As Integer) As Violation

    <OperationContract()>
    Function GetViolationPenalties(ByVal ViolationID As Integer) As List(Of ViolationPenalty)

    <OperationContract()>
    Function GetViolationPenalty(ByVal ViolationPenaltyID As Integer) As ViolationPenalty

    ''' <summary>
    ''' ActiveOnly is a Boolean, so either all violations or only the active ones can be requested.
    ''' </summary>
    <OperationContract()>
    Function GetViolations(ByVal ActiveOnly As Boolean) As List(Of Violation)

    ''' <summary>
    ''' Returns the saved hearing object rather than an ID.
    ''' </summary>
    <OperationContract()>
    Function InsertOrUpdateAppealHearing(ByVal VendorAppealHearing As VendorAppealHearing) As VendorAppealHearing

    <OperationContract()>
    Function InsertOrUpdateAppealRepresentative(ByVal VendorRepresentative As VendorRepresentative) As VendorRepresentative

    ''' <summary>
    ''' The Tuple holds a nullable Integer and two Booleans, read as Item1, Item2 and Item3, and
    ''' InvestigationID may be Nothing on input.
    ''' </summary>
    <OperationContract()>
    Function InsertOrUpdateComplianceBuy(ByVal InvestigationID As Integer?, ByVal ComplianceBuy As ComplianceBuy) As Tuple(Of Integer?, Boolean, Boolean)

    ''' <summary>
    ''' Takes a ServerID alongside the educational buy.
    ''' </summary>
    <OperationContract()>
    Function InsertOrUpdateEducationalBuyByServerID(ByVal ServerID As Integer, ByVal EducationalBuy As EducationalBuy) As EducationalBuy

    <OperationContract()>
    Function InsertOrUpdateFoodBasket(ByVal FoodBasket As FoodBasket) As FoodBasket

    ''' <summary>
    ''' Returns an Integer rather than the saved analysis.
    ''' </summary>
    <OperationContract()>
    Function InsertOrUpdateFoodBasketAnalysis(ByVal FoodBasketAnalysis As FoodBasketAnalysis) As Integer

    <OperationContract()>
    Function InsertOrUpdateFoodBasketDetail(ByVal FoodBasketDetail As FoodBasketDetail) As FoodBasketDetail

    <OperationContract()>
    Function InsertOrUpdateFormulaSupplier(ByVal FormulaSupplier As FormulaSupplier) As FormulaSupplier

    <OperationContract()>
    Function InsertOrUpdateGeographicArea(ByVal GeographicArea As GeographicArea) As GeographicArea

    ''' <summary>
    ''' Takes and returns a List, so several definitions are saved in one call.
    ''' </summary>
    <OperationContract()>
    Function InsertOrUpdateGeographicAreaDefinition(ByVal GeographicAreaDefinitions As List(Of GeographicAreaDefinition)) As List(Of GeographicAreaDefinition)

    <OperationContract()>
    Function InsertOrUpdateGrocerySupplier(ByVal GrocerySupplier As GrocerySupplier) As GrocerySupplier

    <OperationContract()>
    Function InsertOrUpdateHighRisk(ByVal HighRisk As VendorHighRisk) As VendorHighRisk

    ''' <summary>
    ''' Accepts any IList but returns a concrete List.
    ''' </summary>
    <OperationContract()>
    Function InsertOrUpdateHighRiskReasons(ByVal HighRiskReasons As IList(Of VendorHighRiskReason)) As List(Of VendorHighRiskReason)

    ''' <summary>
    ''' This is a Sub, so no saved entry or ID comes back.
    ''' </summary>
    <OperationContract()>
    Sub InsertOrUpdateHoursOfOperation(ByVal HoursOfOperation As HoursOfOperation)

    <OperationContract()>
    Function InsertOrUpdateInventorySurvey(ByVal InventorySurvey As InventorySurvey) As InventorySurvey

    <OperationContract()>
    Function InsertOrUpdateManageVendorForms(ByVal ManageVendorForm As VendorManageForm) As VendorManageForm

    <OperationContract()>
    Function InsertOrUpdateManageVendorFormsDetail(ByVal ManageVendorFormDetail As VendorManageFormDetail) As VendorManageFormDetail

    <OperationContract()>
    Function InsertOrUpdateMockParticipant(ByVal MockParticipant As MockParticipant) As MockParticipant

    ''' <summary>
    ''' Returns an Integer, as do the vendor operation save, SaveAlternateUnitOfMeasure and
    ''' SaveRiskAnalysis below.
    ''' </summary>
    <OperationContract()>
    Function InsertOrUpdatePhone(ByVal Phone As Phone) As Integer

    ''' <summary>
    ''' Eleven inputs save a vendor with its address, operation, hours, owners, owner links, states,
    ''' two slot override flags and assessment answers, and return a Vendor.
    ''' </summary>
    <OperationContract()>
    Function InsertOrUpdateVendor(ByVal VendorStatus As Integer, _
                                  ByVal Vendor As Vendor, _
                                  ByVal Address As Address, _
                                  ByVal VendorOperation As VendorOperation, _
                                  ByVal HoursOfOperations As List(Of HoursOfOperation), _
                                  ByVal VendorOwners As List(Of VendorOwner), _
                                  ByVal VendorToVendorOwners As List(Of VendorToVendorOwner), _
                                  ByVal VendorOperationToStates As List(Of VendorOperationToState), _
                                  ByVal SlotOverrideRequired As Boolean, _
                                  ByVal SlotOverrideAuthorized As Boolean, _
                                  ByVal AssessmentAnswers As List(Of AssessmentAnswer)) As Vendor

    <OperationContract()>
    Function InsertOrUpdateVendorAppeal(ByVal VendorAppeal As VendorAppeal) As VendorAppeal

    <OperationContract()>
    Function InsertOrUpdateVendorAppealViolationsReversed(ByVal VendorAppealViolationsReversed As VendorAppealViolationsReversed) As VendorAppealViolationsReversed

    <OperationContract()>
    Function InsertOrUpdateVendorContactPerson(ByVal VendorContactPerson As VendorContactPerson) As VendorContactPerson

    <OperationContract()>
    Function InsertOrUpdateVendorDisqualification(ByVal VendorDisqualification As VendorDisqualification) As VendorDisqualification

    <OperationContract()>
    Function InsertOrUpdateVendorInvestigation(ByVal Investigation As Investigation) As Investigation

    <OperationContract()>
    Function InsertOrUpdateVendorMonitoringVisit(ByVal MonitoringVisit As MonitoringVisit) As MonitoringVisit

    <OperationContract()>
    Function InsertOrUpdateVendorOperation(ByVal VendorOperation As VendorOperation) As Integer

    <OperationContract()>
    Function InsertOrUpdateVendorParent(ByVal VendorParent As VendorParent) As VendorParent

    <OperationContract()>
    Function InsertOrUpdateVendorParentOwner(ByVal VendorParentOwner As VendorParentOwner) As VendorParentOwner

    ''' <summary>
    ''' Takes the Vendor, the owner and the link record together and returns the owner.
    ''' </summary>
    <OperationContract()>
    Function InsertOrUpdateVendorPortalVendorOwner(ByVal Vendor As Vendor, ByVal VendorOwner As VendorOwner, ByVal VendorToVendorOwner As VendorToVendorOwner) As VendorOwner

    <OperationContract()>
    Function InsertOrUpdateVendorToVendorOwner(ByVal VendorToVendorOwner As VendorToVendorOwner) As VendorToVendorOwner

    <OperationContract()>
    Function InsertOrUpdateVendorViolation(ByVal VendorViolation As VendorViolation) As VendorViolation

    <OperationContract()>
    Function InsertOrUpdateViolation(ByVal Violation As Violation) As Violation

    <OperationContract()>
    Function InsertOrUpdateViolationPenalty(ByVal ViolationPenalty As ViolationPenalty) As ViolationPenalty

    <OperationContract()>
    Function InsertRiskAnalysisFISetting(ByVal VendorRiskAnalysisFISetting As VendorRiskAnalysisFISetting) As VendorRiskAnalysisFISetting

    <OperationContract()>
    Function InsertRiskAnalysisSetting(ByVal VendorRiskAnalysisSetting As VendorRiskAnalysisSetting) As VendorRiskAnalysisSetting

    ''' <summary>
    ''' Takes a VendorHighRiskAnalysisFilter and returns VendorToVendorRiskAnalysis rows.
    ''' </summary>
    <OperationContract()>
    Function RunAnalysis(ByVal Filter As VendorHighRiskAnalysisFilter) As List(Of VendorToVendorRiskAnalysis)

    <OperationContract()>
    Function SaveAlternateUnitOfMeasure(ByVal AlternateUnitOfMeasure As AlternateUnitOfMeasure) As Integer

    ''' <summary>
    ''' The three scanned-file saves are Subs, one each for compliance buys, investigations and
    ''' monitoring visits.
    ''' </summary>
    <OperationContract()>
    Sub SaveComplianceBuyScannedFileInformation(ByVal ScannedDocument As ComplianceBuyToScannedDocument)

    <OperationContract()>
    Sub SaveFormulaSupplierToAutomatedProcess(ByVal FormulaSupplierToAutomatedProcess As FormulaSupplierToAutomatedProcess)

    <OperationContract()>
    Sub SaveInvestigationScannedFileInformation(ByVal ScannedDocument As InvestigationToScannedDocument)

    <OperationContract()>
    Sub SaveMonitoringVisitScannedFileInformation(ByVal ScannedDocument As MonitoringVisitToScannedDocument)

    <OperationContract()>
    Function SaveRiskAnalysis(ByVal VendorRiskAnalysis As VendorRiskAnalysis) As Integer

    <OperationContract()>
    Function SearchForComplianceBuySearchItems(ByVal Filter As ComplianceBuySearchFilter) As List(Of ComplianceBuySearchResult)

    <OperationContract()>
    Function UpdateVendor(ByVal Vendor As Vendor) As Vendor

    <OperationContract()>
    Function UpdateVendorPhysicalAddress(ByVal VendorID As Integer, ByVal NewAddress As Address) As Integer

    ''' <summary>
    ''' Returns the rows that GetVendorSearchCount counts for the same filter type.
    ''' </summary>
    <OperationContract()>
    Function VendorSearch(ByVal Filter As VendorSearchFilter) As List(Of VendorSearchResult)

    ''' <summary>
    ''' Email text arrives as a String, while WritePrintToCommunicationLog below takes print content
    ''' as a List(Of Byte).
    ''' </summary>
    <OperationContract()>
    Sub WriteEmailToCommunicationLog(ByVal VendorCommunication As VendorCommunication, ByVal Message As String)

    <OperationContract()>
    Sub WritePrintToCommunicationLog(ByVal VendorCommunication As VendorCommunication, ByVal Message As List(Of Byte))

    ''' <summary>
    ''' Takes only the VendorCommunication, with no message argument.
    ''' </summary>
    <OperationContract()>
    Sub WriteToCommunicationLog(ByVal VendorCommunication As VendorCommunication)

End Interface
