Imports System.ServiceModel
Imports Tormevo.Common.WebServices

''' <summary>
''' The namespace is part of every message and action name. Changing it breaks every deployed
''' client even when no signature changes.
''' </summary>
<ServiceContract(Namespace:="www.fns.usda.gov/WIC/Tormevo")>
Public Interface IFoodDataService
    Inherits IServiceContract

    <OperationContract>
    Function GetAllNteRules() As List(Of NTERule)

    <OperationContract>
    Function GetEBTShoppingList(ByVal FamilyID As Integer, ByVal FamilyWICId As String, ByVal LanguageID As Integer) As List(Of ShoppingListItem)

    <OperationContract>
    Function GetNteRule(ByVal ID As Integer) As NTERule

    <OperationContract>
    Function AddOrUpdateNteRule(ByVal rule As NTERule) As Integer

    ''' <summary>
    ''' A default value does not appear in the published metadata, so clients generated from the
    ''' WSDL must pass IsAutoBenefit explicitly. Only callers compiled against this interface
    ''' get False when they leave it out.
    ''' </summary>
    <OperationContract>
    Function Issuance(ByVal ServerID As Integer, ByVal FoodIssuanceParameter As List(Of FoodIssuanceParameter), Optional ByVal IsAutoBenefit As Boolean = False) As List(Of FoodIssuanceReturnObject)


    <OperationContract>
    Function ReplacementIssuance(ByVal ServerID As Integer, ByVal FoodIssuanceParameter As List(Of FoodIssuanceParameter)) As List(Of FoodIssuanceReturnObject)

    <OperationContract>
    Function GetFarmersMarketRedemptionPeriodIssuanceAmountByFamily(ByVal familyID As Integer, ByVal redemptionPeriodID As Integer) As Decimal

    <OperationContract>
    Function GetFarmersMarketStateEligibilityID(ByVal SeasonID As Integer) As Integer

    <OperationContract>
    Function DeleteFoodSubcategoryAuthorization(ByVal AuthID As Integer) As Boolean

    ''' <summary>
    ''' The DateTime return cannot be Nothing, so an absent last update has to arrive as some
    ''' DateTime value. The same holds for the other LatestUpdate operations.
    ''' </summary>
    <OperationContract>
    Function GetSubcatAuthorizationsLatestUpdate(ByVal FoodCategoryID As Integer) As DateTime

    <OperationContract>
    Function GetMaxFormulaAmountInOuncesByAgeCategory(ByVal FoodAgeCategoryID As Integer) As Integer

    <OperationContract>
    Function GetFoodCategoriesLatestUpdate() As DateTime

    <OperationContract>
    Function GetFoodSubcategoriesLatestUpdate(ByVal FoodCategoryID As Integer) As DateTime

    <OperationContract>
    Function GetFoodLatestUpdate(ByVal FoodSubcategoryID As Integer) As DateTime

    ''' <summary>
    ''' A parameter without ByVal or ByRef is ByVal in Visual Basic, so FoodSubcategoryID is
    ''' sent one way only. The same holds for the other unmarked parameters in this contract.
    ''' </summary>
    <OperationContract>
    Function SearchRebateContractsForSubcategory(FoodSubcategoryID As Integer) As List(Of RebateContractSubcatData)

    ''' <summary>
    ''' The Sub operations here are not marked IsOneWay, so they stay request-reply. The caller
    ''' still waits for the empty reply and receives any fault the service raises.
    ''' </summary>
    <OperationContract>
    Sub DeleteNteCycle(ByVal CycleID As Integer)

    <OperationContract>
    Function CalculatePricingTierNteValues(ByVal StartDate As Date, ByVal EndDate As Date) As Boolean

    <OperationContract>
    Sub MarkNTECycleAsProcessed(ByVal CycleID As Integer)

    <OperationContract>
    Function FindUpcsCount(filter As UpcSearchFilter) As Integer

    <OperationContract>
    Function GetUPCIDByCode(ByVal UPCCode As String) As Integer

    <OperationContract>
    Function UPCPLUExist(ByVal Code As String) As Boolean

    ''' <summary>
    ''' The ByRef parameters travel both ways: WCF sends their current values in the request and
    ''' returns the service's values in the reply next to the Boolean result. Adding, removing
    ''' or reordering any of the nine changes both messages, and each Decimal? output can come
    ''' back as Nothing.
    ''' </summary>
    <OperationContract>
    Function GetPriceSurveyData(ByVal UpcID As Integer, ByRef NumPriceSurveysSubmitted As Integer, ByRef NumPriceSurveysContainingUpcPrice As Integer, ByRef StatewideAvgUpcPrice As Decimal?, ByRef StatewideAvgPerUnitUpcPrice As Decimal?, ByRef StatewideAvgPerUnitAllOtherItemsInCategory As Decimal?, ByRef StatewideAvgPerUnitAllOtherItemsInSubcategory As Decimal?, ByRef WholesalePrice As Decimal?, ByRef NumberOfPriceSurveysWithUPC As Integer) As Boolean

    <OperationContract>
    Function GetAllFoodInstrumentTypes() As List(Of Integer)

    ''' <summary>
    ''' Either date in the pair can be Nothing on its own, so callers check Item1 and Item2
    ''' separately.
    ''' </summary>
    <OperationContract>
    Function GetLastCompletedParticipationMonthFirstLastUseDates(ByVal ParticipationMonthID As Integer, ByVal FamilyID As Integer) As Tuple(Of DateTime?, DateTime?)

    ''' <summary>
    ''' The result is a Dictionary, so each Integer key appears at most once however many
    ''' repeats the input list holds. On the wire it travels as a list of key and value pairs.
    ''' </summary>
    <OperationContract>
    Function GetFoodInstrumentRedemptionAmountByIDs(ByVal foodInstrumentIDs As List(Of Integer)) As Dictionary(Of Integer, Decimal)

    <OperationContract>
    Function GetFoodInstrumentIssuedCanCountByIDs(ByVal foodInstrumentIDs As List(Of Integer), ByVal foodSubcategoryId As Integer) As Dictionary(Of Integer, Decimal)

    <OperationContract>
    Function GetFormulaPriceSurveyByFoodInstrumentIDs(ByVal foodInstrumentIDs As List(Of Integer)) As Dictionary(Of Integer, Decimal)

    <OperationContract>
    Function GetFormulaPeerGroupPriceSurveyByFoodInstrumentIDs(ByVal foodInstrumentIDs As List(Of Integer)) As Dictionary(Of Integer, Decimal)

    ''' <summary>
    ''' Date is not nullable here, so this operation cannot report an absent date as Nothing.
    ''' Callers get some Date value every time, unlike the Date? operations further down.
    ''' </summary>
    <OperationContract>
    Function GetMostRecentEBTReplacementDate(ByVal FamilyID As Integer) As Date

    <OperationContract>
    Function GetAverageMigrantParticipationJulyToJune(stateAgencyID As Integer, currentParticipationMonthID As Integer) As Integer

    ''' <summary>
    ''' VoidDate travels with its DateTimeKind. A Local value is sent with its offset and read
    ''' back in the service's time zone, so the calendar day can shift when caller and service
    ''' sit in different zones.
    ''' </summary>
    <OperationContract>
    Function VoidFoodInstruments(ByVal DisconnectedServerID As Integer, ByVal FoodInstrumentList As List(Of Integer), ByVal VoidReason As Integer, ByVal VoidDate As Date) As Boolean

    <OperationContract>
    Function ConversionVoidFoodInstruments(ByVal DisconnectedServerID As Integer, ByVal FoodInstrumentList As List(Of Integer)) As Boolean

    ''' <summary>
    ''' As with Issuance, the False default for KeepFMParticipationEntry reaches only callers
    ''' compiled against this interface. Clients generated from metadata must always send the
    ''' flag.
    ''' </summary>
    <OperationContract>
    Function VoidFarmersMarketFoodInstruments(ByVal FarmersMarketFoodInstrumentListID As List(Of Integer), ByVal VoidReason As Integer, ByVal VoidDate As Date, Optional KeepFMParticipationEntry As Boolean = False) As Boolean

    <OperationContract>
    Function IsClinicEligibleForFarmersMarketBenefits(ByVal ClinicID As Integer) As Boolean

    ''' <summary>
    ''' A Sub with a list parameter still returns an empty reply. The contract itself allows
    ''' Nothing or an empty list to be sent.
    ''' </summary>
    <OperationContract>
    Sub UpdateFoodInstrumentPrintDate(ByVal FoodInstrumentListIDs As List(Of Integer))

    <OperationContract>
    Sub UpdateFoodInstrumentSignature(ByVal FoodInstrumentListIDs As List(Of Integer), ByVal SignatureID As Integer, ByVal Status As Integer, MarkAsPaid As Boolean)

    ''' <summary>
    ''' Tuple items travel as Item1, Item2 and Item3 with no names, so the order of the two
    ''' Integers and the Decimal is the whole contract. Swapping the Integers still compiles and
    ''' deserializes without error.
    ''' </summary>
    <OperationContract>
    Function UpdateFoodInitialQuantities(ByVal FoodList As IList(Of Tuple(Of Integer, Integer, Decimal))) As Boolean

    <OperationContract>
    Function DeleteFoodPrescriptionDetails(ByVal FoodPrescriptionID As Integer) As Boolean

    <OperationContract>
    Function GetFarmersMarketFundsUsed(ByVal ClinicID As Integer, ByVal LocalAgencyID As Integer, ByVal StateAgencyID As Integer) As Decimal

    <OperationContract>
    Function DeleteFoodPrescriptions(ByVal FoodPrescriptionIDs As IList(Of Integer)) As Boolean

    <OperationContract>
    Function GetNteRuleByUpcID(ByVal upcID As Integer) As NTERule

    ''' <summary>
    ''' Each result entry is a positional Tuple of an Integer, a Decimal and a Boolean. Callers
    ''' must read the items by position, because the wire format carries no field names.
    ''' </summary>
    <OperationContract>
    Function GetNteUpcSurveyPriceList(ByVal upcID As Integer, ByVal peerGroupID As Integer, ByVal includeExcludedPrices As Boolean, ByVal SpanInDays As Integer, ByVal CalculatedDate As Date) As List(Of Tuple(Of Integer, Decimal, Boolean))

    <OperationContract>
    Function GetNteUpcRedemptionPriceList(ByVal upcID As Integer, ByVal peerGroupID As Integer, ByVal includeExcludedPrices As Boolean, ByVal SpanInDays As Integer, ByVal CalculatedDate As Date) As List(Of Tuple(Of Integer, Decimal, Boolean))

    ''' <summary>
    ''' The Dictionary of Integer to Boolean arrives as key and value pairs, one entry per key.
    ''' </summary>
    <OperationContract>
    Sub SetNteUpcSurveyPriceExclusions(ByVal excludedStatus As Dictionary(Of Integer, Boolean))

    <OperationContract>
    Sub SetNteUpcRedemptionPriceExclusions(ByVal excludedStatus As Dictionary(Of Integer, Boolean))

    <OperationContract>
    Function GetRedemptionAmountByVendorAndDate(ByVal VendorID As Integer, ByVal MinDate As Date, ByVal MaxDate As Date) As Decimal

    <OperationContract>
    Sub ApproveUpcNtes(ByVal upcIDs As Dictionary(Of Integer, Boolean), ByVal effectiveDate As Date)

    <OperationContract>
    Sub ApproveUpcNtesExcept(ByVal upcIDs As Dictionary(Of Integer, Boolean), ByVal effectiveDate As Date, ByVal peerGroupID As Integer)

    <OperationContract>
    Sub DenyUpcNtesExcept(ByVal upcIDs As Dictionary(Of Integer, Boolean), ByVal effectiveDate As Date, ByVal peerGroupID As Integer)

    ''' <summary>
    ''' PeerGroupID, EffectiveDate, FoodCategoryID and FoodSubcategoryID can each be sent as
    ''' Nothing. ItemType and Percentage always carry a value, and Percentage is a Decimal, so
    ''' fractional values keep their exact digits.
    ''' </summary>
    <OperationContract>
    Function UpdateNTEByPercentage(ByVal ItemType As Integer, ByVal PeerGroupID As Integer?,
                       ByVal Percentage As Decimal, ByVal EffectiveDate As Date?, ByVal FoodCategoryID As Integer?, ByVal FoodSubcategoryID As Integer?) As Boolean

    <OperationContract>
    Function CalculateNte(ByVal StartDate As Date, ByVal EndDate As Date) As Boolean

    <OperationContract>
    Function CalculateUpcNteAmounts(ByVal recalculateAll As Boolean) As Boolean

    <OperationContract>
    Function GetFoodInstrumentTypeNteAmount(ByVal foodInstrumentTypeID As Integer, ByVal peerGroupID As Integer, ByVal effectiveDate As Date) As Decimal

    <OperationContract>
    Function GetUpcNteAmount(ByVal upcID As Integer, ByVal peerGroupID As Integer, ByVal effectiveDate As Date) As Decimal

    <OperationContract>
    Function GetAverageFoodInstrumentPrices(ByVal effectiveDate As Date) As Dictionary(Of Integer, Decimal)

    <OperationContract>
    Function CalculateParticipationCount(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer) As Integer

    <OperationContract>
    Function CalculateFullyBreastfedInfantsDuringMonthEndClose(ByVal stateAgencyID As Integer, ByVal month As Integer, ByVal year As Integer) As Integer

    <OperationContract>
    Function CalculateSixthMonthPostPartumBreastfeedingWomanDuringMonthEndClose(ByVal stateAgencyID As Integer, ByVal month As Integer, ByVal year As Integer) As Integer

    <OperationContract>
    Function GetParticipationCountByStateAgency(ByVal stateAgencyID As Integer, ByVal fromDate As Date, ByVal toDate As Date) As Integer

    ''' <summary>
    ''' Dictionary keys of type Date compare by full value, including the time part. A lookup
    ''' with a different time of day misses the entry.
    ''' </summary>
    <OperationContract>
    Function GetMonthlyParticipationCountByStateAgency(ByVal stateAgencyID As Integer, ByVal fromDate As Date, ByVal toDate As Date) As Dictionary(Of Date, Integer)

    <OperationContract>
    Function GetParticipationCountByStateAgencyAndMonth(ByVal stateAgencyID As Integer, ByVal month As Integer, ByVal year As Integer) As Integer

    <OperationContract>
    Function GetParticipationCountByStateMonthFoodClassifications(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer, ByVal foodClassificationIDs As List(Of Integer)) As Integer

    <OperationContract>
    Function GetAverageFoodCostByStateMonthFoodClassification(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer, ByVal foodClassificationID As Integer) As Decimal

    <OperationContract>
    Function GetParticipationCountByLocalAgencyAndMonth(ByVal localAgencyID As Integer, ByVal month As Integer, ByVal year As Integer) As Integer

    <OperationContract>
    Function CalculateParticipationCountByClinicAndMonth(ByVal clinicID As Integer, ByVal month As Integer, ByVal year As Integer) As Integer

    <OperationContract>
    Function GetParticipationCountByClinicAndMonth(ByVal clinicID As Integer,
                                       ByVal month As Integer, ByVal year As Integer) As Integer

    <OperationContract>
    Function GetLocalAgenciesAverageParticipationCount(ByVal FromDate As Date, ByVal ToDate As Date) As Dictionary(Of Integer, Integer)

    <OperationContract>
    Function GetLocalAgencyAverageParticipationCount(ByVal LocalAgencyID As Integer,
                                         ByVal FromDate As Date, ByVal ToDate As Date) As Integer

    <OperationContract>
    Function GetLocalAgencyAverageParticipationCountClosedMonths(ByVal LocalAgencyID As Integer,
                                         ByVal FromDate As Date, ByVal ToDate As Date) As Integer

    ''' <summary>
    ''' WicCategory is a contract type here. Changes to its members or data contract change this
    ''' operation's message as well.
    ''' </summary>
    <OperationContract>
    Function GetLocalAgencyAverageParticipationCountClosedMonthsByCategory(ByVal localAgencyID As Integer,
                                         wicCategory As WicCategory, fromDate As Date, toDate As Date) As Integer

    <OperationContract>
    Function GetLocalAgencyMaxParticipation(ByVal localAgencyID As Integer,
                                       ByVal fromDate As Date, ByVal toDate As Date) As Integer
    <OperationContract>
    Function GetLocalAgencyMaxParticipationClosedMonths(ByVal localAgencyID As Integer,
                                       ByVal fromDate As Date, ByVal toDate As Date) As Integer

    <OperationContract>
    Function GetStateAgencyMaxParticipationCountByLocalAgencyClosedMonths(ByVal localAgencyID As Integer,
                                         ByVal fromDate As Date, ByVal toDate As Date) As Integer

    <OperationContract>
    Function GetClinicAverageParticipationCount(ByVal clinicID As Integer,
                                         ByVal fromDate As Date, ByVal toDate As Date) As Integer

    <OperationContract>
    Function GetClinicAverageParticipationCountClosedMonths(ByVal clinicID As Integer,
                                         ByVal fromDate As Date, ByVal toDate As Date) As Integer

    <OperationContract>
    Function GetClinicMaxParticipationCount(ByVal clinicID As Integer,
                                       ByVal fromDate As Date, ByVal toDate As Date) As Integer

    <OperationContract>
    Function GetClinicMaxParticipationCountClosedMonths(ByVal clinicID As Integer,
                                       ByVal fromDate As Date, ByVal toDate As Date) As Integer

    <OperationContract>
    Function CheckNTERuleName(ByVal NTERuleName As String) As Boolean

    <OperationContract>
    Function DeleteParticipations(ByVal ParticipationIDs As IList(Of Integer)) As Boolean

    <OperationContract>
    Function GetFamilyFormulaAmountSummaries(ByVal FamilyID As Integer, EffectiveDate As Date) As List(Of FamilyFormulaAmountSummary)

    <OperationContract>
    Function GetAutomatedBenefitQualifiedSearch(ByVal filter As ABISearchFilter) As List(Of ABISearchFilter)

    <OperationContract>
    Function GetSearchABIQualifiedParticipantsCount(ByVal filter As ABISearchFilter) As Integer

    <OperationContract>
    Function GetTotalFIRedemptionPaidAmount(ByVal ParticipationMonthID As Integer, ByVal StateAgencyID As Integer) As Decimal

    <OperationContract>
    Function GetMonthlyFIRedemptionPaidAmount(ByVal stateAgencyID As Integer) As Dictionary(Of Date, Decimal)

    <OperationContract>
    Function GetRebateAmountByParticipationMonth(ByVal StateAgencyID As Integer, ByVal ParticipationMonthID As Integer) As Decimal

    <OperationContract>
    Function GetTotalFoodInstrumentsIssuedNotExpired(ByVal participationMonthID As Integer, ByVal stateAgencyID As Integer) As Integer

    <OperationContract>
    Function GetTotalFoodInstrumentsRedeemed(ByVal ParticipationMonthID As Integer, ByVal StateAgencyID As Integer) As Integer

    <OperationContract>
    Function GetTotalFoodInstrumentsVoided(ByVal ParticipationMonthID As Integer, ByVal StateAgencyID As Integer) As Integer

    <OperationContract>
    Function GetTotalFoodInstrumentsExpired(ByVal ParticipationMonthID As Integer, ByVal StateAgencyID As Integer) As Integer

    <OperationContract>
    Function InsertFMFoodInstrumentAndParticipations(ByVal Participations As List(Of FarmersMarketFIAndParticipation)) As FarmersMarketIssuanceReturnObject

    <OperationContract>
    Function GetFoodsubcategoryInMedicalDocumentationDetail(ByVal FSID As Integer, ByVal MedicalDocumentationID As Integer) As Integer

    <OperationContract>
    Function DeleteDelayedSignatureParticipations(delayedSignatureParticipationIds As List(Of Integer)) As Boolean

    ''' <summary>
    ''' Date? lets the service return Nothing. Callers must handle that case before reading the
    ''' value.
    ''' </summary>
    <OperationContract>
    Function GetCurrentMonthFoodInstrumentLastUseDateByFamilyID(ByVal FamilyID As Integer) As Date?

    <OperationContract>
    Function DeleteDelayedSignatureParticipationstoFoodInstruments(DelayedSignatureParticipationstoFoodInstrumentIds As List(Of Integer)) As Boolean

    <OperationContract>
    Function GetNextFoodIssuanceDate(ByVal IndividualID As Integer) As Date?

    <OperationContract>
    Sub SaveReplacementIssuanceParticipation(ByVal FoodInstrumentIDs As List(Of Integer))

    <OperationContract>
    Sub CreateMonthlyTotalWicCategoryRecords(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer)

    <OperationContract>
    Function GetMonthlyParticipationCountByLocalAgency(ByVal LocalAgencyID As Integer, ByVal StartDate As Date, ByVal EndDate As Date) As Dictionary(Of Date, Integer)

    <OperationContract>
    Function GetMonthlyParticipationCountByClinic(ByVal ClinicID As Integer, ByVal StartDate As Date, ByVal EndDate As Date) As Dictionary(Of Date, Integer)

    <OperationContract>
    Function GetMonthlyParticipationCountByCounty(ByVal CountyID As Integer, ByVal StartDate As Date, ByVal EndDate As Date) As Dictionary(Of Date, Integer)

    <OperationContract>
    Function GetMonthlyParticipationCountByZipCode(ByVal ZipCodeID As Integer, ByVal StartDate As Date, ByVal EndDate As Date) As Dictionary(Of Date, Integer)

    ''' <summary>
    ''' The parameter names, including MedcalDocQty, are element names in the request message.
    ''' Renaming any of them is a breaking contract change, even though it compiles on both
    ''' sides.
    ''' </summary>
    <OperationContract>
    Sub UpdateFoodListByFoodCategory(ByVal FoodClassificationID As Integer, ByVal FoodCategoryID As Integer, ByVal MaxQty As Decimal, ByVal MedcalDocQty As Decimal)

    <OperationContract>
    Function GetAllEBTTransactionCountForVendorView(ByVal criteria As EBTTransactionByVendorSearchCriteria) As Integer

    ''' <summary>
    ''' The result pairs a Boolean with a String by position only: Item1 is the Boolean and
    ''' Item2 is the String.
    ''' </summary>
    <OperationContract>
    Function ProcessEBTCardChangeStatus(ByVal CardStatus As List(Of EBTCardStatusChangeRequest)) As Tuple(Of Boolean, String)

    ''' <summary>
    ''' The leading underscores are part of the wire names of these two parameters and must
    ''' match what clients send.
    ''' </summary>
    <OperationContract>
    Function GetFoodSubcategoryID(_FoodCategoryID As Integer, _SubcategoryCode As String) As Integer

    ''' <summary>
    ''' Tuple keys compare by value. A lookup needs a new Tuple with the same two Integers in
    ''' the same order, not the instance the service built, and Tuple(1, 2) and Tuple(2, 1) are
    ''' different keys.
    ''' </summary>
    <OperationContract>
    Function GetFoodInstrumentCountByTypeAndStatus(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer) As Dictionary(Of Tuple(Of Integer, Integer), Integer)

    <OperationContract>
    Function GetFoodCategoryID(ByVal FoodCategoryCode As String) As Integer

    <OperationContract>
    Function VoidEBTFoodInstruments(ByVal DisconnectedServerID As Integer, ByVal selectedClinicId As Integer, ByVal foodInstrumentIds As List(Of Integer), ByVal voidReasonId As Integer, ByVal voidDate As Date, ByVal voidinWIC As Boolean) As FoodIssuanceReturnObject

    <OperationContract>
    Function VoidFMEBTFoodInstruments(ByVal DisconnectedServerID As Integer, ByVal selectedClinicId As Integer, ByVal foodInstrumentIds As List(Of Integer), ByVal voidReasonId As Integer, ByVal voidDate As Date, ByVal voidinWIC As Boolean) As FoodIssuanceReturnObject

    ''' <summary>
    ''' MaxreqCount is an ordinary Integer parameter. The contract itself puts no range on it,
    ''' so zero and negative values can be sent.
    ''' </summary>
    <OperationContract>
    Function GetCardsAndCardHolders(ByVal WicID As String, ByVal cardNumber As String, ByVal MaxreqCount As Integer) As List(Of CardholderSearchResult)

    <OperationContract>
    Function GetFICount(ByVal filter As FISearchFilter) As Integer

    ''' <summary>
    ''' pageSize and recordCount are plain Integers with no range set by the contract.
    ''' sortFields can be sent as Nothing or as an empty list.
    ''' </summary>
    <OperationContract>
    Function GetFIDetailsPreviews(ByVal pageSize As Integer, ByVal recordCount As Integer, ByVal sortFields As List(Of SortDescription), ByVal filter As FISearchFilter) As Dictionary(Of Integer, String)

    <OperationContract>
    Function GetYearEndCloseRecordCount(ByVal filter As YearEndCloseFilter) As Integer

    <OperationContract>
    Function GetWasFoodInstrumentIssuedAsEBT(ByVal FoodInstrumentID As Integer) As Boolean

    <OperationContract>
    Function GetAverageFoodPricesByCategory(ByVal effectiveDate As Date) As Dictionary(Of Integer, Decimal)

    <OperationContract>
    Function GetFoodLastUseDateForFamily(ByVal FamilyID As Integer) As Date

    <OperationContract>
    Function CheckifFoodInstrumentcontainsFailureVoidTransaction(ByVal foodInstrumentId As Integer) As Boolean

    <OperationContract>
    Function GetMaximumFoodQuantityByCategory(ByVal FoodCategoryID As Integer, ByVal FoodClassificationID As Integer) As Decimal

    <OperationContract>
    Function GetParticipationIdbyDelayedSignatureParticipationId(ByVal delayedSignatureparticipationId As Integer) As Integer

    <OperationContract>
    Function DeleteFarmersMarketRedemptionPeriod(id As Integer) As Boolean

    <OperationContract>
    Function FindFoodInstrumentsIssuedFromInventory(ByVal FoodInstrumentIDList As List(Of Integer)) As List(Of Integer)

    <OperationContract>
    Function GetForcePayInstrumentTypeId() As Integer

    <OperationContract>
    Function GetManualTemplateFoodInstrumentTypeId() As Integer

    <OperationContract>
    Function GetFoodInstrumentIDListWithFailedEBTVoidTransactions(ByVal FoodInstrumentIDList As List(Of Integer)) As List(Of Integer)

    <OperationContract>
    Function IsFoodSubCatRequiredOnPriceSurvey(ByVal PeerGroupID As Integer, ByVal FoodSubCatID As Integer) As Boolean

    <OperationContract>
    Function DidIndividualParticipate(ByVal IndividualID As Integer, ByVal ParticipationMonthID As Integer) As Boolean

    <OperationContract>
    Function GetIssuedOrPreviouslyIssuedFoodInstrumentCount(ByVal FamilyID As Integer) As Integer

    <OperationContract>
    Function HasBenefitsIssuedForSelectedIndividualsForFutureMonths(ByVal SelectedIndividuals As List(Of Integer)) As Boolean

    <OperationContract>
    Function GetFamilyIssuanceDays(ByVal FamilyID As Integer) As List(Of FamilyIssuanceDay)

    ''' <summary>
    ''' The return is a non-nullable Integer, so there is no Nothing case for an unmatched
    ''' ComputerName. Callers get some Integer every time.
    ''' </summary>
    <OperationContract>
    Function GetDisconnectedServer(ByVal ComputerName As String) As Integer

    <OperationContract>
    Function UpdateDisconnectedServerOnClinicsCheckOut(ByVal MACAddress As String, ByVal ClinicsIDs As List(Of Integer)) As Boolean

    <OperationContract>
    Function GetIndividualIDListWithDelayedSignatures(ByVal IndividualIDList As List(Of Integer)) As List(Of Integer)

    <OperationContract>
    Function MatchPendingManualFoodInstrumentsToParticipants(Parameter As FoodIssuanceParameter) As FoodIssuanceReturnObject

    <OperationContract>
    Function GetDelayedSignatureFoodInstrumentIDListIssuedFromInventory(ByVal ClinicID As Integer) As List(Of Integer)

    <OperationContract>
    Function UpdateFoodInstrumentConsignmentByServerID(ServerID As Integer, ByVal CheckCount As Integer) As Decimal

    <OperationContract>
    Function GetNumberOfPreviousMidMonthIssuanceOperations(FamilyID As Integer) As Integer

    <OperationContract>
    Function GetNumberOfPreviousMidMonthIssuanceOperationsForFosterKid(IndividualID As Integer) As Integer

    <OperationContract>
    Function GetReturnedFoodSubCategoryDescription(InventoryTransactionID As Integer) As String

    <OperationContract>
    Function GetFoodInstrumentIDListAssociatedToInventoryWithSignaturePending(ByVal ClinicID As Integer) As List(Of Integer)

    <OperationContract>
    Function GetFoodInstrumentIDListAssociatedToCAPWarehouseWithSignaturePending(ByVal ClinicID As Integer) As List(Of Integer)

    <OperationContract>
    Function FindFoodInstrumentIDListAssociatedToInventory(ByVal FoodInstrumentIDList As List(Of Integer)) As List(Of Integer)

    <OperationContract>
    Function FindFoodInstrumentIDListAssociatedToCAPWarehouse(ByVal FoodInstrumentIDList As List(Of Integer)) As List(Of Integer)

    <OperationContract>
    Function FindFoodInstrumentIDListAssociatedToInventoryOrCAPWarehouse(ByVal FoodInstrumentIDList As List(Of Integer)) As List(Of Integer)

    <OperationContract>
    Function UpdateFoodInstrumentConsignment(ByVal CheckCount As Integer) As Decimal

    <OperationContract>
    Function ReprocessEbtFailures() As Boolean

    ''' <summary>
    ''' The enum travels by member name. Both sides need matching members, or deserialization
    ''' fails for a value one side does not know.
    ''' </summary>
    <OperationContract>
    Function ReprocessEBTFailuresByFailureLogID(ByVal FailureLogID As Integer, ByVal EBTActivityMessageType As EBTActivityMessageTypeEnum) As String

    <OperationContract>
    Function GetEBTCurrentMonthBenefitBalance(ByVal FamilyID As Integer, ByVal FamilyWICID As String) As List(Of FoodIssuanceAggregation)

    <OperationContract>
    Function CorrectErrorInUniqueIssuanceID(ByVal ServerID As Integer, ByVal FoodInstrumentID As Integer) As Decimal

    <OperationContract>
    Function DeterminePreviousEBTIssuanceFailures(ByVal FoodInstrumentIDList As List(Of Integer)) As List(Of Integer)

    <OperationContract>
    Function CalculateTotalFoodCostInIndividualsMostRecentCertification(ByVal FamilyID As Integer, ByVal IndividualIDs As List(Of Integer)) As Decimal

    <OperationContract>
    Function CalculateTotalEbtRedemption(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer) As Decimal

    <OperationContract>
    Function CalculateEbtTransactionCount(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer) As Integer

    <OperationContract>
    Function CalculateEbtFoodRedeemedCount(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer) As Integer

    <OperationContract>
    Function CalculateEbtAllFoodIssuedCount(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer) As Integer

    <OperationContract>
    Function CalculateEbtFoodVoidedCount(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer) As Integer

    <OperationContract>
    Function CalculatePreviousEBTOverridePayment(EBTRedemptionTransactionDetailID As Integer, IsPosted As Boolean) As Decimal

    <OperationContract>
    Function ReconcileEBTBenefitActivity() As Boolean

    <OperationContract>
    Function AutoBenefitsProcess() As Boolean

    <OperationContract>
    Function SaveEBTRedemptionDiscrepancyDismissals(ListOfDiscrepancyIDs As List(Of Integer)) As Boolean

    ''' <summary>
    ''' All three filters are nullable and can each be sent as Nothing independently.
    ''' </summary>
    <OperationContract>
    Function SearchOverridePayments(ByVal StartDate As Date?, ByVal EndDate As Date?, ByVal VendorID As Integer?) As List(Of EBTRedemptionOverridePayment)

    <OperationContract>
    Function ReconcileEBTRedemptions() As Boolean

    <OperationContract>
    Function GetCurrentParticipationMonthFDTUList(ByVal IndividualIDList As List(Of Integer)) As List(Of Tuple(Of Integer, Date))

    <OperationContract>
    Function GetFosterChildEBTCurrentMonthBenefitBalance(ByVal FosterIndividualID As Integer, ByVal ParticipantID As String) As List(Of FoodIssuanceAggregation)

    ''' <summary>
    ''' The three agency and clinic IDs are nullable and can be sent as Nothing, while StartDate
    ''' and EndDate always carry a value.
    ''' </summary>
    <OperationContract>
    Function GetIssuedFormulaFromInventoryOrWarehouse(ByVal ClinicID As Integer?, ByVal LocalAgencyID As Integer?, ByVal StateAgencyID As Integer?, ByVal WICFamilyID As String, ByVal StartDate As Date, ByVal EndDate As Date, ByVal IncludeFormulaWarehouseInSearch As Boolean) As List(Of FormulaIssued)

    <OperationContract>
    Function IssueEBTCard(ByVal request As EBTCardIssuanceRequest) As EBTResponseMessage

    <OperationContract>
    Function UpdateEBTCardStatus(ByVal request As EBTUpdateCardStatusRequest) As EBTResponseMessage

    <OperationContract>
    Function DeactivateEBTCardLocalOnly(ByVal request As EBTUpdateCardStatusRequest) As Integer

    <OperationContract>
    Function UpdateEBTFarmersMarketCardStatus(ByVal request As EBTUpdateCardStatusRequest) As EBTResponseMessage

    <OperationContract>
    Function ReplaceEBTCard(ByVal request As EBTCardReplacementRequest) As EBTResponseMessage

    <OperationContract>
    Function ReplaceEBTFarmersMarketCard(ByVal request As EBTCardReplacementRequest) As EBTResponseMessage

    <OperationContract>
    Function UnlockEBTCardPIN(ByVal request As EBTUnlockPINRequest) As EBTResponseMessage

    <OperationContract>
    Function GetCardIssuances(ByVal request As EBTCardIssuanceFilter) As EBTCardIssuanceSearchResponse

    <OperationContract>
    Function GetFarmersMarketCardIssuances(ByVal request As EBTCardIssuanceFilter) As EBTFarmersMarketCardIssuanceSearchResponse

    <OperationContract>
    Function CreateOrUpdateEBA(ByVal request As EBTUpdateEBARequest) As EBTResponseMessage

    <OperationContract>
    Function CreateOrUpdateCertificationEBA(ByVal request As EBTUpdateCertificationEBARequest) As EBTUpdateCertificationResponse

    ''' <summary>
    ''' Only IsReinstatement is required to hold a value. The four Integer? IDs can each be sent
    ''' as Nothing.
    ''' </summary>
    <OperationContract>
    Function CreateNewEBTUpdateEBARequest(clinicID As Integer?, IsReinstatement As Boolean, familyID As Integer?, fosterIndividualID As Integer?, mockParticipantID As Integer?) As EBTUpdateEBARequest

    <OperationContract>
    Function InactivateEBA(ByVal request As EBTUpdateInactiveEBARequest) As EBTUpdateCertificationResponse

    <OperationContract>
    Function EBTProcessInactiveCertificationsForEOD() As Boolean

    <OperationContract>
    Function GetVendorMinimumInventoryValidationDetailSummaries() As List(Of VendorMinimumInventoryDetailSummary)

    <OperationContract>
    Function ReactivateEBA(ByVal request As EBTUpdateReactivateEBARequest) As EBTUpdateCertificationResponse

    ''' <summary>
    ''' Each Tuple(Of Integer, Integer) in FoodSubcategories is read by position, so the order
    ''' of its two Integers is part of the contract.
    ''' </summary>
    <OperationContract>
    Function ChangePrescriptionsBasedOnNewRebateContract(ByVal PriorRebateContractEffectiveDate As Date,
                                                       ByVal NewRebateContractEffectiveDate As Date,
                                                       ByVal FoodSubcategories As List(Of Tuple(Of Integer, Integer))) As Boolean

    <OperationContract>
    Function SearchForIndividualToFoodInstruments(ByVal filter As FoodInstrumentSearchFilter) As List(Of IndividualToFoodInstrumentSearchResult)

End Interface
