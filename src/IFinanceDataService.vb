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

    ''' <summary>
    ''' Takes no arguments, so the request carries no data and everything this operation works on is
    ''' chosen on the service side. The caller waits for the Boolean reply, so the whole run must
    ''' finish within the binding's send and receive timeouts.
    ''' </summary>
    <OperationContract()>
    Function ExecuteFinancialEndOfMonth() As Boolean

''' <summary>
''' The reply is a single Integer, not report content. IsEBT is a plain Boolean, so the contract has
''' no unspecified third state, and every caller must send True or False.
''' </summary>
<OperationContract()>
Function GetRebateReportForSupplier(ByVal SupplierID As Integer, ByVal IsEBT As Boolean) As Integer

''' <summary>
''' This operation and the three below share one shape: no arguments and a non-nullable Date reply.
''' Date is a value type, so the reply cannot carry Nothing. Whatever the service returns when it
''' has no data reaches the caller as an ordinary Date.
''' </summary>
<OperationContract()>
Function GetAllLevel1LatestUpdate() As Date

''' <summary>
''' Differs from its neighbours only by the level number in the operation name. Each level is
''' therefore a separate action on the wire.
''' </summary>
<OperationContract()>
Function GetAllLevel2LatestUpdate() As Date

<OperationContract()>
Function GetAllLevel3LatestUpdate() As Date

<OperationContract()>
Function GetAllLevel4LatestUpdate() As Date

    ''' <summary>
    ''' Both IDs are plain Integers in one signature, so passing them in swapped order still
    ''' type-checks. The contract itself neither orders the two fiscal years nor rejects the same ID
    ''' passed twice.
    ''' </summary>
    <OperationContract()>
    Function CopyChartofAccountCodestoPhysicalYear(ByVal fromFiscalYearID As Integer, ByVal toFiscalYearID As Integer) As Boolean

''' <summary>
''' Each level travels as a nullable element, so a caller may send Nothing for any of the
''' four. The signature itself does not restrict which combinations are allowed.
''' </summary>
<OperationContract()>
Function GetLevelInfoByAllLevelsID(ByVal Level1ID As Integer?, ByVal Level2ID As Integer?, ByVal Level3ID As Integer?, ByVal Level4ID As Integer?) As Integer

''' <summary>
''' A False reply and a fault are separate outcomes for the caller. An exception left unhandled on
''' the service side reaches the client as a fault, not as False.
''' </summary>
<OperationContract()>
Function DeleteStateAccountingPreTransaction(ByVal ID As Integer) As Boolean

''' <summary>
''' Decimal travels as xs:decimal, so amounts keep their exact digits across the wire, with no
''' binary floating-point rounding on either side.
''' </summary>
<OperationContract()>
Function GetStateAgencyFundAmountByFiscalYear(ByVal stateAgencyID As Integer, ByVal fundID As Integer, ByVal fiscalYearID As Integer) As Decimal

''' <summary>
''' The reply element type FundingByDate is shared with the local-agency variant below, so changing
''' its data members changes both replies at once.
''' </summary>
<OperationContract()>
Function GetStateAgencyFundAmountByDateRange(ByVal stateAgencyID As Integer, ByVal fundID As Integer, ByVal startDate As Date, ByVal endDate As Date) As List(Of FundingByDate)

''' <summary>
''' Takes the same three parameters, in the same order, as the fiscal-year amount operation above.
''' Only the operation name tells the two requests apart.
''' </summary>
<OperationContract()>
Function GetBreastFeedingSpendingTarget(ByVal stateAgencyID As Integer, ByVal fundID As Integer, ByVal fiscalYearID As Integer) As Decimal

''' <summary>
''' Local-agency twin of the state-agency fiscal-year amount operation. Its first parameter, and so
''' its first request element, is localAgencyID instead of stateAgencyID.
''' </summary>
<OperationContract()>
Function GetLocalAgencyFundAmountByFiscalYear(ByVal localAgencyID As Integer, ByVal fundID As Integer, ByVal fiscalYearID As Integer) As Decimal

<OperationContract()>
Function GetLocalAgencyFundAmountByDateRange(ByVal localAgencyID As Integer, ByVal fundID As Integer, ByVal startDate As Date, ByVal endDate As Date) As List(Of FundingByDate)

''' <summary>
''' A List of Tuple keeps its pairs in order and, unlike a Dictionary reply, allows the same String
''' to appear more than once. Tuple is serialized through its private fields, so those internal
''' field names appear in the message rather than Item1 and Item2.
''' </summary>
<OperationContract()>
Function GetFundBreakdownByFiscalYear(ByVal fundID As Integer, ByVal fiscalYearID As Integer, ByVal stateAgencyID As Integer) As List(Of Tuple(Of String, Decimal))

''' <summary>
''' Here fundID comes first and localAgencyID last, the reverse of the local-agency fund-amount
''' operations above. Positional callers must follow each signature separately rather than one
''' shared pattern.
''' </summary>
<OperationContract()>
Function GetLocalAgencyFundBreakdownByFiscalYear(ByVal fundID As Integer, ByVal fiscalYearID As Integer, ByVal localAgencyID As Integer) As List(Of Tuple(Of String, Decimal))

''' <summary>
''' The four transaction-amount operations starting here vary by agency kind and by whether a fund
''' ID is added. Each takes startDate and endDate after its IDs.
''' </summary>
<OperationContract()>
Function GetStateAccountingTransactionAmountByStateAgency(ByVal stateAgencyID As Integer, ByVal startDate As Date, ByVal endDate As Date) As Decimal

<OperationContract()>
Function GetStateAccountingTransactionAmountByLocalAgency(ByVal localAgencyID As Integer, ByVal startDate As Date, ByVal endDate As Date) As Decimal

''' <summary>
''' The agency ID and fund ID are both Integer, so passing them in swapped order compiles and is
''' sent without complaint.
''' </summary>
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

''' <summary>
''' categories travels as an array of int, so its order and any repeated IDs reach the service
''' exactly as the caller built them.
''' </summary>
<OperationContract()>
Function GetStateAccountingTransactionAmountByLocalAgencyAndCategories(ByVal localAgencyID As Integer, ByVal categories As List(Of Integer), ByVal startDate As Date, ByVal endDate As Date) As Decimal

''' <summary>
''' Five parameters, three of them Integer IDs side by side. Any swap among stateAgencyID, fundID
''' and categoryID still type-checks.
''' </summary>
<OperationContract()>
Function GetStateAccountingPretransactionAmountByFundAndCategory(ByVal stateAgencyID As Integer, ByVal fundID As Integer, ByVal categoryID As Integer, ByVal startDate As Date, ByVal endDate As Date) As Decimal

''' <summary>
''' Differs from the state-agency form above only in its first parameter, localAgencyID.
''' </summary>
<OperationContract()>
Function GetLocalAccountingPretransactionAmountByFundAndCategory(ByVal localAgencyID As Integer, ByVal fundID As Integer, ByVal categoryID As Integer, ByVal startDate As Date, ByVal endDate As Date) As Decimal

''' <summary>
''' The category list is the last parameter here, whereas the category-based transaction-amount
''' operations above place it second.
''' </summary>
<OperationContract()>
Function GetEncumbrancesByExpenseCategory(ByVal stateAgencyID As Integer, ByVal fiscalYearID As Integer, ByVal expenseRevenueCategoryIDs As List(Of Integer)) As Decimal

''' <summary>
''' Same as the operation above except that a single endDate replaces fiscalYearID, so the request
''' carries no start bound.
''' </summary>
<OperationContract()>
Function GetEncumbrancesByExpenseCategoryAndDate(ByVal stateAgencyID As Integer, ByVal endDate As Date, ByVal expenseRevenueCategoryIDs As List(Of Integer)) As Decimal

''' <summary>
''' A Date with Kind Local is written with the sender's UTC offset and read back in the receiver's
''' local time. A date-only value can therefore move by a day between machines in different zones. A
''' Date with Kind Unspecified is written without an offset.
''' </summary>
<OperationContract()>
Function GetFederalCostPerParticipantByFund(ByVal fundID As Integer, ByVal AsOfThisDate As Date) As Decimal

''' <summary>
''' Takes no arguments. The reply is a list of Date values, kept in transit in the order the service
''' built it.
''' </summary>
<OperationContract()>
Function GetObligationRedemptionPercentageCalCulationDates() As List(Of Date)

<OperationContract()>
Function GetLocalAgencyLatestFundAllocation(ByVal localAgencyID As Integer, ByVal fundID As Integer, ByVal fiscalYearID As Integer) As Decimal

''' <summary>
''' String is a reference type, so the reply may be Nothing as well as empty, and callers receive
''' the two as different values.
''' </summary>
<OperationContract()>
Function GetNextRebateContractInvoiceNumber(ByVal RebateContractDate As Date) As String

''' <summary>
''' The reply can carry Nothing, so callers must handle the no-value case instead of
''' expecting a default date.
''' </summary>
<OperationContract()>
Function GetLastRebateInvoiceDateByLastRedemptiondate(ByVal formulaSupplierID As Integer, ByVal LastRedemptiondate As Date, ByVal IsEBT As Boolean) As Date?

''' <summary>
''' This operation and the one below take the same two IDs and both reply with a Decimal. Only the
''' operation name selects between them.
''' </summary>
<OperationContract()>
Function CalculateTotalRebateInvoiceAmount(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer) As Decimal

<OperationContract()>
Function CalculateTotalRebateCollectedAmount(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer) As Decimal

''' <summary>
''' Takes no arguments and replies only with a Boolean, so any figures it computes do not come back
''' in this reply.
''' </summary>
<OperationContract()>
Function CalculateFoodInstrumentRedemptionProbabilities() As Boolean

''' <summary>
''' includeRedemption is a required element of the request. The contract has no default for it, so
''' every client sends an explicit value.
''' </summary>
<OperationContract()>
Function CalculateFoodInstrumentEstimatedObligation(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer, ByVal includeRedemption As Boolean) As Decimal

''' <summary>
''' version is a non-nullable Integer, so every request names a specific version number.
''' </summary>
<OperationContract()>
Function GetFundAllocationDetailsByStateAgencyID(ByVal FundID As Integer, ByVal FiscalYearID As Integer, ByVal StateAgencyID As Integer, ByVal version As Integer) As List(Of FundAllocationDetailSearchResult)

