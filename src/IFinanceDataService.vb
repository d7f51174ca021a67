Imports System.ServiceModel
Imports Tormevo.Common.WebServices

''' <summary>
''' This namespace is the XML namespace of every request and reply and the base of each
''' operation's default SOAP action. Changing it breaks every client built against this
''' contract, even if no signature changes.
''' </summary>
<ServiceContract(Namespace:="www.fns.usda.gov/WIC/Tormevo")>
Public Interface IFinanceDataService
    Inherits IServiceContract
#Region "Finance"

    ''' <summary>
    ''' WCF takes each operation's name from its method name and rejects two operations with the
    ''' same name in one contract. An overload added here therefore needs its own Name on
    ''' OperationContract. Renaming a method changes its action and breaks existing callers.
    ''' </summary>
    <OperationContract()>
    Function SaveOrUpdateMonthEndCloseClinicForClinics(ByVal ParticipationMonthID As Integer, ByVal StateAgencyID As Integer, ByVal month As Integer, ByVal year As Integer, ByVal AppUserID As Integer) As Boolean

    <OperationContract()>
    Function ExecuteFinancialEndOfMonth() As Boolean

<OperationContract()>
Function GetRebateReportForSupplier(ByVal SupplierID As Integer, ByVal IsEBT As Boolean) As Integer

<OperationContract()>
Function GetAllLevel1LatestUpdate() As Date

<OperationContract()>
Function GetAllLevel2LatestUpdate() As Date

<OperationContract()>
Function GetAllLevel3LatestUpdate() As Date

<OperationContract()>
Function GetAllLevel4LatestUpdate() As Date

    <OperationContract()>
    Function CopyChartofAccountCodestoPhysicalYear(ByVal fromFiscalYearID As Integer, ByVal toFiscalYearID As Integer) As Boolean

''' <summary>
''' Each level travels as a nullable element, so a caller may send Nothing for any of the
''' four. The signature itself does not restrict which combinations are allowed.
''' </summary>
<OperationContract()>
Function GetLevelInfoByAllLevelsID(ByVal Level1ID As Integer?, ByVal Level2ID As Integer?, ByVal Level3ID As Integer?, ByVal Level4ID As Integer?) As Integer

<OperationContract()>
Function DeleteStateAccountingPreTransaction(ByVal ID As Integer) As Boolean

<OperationContract()>
Function GetStateAgencyFundAmountByFiscalYear(ByVal stateAgencyID As Integer, ByVal fundID As Integer, ByVal fiscalYearID As Integer) As Decimal

<OperationContract()>
Function GetStateAgencyFundAmountByDateRange(ByVal stateAgencyID As Integer, ByVal fundID As Integer, ByVal startDate As Date, ByVal endDate As Date) As List(Of FundingByDate)

<OperationContract()>
Function GetBreastFeedingSpendingTarget(ByVal stateAgencyID As Integer, ByVal fundID As Integer, ByVal fiscalYearID As Integer) As Decimal

<OperationContract()>
Function GetLocalAgencyFundAmountByFiscalYear(ByVal localAgencyID As Integer, ByVal fundID As Integer, ByVal fiscalYearID As Integer) As Decimal

<OperationContract()>
Function GetLocalAgencyFundAmountByDateRange(ByVal localAgencyID As Integer, ByVal fundID As Integer, ByVal startDate As Date, ByVal endDate As Date) As List(Of FundingByDate)

<OperationContract()>
Function GetFundBreakdownByFiscalYear(ByVal fundID As Integer, ByVal fiscalYearID As Integer, ByVal stateAgencyID As Integer) As List(Of Tuple(Of String, Decimal))

<OperationContract()>
Function GetLocalAgencyFundBreakdownByFiscalYear(ByVal fundID As Integer, ByVal fiscalYearID As Integer, ByVal localAgencyID As Integer) As List(Of Tuple(Of String, Decimal))

<OperationContract()>
Function GetStateAccountingTransactionAmountByStateAgency(ByVal stateAgencyID As Integer, ByVal startDate As Date, ByVal endDate As Date) As Decimal

<OperationContract()>
Function GetStateAccountingTransactionAmountByLocalAgency(ByVal localAgencyID As Integer, ByVal startDate As Date, ByVal endDate As Date) As Decimal

<OperationContract()>
Function GetStateAccountingTransactionAmountByStateAgencyAndFund(ByVal stateAgencyID As Integer, ByVal fundID As Integer, ByVal startDate As Date, ByVal endDate As Date) As Decimal

<OperationContract()>
Function GetStateAccountingTransactionAmountByLocalAgencyAndFund(ByVal localAgencyID As Integer, ByVal fundID As Integer, ByVal startDate As Date, ByVal endDate As Date) As Decimal

''' <summary>
''' A List parameter can arrive as Nothing as well as empty, since the serializer keeps the
''' two apart. Nothing in the contract excludes either case.
''' </summary>
<OperationContract()>
Function GetStateAccountingTransactionAmountByStateAgencyAndCategories(ByVal stateAgencyID As Integer, ByVal categories As List(Of Integer), ByVal startDate As Date, ByVal endDate As Date) As Decimal

<OperationContract()>
Function GetStateAccountingTransactionAmountByLocalAgencyAndCategories(ByVal localAgencyID As Integer, ByVal categories As List(Of Integer), ByVal startDate As Date, ByVal endDate As Date) As Decimal

<OperationContract()>
Function GetStateAccountingPretransactionAmountByFundAndCategory(ByVal stateAgencyID As Integer, ByVal fundID As Integer, ByVal categoryID As Integer, ByVal startDate As Date, ByVal endDate As Date) As Decimal

<OperationContract()>
Function GetLocalAccountingPretransactionAmountByFundAndCategory(ByVal localAgencyID As Integer, ByVal fundID As Integer, ByVal categoryID As Integer, ByVal startDate As Date, ByVal endDate As Date) As Decimal

<OperationContract()>
Function GetEncumbrancesByExpenseCategory(ByVal stateAgencyID As Integer, ByVal fiscalYearID As Integer, ByVal expenseRevenueCategoryIDs As List(Of Integer)) As Decimal

<OperationContract()>
Function GetEncumbrancesByExpenseCategoryAndDate(ByVal stateAgencyID As Integer, ByVal endDate As Date, ByVal expenseRevenueCategoryIDs As List(Of Integer)) As Decimal

<OperationContract()>
Function GetFederalCostPerParticipantByFund(ByVal fundID As Integer, ByVal AsOfThisDate As Date) As Decimal

<OperationContract()>
Function GetObligationRedemptionPercentageCalCulationDates() As List(Of Date)

<OperationContract()>
Function GetLocalAgencyLatestFundAllocation(ByVal localAgencyID As Integer, ByVal fundID As Integer, ByVal fiscalYearID As Integer) As Decimal

<OperationContract()>
Function GetNextRebateContractInvoiceNumber(ByVal RebateContractDate As Date) As String

''' <summary>
''' The reply can carry Nothing, so callers must handle the no-value case instead of
''' expecting a default date.
''' </summary>
<OperationContract()>
Function GetLastRebateInvoiceDateByLastRedemptiondate(ByVal formulaSupplierID As Integer, ByVal LastRedemptiondate As Date, ByVal IsEBT As Boolean) As Date?

<OperationContract()>
Function CalculateTotalRebateInvoiceAmount(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer) As Decimal

<OperationContract()>
Function CalculateTotalRebateCollectedAmount(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer) As Decimal

<OperationContract()>
Function CalculateFoodInstrumentRedemptionProbabilities() As Boolean

<OperationContract()>
Function CalculateFoodInstrumentEstimatedObligation(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer, ByVal includeRedemption As Boolean) As Decimal

<OperationContract()>
Function GetFundAllocationDetailsByStateAgencyID(ByVal FundID As Integer, ByVal FiscalYearID As Integer, ByVal StateAgencyID As Integer, ByVal version As Integer) As List(Of FundAllocationDetailSearchResult)

<OperationContract()>
Function GetFundAllocationDetailsByLocalAgencyID(ByVal FundID As Integer, ByVal FiscalYearID As Integer, ByVal LocalAgencyID As Integer, ByVal version As Integer) As List(Of FundAllocationDetailSearchResult)

''' <summary>
''' Dictionary results go over the wire as a list of key/value entries. Keys stay unique, so
''' a caller gets at most one value per key.
''' </summary>
<OperationContract()>
Function GetFundAllocationVersions(ByVal fundID As Integer, ByVal fiscalYearID As Integer) As Dictionary(Of Integer, Date)

<OperationContract()>
Function GetAlgorithmNamesByDomainID(ByVal domainID As Integer) As Dictionary(Of Integer, String)

<OperationContract()>
Function IsDuplicateAlgorithmName(ByVal name As String, ByVal domainID As Integer) As Boolean