''' <summary>
''' Same parameters as the state-agency form above, except LocalAgencyID in third place. Both share
''' the FundAllocationDetailSearchResult reply schema.
''' </summary>
<OperationContract()>
Function GetFundAllocationDetailsByLocalAgencyID(ByVal FundID As Integer, ByVal FiscalYearID As Integer, ByVal LocalAgencyID As Integer, ByVal version As Integer) As List(Of FundAllocationDetailSearchResult)

''' <summary>
''' Dictionary results go over the wire as a list of key/value entries. Keys stay unique, so
''' a caller gets at most one value per key.
''' </summary>
<OperationContract()>
Function GetFundAllocationVersions(ByVal fundID As Integer, ByVal fiscalYearID As Integer) As Dictionary(Of Integer, Date)

''' <summary>
''' The Integer keys cannot be Nothing, but the String values can, so a caller may receive a key
''' whose value is Nothing.
''' </summary>
<OperationContract()>
Function GetAlgorithmNamesByDomainID(ByVal domainID As Integer) As Dictionary(Of Integer, String)

''' <summary>
''' name is sent exactly as given, including Nothing or surrounding spaces. The contract says
''' nothing about how names are compared.
''' </summary>
<OperationContract()>
Function IsDuplicateAlgorithmName(ByVal name As String, ByVal domainID As Integer) As Boolean

''' <summary>
''' Unlike the Boolean name check above, this check replies with an Integer, so callers receive a
''' number rather than a flag.
''' </summary>
<OperationContract()>
Function IsDuplicateCaseloadTrialAllocationName(ByVal StateAgencyID As Integer, ByVal TrialAllocationname As String, ByVal IsStateAllocation As Boolean, ByVal AgencyID As Integer) As Integer

''' <summary>
''' The formula comes back as a String, which may be Nothing.
''' </summary>
<OperationContract()>
Function GetAlgorithmFormula(ByVal algorithmID As Integer) As String

''' <summary>
''' With IsOneWay left unset, a Sub operation is still request-reply. The caller blocks
''' until the service finishes, and a fault raised by the service still reaches the caller.
''' </summary>
<OperationContract()>
Sub DeleteAlgorithmByID(ByVal algorithmID As Integer)

''' <summary>
''' The budget variant takes a non-nullable localAgencyID, while the caseload variant below makes
''' both the agency ID and the clinic ID nullable.
''' </summary>
<OperationContract()>
Function AlgorithmBudgetExecute(ByVal algorithmID As Integer, ByVal fiscalYearID As Integer, ByVal localAgencyID As Integer) As Decimal

''' <summary>
''' localAgencyID and clinicID are independent nullable elements, so a request may carry both,
''' either one, or neither.
''' </summary>
<OperationContract()>
Function AlgorithmCaseloadExecute(ByVal algorithmID As Integer, ByVal fiscalYearID As Integer, ByVal localAgencyID As Integer?, ByVal clinicID As Integer?) As Decimal

<OperationContract()>
Function GetFMFoodAllocationAmountByStateAgencyAndFiscalYear(ByVal StateAgencyID As Integer, ByVal FiscalYearID As Integer) As Decimal

<OperationContract()>
Function GetFMFoodAllocationAmountByLocalAgencyAndFiscalYear(ByVal LocalAgencyID As Integer, ByVal FiscalYearID As Integer) As Decimal

''' <summary>
''' Takes no arguments. Although it both generates and updates, it reports back only a Boolean.
''' </summary>
<OperationContract()>
Function GenerateAndUpdateRebateInvoiceDetail() As Boolean

''' <summary>
''' The data members of ThirdPartyReimbursementPercentage define this part of the reply schema. The
''' list order is kept as the service builds it.
''' </summary>
<OperationContract()>
Function CalculateThirdPartyReimbursementCategoryPercentages(ByVal StateAgencyID As Integer, ByVal ParticipationMonthID As Integer) As List(Of ThirdPartyReimbursementPercentage)

''' <summary>
''' A keyless list of Integers, so each value's meaning rests on its position. The order in the
''' reply is the order the service produced.
''' </summary>
<OperationContract()>
Function GetCaseloadAssignmentStateAgencyByMonth(ByVal stateAgencyID As Integer, ByVal fiscalYearID As Integer) As List(Of Integer)

''' <summary>
''' This operation and the next four caseload operations each reply with a single Integer.
''' </summary>
<OperationContract()>
Function GetCaseloadAssignmentLocalAgency(ByVal localAgencyID As Integer, ByVal fiscalYearID As Integer) As Integer

''' <summary>
''' TrialAllocationName here and TrialAllocationname two operations below differ in case. XML
''' element names are case-sensitive, so the two requests use different elements.
''' </summary>
<OperationContract()>
Function GetCaseloadAssignmentTrialLocalAgency(ByVal localAgencyID As Integer, ByVal fiscalYearID As Integer, ByVal TrialAllocationName As String) As Integer

<OperationContract()>
Function GetUnpublishedCaseloadAssignmentLocalAgency(ByVal localAgencyID As Integer, ByVal fiscalYearID As Integer) As Integer

<OperationContract()>
Function GetCaseloadTrialAssignmentLocalAgency(ByVal localAgencyID As Integer, ByVal fiscalYearID As Integer, ByVal TrialAllocationname As String) As Integer

''' <summary>
''' The parameter is spelled fiscalYearId, with a lower-case d, and that spelling is its request
''' element name.
''' </summary>
<OperationContract()>
Function GetCaseloadAssignmentClinic(ByVal clinicID As Integer, ByVal fiscalYearId As Integer) As Integer

<OperationContract()>
Function DeleteForecastModelByID(ByVal ForecastModelID As Integer) As Boolean

''' <summary>
''' Takes no arguments. The reply holds at most one name per Integer key.
''' </summary>
<OperationContract()>
Function GetExternalFactorNames() As Dictionary(Of Integer, String)

<OperationContract()>
Function GetClosedParticipationMonthIDs(ByVal stateAgencyID As Integer) As List(Of Integer)

''' <summary>
''' Both keys and values are Integers, so a caller gets at most one count per key.
''' </summary>
<OperationContract()>
Function GetEbtFoodCategoryCounts(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer) As Dictionary(Of Integer, Integer)

''' <summary>
''' This operation and the next each return one fund ID. The third in the group returns every ID for
''' a category, with no year or date given.
''' </summary>
<OperationContract()>
Function GetFundIDByExpenseRevenueCategory(ByVal ExpenseRevenueCategoryID As Integer, ByVal FiscalYearID As Integer) As Integer

''' <summary>
''' Same as the fiscal-year form above with a Date in place of FiscalYearID. The Integer reply
''' cannot carry Nothing.
''' </summary>
<OperationContract()>
Function GetFundIDByExpenseRevenueCategoryAndDate(ByVal ExpenseRevenueCategoryID As Integer, ByVal currentDate As Date) As Integer

<OperationContract()>
Function GetAllFundIDsByExpenseRevenueCategory(ByVal expenseRevenueCategoryID As Integer) As List(Of Integer)

''' <summary>
''' The delete operations in this group name their key Id, id or ID. Each spelling is its own
''' request element, so a hand-built message must match the exact case.
''' </summary>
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

''' <summary>
''' Four Integer parameters in one signature: any two of them swapped still type-check and are sent
''' as given.
''' </summary>
<OperationContract()>
Function CalculateForecastComponentExternalFactorFoodCostAdjustment(ByVal externalFactorCorrelationID As Integer, ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer, ByVal startParticipationMonthID As Integer) As Decimal

''' <summary>
''' Takes the same four parameters, in the same order, as the food-cost adjustment above.
''' </summary>
<OperationContract()>
Function CalculateForecastComponentExternalFactorParticipationAdjustment(ByVal externalFactorCorrelationID As Integer, ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer, ByVal startParticipationMonthID As Integer) As Decimal