<OperationContract()>
Function IsDuplicateCaseloadTrialAllocationName(ByVal StateAgencyID As Integer, ByVal TrialAllocationname As String, ByVal IsStateAllocation As Boolean, ByVal AgencyID As Integer) As Integer

<OperationContract()>
Function GetAlgorithmFormula(ByVal algorithmID As Integer) As String

''' <summary>
''' With IsOneWay left unset, a Sub operation is still request-reply. The caller blocks
''' until the service finishes, and a fault raised by the service still reaches the caller.
''' </summary>
<OperationContract()>
Sub DeleteAlgorithmByID(ByVal algorithmID As Integer)

<OperationContract()>
Function AlgorithmBudgetExecute(ByVal algorithmID As Integer, ByVal fiscalYearID As Integer, ByVal localAgencyID As Integer) As Decimal

<OperationContract()>
Function AlgorithmCaseloadExecute(ByVal algorithmID As Integer, ByVal fiscalYearID As Integer, ByVal localAgencyID As Integer?, ByVal clinicID As Integer?) As Decimal

<OperationContract()>
Function GetFMFoodAllocationAmountByStateAgencyAndFiscalYear(ByVal StateAgencyID As Integer, ByVal FiscalYearID As Integer) As Decimal

<OperationContract()>
Function GetFMFoodAllocationAmountByLocalAgencyAndFiscalYear(ByVal LocalAgencyID As Integer, ByVal FiscalYearID As Integer) As Decimal

<OperationContract()>
Function GenerateAndUpdateRebateInvoiceDetail() As Boolean

<OperationContract()>
Function CalculateThirdPartyReimbursementCategoryPercentages(ByVal StateAgencyID As Integer, ByVal ParticipationMonthID As Integer) As List(Of ThirdPartyReimbursementPercentage)

<OperationContract()>
Function GetCaseloadAssignmentStateAgencyByMonth(ByVal stateAgencyID As Integer, ByVal fiscalYearID As Integer) As List(Of Integer)

<OperationContract()>
Function GetCaseloadAssignmentLocalAgency(ByVal localAgencyID As Integer, ByVal fiscalYearID As Integer) As Integer

<OperationContract()>
Function GetCaseloadAssignmentTrialLocalAgency(ByVal localAgencyID As Integer, ByVal fiscalYearID As Integer, ByVal TrialAllocationName As String) As Integer

<OperationContract()>
Function GetUnpublishedCaseloadAssignmentLocalAgency(ByVal localAgencyID As Integer, ByVal fiscalYearID As Integer) As Integer

<OperationContract()>
Function GetCaseloadTrialAssignmentLocalAgency(ByVal localAgencyID As Integer, ByVal fiscalYearID As Integer, ByVal TrialAllocationname As String) As Integer

<OperationContract()>
Function GetCaseloadAssignmentClinic(ByVal clinicID As Integer, ByVal fiscalYearId As Integer) As Integer

<OperationContract()>
Function DeleteForecastModelByID(ByVal ForecastModelID As Integer) As Boolean

<OperationContract()>
Function GetExternalFactorNames() As Dictionary(Of Integer, String)

<OperationContract()>
Function GetClosedParticipationMonthIDs(ByVal stateAgencyID As Integer) As List(Of Integer)

<OperationContract()>
Function GetEbtFoodCategoryCounts(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer) As Dictionary(Of Integer, Integer)

<OperationContract()>
Function GetFundIDByExpenseRevenueCategory(ByVal ExpenseRevenueCategoryID As Integer, ByVal FiscalYearID As Integer) As Integer

<OperationContract()>
Function GetFundIDByExpenseRevenueCategoryAndDate(ByVal ExpenseRevenueCategoryID As Integer, ByVal currentDate As Date) As Integer

<OperationContract()>
Function GetAllFundIDsByExpenseRevenueCategory(ByVal expenseRevenueCategoryID As Integer) As List(Of Integer)

<OperationContract()>
Function DeleteForecastComponentParticipationTrendByMonthbyId(ByVal Id As Integer) As Boolean

<OperationContract()>
Function DeleteForecastComponentSeasonalityFoodCostbyId(ByVal Id As Integer) As Boolean

<OperationContract()>
Function DeleteForecastComponentFoodCostInflationByID(ByVal forecastComponentFoodCostInflationId As Integer) As Boolean

<OperationContract()>
Function DeleteForecastComponentFoodCategoryInflationByID(ByVal forecastComponentFoodCategoryInflationId As Integer) As Boolean

<OperationContract()>
Function DeleteStateAccountingYearEndConversion(ByVal ID As Integer) As Boolean

<OperationContract()>
Function DeleteForecastComponentExternalFactorbyId(ByVal id As Integer) As Boolean

<OperationContract()>
Function CalculateForecastComponentExternalFactorFoodCostAdjustment(ByVal externalFactorCorrelationID As Integer, ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer, ByVal startParticipationMonthID As Integer) As Decimal

<OperationContract()>
Function CalculateForecastComponentExternalFactorParticipationAdjustment(ByVal externalFactorCorrelationID As Integer, ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer, ByVal startParticipationMonthID As Integer) As Decimal

<OperationContract()>
Function GetFundConversionAmount(ByVal stateAgencyID As Integer, ByVal fiscalYearID As Integer, ByVal fundConversionTypeIDs As List(Of Integer)) As Decimal

<OperationContract()>
Function GetNextExpenseReportVersionNumber(ByVal LocalAgencyID As Integer, ByVal ParticipationMonthID As Integer) As Integer

    <OperationContract()>
    Function ProcessFinanceTransactionFile() As Boolean

    <OperationContract()>
    Function GetFundBudgetsByLocalAgency(ByVal localAgencyID As Integer, ByVal fiscalYearID As Integer) As Dictionary(Of Integer, Decimal)

    <OperationContract()>
    Function GetBudgetsByFund(ByVal fundID As Integer, ByVal fiscalYearID As Integer) As Dictionary(Of Integer, Decimal)

    <OperationContract()>
    Function GetStateBudgetByFund(ByVal fundID As Integer, ByVal fiscalYearID As Integer) As Decimal

    ''' <summary>
    ''' The nested list element type is part of the message schema. Changing its members changes
    ''' what existing clients send.
    ''' </summary>
    <OperationContract()>
    Function VAFinancialTransaction(ByVal Transaction As List(Of AccountingTransaction.AccountingTransactionVA)) As ResponseTransaction

    <OperationContract()>
    Function AlabamaFinancialTransaction(ByVal Transaction As List(Of AccountingTransaction.AccountingTransactionAl)) As ResponseTransaction

''' <summary>
''' Parameter names become request element names exactly as written, leading underscores
''' included. Renaming any parameter breaks callers, even when its type stays the same. The
''' Byte() result is serialized as one base64 element, so its size counts against the
''' binding's message size limit.
''' </summary>
<OperationContract()>
Function GetFNS798Report(ByVal _ParticipationMonthID As Integer, ByVal _FileName As String) As Byte()