''' <summary>
''' fundConversionTypeIDs is the last parameter and travels as an int array.
''' </summary>
<OperationContract()>
Function GetFundConversionAmount(ByVal stateAgencyID As Integer, ByVal fiscalYearID As Integer, ByVal fundConversionTypeIDs As List(Of Integer)) As Decimal

<OperationContract()>
Function GetNextExpenseReportVersionNumber(ByVal LocalAgencyID As Integer, ByVal ParticipationMonthID As Integer) As Integer

    ''' <summary>
    ''' Takes no arguments, so which file gets processed is decided entirely on the service side.
    ''' </summary>
    <OperationContract()>
    Function ProcessFinanceTransactionFile() As Boolean

    ''' <summary>
    ''' Keys are Integers, unique within a reply, and each maps to one Decimal amount.
    ''' </summary>
    <OperationContract()>
    Function GetFundBudgetsByLocalAgency(ByVal localAgencyID As Integer, ByVal fiscalYearID As Integer) As Dictionary(Of Integer, Decimal)

    ''' <summary>
    ''' Same reply shape as the local-agency budgets above, but the request takes a fund ID instead
    ''' of a local agency ID.
    ''' </summary>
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

    ''' <summary>
    ''' Twin of the VA operation above, with its own nested element type. Each list type has its own
    ''' schema, so a payload built for one does not fit the other.
    ''' </summary>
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

''' <summary>
''' This operation and the next two caseload-monitoring operations share CaseloadMonitorData as the
''' reply element, so changing that type changes all three replies.
''' </summary>
<OperationContract()>
Function GetCaseloadMonitoringByStateAgency(ByVal stateAgencyID As Integer, ByVal fiscalYearID As Integer) As List(Of CaseloadMonitorData)

<OperationContract()>
Function GetCaseloadMonitoringByLocalAgency(ByVal localAgencyID As Integer, ByVal fiscalYearID As Integer) As List(Of CaseloadMonitorData)

<OperationContract()>
Function GetCaseloadMonitoringByClinic(ByVal clinicID As Integer, ByVal fiscalYearID As Integer) As List(Of CaseloadMonitorData)

<OperationContract()>
Function DeleteForecastComponentRebateContractchangebyId(ByVal id As Integer) As Boolean

''' <summary>
''' Three Integer IDs in one signature, so swapped values still type-check.
''' </summary>
<OperationContract()>
Function CalculateForecastComponentRebateAdjustment(ByVal forecastComponentRebateContractChangeID As Integer, ByVal participationMonthID As Integer, ByVal basedOnParticipationMonthID As Integer) As Decimal

''' <summary>
''' The parameter name, spelled as it stands, is the wire element name. Keep it unchanged
''' when editing, together with its twin two operations below.
''' </summary>
<OperationContract()>
Function GetCurrentFoodGrantAmount(ByVal stateAgencyID As Integer, ByVal fedearalFiscalYearID As Integer) As Decimal

''' <summary>
''' Takes the same parameters and returns the same Decimal reply as the food grant operation above.
''' </summary>
<OperationContract()>
Function GetCurrentNsaGrantAmount(ByVal stateAgencyID As Integer, ByVal fedearalFiscalYearID As Integer) As Decimal

<OperationContract()>
Function GetPotentialEligibleDetailCount(ByVal PotentialEligibleID As Integer) As Integer

<OperationContract()>
Function GetEstimatedOverallInflationRate() As Decimal

''' <summary>
''' overallInflationRate may be Nothing. The dictionary parameter carries at most one rate per
''' Integer key, and the dictionary itself may also arrive as Nothing.
''' </summary>
<OperationContract()>
Function GetAllFoodClassificationsAveragePricesByVariousFoodCategoryInflationRates(ByVal participationMonthId As Integer, ByVal overallInflationRate As Decimal?, ByVal foodCategoryInflationRates As Dictionary(Of Integer, Decimal)) As Decimal

<OperationContract()>
Function CalculateFoodCategoryUsage(ByVal ForParticipationMonthID As Integer) As Dictionary(Of Integer, Decimal)

''' <summary>
''' Each DateTime value keeps its Kind on the wire, so Local values are shifted into the receiver's
''' zone as described for dates above.
''' </summary>
<OperationContract()>
Function GetMedicaidBillingFileDates() As Dictionary(Of Integer, DateTime)

''' <summary>
''' This count and the preview below share MedicaidBillingDetailFilter with the page operation
''' further down. A change to that type alters all three requests.
''' </summary>
<OperationContract()>
Function GetMedicaidBillingDetailsRecordCount(ByVal filter As MedicaidBillingDetailFilter) As Integer

''' <summary>
''' Unlike the page operations that take startRecord, this one takes pageSize with recordCount and
''' returns a Dictionary. sortFields travels as a list whose entry order is preserved.
''' </summary>
<OperationContract()>
Function GetMedicaidBillingDetailsPreview(ByVal pageSize As Integer, ByVal recordCount As Integer, ByVal sortFields As List(Of SortDescription), ByVal filter As MedicaidBillingDetailFilter) As Dictionary(Of Integer, String)

''' <summary>
''' This operation and the billed-amount operation below take the same two IDs and return a Decimal.
''' </summary>
<OperationContract()>
Function GetMedicaidPaidAmount(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer) As Decimal

<OperationContract()>
Function GetMedicaidBilledAmount(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer) As Decimal

''' <summary>
''' Three Integer IDs, in this order: stateAgencyID, component ID, then participation month.
''' </summary>
<OperationContract()>
Function GetForecastComponentFoodBasketInflatedCostbyParticipationMonthId(ByVal stateAgencyID As Integer, ByVal forecastComponentFoodBasketId As Integer, ByVal participationMonthId As Integer) As Decimal

<OperationContract()>
Function DeleteForecastComponentWaitListbyId(ByVal forecastComponentWaitListId As Integer) As Boolean

    ''' <summary>
    ''' Takes the same IDs as the month-end close operation at the top of the contract, minus month
    ''' and year, in the same relative order.
    ''' </summary>
    <OperationContract()>
    Function ReOpenMonthForAllClinics(ByVal ParticipationMonthID As Integer, ByVal StateAgencyID As Integer, ByVal AppUserID As Integer) As Boolean

<OperationContract()>
Function DeleteLevelInfobyId(ByVal levelInfoId As Integer) As Boolean

''' <summary>
''' The fiscal year comes first and the state agency second, unlike the fund-amount operations,
''' which put the agency first.
''' </summary>
<OperationContract()>
Function IsFiscalYearClosed(ByVal FiscalyearID As Integer, ByVal StateAgencyID As Integer) As Boolean

<OperationContract()>
Function GetStateAgencyInvoiceAdjustmentTotal(ByVal StateAgencyInvoiceID As Integer) As Decimal

<OperationContract()>
Function GetPotentialEligibleDetailsRecordCount(ByVal filter As PotentialEligibleDetailFilter) As Integer

<OperationContract()>
Function GetVendorCollections(ByVal stateagencyID As Integer, ByVal fiscalyearID As Integer) As Decimal

''' <summary>
''' EffectiveDate comes first and ClinicID second, unlike GetCaseloadAssignmentClinic, which puts
''' clinicID first.
''' </summary>
<OperationContract()>
Function GetCaseLoadByClinicID(ByVal EffectiveDate As DateTime, ByVal ClinicID As Integer) As Integer

''' <summary>
''' State is a String and FormulaSupplierID is nullable, so a request may leave out the supplier
''' while still sending both dates.
''' </summary>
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

''' <summary>
''' Takes no arguments and replies only with a Boolean.
''' </summary>
<OperationContract()>
Function GenerateandUpdateGADLOCData() As Boolean

''' <summary>
''' Both IDs are nullable, so a request can name a clinic, a local agency, both, or neither.
''' </summary>
<OperationContract()>
Function CheckforClinicorLocalAgencyThresholdOverflow(ByVal clinicId As Integer?, ByVal localagencyId As Integer?) As Boolean

<OperationContract()>
Function PreviousClosedMonthsTotalInvoiceAmount(ByVal stateagencyid As Integer, ByVal LastRedemptionDate As Date, ByVal FormulaSupplierID As Integer) As Decimal

''' <summary>
''' Shares SanctionFilter with the sanction page operation further down, so both requests change
''' together.
''' </summary>
<OperationContract()>
Function GetSanctionRecordCount(ByVal filter As SanctionFilter) As Integer

''' <summary>
''' Shares SanctionTransactionFilter with the page operation below, so a change to that type alters
''' both requests.
''' </summary>
<OperationContract()>
Function GetSanctionTransactionRecordCount(ByVal filter As SanctionTransactionFilter) As Integer

''' <summary>
''' startRecord and recordCount are plain Integers, and the contract sets no range on either.
''' </summary>
<OperationContract()>
Function GetSanctionTransactionPage(ByVal startRecord As Integer, ByVal recordCount As Integer, ByVal sortFields As List(Of SortDescription), ByVal filter As SanctionTransactionFilter) As List(Of SanctionTransaction)

''' <summary>
''' As a request-reply Sub, it tells the caller of success only by the absence of a fault.
''' </summary>
<OperationContract()>
Sub SaveSanctionCommentThreadID(ByVal sanctionID As Integer, ByVal commentThreadID As Integer)

''' <summary>
''' Two Integers of the same type, so a swapped pair still type-checks.
''' </summary>
<OperationContract()>
Sub LinkSanctionPayment(ByVal pretransactionID As Integer, ByVal transactionID As Integer)

''' <summary>
''' Takes only the transaction ID, whereas the link operation above takes both IDs.
''' </summary>
<OperationContract()>
Sub UnlinkSanctionPayment(ByVal transactionID As Integer)

<OperationContract()>
Sub DeleteSanctionTransaction(ByVal sanctionToPaymentID As Integer)

''' <summary>
''' This operation and the family form below share one shape. The vendor form uses lower-case
''' parameter names and the family form Pascal case, so their request element names differ in
''' spelling.
''' </summary>
<OperationContract()>
Function SaveVendorSanction(ByVal vendorID As Integer, ByVal caseNumber As String, ByVal sanctionAmount As Decimal, ByVal sanctionDate As Date) As Integer