''' <summary>
''' The VB default value is not part of the service metadata. A client generated from this
''' contract sends the parameter explicitly, so the service may receive Nothing or a real
''' name either way.
''' </summary>
<OperationContract()>
Function GetClinicCaseloadExcludingLocalAgency(ByVal localAgencyID As Integer, ByVal fiscalYearID As Integer, Optional TrialAllocationname As String = Nothing) As Integer

<OperationContract()>
Function DeletePotentialEligibleData(ByVal PotentialEligibleID As Integer) As Boolean

<OperationContract()>
Function GetCaseloadMonitoringByStateAgency(ByVal stateAgencyID As Integer, ByVal fiscalYearID As Integer) As List(Of CaseloadMonitorData)

<OperationContract()>
Function GetCaseloadMonitoringByLocalAgency(ByVal localAgencyID As Integer, ByVal fiscalYearID As Integer) As List(Of CaseloadMonitorData)

<OperationContract()>
Function GetCaseloadMonitoringByClinic(ByVal clinicID As Integer, ByVal fiscalYearID As Integer) As List(Of CaseloadMonitorData)

<OperationContract()>
Function DeleteForecastComponentRebateContractchangebyId(ByVal id As Integer) As Boolean

<OperationContract()>
Function CalculateForecastComponentRebateAdjustment(ByVal forecastComponentRebateContractChangeID As Integer, ByVal participationMonthID As Integer, ByVal basedOnParticipationMonthID As Integer) As Decimal

''' <summary>
''' The parameter name, spelled as it stands, is the wire element name. Keep it unchanged
''' when editing, together with its twin two operations below.
''' </summary>
<OperationContract()>
Function GetCurrentFoodGrantAmount(ByVal stateAgencyID As Integer, ByVal fedearalFiscalYearID As Integer) As Decimal

<OperationContract()>
Function GetCurrentNsaGrantAmount(ByVal stateAgencyID As Integer, ByVal fedearalFiscalYearID As Integer) As Decimal

<OperationContract()>
Function GetPotentialEligibleDetailCount(ByVal PotentialEligibleID As Integer) As Integer

<OperationContract()>
Function GetEstimatedOverallInflationRate() As Decimal

<OperationContract()>
Function GetAllFoodClassificationsAveragePricesByVariousFoodCategoryInflationRates(ByVal participationMonthId As Integer, ByVal overallInflationRate As Decimal?, ByVal foodCategoryInflationRates As Dictionary(Of Integer, Decimal)) As Decimal

<OperationContract()>
Function CalculateFoodCategoryUsage(ByVal ForParticipationMonthID As Integer) As Dictionary(Of Integer, Decimal)

<OperationContract()>
Function GetMedicaidBillingFileDates() As Dictionary(Of Integer, DateTime)

<OperationContract()>
Function GetMedicaidBillingDetailsRecordCount(ByVal filter As MedicaidBillingDetailFilter) As Integer

<OperationContract()>
Function GetMedicaidBillingDetailsPreview(ByVal pageSize As Integer, ByVal recordCount As Integer, ByVal sortFields As List(Of SortDescription), ByVal filter As MedicaidBillingDetailFilter) As Dictionary(Of Integer, String)

<OperationContract()>
Function GetMedicaidPaidAmount(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer) As Decimal

<OperationContract()>
Function GetMedicaidBilledAmount(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer) As Decimal

<OperationContract()>
Function GetForecastComponentFoodBasketInflatedCostbyParticipationMonthId(ByVal stateAgencyID As Integer, ByVal forecastComponentFoodBasketId As Integer, ByVal participationMonthId As Integer) As Decimal

<OperationContract()>
Function DeleteForecastComponentWaitListbyId(ByVal forecastComponentWaitListId As Integer) As Boolean

    <OperationContract()>
    Function ReOpenMonthForAllClinics(ByVal ParticipationMonthID As Integer, ByVal StateAgencyID As Integer, ByVal AppUserID As Integer) As Boolean

<OperationContract()>
Function DeleteLevelInfobyId(ByVal levelInfoId As Integer) As Boolean

<OperationContract()>
Function IsFiscalYearClosed(ByVal FiscalyearID As Integer, ByVal StateAgencyID As Integer) As Boolean

<OperationContract()>
Function GetStateAgencyInvoiceAdjustmentTotal(ByVal StateAgencyInvoiceID As Integer) As Decimal

<OperationContract()>
Function GetPotentialEligibleDetailsRecordCount(ByVal filter As PotentialEligibleDetailFilter) As Integer

<OperationContract()>
Function GetVendorCollections(ByVal stateagencyID As Integer, ByVal fiscalyearID As Integer) As Decimal

<OperationContract()>
Function GetCaseLoadByClinicID(ByVal EffectiveDate As DateTime, ByVal ClinicID As Integer) As Integer

<OperationContract()>
Function GenerateAndUploadRebateFile(ByVal State As String, ByVal StartDate As Date, ByVal EndDate As Date, ByVal FormulaSupplierID As Integer?) As Boolean

''' <summary>
''' The ByRef parameters come back in the reply, so the values the service assigns to
''' remaining, nextFilePiece and errorMessage reach the caller. Because remaining is typed
''' Object, whatever is assigned to it must be a type the serializer already knows, or the
''' reply fails to serialize. As with other optional parameters, the default for
''' IsBatchProcess exists only for in-process VB callers and is not carried to generated
''' proxies.
''' </summary>
<OperationContract()>
Function GenerateRebateInvoiceDetailFile(ByVal LastInvoiceDate As Date?, ByVal LastRedemptionDate As Date, ByVal IsEBT As Boolean, ByVal FormulaSupplierID As Integer, ByVal ContractId As String, ByVal RebateInvoiceID As Integer, ByRef remaining As Object, ByRef nextFilePiece As String, ByRef errorMessage As String, Optional ByVal IsBatchProcess As Boolean = True) As Boolean

<OperationContract()>
Function GenerateandUpdateGADLOCData() As Boolean

<OperationContract()>
Function CheckforClinicorLocalAgencyThresholdOverflow(ByVal clinicId As Integer?, ByVal localagencyId As Integer?) As Boolean

<OperationContract()>
Function PreviousClosedMonthsTotalInvoiceAmount(ByVal stateagencyid As Integer, ByVal LastRedemptionDate As Date, ByVal FormulaSupplierID As Integer) As Decimal

<OperationContract()>
Function GetSanctionRecordCount(ByVal filter As SanctionFilter) As Integer

<OperationContract()>
Function GetSanctionTransactionRecordCount(ByVal filter As SanctionTransactionFilter) As Integer

<OperationContract()>
Function GetSanctionTransactionPage(ByVal startRecord As Integer, ByVal recordCount As Integer, ByVal sortFields As List(Of SortDescription), ByVal filter As SanctionTransactionFilter) As List(Of SanctionTransaction)

<OperationContract()>
Sub SaveSanctionCommentThreadID(ByVal sanctionID As Integer, ByVal commentThreadID As Integer)

<OperationContract()>
Sub LinkSanctionPayment(ByVal pretransactionID As Integer, ByVal transactionID As Integer)

<OperationContract()>
Sub UnlinkSanctionPayment(ByVal transactionID As Integer)

<OperationContract()>
Sub DeleteSanctionTransaction(ByVal sanctionToPaymentID As Integer)

<OperationContract()>
Function SaveVendorSanction(ByVal vendorID As Integer, ByVal caseNumber As String, ByVal sanctionAmount As Decimal, ByVal sanctionDate As Date) As Integer

<OperationContract()>
Function SaveFamilySanction(ByVal FamilyID As Integer, ByVal CaseNumber As String, ByVal SanctionAmount As Decimal, ByVal SanctionDate As Date) As Integer

<OperationContract()>
Function GenerateAndTransmitMedicaidClaims837File() As Boolean

<OperationContract()>
Function RetrieveAndProcessMedicaidAdvice835File() As Boolean

<OperationContract()>
Function HasLevelInfoForStatePreviousFiscalYears() As Boolean

<OperationContract()>
Function GetLevelInfoCountByLevelID(ByVal SelectedFiscalYearID As Integer, ByVal SelectedLevel As LevelEnum, ByVal SelectedLevelIDToBeReplaced As Integer, ByVal IsExpenses As Boolean, ByVal IsRevenues As Boolean) As Integer

<OperationContract()>
Function UpdateLevelInfoWithReplacedCode(ByVal SelectedFiscalYearID As Integer, ByVal SelectedLevel As LevelEnum, ByVal ExistingLevelID As Integer, ByVal NewLevelID As Integer, ByVal IsExpenses As Boolean, ByVal IsRevenues As Boolean) As Boolean

<OperationContract()>
Function FinishSoftDeletionOfGrant(ByVal GrantID As Integer) As Boolean

<OperationContract()>
Function GetGrantAwardDocumentsByGrants(ByVal GrantIds As List(Of Integer), ByVal Receiveddate As Date) As Decimal

''' <summary>
''' A List(Of Byte) is serialized as one element per byte rather than as a single base64
''' block like the Byte() above. A file of n bytes therefore produces n elements in the
''' request, and the binding's size and quota limits apply to that expanded form.
''' </summary>
<OperationContract()>
Function SaveSF425ReportinServer(ByVal File As List(Of Byte), ByVal ReportingEndDate As Date, ByVal Is425A As Boolean) As String