<OperationContract()>
Function SaveFamilySanction(ByVal FamilyID As Integer, ByVal CaseNumber As String, ByVal SanctionAmount As Decimal, ByVal SanctionDate As Date) As Integer

''' <summary>
''' Takes no arguments, so which claims are built and transmitted is decided on the service side.
''' </summary>
<OperationContract()>
Function GenerateAndTransmitMedicaidClaims837File() As Boolean

<OperationContract()>
Function RetrieveAndProcessMedicaidAdvice835File() As Boolean

<OperationContract()>
Function HasLevelInfoForStatePreviousFiscalYears() As Boolean

''' <summary>
''' SelectedLevel is an enum and travels by member name, so renaming a LevelEnum member changes the
''' wire value. IsExpenses and IsRevenues are independent flags, and the contract allows both True
''' or both False.
''' </summary>
<OperationContract()>
Function GetLevelInfoCountByLevelID(ByVal SelectedFiscalYearID As Integer, ByVal SelectedLevel As LevelEnum, ByVal SelectedLevelIDToBeReplaced As Integer, ByVal IsExpenses As Boolean, ByVal IsRevenues As Boolean) As Integer

''' <summary>
''' Uses the same enum and flags as the count operation above. The existing and new level IDs are
''' two Integers that can be swapped without a type error.
''' </summary>
<OperationContract()>
Function UpdateLevelInfoWithReplacedCode(ByVal SelectedFiscalYearID As Integer, ByVal SelectedLevel As LevelEnum, ByVal ExistingLevelID As Integer, ByVal NewLevelID As Integer, ByVal IsExpenses As Boolean, ByVal IsRevenues As Boolean) As Boolean

<OperationContract()>
Function FinishSoftDeletionOfGrant(ByVal GrantID As Integer) As Boolean

''' <summary>
''' GrantIds travels as an int array, sent together with one Receiveddate value.
''' </summary>
<OperationContract()>
Function GetGrantAwardDocumentsByGrants(ByVal GrantIds As List(Of Integer), ByVal Receiveddate As Date) As Decimal

''' <summary>
''' A List(Of Byte) is serialized as one element per byte rather than as a single base64
''' block like the Byte() above. A file of n bytes therefore produces n elements in the
''' request, and the binding's size and quota limits apply to that expanded form.
''' </summary>
<OperationContract()>
Function SaveSF425ReportinServer(ByVal File As List(Of Byte), ByVal ReportingEndDate As Date, ByVal Is425A As Boolean) As String

''' <summary>
''' estimateddate is a DateTime, while RepresentedYear and UnitType are plain Integers.
''' </summary>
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

    ''' <summary>
    ''' Takes no arguments and replies only with a Boolean.
    ''' </summary>
    <OperationContract()>
    Function ReprocessUnallocatedTransactions() As Boolean

<OperationContract()>
Function ProcessAidtoCountiesFile() As Boolean

#End Region

    ''' <summary>
    ''' Algorithm is serialized into the request, so the service works on its own copy. Changes it
    ''' makes to that object never reach the caller; only the Integer reply does.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateAlgorithm(ByVal Algorithm As Algorithm) As Integer

    ''' <summary>
    ''' domainID is a Lookup enum, sent by member name rather than by number.
    ''' </summary>
    <OperationContract()>
    Function GetAlgorithmsByAlgorithmDomainID(ByVal domainID As Lookup.AlgorithmDomain.Domain) As List(Of Algorithm)

    ''' <summary>
    ''' The reply is a reference type, so the caller may receive Nothing.
    ''' </summary>
    <OperationContract()>
    Function GetAlgorithmByID(ByVal algorithmID As Integer) As Algorithm

    ''' <summary>
    ''' Both dates are nullable, so a request may leave either bound open.
    ''' </summary>
    <OperationContract()>
    Function GetAllBankTransfersBasedOnDates(ByVal StartingDate As Date?, ByVal EndingDate As Date?) As List(Of BankTransfer)

    ''' <summary>
    ''' Takes the same date parameters as the bank-transfer query above but returns a different
    ''' element type.
    ''' </summary>
    <OperationContract()>
    Function GetAllFMBankTransfersBasedOnDates(ByVal StartingDate As Date?, ByVal EndingDate As Date?) As List(Of FarmersMarketBankTransfer)

    ''' <summary>
    ''' The list is serialized into the request. Any values the service assigns to its items stay on
    ''' the service side, because this operation replies with no data.
    ''' </summary>
    <OperationContract()>
    Sub SaveBankTransfer(ByVal bankTransfers As List(Of BankTransfer))

    <OperationContract()>
    Sub SaveFMBankTransfer(ByVal bankTransfers As List(Of FarmersMarketBankTransfer))

    ''' <summary>
    ''' This operation and the next take the same List(Of CaseloadClinic) parameter and differ only
    ''' in operation name.
    ''' </summary>
    <OperationContract()>
    Sub SaveCaseloadClinicList(ByVal caseloads As List(Of CaseloadClinic))

    <OperationContract()>
    Sub SaveCaseloadClinicAndLocalAgency(ByVal caseloads As List(Of CaseloadClinic))

    <OperationContract()>
    Function GetClinicCaseloadByStateWithPriorYearData(ByVal stateAgencyID As Integer, ByVal fiscalYearID As Integer, ByVal TrialAllocationName As String) As List(Of CaseloadClinic)

    <OperationContract()>
    Function GetClinicCaseloadWithPriorYearData(ByVal localAgencyID As Integer, ByVal fiscalYearID As Integer, ByVal TrialAllocationName As String) As List(Of CaseloadClinic)

    ''' <summary>
    ''' The parameter is spelled TrialAllocationname, with a lower-case n, unlike the two operations
    ''' above, and its request element name follows that spelling.
    ''' </summary>
    <OperationContract()>
    Function GetLocalAgencyCaseloadWithPriorYearData(ByVal stateAgencyID As Integer, ByVal fiscalYearID As Integer, ByVal TrialAllocationname As String) As List(Of CaseloadLocalAgency)

    <OperationContract()>
    Function GetLocalAgenciesCaseloadByStateAgencyID(ByVal stateAgencyID As Integer, ByVal fiscalYearID As Integer) As List(Of CaseloadLocalAgency)

    <OperationContract()>
    Sub SaveCaseloadLocalAgencyList(ByVal caseloads As List(Of CaseloadLocalAgency))

    <OperationContract()>
    Function GetCaseloadStateAgency(ByVal StateAgencyID As Integer, ByVal FiscalYearID As Integer) As CaseloadStateAgency

    <OperationContract()>
    Sub SaveCaseloadStateAgency(ByVal Caseload As CaseloadStateAgency)

    <OperationContract()>
    Function GetAllTrialAllocations(ByVal StateAgencyID As Integer) As List(Of CaseloadTrialAllocation)

    <OperationContract()>
    Sub SaveCaseloadTrialClinicList(ByVal caseloads As List(Of CaseloadTrialClinic))

    <OperationContract()>
    Sub SaveCaseloadTrialLocalAgencyList(ByVal caseloads As List(Of CaseloadTrialLocalAgency))

    <OperationContract()>
    Function GetCaseloadTrialStateAgency(ByVal StateAgencyID As Integer, ByVal FiscalYearID As Integer, ByVal TrialAllocationName As String) As CaseloadTrialStateAgency

    <OperationContract()>
    Sub SaveCaseloadTrialStateAgency(ByVal Caseload As CaseloadTrialStateAgency)

    ''' <summary>
    ''' The queue and template objects are both serialized in full into the request, and only a
    ''' String comes back.
    ''' </summary>
    <OperationContract()>
    Function FinanceCommunicationMailMerge(ByVal CommunicationQueue As CommunicationQueue, ByVal CommunicationTemplate As CommunicationTemplate) As String

    <OperationContract()>
    Function GetCommunicationTypeByCommunicationTemplateType(ByVal CommunicationTemplateType As String, ByVal CommunicationTypeName As String) As CommunicationTemplate

    ''' <summary>
    ''' Has the same signature and reply type as the EBT variant below, so only the operation name
    ''' selects between them.
    ''' </summary>
    <OperationContract()>
    Function GetEBCICalculationResult(ByVal StartDate As Date, ByVal EndDate As Date, ByVal StateAgencyID As Integer, ByVal ParticipationMonthID As Integer) As EBCICalculationResult

    <OperationContract()>
    Function GetEBTEBCICalculationResult(ByVal StartDate As Date, ByVal EndDate As Date, ByVal StateAgencyID As Integer, ByVal ParticipationMonthID As Integer) As EBCICalculationResult

    ''' <summary>
    ''' The ByRef rtnPath is sent in the request as well as returned, so the caller's starting value
    ''' reaches the service. The file bytes travel as a List(Of Byte).
    ''' </summary>
    <OperationContract()>
    Function SaveFNS798ReportWithFile(ByVal FNS798Report As FNS798Report, ByVal fileContents As List(Of Byte), ByRef rtnPath As String) As Integer

    ''' <summary>
    ''' Takes the same report type as the save-with-file operation above, but with no file bytes and
    ''' no returned path.
    ''' </summary>
    <OperationContract()>
    Function SaveFNS798Report(ByVal FNS798Report As FNS798Report) As Integer

    <OperationContract()>
    Function RetriveFNS798ReportbyID(ByVal ID As Integer) As FNS798Report

    <OperationContract()>
    Function GetFNS798ReportByParticipationMonthID(ByVal ParticipationMonthID As Integer, ByVal StateAgencyID As Integer) As List(Of FNS798Report)

    ''' <summary>
    ''' ParticipationMonth is sent as a whole object, not an ID. The reply is a keyless Decimal
    ''' list, so each amount's meaning rests on its position.
    ''' </summary>
    <OperationContract()>
    Function GetGrantAmountforFoodandNSA(ByVal ParticipationMonth As ParticipationMonth, ByVal StateAgencyID As Integer) As List(Of Decimal)

    ''' <summary>
    ''' A DataSet reply carries its schema along with its rows, so the message is larger than the
    ''' data alone.
    ''' </summary>
    <OperationContract()>
    Function GenerateReport(ByVal stateagencyID As Integer, ByVal ParticipationMonth As ParticipationMonth) As DataSet

    <OperationContract()>
    Function GetFiscalYearByID(ByVal FiscalYearID As Integer) As FiscalYear

    <OperationContract()>
    Function GetExternalFactorByID(ByVal ID As Integer) As ExternalFactor

    <OperationContract()>
    Function SaveExternalFactor(ByVal ExternalFactor As ExternalFactor) As Integer

    <OperationContract()>
    Function GetExternalFactorCorrelationByID(ByVal ID As Integer) As ExternalFactorCorrelation

    <OperationContract()>
    Function SaveExternalFactorCorrelation(ByVal ExternalFactorCorrelation As ExternalFactorCorrelation) As Integer

    <OperationContract()>
    Function GetFederalFiscalYears() As List(Of FiscalYear)

    <OperationContract()>
    Function GetStateFiscalYears() As List(Of FiscalYear)

    <OperationContract()>
    Function GetAllFiscalYears() As List(Of FiscalYear)

    ''' <summary>
    ''' YearTypeEnum travels by member name, and a numeric value with no named member cannot be
    ''' serialized.
    ''' </summary>
    <OperationContract()>
    Function GetFiscalYear(ByVal year As Integer, ByVal YearType As YearTypeEnum) As FiscalYear

    <OperationContract()>
    Function GetCurrentFiscalYear(ByVal YearType As YearTypeEnum) As FiscalYear

    ''' <summary>
    ''' The reply is a separate FiscalYear instance built from the response. The object the caller
    ''' sent is not updated.
    ''' </summary>
    <OperationContract()>
    Function SaveOrUpdateFiscalYear(ByVal fiscalyear As FiscalYear) As FiscalYear

    <OperationContract()>
    Function GetPriorFiscalYear(ByVal Currentyear As Integer, ByVal yeartype As YearTypeEnum) As FiscalYear

    ''' <summary>
    ''' Takes no arguments, and the reference-type reply may be Nothing.
    ''' </summary>
    <OperationContract()>
    Function GetLastFiscalYearClosed() As FiscalYear

    <OperationContract()>
    Function GetFiscalYearByDate(ByVal dateInYear As Date, ByVal yearType As YearTypeEnum) As FiscalYear

    <OperationContract()>
    Function GetFiscalYearByParticipationMonth(ByVal ParticipationMonthID As Integer, ByVal YearType As YearTypeEnum) As FiscalYear

    <OperationContract()>
    Function GetNextFiscalYear(ByVal Currentyear As Integer, ByVal yeartype As YearTypeEnum) As FiscalYear

    <OperationContract()>
    Function GetLastFiscalYear(ByVal yearType As YearTypeEnum) As FiscalYear

    ''' <summary>
    ''' The component type is a Lookup enum, sent by member name.
    ''' </summary>
    <OperationContract()>
    Function GetForeCastComponentsbytypeId(ByVal ForecastComponentTypeID As Lookup.ForecastComponentTypeEnum) As List(Of ForecastComponent)

    <OperationContract()>
    Function GetAllForecastComponents() As List(Of ForecastComponent)

    <OperationContract()>
    Function GetForecastComponentbyId(ByVal forecastComponentId As Integer) As ForecastComponent

    <OperationContract()>
    Function GetForecastComponentExternalFactors() As List(Of ForecastComponentExternalFactor)

    <OperationContract()>
    Function SaveorUpdateForecastComponentFoodBasket(ByVal ForecastComponentFoodBasket As ForecastComponentFoodBasket) As Integer

    <OperationContract()>
    Function GetAllFoodBasketForecastComponents() As List(Of ForecastComponentFoodBasket)

    <OperationContract()>
    Function GetForecastComponentFoodBasketbyID(ByVal forecastcomponentFoodBasketId As Integer) As ForecastComponentFoodBasket

    <OperationContract()>
    Function GetForecastComponentFoodCategoryInflationsByFoodCostInflationID(ByVal foodCostInflationID As Integer) As List(Of ForecastComponentFoodCategoryInflation)

    <OperationContract()>
    Function SaveorUpdateForecastComponentFoodCategoryInflation(ByVal forecastComponentFoodCategoryInflation As ForecastComponentFoodCategoryInflation) As Integer

    ''' <summary>
    ''' Replies with a whole ForecastComponentFoodCostInflation rather than the Integer that the
    ''' category-inflation save above returns.
    ''' </summary>
    <OperationContract()>
    Function SaveorUpdateForecastComponentFoodCostInflation(ByVal ForecastComponentFoodCostInflation As ForecastComponentFoodCostInflation) As ForecastComponentFoodCostInflation

    <OperationContract()>
    Function GetAllFoodCostInflationForecastComponents() As List(Of ForecastComponentFoodCostInflation)

    <OperationContract()>
    Function SaveorUpdateForecastComponentFoodPrescription(ByVal ForecastComponentFoodPrescription As ForecastComponentFoodPrescription) As Integer

    <OperationContract()>
    Function GetForecastComponentFoodPrescriptionDetailsByForecastComponentFoodPrescriptionID(ByVal foodPrescriptionComponentID As Integer) As List(Of ForecastComponentFoodPrescriptionDetail)

    <OperationContract()>
    Function GetForecastComponentFoodPrescriptionsByFoodBasketID(ByVal foodBasketComponentID As Integer, ByVal stateAgencyID As Integer) As List(Of ForecastComponentFoodPrescription)

    <OperationContract()>
    Function GetForecastComponentFoodPrescriptionDefault(ByVal stateAgencyID As Integer) As List(Of ForecastComponentFoodPrescription)

    <OperationContract()>
    Sub SaveorUpdateForecastComponentFoodPrescriptionList(ByVal forecastComponentFoodPrescriptionList As List(Of ForecastComponentFoodPrescription))

    <OperationContract()>
    Function SaveorUpdateForecastComponentFoodPrescriptiondetail(ByVal ForecastComponentFoodPrescriptionDetail As ForecastComponentFoodPrescriptionDetail) As Integer

    <OperationContract()>
    Sub SaveForecastComponentFoodPrescriptionDetailList(ByVal details As List(Of ForecastComponentFoodPrescriptionDetail))

    ''' <summary>
    ''' Both ByRef parameters travel in the request and come back in the reply, so the values the
    ''' service assigns to ForecastComponentID and to the ID list reach the caller.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateForecastComponentParticipationGrowth(ByVal ForecastComponentParticipationGrowth As ForecastComponentParticipationGrowth, ByRef ForecastComponentID As Integer, ByRef ForecastComponentParticipationGrowthDetailIDs As List(Of Integer)) As Integer

    <OperationContract()>
    Function GetAllParticipationGrowthForecastComponents() As List(Of ForecastComponentParticipationGrowth)

    <OperationContract()>
    Function SaveorUpdateForecastComponentParticipationTrendByMonth(ByVal ForecastComponentParticipationTrendByMonth As ForecastComponentParticipationTrendByMonth) As ForecastComponentParticipationTrendByMonth

    <OperationContract()>
    Function GetAllParticipationTrendByMonthForecastComponents() As List(Of ForecastComponentParticipationTrendByMonth)

    <OperationContract()>
    Function SaveorUpdateForecastComponentRebateContractChange(ByVal ForecastComponentRebateContractChange As ForecastComponentRebateContractChange) As ForecastComponentRebateContractChange

    <OperationContract()>
    Function GetForecastCompenentRebateContractChangeByID(ByVal ID As Integer) As ForecastComponentRebateContractChange

    <OperationContract()>
    Function GetAllRebateContractChangeForecastComponents() As List(Of ForecastComponentRebateContractChange)

    <OperationContract()>
    Function SaveorUpdateForecastComponentSeasonalityFoodCost(ByVal ForecastComponentSeasonalityFoodCost As ForecastComponentSeasonalityFoodCost) As ForecastComponentSeasonalityFoodCost

    <OperationContract()>
    Function GetForecastComponentSeasonalityFoodCostList() As List(Of ForecastComponentSeasonalityFoodCost)

    <OperationContract()>
    Function SaveorUpdateForecastComponentWaitList(ByVal ForecastComponentWaitList As ForecastComponentWaitList) As Integer

    <OperationContract()>
    Function GetAllWaitListForecastComponents() As List(Of ForecastComponentWaitList)

    <OperationContract()>
    Function GetForecastModelByID(ByVal forecastModelID As Integer) As ForecastModel

    <OperationContract()>
    Function GetAllForecastModels(ByVal stateAgencyID As Integer) As List(Of ForecastModel)

    <OperationContract()>
    Function Get798ForecastModel(ByVal stateAgencyID As Integer) As ForecastModel

    ''' <summary>
    ''' IDs and both AppUser parameters are ByRef, so each AppUser graph is serialized into the
    ''' request and again into the reply.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateForecastModel(ByVal ForecastModel As ForecastModel, ByRef IDs As List(Of Integer), ByRef CreatedByUser As AppUser, ByRef LastModifiedByUser As AppUser) As Integer

    <OperationContract()>
    Function InsertOrUpdateFormulaSupplierToFtpConfig(ByVal FtpConfig As FtpConfig, ByVal FormulaSupplierID As Integer) As FormulaSupplierToFtpConfig

    <OperationContract()>
    Function GetFtpConfigByFormulaSupplierID(ByVal FormulaSupplierID As Integer) As FtpConfig

    <OperationContract()>
    Function GetAllFunds() As List(Of Fund)

    <OperationContract()>
    Function GetFundByID(ByVal FundID As Integer) As Fund

    <OperationContract()>
    Function SaveorUpdateFund(ByVal fund As Fund) As Fund

    <OperationContract()>
    Function GetFundByLevelInfoID(ByVal LevelInfoID As Integer) As Fund

    <OperationContract()>
    Function GetFundsExclude() As List(Of Fund)

    ''' <summary>
    ''' fundAllocationDetailIDs is ByRef, so the list the service leaves in it comes back in the
    ''' reply.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateFundAllocation(ByVal FundAllocation As FundAllocation, ByRef fundAllocationDetailIDs As List(Of Integer)) As Integer

    ''' <summary>
    ''' Same shape as the allocation save above, with its own ByRef ID list.
    ''' </summary>
    <OperationContract()>
    Function FundAllocationSaveClinics(ByVal FundAllocation As FundAllocation, ByRef fundAllocationDetailClinicsIDs As List(Of Integer)) As Integer

    <OperationContract()>
    Function GetLastThreeYearsFundAllocations(ByVal FundID As Integer, ByVal FiscalYearID As Integer) As List(Of FundAllocation)

    <OperationContract()>
    Function GetFundAllocationLatestVersion(ByVal fundID As Integer, ByVal fiscalYearID As Integer) As FundAllocation

    ''' <summary>
    ''' The operation name is taken from the method name exactly as spelled, so renaming the method
    ''' changes the action.
    ''' </summary>
    <OperationContract()>
    Function GetFundAllocationLastestVersionAllAgencies(ByVal fundID As Integer, ByVal fiscalYearID As Integer) As FundAllocation

    <OperationContract()>
    Function GetFundAllocationLatestVersionAllClinics(ByVal localAgencyID As Integer, ByVal fundID As Integer, ByVal fiscalYearID As Integer) As FundAllocation

    <OperationContract()>
    Function GetFundAllocationLatestVersionAllClinicsByState(ByVal fundID As Integer, ByVal fiscalYearID As Integer) As FundAllocation

    <OperationContract()>
    Function SaveFundBudget(ByVal FundBudget As FundBudget) As Integer

    <OperationContract()>
    Function GetFundBudget(ByVal fundBudgetID As Integer) As FundBudget

    <OperationContract()>
    Function GetFundBudgetVersions(ByVal stateAgencyID As Integer, ByVal fundID As Integer, ByVal fiscalYearID As Integer) As List(Of FundBudget)

    ''' <summary>
    ''' localAgencyID is nullable while the other IDs are not. The dictionary keys are enum values,
    ''' serialized by member name and unique within a reply.
    ''' </summary>
    <OperationContract()>
    Function GetLatestFundBudgetAmounts(ByVal stateAgencyID As Integer, ByVal localAgencyID As Integer?, ByVal fundID As Integer, ByVal fiscalYearID As Integer, ByVal asOfDate As Date) As Dictionary(Of Lookup.ExpenseRevenueCategory.Category, Decimal)

    <OperationContract()>
    Sub SaveFundConversionScannedFileInformation(ByVal ScannedDocument As FundConversionToScannedDocument)

    <OperationContract()>
    Function SaveFundConversion(ByVal fundconversion As FundConversion) As FundConversion

    <OperationContract()>
    Function GetFundConversionByFiscalYearAndStateAgency(ByVal fiscalYearID As Integer, ByVal StateAgencyID As Integer) As List(Of FundConversion)

    ''' <summary>
    ''' fiscalYear is sent as a whole FiscalYear object, not as an ID.
    ''' </summary>
    <OperationContract()>
    Function CalculateAGPForTYPEIIConversion(ByVal fiscalYear As FiscalYear, ByVal stateAgencyID As Integer) As Decimal

    <OperationContract()>
    Function GetFundConversionByID(ByVal ID As Integer) As FundConversion

    <OperationContract()>
    Function GetFundConversionScannedDocuments(ByVal ID As Integer) As List(Of FundConversionToScannedDocument)

    <OperationContract()>
    Function GetFundYearsEndClose() As List(Of FundYearEndClose)

    <OperationContract()>
    Function GetFundsAvailableForFiscalYear(ByVal FiscalYearID As Integer) As List(Of Fund)

    <OperationContract()>
    Function GetFundYearsEndCloseByFundID(ByVal FundID As Integer) As List(Of FundYearEndClose)

    <OperationContract()>
    Function SaveOrUpdateFundYearEndClose(ByVal FundYearEndClose As FundYearEndClose) As Integer

    ''' <summary>
    ''' The caller's three ByRef lists are sent in the request, and whatever the service assigns to
    ''' them comes back in the reply.
    ''' </summary>
    <OperationContract()>
    Function CreateGrant(ByVal Grant As Grant, ByRef GrantAllocationIDs As List(Of Integer), ByRef GAD_IDs As List(Of Integer), ByRef LOC_IDs As List(Of Integer)) As Integer

    ''' <summary>
    ''' Although this is a Sub, its ByRef lists still return in the reply, just as for the create
    ''' operation above.
    ''' </summary>
    <OperationContract()>
    Sub UpdateGrant(ByVal Grant As Grant, ByRef GrantAllocationIDs As List(Of Integer), ByRef GAD_IDs As List(Of Integer), ByRef LOC_IDs As List(Of Integer))

    <OperationContract()>
    Function GetAllGrants(ByVal GrantTypeID As Integer, ByVal FederalFiscalYear As Integer) As List(Of Grant)

    <OperationContract()>
    Function GetGrantsByFundIDAndFiscalYear(ByVal FundID As Integer, ByVal fiscalYearID As Integer) As List(Of Grant)

    ''' <summary>
    ''' grantAllocations is serialized in full into the request, and only a Boolean answer comes
    ''' back.
    ''' </summary>
    <OperationContract()>
    Function DoMatchingStateFMAdminFundsExist(ByVal grantAllocations As List(Of GrantAllocation), ByVal stateAgencyID As Integer) As Boolean

    ''' <summary>
    ''' Each AddorUpdate operation in this group sends one object and replies with a new object of
    ''' the same type. The caller's original instance is left unchanged.
    ''' </summary>
    <OperationContract()>
    Function AddorUpdateLevel2(ByVal level2 As Level2) As Level2

    <OperationContract()>
    Function AddorUpdateLevel1(ByVal level1 As Level1) As Level1

    <OperationContract()>
    Function AddorUpdateLevel4(ByVal level4 As Level4) As Level4

    <OperationContract()>
    Function AddorUpdateLevel3(ByVal level3 As Level3) As Level3

    <OperationContract()>
    Function GetFirstLevelDescription(ByVal IsExpense As Boolean) As LevelDescription

    <OperationContract()>
    Function AddorUpdateLevelDescription(ByVal levelDescription As LevelDescription) As LevelDescription

    <OperationContract()>
    Function AddorUpdateLevelInfo(ByVal levelInfo As LevelInfo) As LevelInfo

    ''' <summary>
    ''' LevelInfoLevels is a separate enum from the LevelEnum used above. Each one travels by member
    ''' name.
    ''' </summary>
    <OperationContract()>
    Function GetLevelInfosbyLevelID(ByVal level As LevelInfoLevels, ByVal levelid As Integer, ByVal fiscalYearID As Integer) As List(Of LevelInfo)

    <OperationContract()>
    Function GetPreviousStateFiscalYears() As List(Of FiscalYear)

    <OperationContract()>
    Function GetLevelInfosbyFiscalYearId(ByVal fiscalYearId As Integer) As List(Of LevelInfo)

    <OperationContract()>
    Function GetRevenueLevelInfobyFiscalYear(ByVal fiscalYearId As Integer) As List(Of LevelInfo)

    <OperationContract()>
    Function GetExpenseLevelInfobyFiscalYear(ByVal fiscalYearId As Integer) As List(Of LevelInfo)

    <OperationContract()>
    Function GetLevelInfoByID(ByVal LevelInfoID As Integer) As LevelInfo

    <OperationContract()>
    Function GetLevelInfoByExpenseRevenueCategoryandFiscalyear(ByVal fiscalYearID As Integer, ByVal expenseRevenueCategoryID As Integer) As LevelInfo

    <OperationContract()>
    Function GetOutsourcedAgencyLevelInfos(ByVal fiscalYearID As Integer) As List(Of LevelInfo)

    <OperationContract()>
    Function GetMedicaidBillingDetailByID(ByVal medicaidBillingDetailID As Integer) As MedicaidBillingDetail

    <OperationContract()>
    Function GetMedicaidBillingDetailsUnresolved() As List(Of MedicaidBillingDetail)

    <OperationContract()>
    Function GetMedicaidBillingDetailsByFileID(ByVal medicaidBillingFileID As Integer) As List(Of MedicaidBillingDetail)

    <OperationContract()>
    Function GetMedicaidBillingDetailsByStatus(ByVal status As Lookup.MedicaidBillingDetailStatus.Status) As List(Of MedicaidBillingDetail)

    ''' <summary>
    ''' statuses is a list of enum values. The three other filters are nullable, so each one may be
    ''' left out.
    ''' </summary>
    <OperationContract()>
    Function GetMedicaidBillingDetailsByFilter(ByVal statuses As List(Of Lookup.MedicaidBillingDetailStatus.Status), ByVal billingFileID As Integer?, ByVal individualID As Integer?, ByVal responseCode As Integer?) As List(Of MedicaidBillingDetail)

    ''' <summary>
    ''' A Dictionary cannot hold two entries for one key, so a caller sends at most one status per
    ''' detail ID.
    ''' </summary>
    <OperationContract()>
    Sub SaveMedicadBillingDetailStatuses(ByVal updatedStatuses As Dictionary(Of Integer, Lookup.MedicaidBillingDetailStatus.Status))

    <OperationContract()>
    Sub SaveMedicaidBillingDetails(ByVal details As List(Of MedicaidBillingDetail))

    ''' <summary>
    ''' startRecord and recordCount are Integers with no range set by the contract. Entry order in
    ''' sortFields is preserved.
    ''' </summary>
    <OperationContract()>
    Function GetMedicaidBillingDetailsPage(ByVal startRecord As Integer, ByVal recordCount As Integer, ByVal sortFields As List(Of SortDescription), ByVal filter As MedicaidBillingDetailFilter) As List(Of MedicaidBillingDetail)

    <OperationContract()>
    Function SaveMedicaidBillingFile(ByVal MedicaidBillingFile As MedicaidBillingFile) As Integer

    <OperationContract()>
    Function GetMedicaidBillingFileByID(ByVal medicaidBillingFileID As Integer) As MedicaidBillingFile

    <OperationContract()>
    Function GetMedicaidBillingFilesInDateRange(ByVal startDate As Date, ByVal endDate As Date) As List(Of MedicaidBillingFile)

    <OperationContract()>
    Function GetMedicaidBillingFilesFiltered(ByVal filter As MedicaidBillingFileFilter) As List(Of MedicaidBillingFile)

    <OperationContract()>
    Function GetLastClosedMonth(ByVal StateAgencyID As Integer) As MonthEndClose

    <OperationContract()>
    Function GetLastClosedMonthBeforeGivenMonth(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer) As MonthEndClose

    <OperationContract()>
    Function GetAllClosedMonths(ByVal StateAgencyID As Integer) As List(Of MonthEndClose)

    <OperationContract()>
    Function GetMonthClosed(ByVal ParticipationMonthID As Integer, ByVal StateAgencyID As Integer) As MonthEndClose

    <OperationContract()>
    Function GetMonthEndClosesInRangeByStateAgency(ByVal StartDate As Date, ByVal EndDate As Date, ByVal StateAgencyID As Integer) As List(Of MonthEndClose)

    <OperationContract()>
    Function GetMonthEndClosesInRange(ByVal stateAgencyID As Integer, ByVal StartDate As Date, ByVal EndDate As Date) As List(Of MonthEndClose)

    <OperationContract()>
    Function GetMonthEndClosesInRangeByParticipationMonth(ByVal StateAgencyID As Integer, ByVal StartParticipationMonthID As Integer, ByVal EndParticipationMonthID As Integer) As List(Of MonthEndClose)

    <OperationContract()>
    Function GetMonthEndCloseByParticipationMonth(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer) As MonthEndClose

    <OperationContract()>
    Function SaveMonthEndClose(ByVal MonthEndClose As MonthEndClose) As Integer

    <OperationContract()>
    Function UpdateMonthEndClose(ByVal MonthEndClose As MonthEndClose) As Boolean

    <OperationContract()>
    Function GetMonthEndCloseClinicListInRangeByParticipationMonth(ByVal ClinicID As Integer, ByVal StartParticipationMonthID As Integer, ByVal EndParticipationMonthID As Integer) As List(Of MonthEndCloseClinic)

    <OperationContract()>
    Function GetMonthEndCloseClinicListInRangeByParticipationMonthAndLocalAgency(ByVal LocalAgencyID As Integer, ByVal StartParticipationMonthID As Integer, ByVal EndParticipationMonthID As Integer) As List(Of MonthEndCloseClinic)

    <OperationContract()>
    Function GetLatestObligationEbtRedemptionPercentageByDate(ByVal calculationDate As Date) As List(Of ObligationEbtRedemptionPercentage)

    <OperationContract()>
    Function GetObligationRedemptionPercentagesbyCalculationDate(ByVal calculationDate As Date) As List(Of ObligationRedemptionPercentage)

    <OperationContract()>
    Function AddorUpdateObligationRedemptionPercentage(ByVal obligationRedemptionPercentage As ObligationRedemptionPercentage) As Integer

    <OperationContract()>
    Function GetLatestObligationRedemptionPercentageByDate(ByVal calculationDate As Date) As List(Of ObligationRedemptionPercentage)

    ''' <summary>
    ''' deleteDetailIDs travels as an int array alongside the PotentialEligible object.
    ''' </summary>
    <OperationContract()>
    Function SaveOrUpdatePotentialEligible(ByVal PotentialEligible As PotentialEligible, ByVal deleteDetailIDs As List(Of Integer)) As Integer

    ''' <summary>
    ''' Both dates are nullable, so either bound may be left out.
    ''' </summary>
    <OperationContract()>
    Function SearchPotentialEligibleData(ByVal PotentialEligibleTypeID As Integer, ByVal StartDate As Date?, ByVal EndDate As Date?) As List(Of PotentialEligible)

    ''' <summary>
    ''' Replies with a list of Integers, in the order the service builds it.
    ''' </summary>
    <OperationContract()>
    Function SavePotentialEligibleDetails(ByVal details As List(Of PotentialEligibleDetail)) As List(Of Integer)

    <OperationContract()>
    Function GetPotentialEligibleDetailsPage(ByVal startRecord As Integer, ByVal recordCount As Integer, ByVal sortFields As List(Of SortDescription), ByVal filter As PotentialEligibleDetailFilter) As List(Of PotentialEligibleDetail)

    <OperationContract()>
    Function GetPotentialEligibleDetails(ByVal PotentialEligibleID As Integer) As List(Of PotentialEligibleDetail)

    ''' <summary>
    ''' LastInvoiceDate is nullable here, as it is in the rebate detail file operation above.
    ''' </summary>
    <OperationContract()>
    Function SaveOrUpdateRebateInvoice(ByVal RebateInvoice As RebateInvoice, ByVal LastInvoiceDate As Date?, ByVal IsEBT As Boolean) As RebateInvoice

    <OperationContract()>
    Function GetAllRebateInvoices() As List(Of RebateInvoice)

    ''' <summary>
    ''' Takes two Boolean flags and a String ContractId. Neither flag has an unset state.
    ''' </summary>
    <OperationContract()>
    Function GetLatestRebateInvoiceByFormulaSupplierID(ByVal formulaSupplierID As Integer, ByVal ContractId As String, ByVal OnlyIncludeInvoicesGreaterThan0UsedInMidMonth As Boolean, ByVal IsEBT As Boolean) As RebateInvoice

    <OperationContract()>
    Function MidMonthRISForFormulaSupplier(ByVal stateagencyid As Integer, ByVal LastRedemptionDate As Date, ByVal FormulaSupplierID As Integer, ByVal ContractId As String) As List(Of RebateInvoice)

    <OperationContract()>
    Function GetRebateInvoiceAdjustmentByRebateInvoiceID(ByVal RebateInvoiceID As Integer) As RebateInvoiceAdjustment

    <OperationContract()>
    Sub SaveRebateInvoiceAdjustment(ByVal rebateInvoiceAdjustment As RebateInvoiceAdjustment)

    <OperationContract()>
    Function GetRebateInvoicePurchaseDetailsThatIsAlreadySaved(ByVal RebateInvoiceID As Integer) As List(Of RebateInvoicePurchaseDetail)

    ''' <summary>
    ''' LastInvoiceDate may be Nothing, but redemptiondate is a plain Date and is sent on every
    ''' request.
    ''' </summary>
    <OperationContract()>
    Function GetRebateInvoicePurchaseDetail(ByVal LastInvoiceDate As Date?, ByVal redemptiondate As Date, ByVal FormulaSupplierID As Integer, ByVal IsEBTEnabled As Boolean, ByVal ContractId As String) As List(Of RebateInvoicePurchaseDetail)

    ''' <summary>
    ''' Two of the parameters are lists of lists, serialized as nested arrays. The three lists are
    ''' separate elements, and nothing in the contract ties their lengths or orders together.
    ''' </summary>
    <OperationContract()>
    Function Upload798Report(ByVal MonthEndCloses As List(Of MonthEndClose), ByVal MonthEndCloseClinics As List(Of List(Of MonthEndCloseClinic)), ByVal MonthlyTotalWICCategories As List(Of List(Of MonthlyTotalWICCategory))) As Boolean

    ''' <summary>
    ''' Shares SanctionFilter with the sanction count operation above.
    ''' </summary>
    <OperationContract()>
    Function GetSanctionPage(ByVal startRecord As Integer, ByVal recordCount As Integer, ByVal sortFields As List(Of SortDescription), ByVal filter As SanctionFilter) As List(Of Sanction)

    <OperationContract()>
    Function SaveSanctionTransaction(ByVal transaction As SanctionToPayment) As Integer

    <OperationContract()>
    Function SaveSanctionScannedDocuments(ByVal documents As List(Of SanctionScannedDocument)) As List(Of Integer)

    <OperationContract()>
    Function GetSanctionScannedDocuments(ByVal ID As Integer) As List(Of SanctionScannedDocument)

    <OperationContract()>
    Function GetStateAccountingExpenseReportDetailsByReportID(ByVal reportID As Integer) As List(Of StateAccountingExpenseReportDetail)

    ''' <summary>
    ''' TransactionCategory, AgencyType and AgencyID are all plain Integers, so any two of them can
    ''' be swapped without a type error.
    ''' </summary>
    <OperationContract()>
    Function GetTransactionsByDate(ByVal TransactionCategory As Integer, ByVal AgencyType As Integer, ByVal AgencyID As Integer, ByVal startDate As Date, ByVal endDate As Date) As List(Of StateAccountingPreTransaction)

    <OperationContract()>
    Function GetTransactionsByStartDate(ByVal firstDate As Date, ByVal lastDate As Date) As List(Of StateAccountingPreTransaction)

    ''' <summary>
    ''' Replies with a single object, which may be Nothing.
    ''' </summary>
    <OperationContract()>
    Function GetTransactionsByID(ByVal ID As Integer) As StateAccountingPreTransaction

    <OperationContract()>
    Function SaveOrUpdateStateAccountingPreTransaction(ByVal StateAccountingPreTransaction As StateAccountingPreTransaction) As Integer

    <OperationContract()>
    Function SaveorUpdateStateAccountingTransaction(ByVal StateAccountingTransaction As StateAccountingTransaction) As Integer

    <OperationContract()>
    Function GetExpenditureDetailsByLevelinfoes(ByVal stateAgencyID As Integer, ByVal fundID As Integer, ByVal startDate As Date, ByVal endDate As Date) As List(Of StateAccountingTransaction)

    <OperationContract()>
    Function GetStateAccountingTransactionByID(ByVal ID As Integer) As StateAccountingTransaction

    <OperationContract()>
    Function GetStateAccountingTransactionByAccountingString(ByVal AccountingString As String) As List(Of StateAccountingTransaction)

    ''' <summary>
    ''' FromDate and ToDate are nullable, but TransactionAmount is a plain Decimal, so every request
    ''' carries an amount.
    ''' </summary>
    <OperationContract()>
    Function SearchUnallocatedTransactions(ByVal AccountingPreTransactionCategory As Integer, ByVal FromDate As Date?, ByVal ToDate As Date?, ByVal TransactionAmount As Decimal) As List(Of StateAccountingUnallocatedTransaction)

    ''' <summary>
    ''' The selected transactions are serialized in full into the request.
    ''' </summary>
    <OperationContract()>
    Function DeleteUnallocatedTransacions(ByVal SelectedUnallocatedTransactions As List(Of StateAccountingUnallocatedTransaction)) As Boolean

    ''' <summary>
    ''' Takes the same parameters as the unallocated-transaction search above.
    ''' </summary>
    <OperationContract()>
    Function SearchAllUnallocatedTransactions(ByVal AccountingPreTransactionCategory As Integer, ByVal FromDate As Date?, ByVal ToDate As Date?, ByVal TransactionAmount As Decimal) As List(Of StateAccountingUnallocatedTransaction)

    ''' <summary>
    ''' FiscalYear is sent as a whole object, after the Integer category.
    ''' </summary>
    <OperationContract()>
    Function GetUnallocatedTransactionsByFiscalYear(ByVal UnallocatedTransactionCategory As Integer, ByVal FiscalYear As FiscalYear) As List(Of StateAccountingUnallocatedTransaction)

    <OperationContract()>
    Function SaveorUpdateStateAccountingUnallocatedTransaction(ByVal StateAccountingUnallocatedTransaction As StateAccountingUnallocatedTransaction) As Integer

    <OperationContract()>
    Function GetNetRemainingBalance(ByVal fiscalyear As FiscalYear, ByVal StateAgencyID As Integer, ByVal fundID As Integer) As Decimal

    <OperationContract()>
    Function SaveBackSpend(ByVal backspend As SpendForwardOrBackSpendHelperClass) As Integer

    ''' <summary>
    ''' Takes the same parameter type as the back-spend save above, but replies with a list of
    ''' Integers instead of one.
    ''' </summary>
    <OperationContract()>
    Function SaveForwardSpend(ByVal spendforward As SpendForwardOrBackSpendHelperClass) As List(Of Integer)

    <OperationContract()>
    Function GetYearEndConversionforBackSpend(ByVal fiscalyear As FiscalYear, ByVal fundID As Integer) As StateAccountingYearEndConversion

    <OperationContract()>
    Function GetNSAForwardSpendAmountByFY(ByVal fiscalyear As FiscalYear) As Decimal

    ''' <summary>
    ''' Keys are Strings, unique within a reply. A Dictionary key cannot be Nothing.
    ''' </summary>
    <OperationContract()>
    Function GetFoodandNSABackSpendAmountByFY(ByVal fiscalyear As FiscalYear) As Dictionary(Of String, Decimal)

    <OperationContract()>
    Function GetStateAccountingYearEndConversionByID(ByVal ID As Integer) As StateAccountingYearEndConversion

    <OperationContract()>
    Function GetForwardSpendByFiscalYearID(ByVal fiscalYearID As Integer) As List(Of StateAccountingYearEndConversion)

    <OperationContract()>
    Sub UpdateStateAccYearEndConversion(ByVal yearEndConversion As StateAccountingYearEndConversion)

    <OperationContract()>
    Function GetYearEndConversionToScannedDocuments(ByVal ID As Integer) As List(Of YearEndConversionToScannedDocument)

    <OperationContract()>
    Sub SaveYearEndConversionScannedFileInformation(ByVal ScannedDocument As YearEndConversionToScannedDocument)

    <OperationContract()>
    Function SaveOrUpdateStateAgencyInvoice(ByVal StateAgencyInvoice As StateAgencyInvoice) As Integer

    ''' <summary>
    ''' IsEBT is the only argument, so every request chooses one of its two values.
    ''' </summary>
    <OperationContract()>
    Function GetLastStateAgencyInvoiceTransaction(ByVal IsEBT As Boolean) As StateAgencyInvoice

    <OperationContract()>
    Function SaveOrUpdateStateAgencyInvoiceAdjustment(ByVal StateAgencyInvoiceAdjustment As StateAgencyInvoiceAdjustment) As Integer

    <OperationContract()>
    Function SaveOrUpdateStateAgencyInvoiceSetting(ByVal StateAgencyInvoiceSetting As StateAgencyInvoiceSetting) As Integer

    <OperationContract()>
    Function GetClosedFiscalYear(ByVal ParticipationMonthID As Integer) As FiscalYear

    <OperationContract()>
    Function GetYearEndClose(ByVal ParticipationMonthID As Integer) As YearEndClose

    <OperationContract()>
    Function GetYearEndClosesInRangeByStateAgency(ByVal StartDate As Date, ByVal EndDate As Date, ByVal StateAgencyID As Integer) As List(Of YearEndClose)

    <OperationContract()>
    Function GetYearEndCloseByFiscalYear(ByVal FiscalYearID As Integer) As YearEndClose

    ''' <summary>
    ''' LoggedInUserID travels as part of the request, next to the YearEndClose object.
    ''' </summary>
    <OperationContract()>
    Function SaveorUpdateYearEndClose(ByVal YearEndClose As YearEndClose, ByVal LoggedInUserID As Integer) As Integer

    <OperationContract()>
    Function SaveStateAccountingExpenseReport(ByVal StateAccountingExpenseReport As StateAccountingExpenseReport) As StateAccountingExpenseReport

    <OperationContract()>
    Function GetStateAccountingExpenseReportByID(ByVal reportID As Integer) As StateAccountingExpenseReport

    <OperationContract()>
    Function GetAllStateAccountingExpenseReportsNoDetails() As List(Of StateAccountingExpenseReport)

    <OperationContract()>
    Function GetAllStateAccountingExpenseReportsByLocalAgencyNoDetails(ByVal localAgencyID As Integer) As List(Of StateAccountingExpenseReport)

    <OperationContract()>
    Function GetStateAccountingExpenseReportScannedDocuments(ByVal reportID As Integer) As List(Of StateAccountingExpenseReportToScannedDocument)

    <OperationContract()>
    Function SaveorUpdateStateAccountingAllocatedTransaction(ByVal StateAccountingAllocatedTransaction As StateAccountingAllocatedTransaction) As Integer

    ''' <summary>
    ''' This operation and the next three take no arguments and each reply with the full list for
    ''' one level. The list order is kept as the service sends it.
    ''' </summary>
    <OperationContract()>
    Function GetAllLevel1() As List(Of Level1)

    <OperationContract()>
    Function GetAllLevel2() As List(Of Level2)

    <OperationContract()>
    Function GetAllLevel3() As List(Of Level3)

    <OperationContract()>
    Function GetAllLevel4() As List(Of Level4)

End Interface