<OperationContract()>
Function IsPotentialEligibleFileDuplicate(ByVal Name As String, ByVal estimateddate As DateTime, ByVal RepresentedYear As Integer, ByVal Description As String, ByVal UnitType As Integer) As Boolean

<OperationContract()>
Function CalculateEstimatedRebateInvoicePaymentDayOfMonth() As Integer

<OperationContract()>
Function GetPotentialEligibleDetailCountByLevelType(ByVal SelectedLevelTypeID As Integer, ByVal SelectedLevelTypeValue As Integer, ByVal EligibledataSet As Integer) As Integer

    ''' <summary>
    ''' auditId carries no modifier but is still passed ByVal, because ByVal is the VB default.
    ''' The Tuple result pairs an error value with a string. Its item types are part of the
    ''' reply schema, so changing either one breaks callers.
    ''' </summary>
    <OperationContract()>
    Function ProcessWebStateAccountingTransaction(auditId As String,
                                                  ByVal level1 As String, ByVal level2 As String,
                                                  ByVal level3 As String, ByVal level4 As String,
                                                  ByVal documentKey As String, ByVal effectiveDate As Date,
                                                  ByVal amount As Decimal, ByVal recordType As AccountingFileType, ByVal DescriptionOfTransaction As String, ByVal LocalAgencyCode As String) As Tuple(Of StateAccountingError, String)

    <OperationContract()>
    Function ReprocessUnallocatedTransactions() As Boolean

<OperationContract()>
Function ProcessAidtoCountiesFile() As Boolean

#End Region

End Interface
