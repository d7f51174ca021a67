Imports System.ServiceModel
Imports Tormevo.Common.WebServices

''' <summary>
''' The namespace is part of every message and action name. Changing it breaks every deployed
''' client even when no signature changes.
''' </summary>
<ServiceContract(Namespace:="www.fns.usda.gov/WIC/Tormevo")>
Public Interface IFoodDataService
    Inherits IServiceContract

    ''' <summary>
    ''' No operation here sets a Name, so the wire operation name and its action come from the
    ''' method name, and renaming a method breaks generated clients. WCF will not load a contract in
    ''' which two operations share a name. A second GetAllNteRules with other parameters would need
    ''' its own explicit Name. No operation declares a FaultContract, so typed faults are not part
    ''' of this contract.
    ''' </summary>
    <OperationContract>
    Function GetAllNteRules() As List(Of NTERule)

    ''' <summary>
    ''' FamilyID is an Integer and FamilyWICId is a String. The contract does not check that the two
    ''' agree, and LanguageID is a plain Integer with no range set here.
    ''' </summary>
    <OperationContract>
    Function GetEBTShoppingList(ByVal FamilyID As Integer, ByVal FamilyWICId As String, ByVal LanguageID As Integer) As List(Of ShoppingListItem)

    ''' <summary>
    ''' A single NTERule comes back rather than a list. Because it is a reference type, the reply
    ''' can carry Nothing where the service sends no object.
    ''' </summary>
    <OperationContract>
    Function GetNteRule(ByVal ID As Integer) As NTERule

    ''' <summary>
    ''' The rule is sent ByVal, so changes the service makes to it are not copied back into the
    ''' caller's instance. The Integer result is the only value returned.
    ''' </summary>
    <OperationContract>
    Function AddOrUpdateNteRule(ByVal rule As NTERule) As Integer

    ''' <summary>
    ''' A default value does not appear in the published metadata, so clients generated from the
    ''' WSDL must pass IsAutoBenefit explicitly. Only callers compiled against this interface
    ''' get False when they leave it out.
    ''' </summary>
    <OperationContract>
    Function Issuance(ByVal ServerID As Integer, ByVal FoodIssuanceParameter As List(Of FoodIssuanceParameter), Optional ByVal IsAutoBenefit As Boolean = False) As List(Of FoodIssuanceReturnObject)


    ''' <summary>
    ''' The list argument and the list result have the same types as in Issuance, but there is no
    ''' IsAutoBenefit element. The two messages differ in that element and in the operation name.
    ''' </summary>
    <OperationContract>
    Function ReplacementIssuance(ByVal ServerID As Integer, ByVal FoodIssuanceParameter As List(Of FoodIssuanceParameter)) As List(Of FoodIssuanceReturnObject)

    ''' <summary>
    ''' familyID comes first and redemptionPeriodID second. Both are Integers, so a call with the
    ''' two swapped still compiles and is sent without error.
    ''' </summary>
    <OperationContract>
    Function GetFarmersMarketRedemptionPeriodIssuanceAmountByFamily(ByVal familyID As Integer, ByVal redemptionPeriodID As Integer) As Decimal

    ''' <summary>
    ''' A SeasonID goes in and a non-nullable Integer comes out. A caller cannot tell a missing
    ''' eligibility from a returned value by checking for Nothing.
    ''' </summary>
    <OperationContract>
    Function GetFarmersMarketStateEligibilityID(ByVal SeasonID As Integer) As Integer

    ''' <summary>
    ''' The outcome travels as a Boolean. Any exception the service lets escape reaches the caller
    ''' as a fault, not as False.
    ''' </summary>
    <OperationContract>
    Function DeleteFoodSubcategoryAuthorization(ByVal AuthID As Integer) As Boolean

    ''' <summary>
    ''' The DateTime return cannot be Nothing, so an absent last update has to arrive as some
    ''' DateTime value. The same holds for the other LatestUpdate operations.
    ''' </summary>
    <OperationContract>
    Function GetSubcatAuthorizationsLatestUpdate(ByVal FoodCategoryID As Integer) As DateTime

    ''' <summary>
    ''' The Integer result can carry only whole numbers. GetMaximumFoodQuantityByCategory returns a
    ''' Decimal instead.
    ''' </summary>
    <OperationContract>
    Function GetMaxFormulaAmountInOuncesByAgeCategory(ByVal FoodAgeCategoryID As Integer) As Integer

    ''' <summary>
    ''' This one takes no parameter. The subcategory and food variants below each narrow their
    ''' answer by one parent ID.
    ''' </summary>
    <OperationContract>
    Function GetFoodCategoriesLatestUpdate() As DateTime

    <OperationContract>
    Function GetFoodSubcategoriesLatestUpdate(ByVal FoodCategoryID As Integer) As DateTime

    ''' <summary>
    ''' The parameter is a FoodSubcategoryID, while GetFoodSubcategoriesLatestUpdate takes a
    ''' FoodCategoryID. Both are Integers, so passing the other kind of ID compiles.
    ''' </summary>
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

    ''' <summary>
    ''' StartDate and EndDate are bound by position, and the contract does not require StartDate to
    ''' come before EndDate. CalculateNte takes the same two dates in the same order.
    ''' </summary>
    <OperationContract>
    Function CalculatePricingTierNteValues(ByVal StartDate As Date, ByVal EndDate As Date) As Boolean

    ''' <summary>
    ''' The Integer CycleID here is the same type that DeleteNteCycle and GetNTECycle take.
    ''' </summary>
    <OperationContract>
    Sub MarkNTECycleAsProcessed(ByVal CycleID As Integer)

    ''' <summary>
    ''' UpcSearchFilter is shared with FindUpcs. A change to that data contract alters the request
    ''' of both operations at once.
    ''' </summary>
    <OperationContract>
    Function FindUpcsCount(filter As UpcSearchFilter) As Integer

    <OperationContract>
    Function GetUPCIDByCode(ByVal UPCCode As String) As Integer

    ''' <summary>
    ''' Only a Boolean comes back. GetUPCIDByCode takes the same kind of String code and returns a
    ''' non-nullable Integer instead.
    ''' </summary>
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

    ''' <summary>
    ''' The result is bare Integers with no descriptions. GetFoodinstrumentTypeDetails takes one
    ''' Integer FoodInstrumentTypeID and returns its detail list.
    ''' </summary>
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

    ''' <summary>
    ''' foodSubcategoryId travels once, next to the ID list, so a single value goes with the whole
    ''' request. The values in the result Dictionary are Decimal.
    ''' </summary>
    <OperationContract>
    Function GetFoodInstrumentIssuedCanCountByIDs(ByVal foodInstrumentIDs As List(Of Integer), ByVal foodSubcategoryId As Integer) As Dictionary(Of Integer, Decimal)

    ''' <summary>
    ''' This has the same shape as GetFoodInstrumentRedemptionAmountByIDs: a list of Integer IDs in,
    ''' and a Dictionary of Integer to Decimal out.
    ''' </summary>
    <OperationContract>
    Function GetFormulaPriceSurveyByFoodInstrumentIDs(ByVal foodInstrumentIDs As List(Of Integer)) As Dictionary(Of Integer, Decimal)

    ''' <summary>
    ''' Only the ID list is passed. The contract has no peer group parameter for the caller to set.
    ''' </summary>
    <OperationContract>
    Function GetFormulaPeerGroupPriceSurveyByFoodInstrumentIDs(ByVal foodInstrumentIDs As List(Of Integer)) As Dictionary(Of Integer, Decimal)

    ''' <summary>
    ''' Date is not nullable here, so this operation cannot report an absent date as Nothing.
    ''' Callers get some Date value every time, unlike the Date? operations further down.
    ''' </summary>
    <OperationContract>
    Function GetMostRecentEBTReplacementDate(ByVal FamilyID As Integer) As Date

    ''' <summary>
    ''' The Integer result cannot carry a fractional part. No start or end date is passed, so the
    ''' caller sets the period only through currentParticipationMonthID.
    ''' </summary>
    <OperationContract>
    Function GetAverageMigrantParticipationJulyToJune(stateAgencyID As Integer, currentParticipationMonthID As Integer) As Integer

    ''' <summary>
    ''' VoidDate travels with its DateTimeKind. A Local value is sent with its offset and read
    ''' back in the service's time zone, so the calendar day can shift when caller and service
    ''' sit in different zones.
    ''' </summary>
    <OperationContract>
    Function VoidFoodInstruments(ByVal DisconnectedServerID As Integer, ByVal FoodInstrumentList As List(Of Integer), ByVal VoidReason As Integer, ByVal VoidDate As Date) As Boolean

    ''' <summary>
    ''' There is no VoidReason or VoidDate parameter, unlike VoidFoodInstruments, so the caller
    ''' supplies neither.
    ''' </summary>
    <OperationContract>
    Function ConversionVoidFoodInstruments(ByVal DisconnectedServerID As Integer, ByVal FoodInstrumentList As List(Of Integer)) As Boolean

    ''' <summary>
    ''' As with Issuance, the False default for KeepFMParticipationEntry reaches only callers
    ''' compiled against this interface. Clients generated from metadata must always send the
    ''' flag.
    ''' </summary>
    <OperationContract>
    Function VoidFarmersMarketFoodInstruments(ByVal FarmersMarketFoodInstrumentListID As List(Of Integer), ByVal VoidReason As Integer, ByVal VoidDate As Date, Optional KeepFMParticipationEntry As Boolean = False) As Boolean

    ''' <summary>
    ''' This returns a Boolean for a ClinicID. DetermineIfClinicIsInAFarmersMarketSeason takes the
    ''' same Integer and returns a FarmersMarketSeason object instead.
    ''' </summary>
    <OperationContract>
    Function IsClinicEligibleForFarmersMarketBenefits(ByVal ClinicID As Integer) As Boolean

    ''' <summary>
    ''' A Sub with a list parameter still returns an empty reply. The contract itself allows
    ''' Nothing or an empty list to be sent.
    ''' </summary>
    <OperationContract>
    Sub UpdateFoodInstrumentPrintDate(ByVal FoodInstrumentListIDs As List(Of Integer))

    ''' <summary>
    ''' SignatureID, Status and MarkAsPaid each travel once beside the list, so one set of values
    ''' goes with every ID in it. Status is a plain Integer with no range set by the contract.
    ''' </summary>
    <OperationContract>
    Sub UpdateFoodInstrumentSignature(ByVal FoodInstrumentListIDs As List(Of Integer), ByVal SignatureID As Integer, ByVal Status As Integer, MarkAsPaid As Boolean)

    ''' <summary>
    ''' Tuple items travel as Item1, Item2 and Item3 with no names, so the order of the two
    ''' Integers and the Decimal is the whole contract. Swapping the Integers still compiles and
    ''' deserializes without error.
    ''' </summary>
    <OperationContract>
    Function UpdateFoodInitialQuantities(ByVal FoodList As IList(Of Tuple(Of Integer, Integer, Decimal))) As Boolean

    ''' <summary>
    ''' This takes one FoodPrescriptionID, while DeleteFoodPrescriptions takes an IList of them.
    ''' </summary>
    <OperationContract>
    Function DeleteFoodPrescriptionDetails(ByVal FoodPrescriptionID As Integer) As Boolean

    ''' <summary>
    ''' ClinicID, LocalAgencyID and StateAgencyID are three non-nullable Integers in that order. The
    ''' contract offers no way to send one of them as absent.
    ''' </summary>
    <OperationContract>
    Function GetFarmersMarketFundsUsed(ByVal ClinicID As Integer, ByVal LocalAgencyID As Integer, ByVal StateAgencyID As Integer) As Decimal

    <OperationContract>
    Function DeleteFoodPrescriptions(ByVal FoodPrescriptionIDs As IList(Of Integer)) As Boolean

    ''' <summary>
    ''' The result type is NTERule. GetNteRulesByUpcIDs returns NTEFoodCatSubcatUPCRule values, so
    ''' the two lookups by UPC ID do not share a type.
    ''' </summary>
    <OperationContract>
    Function GetNteRuleByUpcID(ByVal upcID As Integer) As NTERule

    ''' <summary>
    ''' Each result entry is a positional Tuple of an Integer, a Decimal and a Boolean. Callers
    ''' must read the items by position, because the wire format carries no field names.
    ''' </summary>
    <OperationContract>
    Function GetNteUpcSurveyPriceList(ByVal upcID As Integer, ByVal peerGroupID As Integer, ByVal includeExcludedPrices As Boolean, ByVal SpanInDays As Integer, ByVal CalculatedDate As Date) As List(Of Tuple(Of Integer, Decimal, Boolean))

    ''' <summary>
    ''' The five parameters and the result shape match GetNteUpcSurveyPriceList in order and type.
    ''' SpanInDays has no range set here, and CalculatedDate is always required.
    ''' </summary>
    <OperationContract>
    Function GetNteUpcRedemptionPriceList(ByVal upcID As Integer, ByVal peerGroupID As Integer, ByVal includeExcludedPrices As Boolean, ByVal SpanInDays As Integer, ByVal CalculatedDate As Date) As List(Of Tuple(Of Integer, Decimal, Boolean))

    ''' <summary>
    ''' The Dictionary of Integer to Boolean arrives as key and value pairs, one entry per key.
    ''' </summary>
    <OperationContract>
    Sub SetNteUpcSurveyPriceExclusions(ByVal excludedStatus As Dictionary(Of Integer, Boolean))

    ''' <summary>
    ''' The shape is the same as SetNteUpcSurveyPriceExclusions. Each key carries its own Boolean,
    ''' so one call can set some entries True and others False.
    ''' </summary>
    <OperationContract>
    Sub SetNteUpcRedemptionPriceExclusions(ByVal excludedStatus As Dictionary(Of Integer, Boolean))

    ''' <summary>
    ''' MinDate and MaxDate are required, bound by position and not checked for order by the
    ''' contract.
    ''' </summary>
    <OperationContract>
    Function GetRedemptionAmountByVendorAndDate(ByVal VendorID As Integer, ByVal MinDate As Date, ByVal MaxDate As Date) As Decimal

    ''' <summary>
    ''' Because the IDs arrive as Dictionary keys, each one appears at most once per call with its
    ''' own Boolean. The two Except variants add a peerGroupID after effectiveDate.
    ''' </summary>
    <OperationContract>
    Sub ApproveUpcNtes(ByVal upcIDs As Dictionary(Of Integer, Boolean), ByVal effectiveDate As Date)

    ''' <summary>
    ''' The three parameters match DenyUpcNtesExcept in order and type. On the wire the two requests
    ''' differ only by operation name.
    ''' </summary>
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

    ''' <summary>
    ''' The call is request-reply, so the caller waits for the Boolean until the service answers or
    ''' the client's configured timeout ends the call.
    ''' </summary>
    <OperationContract>
    Function CalculateNte(ByVal StartDate As Date, ByVal EndDate As Date) As Boolean

    ''' <summary>
    ''' recalculateAll is the only input, and no date range is passed.
    ''' </summary>
    <OperationContract>
    Function CalculateUpcNteAmounts(ByVal recalculateAll As Boolean) As Boolean

    ''' <summary>
    ''' foodInstrumentTypeID, peerGroupID and effectiveDate line up with upcID, peerGroupID and
    ''' effectiveDate in GetUpcNteAmount. Both return a non-nullable Decimal.
    ''' </summary>
    <OperationContract>
    Function GetFoodInstrumentTypeNteAmount(ByVal foodInstrumentTypeID As Integer, ByVal peerGroupID As Integer, ByVal effectiveDate As Date) As Decimal

    <OperationContract>
    Function GetUpcNteAmount(ByVal upcID As Integer, ByVal peerGroupID As Integer, ByVal effectiveDate As Date) As Decimal

    ''' <summary>
    ''' The result has the same shape as GetAverageFoodPricesByCategory. Reading a missing key
    ''' through the Dictionary indexer throws KeyNotFoundException. TryGetValue is the way to probe
    ''' keys that may be absent.
    ''' </summary>
    <OperationContract>
    Function GetAverageFoodInstrumentPrices(ByVal effectiveDate As Date) As Dictionary(Of Integer, Decimal)

    ''' <summary>
    ''' This call identifies the month by participationMonthID, while the two operations below take
    ''' separate month and year Integers.
    ''' </summary>
    <OperationContract>
    Function CalculateParticipationCount(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer) As Integer

    ''' <summary>
    ''' month and year travel as separate Integers with no range check in the contract, so a month
    ''' of 0 or 13 can be sent.
    ''' </summary>
    <OperationContract>
    Function CalculateFullyBreastfedInfantsDuringMonthEndClose(ByVal stateAgencyID As Integer, ByVal month As Integer, ByVal year As Integer) As Integer

    ''' <summary>
    ''' The stateAgencyID, month and year parameters have the same shape as the operation above.
    ''' </summary>
    <OperationContract>
    Function CalculateSixthMonthPostPartumBreastfeedingWomanDuringMonthEndClose(ByVal stateAgencyID As Integer, ByVal month As Integer, ByVal year As Integer) As Integer

    ''' <summary>
    ''' A single Integer comes back for the whole fromDate to toDate span.
    ''' GetMonthlyParticipationCountByStateAgency takes the same three parameters and splits the
    ''' result by month.
    ''' </summary>
    <OperationContract>
    Function GetParticipationCountByStateAgency(ByVal stateAgencyID As Integer, ByVal fromDate As Date, ByVal toDate As Date) As Integer

    ''' <summary>
    ''' Dictionary keys of type Date compare by full value, including the time part. A lookup
    ''' with a different time of day misses the entry.
    ''' </summary>
    <OperationContract>
    Function GetMonthlyParticipationCountByStateAgency(ByVal stateAgencyID As Integer, ByVal fromDate As Date, ByVal toDate As Date) As Dictionary(Of Date, Integer)

    ''' <summary>
    ''' The month and year Integers are positional. Sending them swapped, for example 12 and 5
    ''' instead of 5 and 12, still compiles.
    ''' </summary>
    <OperationContract>
    Function GetParticipationCountByStateAgencyAndMonth(ByVal stateAgencyID As Integer, ByVal month As Integer, ByVal year As Integer) As Integer

    ''' <summary>
    ''' A list of classification IDs goes in, but one Integer comes out, so no count per
    ''' classification is returned. An empty list is still a valid message.
    ''' </summary>
    <OperationContract>
    Function GetParticipationCountByStateMonthFoodClassifications(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer, ByVal foodClassificationIDs As List(Of Integer)) As Integer

    ''' <summary>
    ''' This takes a single foodClassificationID and returns a Decimal. The count operation above
    ''' takes a list of them.
    ''' </summary>
    <OperationContract>
    Function GetAverageFoodCostByStateMonthFoodClassification(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer, ByVal foodClassificationID As Integer) As Decimal

    ''' <summary>
    ''' This is the local agency form of the state and clinic operations that take month and year.
    ''' </summary>
    <OperationContract>
    Function GetParticipationCountByLocalAgencyAndMonth(ByVal localAgencyID As Integer, ByVal month As Integer, ByVal year As Integer) As Integer

    <OperationContract>
    Function CalculateParticipationCountByClinicAndMonth(ByVal clinicID As Integer, ByVal month As Integer, ByVal year As Integer) As Integer

    ''' <summary>
    ''' The parameters and return type are identical to CalculateParticipationCountByClinicAndMonth.
    ''' The two are distinct only by operation name.
    ''' </summary>
    <OperationContract>
    Function GetParticipationCountByClinicAndMonth(ByVal clinicID As Integer,
                                       ByVal month As Integer, ByVal year As Integer) As Integer

    ''' <summary>
    ''' No agency ID is passed, and the Integer-keyed Dictionary holds at most one average for each
    ''' key.
    ''' </summary>
    <OperationContract>
    Function GetLocalAgenciesAverageParticipationCount(ByVal FromDate As Date, ByVal ToDate As Date) As Dictionary(Of Integer, Integer)

    <OperationContract>
    Function GetLocalAgencyAverageParticipationCount(ByVal LocalAgencyID As Integer,
                                         ByVal FromDate As Date, ByVal ToDate As Date) As Integer

    ''' <summary>
    ''' The parameters match GetLocalAgencyAverageParticipationCount exactly. The two differ on the
    ''' wire only by name.
    ''' </summary>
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

    ''' <summary>
    ''' The signature matches the average operations for a local agency. Only the operation name
    ''' tells the service which figure to return.
    ''' </summary>
    <OperationContract>
    Function GetLocalAgencyMaxParticipation(ByVal localAgencyID As Integer,
                                       ByVal fromDate As Date, ByVal toDate As Date) As Integer
    <OperationContract>
    Function GetLocalAgencyMaxParticipationClosedMonths(ByVal localAgencyID As Integer,
                                       ByVal fromDate As Date, ByVal toDate As Date) As Integer

    ''' <summary>
    ''' The only ID parameter is localAgencyID.
    ''' </summary>
    <OperationContract>
    Function GetStateAgencyMaxParticipationCountByLocalAgencyClosedMonths(ByVal localAgencyID As Integer,
                                         ByVal fromDate As Date, ByVal toDate As Date) As Integer

    ''' <summary>
    ''' The four clinic operations here all take clinicID, fromDate and toDate and return an
    ''' Integer. Each is a separate request with its own name.
    ''' </summary>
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

    ''' <summary>
    ''' Only a String name is sent, with no rule ID beside it.
    ''' </summary>
    <OperationContract>
    Function CheckNTERuleName(ByVal NTERuleName As String) As Boolean

    ''' <summary>
    ''' The IDs arrive as an IList of Integers. Repeated IDs are not merged by the contract, unlike
    ''' Dictionary keys.
    ''' </summary>
    <OperationContract>
    Function DeleteParticipations(ByVal ParticipationIDs As IList(Of Integer)) As Boolean

    ''' <summary>
    ''' EffectiveDate is a required Date, so there is no way to send it as Nothing.
    ''' </summary>
    <OperationContract>
    Function GetFamilyFormulaAmountSummaries(ByVal FamilyID As Integer, EffectiveDate As Date) As List(Of FamilyFormulaAmountSummary)

    ''' <summary>
    ''' The result is a list of the same ABISearchFilter type the request carries.
    ''' GetSearchABIQualifiedParticipantsCount takes that type too, so one change to it alters three
    ''' message parts.
    ''' </summary>
    <OperationContract>
    Function GetAutomatedBenefitQualifiedSearch(ByVal filter As ABISearchFilter) As List(Of ABISearchFilter)

    <OperationContract>
    Function GetSearchABIQualifiedParticipantsCount(ByVal filter As ABISearchFilter) As Integer

    ''' <summary>
    ''' ParticipationMonthID comes first here, while GetRebateAmountByParticipationMonth puts
    ''' StateAgencyID first. Passing 5 and 12 here means month 5 and agency 12. The same pair sent
    ''' to the rebate operation means agency 5 and month 12.
    ''' </summary>
    <OperationContract>
    Function GetTotalFIRedemptionPaidAmount(ByVal ParticipationMonthID As Integer, ByVal StateAgencyID As Integer) As Decimal

    ''' <summary>
    ''' Only stateAgencyID is sent. The months present in the result are chosen by the service, not
    ''' by a date range from the caller.
    ''' </summary>
    <OperationContract>
    Function GetMonthlyFIRedemptionPaidAmount(ByVal stateAgencyID As Integer) As Dictionary(Of Date, Decimal)

    ''' <summary>
    ''' Note the order: StateAgencyID, then ParticipationMonthID.
    ''' </summary>
    <OperationContract>
    Function GetRebateAmountByParticipationMonth(ByVal StateAgencyID As Integer, ByVal ParticipationMonthID As Integer) As Decimal

    ''' <summary>
    ''' The four GetTotalFoodInstruments operations take participationMonthID first. The
    ''' CalculateEbt operations further down take stateAgencyID first, and both are Integers, so the
    ''' order has to be matched by hand or with named arguments.
    ''' </summary>
    <OperationContract>
    Function GetTotalFoodInstrumentsIssuedNotExpired(ByVal participationMonthID As Integer, ByVal stateAgencyID As Integer) As Integer

    <OperationContract>
    Function GetTotalFoodInstrumentsRedeemed(ByVal ParticipationMonthID As Integer, ByVal StateAgencyID As Integer) As Integer

    <OperationContract>
    Function GetTotalFoodInstrumentsVoided(ByVal ParticipationMonthID As Integer, ByVal StateAgencyID As Integer) As Integer

    <OperationContract>
    Function GetTotalFoodInstrumentsExpired(ByVal ParticipationMonthID As Integer, ByVal StateAgencyID As Integer) As Integer

    ''' <summary>
    ''' The result type is FarmersMarketIssuanceReturnObject, not the FoodIssuanceReturnObject that
    ''' the other issuance operations return.
    ''' </summary>
    <OperationContract>
    Function InsertFMFoodInstrumentAndParticipations(ByVal Participations As List(Of FarmersMarketFIAndParticipation)) As FarmersMarketIssuanceReturnObject

    ''' <summary>
    ''' Both parameters are Integers, with FSID first and MedicalDocumentationID second.
    ''' </summary>
    <OperationContract>
    Function GetFoodsubcategoryInMedicalDocumentationDetail(ByVal FSID As Integer, ByVal MedicalDocumentationID As Integer) As Integer

    ''' <summary>
    ''' The outcome is a single Boolean for the whole list, so the reply does not say which IDs were
    ''' affected.
    ''' </summary>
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

    ''' <summary>
    ''' This is keyed by IndividualID, not FamilyID. The Date? result can be Nothing.
    ''' </summary>
    <OperationContract>
    Function GetNextFoodIssuanceDate(ByVal IndividualID As Integer) As Date?

    ''' <summary>
    ''' The call is a request-reply Sub with a list, so nothing is returned beyond completion or a
    ''' fault.
    ''' </summary>
    <OperationContract>
    Sub SaveReplacementIssuanceParticipation(ByVal FoodInstrumentIDs As List(Of Integer))

    ''' <summary>
    ''' The work is driven by two Integers, and no result is returned.
    ''' </summary>
    <OperationContract>
    Sub CreateMonthlyTotalWicCategoryRecords(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer)

    ''' <summary>
    ''' The local agency, clinic, county and ZIP operations here all share StartDate, EndDate and a
    ''' Date-keyed Dictionary result. They differ only in the Integer ID they take.
    ''' </summary>
    <OperationContract>
    Function GetMonthlyParticipationCountByLocalAgency(ByVal LocalAgencyID As Integer, ByVal StartDate As Date, ByVal EndDate As Date) As Dictionary(Of Date, Integer)

    <OperationContract>
    Function GetMonthlyParticipationCountByClinic(ByVal ClinicID As Integer, ByVal StartDate As Date, ByVal EndDate As Date) As Dictionary(Of Date, Integer)

    <OperationContract>
    Function GetMonthlyParticipationCountByCounty(ByVal CountyID As Integer, ByVal StartDate As Date, ByVal EndDate As Date) As Dictionary(Of Date, Integer)

    ''' <summary>
    ''' The ZIP code travels as an Integer ZipCodeID, not as a String.
    ''' </summary>
    <OperationContract>
    Function GetMonthlyParticipationCountByZipCode(ByVal ZipCodeID As Integer, ByVal StartDate As Date, ByVal EndDate As Date) As Dictionary(Of Date, Integer)

    ''' <summary>
    ''' The parameter names, including MedcalDocQty, are element names in the request message.
    ''' Renaming any of them is a breaking contract change, even though it compiles on both
    ''' sides.
    ''' </summary>
    <OperationContract>
    Sub UpdateFoodListByFoodCategory(ByVal FoodClassificationID As Integer, ByVal FoodCategoryID As Integer, ByVal MaxQty As Decimal, ByVal MedcalDocQty As Decimal)

    ''' <summary>
    ''' EBTTransactionByVendorSearchCriteria is shared with
    ''' GetAllEBTTransactionDetailsForVendorView. A change to that type alters both requests.
    ''' </summary>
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

    ''' <summary>
    ''' A String code goes in and a non-nullable Integer comes out, the reverse direction from
    ''' lookups that take IDs.
    ''' </summary>
    <OperationContract>
    Function GetFoodCategoryID(ByVal FoodCategoryCode As String) As Integer

    ''' <summary>
    ''' voidReasonId, voidDate and voidinWIC travel once for the whole foodInstrumentIds list. A
    ''' single FoodIssuanceReturnObject comes back for the batch.
    ''' </summary>
    <OperationContract>
    Function VoidEBTFoodInstruments(ByVal DisconnectedServerID As Integer, ByVal selectedClinicId As Integer, ByVal foodInstrumentIds As List(Of Integer), ByVal voidReasonId As Integer, ByVal voidDate As Date, ByVal voidinWIC As Boolean) As FoodIssuanceReturnObject

    ''' <summary>
    ''' The six parameters are identical to VoidEBTFoodInstruments in order and type. The two
    ''' requests differ only by operation name.
    ''' </summary>
    <OperationContract>
    Function VoidFMEBTFoodInstruments(ByVal DisconnectedServerID As Integer, ByVal selectedClinicId As Integer, ByVal foodInstrumentIds As List(Of Integer), ByVal voidReasonId As Integer, ByVal voidDate As Date, ByVal voidinWIC As Boolean) As FoodIssuanceReturnObject

    ''' <summary>
    ''' MaxreqCount is an ordinary Integer parameter. The contract itself puts no range on it,
    ''' so zero and negative values can be sent.
    ''' </summary>
    <OperationContract>
    Function GetCardsAndCardHolders(ByVal WicID As String, ByVal cardNumber As String, ByVal MaxreqCount As Integer) As List(Of CardholderSearchResult)

    ''' <summary>
    ''' FISearchFilter is shared with GetFIDetailsPreviews and GetFISearchResultPage, so changing it
    ''' alters all three requests.
    ''' </summary>
    <OperationContract>
    Function GetFICount(ByVal filter As FISearchFilter) As Integer

    ''' <summary>
    ''' pageSize and recordCount are plain Integers with no range set by the contract.
    ''' sortFields can be sent as Nothing or as an empty list.
    ''' </summary>
    <OperationContract>
    Function GetFIDetailsPreviews(ByVal pageSize As Integer, ByVal recordCount As Integer, ByVal sortFields As List(Of SortDescription), ByVal filter As FISearchFilter) As Dictionary(Of Integer, String)

    ''' <summary>
    ''' YearEndCloseFilter is shared with GetYearEndClosePage.
    ''' </summary>
    <OperationContract>
    Function GetYearEndCloseRecordCount(ByVal filter As YearEndCloseFilter) As Integer

    <OperationContract>
    Function GetWasFoodInstrumentIssuedAsEBT(ByVal FoodInstrumentID As Integer) As Boolean

    ''' <summary>
    ''' This has the same Date-in, Integer-keyed Dictionary-out shape as
    ''' GetAverageFoodInstrumentPrices.
    ''' </summary>
    <OperationContract>
    Function GetAverageFoodPricesByCategory(ByVal effectiveDate As Date) As Dictionary(Of Integer, Decimal)

    ''' <summary>
    ''' The reply always holds a Date. GetCurrentMonthFoodInstrumentLastUseDateByFamilyID returns
    ''' Date? and can answer Nothing.
    ''' </summary>
    <OperationContract>
    Function GetFoodLastUseDateForFamily(ByVal FamilyID As Integer) As Date

    <OperationContract>
    Function CheckifFoodInstrumentcontainsFailureVoidTransaction(ByVal foodInstrumentId As Integer) As Boolean

    ''' <summary>
    ''' FoodCategoryID comes first and FoodClassificationID second. Both are Integers, so swapped
    ''' arguments compile.
    ''' </summary>
    <OperationContract>
    Function GetMaximumFoodQuantityByCategory(ByVal FoodCategoryID As Integer, ByVal FoodClassificationID As Integer) As Decimal

    <OperationContract>
    Function GetParticipationIdbyDelayedSignatureParticipationId(ByVal delayedSignatureparticipationId As Integer) As Integer

    ''' <summary>
    ''' The parameter is named id. Its lowercase name is the element name in the request.
    ''' </summary>
    <OperationContract>
    Function DeleteFarmersMarketRedemptionPeriod(id As Integer) As Boolean

    ''' <summary>
    ''' The input list is sent ByVal, so the caller's list is not changed. The result arrives as a
    ''' separate List(Of Integer).
    ''' </summary>
    <OperationContract>
    Function FindFoodInstrumentsIssuedFromInventory(ByVal FoodInstrumentIDList As List(Of Integer)) As List(Of Integer)

    ''' <summary>
    ''' Both type ID lookups here take no parameter and return a non-nullable Integer.
    ''' </summary>
    <OperationContract>
    Function GetForcePayInstrumentTypeId() As Integer

    <OperationContract>
    Function GetManualTemplateFoodInstrumentTypeId() As Integer

    <OperationContract>
    Function GetFoodInstrumentIDListWithFailedEBTVoidTransactions(ByVal FoodInstrumentIDList As List(Of Integer)) As List(Of Integer)

    ''' <summary>
    ''' PeerGroupID comes first and FoodSubCatID second. GetFoodSubCatsAvailableOnPriceSurvey takes
    ''' the same PeerGroupID alone.
    ''' </summary>
    <OperationContract>
    Function IsFoodSubCatRequiredOnPriceSurvey(ByVal PeerGroupID As Integer, ByVal FoodSubCatID As Integer) As Boolean

    ''' <summary>
    ''' Both inputs are Integers, IndividualID then ParticipationMonthID.
    ''' </summary>
    <OperationContract>
    Function DidIndividualParticipate(ByVal IndividualID As Integer, ByVal ParticipationMonthID As Integer) As Boolean

    <OperationContract>
    Function GetIssuedOrPreviouslyIssuedFoodInstrumentCount(ByVal FamilyID As Integer) As Integer

    ''' <summary>
    ''' A whole list of individuals collapses into one Boolean, so the reply does not say which
    ''' individual matched.
    ''' </summary>
    <OperationContract>
    Function HasBenefitsIssuedForSelectedIndividualsForFutureMonths(ByVal SelectedIndividuals As List(Of Integer)) As Boolean

    ''' <summary>
    ''' The return type FamilyIssuanceDay is a list element type. GetIndividualsFutureIssuanceStatus
    ''' takes FamilyIssuanceDay separately as an Integer? value.
    ''' </summary>
    <OperationContract>
    Function GetFamilyIssuanceDays(ByVal FamilyID As Integer) As List(Of FamilyIssuanceDay)

    ''' <summary>
    ''' The return is a non-nullable Integer, so there is no Nothing case for an unmatched
    ''' ComputerName. Callers get some Integer every time.
    ''' </summary>
    <OperationContract>
    Function GetDisconnectedServer(ByVal ComputerName As String) As Integer

    ''' <summary>
    ''' MACAddress is a plain String. The contract enforces no format on it.
    ''' </summary>
    <OperationContract>
    Function UpdateDisconnectedServerOnClinicsCheckOut(ByVal MACAddress As String, ByVal ClinicsIDs As List(Of Integer)) As Boolean

    ''' <summary>
    ''' Integer IDs go in and out, so the reply returns IDs rather than objects.
    ''' </summary>
    <OperationContract>
    Function GetIndividualIDListWithDelayedSignatures(ByVal IndividualIDList As List(Of Integer)) As List(Of Integer)

    ''' <summary>
    ''' A single FoodIssuanceParameter is sent, unlike Issuance, which takes a list of them.
    ''' </summary>
    <OperationContract>
    Function MatchPendingManualFoodInstrumentsToParticipants(Parameter As FoodIssuanceParameter) As FoodIssuanceReturnObject

    <OperationContract>
    Function GetDelayedSignatureFoodInstrumentIDListIssuedFromInventory(ByVal ClinicID As Integer) As List(Of Integer)

    ''' <summary>
    ''' The Decimal result travels alone. CheckCount is an Integer with no range set here.
    ''' </summary>
    <OperationContract>
    Function UpdateFoodInstrumentConsignmentByServerID(ServerID As Integer, ByVal CheckCount As Integer) As Decimal

    <OperationContract>
    Function GetNumberOfPreviousMidMonthIssuanceOperations(FamilyID As Integer) As Integer

    ''' <summary>
    ''' This is keyed by IndividualID, while the operation above is keyed by FamilyID.
    ''' </summary>
    <OperationContract>
    Function GetNumberOfPreviousMidMonthIssuanceOperationsForFosterKid(IndividualID As Integer) As Integer

    ''' <summary>
    ''' The result is a String, and it can be Nothing.
    ''' </summary>
    <OperationContract>
    Function GetReturnedFoodSubCategoryDescription(InventoryTransactionID As Integer) As String

    <OperationContract>
    Function GetFoodInstrumentIDListAssociatedToInventoryWithSignaturePending(ByVal ClinicID As Integer) As List(Of Integer)

    <OperationContract>
    Function GetFoodInstrumentIDListAssociatedToCAPWarehouseWithSignaturePending(ByVal ClinicID As Integer) As List(Of Integer)

    ''' <summary>
    ''' The three Find operations here share the same List(Of Integer) in and List(Of Integer) out
    ''' shape. Only the operation name sets which association is checked.
    ''' </summary>
    <OperationContract>
    Function FindFoodInstrumentIDListAssociatedToInventory(ByVal FoodInstrumentIDList As List(Of Integer)) As List(Of Integer)

    <OperationContract>
    Function FindFoodInstrumentIDListAssociatedToCAPWarehouse(ByVal FoodInstrumentIDList As List(Of Integer)) As List(Of Integer)

    <OperationContract>
    Function FindFoodInstrumentIDListAssociatedToInventoryOrCAPWarehouse(ByVal FoodInstrumentIDList As List(Of Integer)) As List(Of Integer)

    ''' <summary>
    ''' This one has no ServerID, unlike UpdateFoodInstrumentConsignmentByServerID. Otherwise it has
    ''' the same CheckCount parameter and Decimal result.
    ''' </summary>
    <OperationContract>
    Function UpdateFoodInstrumentConsignment(ByVal CheckCount As Integer) As Decimal

    ''' <summary>
    ''' No input is sent, and only a Boolean comes back. ReprocessEBTFailuresByFailureLogID handles
    ''' a single log entry and returns a String.
    ''' </summary>
    <OperationContract>
    Function ReprocessEbtFailures() As Boolean

    ''' <summary>
    ''' The enum travels by member name. Both sides need matching members, or deserialization
    ''' fails for a value one side does not know.
    ''' </summary>
    <OperationContract>
    Function ReprocessEBTFailuresByFailureLogID(ByVal FailureLogID As Integer, ByVal EBTActivityMessageType As EBTActivityMessageTypeEnum) As String

    ''' <summary>
    ''' FamilyID and FamilyWICID are an Integer and a String. The foster child variant takes
    ''' FosterIndividualID and a String ParticipantID instead.
    ''' </summary>
    <OperationContract>
    Function GetEBTCurrentMonthBenefitBalance(ByVal FamilyID As Integer, ByVal FamilyWICID As String) As List(Of FoodIssuanceAggregation)

    ''' <summary>
    ''' ServerID comes first and FoodInstrumentID second, and a Decimal is returned.
    ''' </summary>
    <OperationContract>
    Function CorrectErrorInUniqueIssuanceID(ByVal ServerID As Integer, ByVal FoodInstrumentID As Integer) As Decimal

    <OperationContract>
    Function DeterminePreviousEBTIssuanceFailures(ByVal FoodInstrumentIDList As List(Of Integer)) As List(Of Integer)

    ''' <summary>
    ''' FamilyID is a single Integer, and IndividualIDs is a list. One Decimal total covers them
    ''' all.
    ''' </summary>
    <OperationContract>
    Function CalculateTotalFoodCostInIndividualsMostRecentCertification(ByVal FamilyID As Integer, ByVal IndividualIDs As List(Of Integer)) As Decimal

    ''' <summary>
    ''' The five CalculateEbt operations take stateAgencyID first and participationMonthID second.
    ''' </summary>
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

    ''' <summary>
    ''' IsPosted is a required Boolean, and the Decimal result is non-nullable.
    ''' </summary>
    <OperationContract>
    Function CalculatePreviousEBTOverridePayment(EBTRedemptionTransactionDetailID As Integer, IsPosted As Boolean) As Decimal

    ''' <summary>
    ''' This parameterless Boolean call is request-reply. The caller stays blocked until it finishes
    ''' or the client timeout ends it. AutoBenefitsProcess and ReconcileEBTRedemptions have the same
    ''' shape.
    ''' </summary>
    <OperationContract>
    Function ReconcileEBTBenefitActivity() As Boolean

    <OperationContract>
    Function AutoBenefitsProcess() As Boolean

    ''' <summary>
    ''' The list of IDs arrives as a List, so repeats are not merged by the contract.
    ''' </summary>
    <OperationContract>
    Function SaveEBTRedemptionDiscrepancyDismissals(ListOfDiscrepancyIDs As List(Of Integer)) As Boolean

    ''' <summary>
    ''' All three filters are nullable and can each be sent as Nothing independently.
    ''' </summary>
    <OperationContract>
    Function SearchOverridePayments(ByVal StartDate As Date?, ByVal EndDate As Date?, ByVal VendorID As Integer?) As List(Of EBTRedemptionOverridePayment)

    <OperationContract>
    Function ReconcileEBTRedemptions() As Boolean

    ''' <summary>
    ''' Each result pairs an Integer with a Date by position. A List of Tuples, unlike a Dictionary,
    ''' can hold the same Integer in several entries.
    ''' </summary>
    <OperationContract>
    Function GetCurrentParticipationMonthFDTUList(ByVal IndividualIDList As List(Of Integer)) As List(Of Tuple(Of Integer, Date))

    ''' <summary>
    ''' FosterIndividualID is an Integer and ParticipantID is a String. The result type matches
    ''' GetEBTCurrentMonthBenefitBalance.
    ''' </summary>
    <OperationContract>
    Function GetFosterChildEBTCurrentMonthBenefitBalance(ByVal FosterIndividualID As Integer, ByVal ParticipantID As String) As List(Of FoodIssuanceAggregation)

    ''' <summary>
    ''' The three agency and clinic IDs are nullable and can be sent as Nothing, while StartDate
    ''' and EndDate always carry a value.
    ''' </summary>
    <OperationContract>
    Function GetIssuedFormulaFromInventoryOrWarehouse(ByVal ClinicID As Integer?, ByVal LocalAgencyID As Integer?, ByVal StateAgencyID As Integer?, ByVal WICFamilyID As String, ByVal StartDate As Date, ByVal EndDate As Date, ByVal IncludeFormulaWarehouseInSearch As Boolean) As List(Of FormulaIssued)

    ''' <summary>
    ''' EBTResponseMessage is the reply type shared by most of the card operations that follow. A
    ''' change to it alters all their replies.
    ''' </summary>
    <OperationContract>
    Function IssueEBTCard(ByVal request As EBTCardIssuanceRequest) As EBTResponseMessage

    ''' <summary>
    ''' EBTUpdateCardStatusRequest is also the request type of DeactivateEBTCardLocalOnly and
    ''' UpdateEBTFarmersMarketCardStatus.
    ''' </summary>
    <OperationContract>
    Function UpdateEBTCardStatus(ByVal request As EBTUpdateCardStatusRequest) As EBTResponseMessage

    ''' <summary>
    ''' This takes the same request type as UpdateEBTCardStatus but returns an Integer instead of an
    ''' EBTResponseMessage.
    ''' </summary>
    <OperationContract>
    Function DeactivateEBTCardLocalOnly(ByVal request As EBTUpdateCardStatusRequest) As Integer

    <OperationContract>
    Function UpdateEBTFarmersMarketCardStatus(ByVal request As EBTUpdateCardStatusRequest) As EBTResponseMessage

    ''' <summary>
    ''' EBTCardReplacementRequest is shared with ReplaceEBTFarmersMarketCard.
    ''' </summary>
    <OperationContract>
    Function ReplaceEBTCard(ByVal request As EBTCardReplacementRequest) As EBTResponseMessage

    <OperationContract>
    Function ReplaceEBTFarmersMarketCard(ByVal request As EBTCardReplacementRequest) As EBTResponseMessage

    <OperationContract>
    Function UnlockEBTCardPIN(ByVal request As EBTUnlockPINRequest) As EBTResponseMessage

    ''' <summary>
    ''' EBTCardIssuanceFilter is shared with GetFarmersMarketCardIssuances. The two return different
    ''' response types.
    ''' </summary>
    <OperationContract>
    Function GetCardIssuances(ByVal request As EBTCardIssuanceFilter) As EBTCardIssuanceSearchResponse

    <OperationContract>
    Function GetFarmersMarketCardIssuances(ByVal request As EBTCardIssuanceFilter) As EBTFarmersMarketCardIssuanceSearchResponse

    ''' <summary>
    ''' The request type EBTUpdateEBARequest is the type that CreateNewEBTUpdateEBARequest returns,
    ''' so its result can be passed here.
    ''' </summary>
    <OperationContract>
    Function CreateOrUpdateEBA(ByVal request As EBTUpdateEBARequest) As EBTResponseMessage

    ''' <summary>
    ''' EBTUpdateCertificationResponse is also returned by InactivateEBA and ReactivateEBA.
    ''' </summary>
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

    ''' <summary>
    ''' No input is sent, and the Boolean is the only result.
    ''' </summary>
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

    ''' <summary>
    ''' FoodInstrumentSearchFilter is used only by this operation in the contract.
    ''' </summary>
    <OperationContract>
    Function SearchForIndividualToFoodInstruments(ByVal filter As FoodInstrumentSearchFilter) As List(Of IndividualToFoodInstrumentSearchResult)

    ''' <summary>
    ''' AddFoodPurchaseSize is a Sub, so no new ID comes back. UpdateFoodPurchaseSize returns an
    ''' Integer, and DeleteFoodPurchaseSize takes the whole FoodPurchaseSize object.
    ''' </summary>
    <OperationContract>
    Sub AddFoodPurchaseSize(ByVal FoodPurchaseSize As FoodPurchaseSize, ByVal FoodSubcategoryID As Integer)

    ''' <summary>
    ''' The verification object is sent ByVal, and the Sub returns nothing. Values the service sets
    ''' on it do not reach the caller.
    ''' </summary>
    <OperationContract>
    Sub AddMedicaidVerification(ByVal verification As MedicaidVerification)

    ''' <summary>
    ''' MaximumQuantityPerFIID is an Integer? and can be sent as Nothing. FoodDistributionRuleID is
    ''' always required.
    ''' </summary>
    <OperationContract>
    Function AddOrGetFoodDistributionRuleMaximumQuantityPerFI(ByVal FoodDistributionRuleID As Integer, ByVal MaximumQuantityPerFIID As Integer?) As FoodDistributionRuleMaximumQuantityPerFI

    ''' <summary>
    ''' The reply carries a separate copy of EBTBenefitActivityFile. The caller's original instance
    ''' is not updated, so values the service sets are seen only in the returned object.
    ''' </summary>
    <OperationContract>
    Function AddOrUpdateEBTBenefitActivityFile(ByVal EBTBenefitActivityFile As EBTBenefitActivityFile) As EBTBenefitActivityFile

    ''' <summary>
    ''' EBTVoidDetailIDs is ByRef. The caller's list goes out in the request, and the variable is
    ''' replaced by the list in the reply, which can be Nothing. The Integer result travels beside
    ''' it.
    ''' </summary>
    <OperationContract>
    Function AddOrUpdateEBTVoid(ByVal EBTVoid As EBTVoid, ByRef EBTVoidDetailIDs As List(Of Integer)) As Integer

    ''' <summary>
    ''' The instrument object is ByVal. Values come back only through the four ByRef parameters and
    ''' the Boolean: an Integer ID, a Decimal SerialNumber and two Integer lists.
    ''' </summary>
    <OperationContract>
    Function AddOrUpdateFarmersMarketFoodInstrument(ByVal FarmersMarketFoodInstrument As FarmersMarketFoodInstrument, ByRef ID As Integer, ByRef SerialNumber As Decimal, ByRef FarmersMarketFoodInstrumentParticipationIDs As List(Of Integer), ByRef FarmersMarketParticipationIDs As List(Of Integer)) As Boolean

    ''' <summary>
    ''' FoodClassificationID and FoodSubcategoryID are both Integers after the Food object. Their
    ''' order is the only thing that tells them apart.
    ''' </summary>
    <OperationContract>
    Function AddOrUpdateFood(ByVal Food As Food, ByVal FoodClassificationID As Integer, ByVal FoodSubcategoryID As Integer) As Integer

    <OperationContract>
    Function AddOrUpdateFoodCategory(ByVal FoodCategory As FoodCategory) As Integer

    <OperationContract>
    Function AddOrUpdateFoodClassification(ByVal FoodClassification As FoodClassification) As Integer

    <OperationContract>
    Function AddOrUpdateFoodDistributionRuleMaximumQuantityPerFI(ByVal FoodDistributionRuleMaximumQuantityPerFI As FoodDistributionRuleMaximumQuantityPerFI) As Integer

    ''' <summary>
    ''' This Sub returns its results only through five ByRef parameters: an Integer ID, a Decimal
    ''' SerialNumber and three Integer lists. The FoodInstrument itself is ByVal.
    ''' </summary>
    <OperationContract>
    Sub AddOrUpdateFoodInstrumentByServerID(ByVal ServerID As Integer, ByVal FoodInstrument As FoodInstrument, ByRef ID As Integer, ByRef SerialNumber As Decimal, ByRef FoodInstrumentParticipationIDList As List(Of Integer), ByRef ParticipationIDList As List(Of Integer), ByRef FoodInstrumentDetailIDList As List(Of Integer))

    <OperationContract>
    Function AddOrUpdateFoodSubcategory(ByVal FoodSubcategory As FoodSubcategory, ByVal FoodCategoryID As Integer) As Integer

    <OperationContract>
    Function AddOrUpdateFoodSubcategoryProduct(ByVal FoodSubcategoryProduct As FoodSubcategoryProduct) As Integer

    <OperationContract>
    Function AddOrUpdateFormulaInventoryFoodInstrument(ByVal FormulaInventoryFoodInstrument As FormulaInventoryFoodInstrument) As Integer

    <OperationContract>
    Function AddOrUpdateFormulaorder(ByVal FormulaOrder As FormulaOrder) As Integer

    ''' <summary>
    ''' The MedicalDocumentationDetailIDs list travels in both directions. The Integer result is a
    ''' separate value.
    ''' </summary>
    <OperationContract>
    Function AddOrUpdateMedicalDocumentation(ByVal MedicalDocumentation As MedicalDocumentation, ByRef MedicalDocumentationDetailIDs As List(Of Integer)) As Integer

    ''' <summary>
    ''' A whole list of details goes in, but a single Integer comes out.
    ''' </summary>
    <OperationContract>
    Function AddOrUpdateMedicalDocumentationDetails(ByVal MedicalDocumentationDetails As List(Of MedicalDocumentationDetail)) As Integer

    ''' <summary>
    ''' The rules are ByVal, so values the service assigns to them are not copied back. Only the
    ''' returned Integer list carries results.
    ''' </summary>
    <OperationContract>
    Function AddOrUpdateNteUpcRules(ByVal rules As List(Of NTEFoodCatSubcatUPCRule)) As List(Of Integer)

    ''' <summary>
    ''' This Sub has the same list type as SavePricingTierList, which returns a Boolean.
    ''' </summary>
    <OperationContract>
    Sub AddOrUpdatePricingTiers(ByVal tiers As List(Of FoodSubcategoryPricingTier))

    <OperationContract>
    Function AddOrUpdateProrationType(ByVal ProrationType As ProrationType) As Integer

    <OperationContract>
    Function AddOrUpdateStateEligibility(ByVal StateRules As FarmersMarketStateEligibility) As Integer

    <OperationContract>
    Function AddOrUpdateUpc(ByVal Upc As UPC) As Integer

    ''' <summary>
    ''' The UpcID travels beside the authorization object as a separate Integer. Nothing in the
    ''' contract checks it against the object's own fields.
    ''' </summary>
    <OperationContract>
    Function AddOrUpdateUpcAuthorization(ByVal Authorization As UpcAuthorization, ByVal UpcID As Integer) As Integer

    <OperationContract>
    Function AddOrUpdateUpcNutritionAssessmentAnswer(ByVal NutritionAssessmentAnswer As UpcNutritionAssessmentAnswer, ByVal UpcID As Integer) As Integer

    ''' <summary>
    ''' An IList of answers and a separate List of UpcIDs travel side by side. The contract does not
    ''' tie their lengths or orders together.
    ''' </summary>
    <OperationContract>
    Function AddOrUpdateUpcNutritionAssessmentAnswers(ByVal NutritionAssessmentAnswers As IList(Of UpcNutritionAssessmentAnswer), ByVal UpcIDs As List(Of Integer)) As List(Of Integer)

    <OperationContract>
    Function AddOrUpdateUpcNutritionAssessmentQuestion(ByVal NutritionAssessmentQuestion As UpcNutritionAssessmentQuestion, ByVal FoodCategoryID As Integer) As Integer

    ''' <summary>
    ''' Questions and FoodCategoryIDs are two independent collections, matched only by position if
    ''' at all.
    ''' </summary>
    <OperationContract>
    Function AddOrUpdateUpcNutritionAssessmentQuestions(ByVal NutritionAssessmentQuestions As IList(Of UpcNutritionAssessmentQuestion), ByVal FoodCategoryIDs As List(Of Integer)) As List(Of Integer)

    <OperationContract>
    Function AddOrUpdateUpcWholesalePrice(ByVal WholesalePrice As UpcWholesalePrice, ByVal UpcID As Integer) As Integer

    ''' <summary>
    ''' Two separate objects are sent, a ReturnedFormula and a MidMonthIssuedFormula. The reply is
    ''' one Integer.
    ''' </summary>
    <OperationContract>
    Function AddReturnedFormula(ByVal ReturnedFormula As ReturnedFormula, ByVal MidMonthIssuedFormula As MidMonthIssuedFormula) As Integer

    <OperationContract>
    Function AddorUpdateFoodInstrumentForcePay(ByVal FoodInstrumentForcePay As FoodInstrumentForcePay) As Integer

    ''' <summary>
    ''' A List of Food objects goes in and a List(Of Integer) comes out.
    ''' </summary>
    <OperationContract>
    Function AddorUpdateFoodList(ByVal FoodList As List(Of Food)) As List(Of Integer)

    ''' <summary>
    ''' Whole objects, not IDs, are sent, so every member of each object is serialized into the
    ''' request.
    ''' </summary>
    <OperationContract>
    Function DeleteDSFMParticipationstoFMFIs(ByVal DsFMPartToFMFIs As List(Of DelayedSignatureFMFoodInstrumentFMParticipation)) As Boolean

    <OperationContract>
    Function DeleteEBTRedemptionOverride(ByVal EBTRedemptionOverrideItem As EBTRedemptionOverride) As Boolean

    ''' <summary>
    ''' This deletes by full FarmersMarketFoodInstrument objects. The whole list is serialized into
    ''' the request.
    ''' </summary>
    <OperationContract>
    Function DeleteFMFoodinstruments(ByVal FIs As List(Of FarmersMarketFoodInstrument)) As Boolean

    <OperationContract>
    Function DeleteFoodInstrumentDetailsList(ByVal FoodInstrumentDetailsList As List(Of FoodInstrumentDetail)) As Boolean

    <OperationContract>
    Sub DeleteFoodPurchaseSize(ByVal FoodPurchaseSize As FoodPurchaseSize)

    ''' <summary>
    ''' DeleteNteUpcRule takes one rule, and DeleteNteUpcRules takes a list. Both are Subs with no
    ''' result.
    ''' </summary>
    <OperationContract>
    Sub DeleteNteUpcRule(ByVal rule As NTEFoodCatSubcatUPCRule)

    <OperationContract>
    Sub DeleteNteUpcRules(ByVal rules As List(Of NTEFoodCatSubcatUPCRule))

    ''' <summary>
    ''' Unlike the rule deletions above, this deletion returns a Boolean.
    ''' </summary>
    <OperationContract>
    Function DeletePricingTier(ByVal PricingTier As FoodSubcategoryPricingTier) As Boolean

    ''' <summary>
    ''' The result is a FarmersMarketSeason object, so the reply can carry Nothing.
    ''' </summary>
    <OperationContract>
    Function DetermineIfClinicIsInAFarmersMarketSeason(ByVal ClinicID As Integer) As FarmersMarketSeason

    <OperationContract>
    Function FindUpcs(ByVal filter As UpcSearchFilter) As List(Of UPC)

    ''' <summary>
    ''' Both objects travel in full, and the result is a String that can be Nothing.
    ''' </summary>
    <OperationContract>
    Function FoodCommunicationMailMerge(ByVal CommunicationQueue As CommunicationQueue, ByVal CommunicationTemplate As CommunicationTemplate) As String

    ''' <summary>
    ''' IsEBTEnabled is a required Boolean, and the result comes back as a String.
    ''' </summary>
    <OperationContract>
    Function GenerateFoodInstrumentForComplianceBuyByServerID(ByVal ServerID As Integer, ByVal FoodInstruments As List(Of FoodInstrument), ByVal IsEBTEnabled As Boolean) As String

    ''' <summary>
    ''' AsOfDate is required here. GetAllMedicalDocumentations takes only IndividualID, with no
    ''' date.
    ''' </summary>
    <OperationContract>
    Function GetActiveMedicalDocumentations(ByVal IndividualID As Integer, ByVal AsOfDate As Date) As List(Of MedicalDocumentation)

    <OperationContract>
    Function GetAllDelayedSignatureFarmersMarketFoodInstruments(ByVal ClinicID As Integer) As List(Of FarmersMarketFoodInstrument)

    <OperationContract>
    Function GetAllDelayedSignatureFoodInstruments(ByVal ClinicID As Integer) As List(Of FoodInstrument)

    ''' <summary>
    ''' No filter is passed, so every request the service returns travels in one reply. Its size
    ''' counts against the binding's message size limit.
    ''' </summary>
    <OperationContract>
    Function GetAllEBTACHPaymentsRequest() As List(Of EBTACHPaymentRequest)

    ''' <summary>
    ''' FamilyID and IndividualID are both Integers, in that order.
    ''' </summary>
    <OperationContract>
    Function GetAllEBTActivityHistoryforFamily(ByVal FamilyID As Integer, ByVal IndividualID As Integer) As List(Of EBTActivityHistory)

    ''' <summary>
    ''' StartDate and EndDate are DateTime? and can each be Nothing. ClinicID is always required.
    ''' </summary>
    <OperationContract>
    Function GetAllEBTTransactionDetailsForClinicView(ByVal StartDate As DateTime?, ByVal EndDate As DateTime?, ByVal ClinicID As Integer) As List(Of JournalTransactionHistory)

    <OperationContract>
    Function GetAllEBTTransactionDetailsForVendorView(ByVal Criteria As EBTTransactionByVendorSearchCriteria) As List(Of JournalTransactionHistory)

    ''' <summary>
    ''' The element type comes from Lookup, so changes to Lookup.FIVoidReason alter this reply.
    ''' </summary>
    <OperationContract>
    Function GetAllFIVoidReasons() As List(Of Lookup.FIVoidReason)

    <OperationContract>
    Function GetAllFarmersMarketCategoriesEligibility() As List(Of FarmersMarketCategoryEligibility)

    ''' <summary>
    ''' A ClinicID is sent, but no year, so the caller cannot choose which year applies.
    ''' </summary>
    <OperationContract>
    Function GetAllFarmersMarketCategoryEligibilitiesForCurrentYear(ByVal ClinicID As Integer) As List(Of FarmersMarketCategoryEligibility)

    ''' <summary>
    ''' The serial numbers are non-nullable Long values, the printed dates are Date? and
    ''' CurrentFamilyID is a String beside the Integer FamilyID.
    ''' </summary>
    <OperationContract>
    Function GetAllFarmersMarketFoodInstrumentsBySearchCriteria(ByVal FamilyID As Integer, ByVal SerialNumber As Long, ByVal StartingSerialNumber As Long, ByVal EndingSerialNumber As Long, ByVal StartingPrintedDate As Date?, ByVal EndingPrintedDate As Date?, ByVal CurrentFamilyID As String) As List(Of FarmersMarketFoodInstrument)

    <OperationContract>
    Function GetAllFarmersMarketRedemptionPeriods() As List(Of FarmersMarketRedemptionPeriod)

    <OperationContract>
    Function GetAllFarmersMarketSeasons() As List(Of FarmersMarketSeason)

    <OperationContract>
    Function GetAllFoodCategories() As List(Of FoodCategory)

    <OperationContract>
    Function GetAllFoodClassifications() As List(Of FoodClassification)

    <OperationContract>
    Function GetAllFoodInstrumentParticipantsForCurrentMonth(ByVal FoodInstrumentIDs As List(Of Integer)) As List(Of Individual)

    ''' <summary>
    ''' The serial numbers here are Integer?, unlike the Long and Decimal serial numbers elsewhere.
    ''' Each can be Nothing, while FamilyID is always sent.
    ''' </summary>
    <OperationContract>
    Function GetAllFoodInstrumentsBySearchCriteria(ByVal FamilyID As Integer, ByVal SerialNumber As Integer?, ByVal StartingSerialNumber As Integer?, ByVal EndingSerialNumber As Integer?, ByVal StartingPrintedDate As DateTime?, ByVal EndingPrintedDate As DateTime?) As List(Of FoodInstrument)

    <OperationContract>
    Function GetAllFoodManufacturers() As List(Of Manufacturer)

    <OperationContract>
    Function GetAllFoodSubcategories() As List(Of FoodSubcategory)

    ''' <summary>
    ''' Item1 of each outer Tuple is a Certification, and Item2 is a list of Tuples. In those, Item1
    ''' is a FoodInstrument and Item2 is a Signature, all read by position.
    ''' </summary>
    <OperationContract>
    Function GetAllIndividualsFoodInstrumentIssuancesByCertificationDateRangeAndClinicIDList(ByVal StartDate As Date, ByVal EndDate As Date, ByVal ClinicIDs As List(Of Integer)) As List(Of Tuple(Of Certification, List(Of Tuple(Of FoodInstrument, Signature))))

    <OperationContract>
    Function GetAllMedicalDocumentations(ByVal IndividualID As Integer) As List(Of MedicalDocumentation)

    ''' <summary>
    ''' Values are whole MonthEndClose objects keyed by Date. A lookup needs the exact Date value,
    ''' time part included.
    ''' </summary>
    <OperationContract>
    Function GetAllMonthlyTotalsByMonth(ByVal StateAgencyID As Integer) As Dictionary(Of Date, MonthEndClose)

    ''' <summary>
    ''' IncludeDefaults is the only input, and it is required.
    ''' </summary>
    <OperationContract>
    Function GetAllPricingTiers(ByVal IncludeDefaults As Boolean) As List(Of FoodSubcategoryPricingTier)

    ''' <summary>
    ''' ManufacturerID, StartDate and EndDate can each be Nothing, while IsForForecastModeling
    ''' always carries a value.
    ''' </summary>
    <OperationContract>
    Function GetAllRebateContracts(ByVal ManufacturerID As Integer?, ByVal StartDate As Date?, ByVal EndDate As Date?, ByVal IsForForecastModeling As Boolean) As List(Of RebateContract)

    <OperationContract>
    Function GetAllUpcNutritionAssessmentQuestions() As List(Of UpcNutritionAssessmentQuestion)

    <OperationContract>
    Function GetAllUpcsNotCashValue() As List(Of UPC)

    <OperationContract>
    Function GetAllUpcsWithAuthorization() As List(Of UPC)

    <OperationContract>
    Function GetAlternatingQuantitiesByFoodClassificationID(ByVal FoodClassificationID As Integer) As List(Of FoodAlternatingQuantity)

    <OperationContract>
    Function GetAvailableMonthsforCurrentYear() As List(Of ParticipationMonth)

    ''' <summary>
    ''' Item1 and Item2 are both Byte arrays, told apart only by position. Both travel in one reply,
    ''' so their combined size counts against the binding's message limit.
    ''' </summary>
    <OperationContract>
    Function GetCheckImage(ByVal FoodInstrument As FoodInstrument) As Tuple(Of Byte(), Byte())

    <OperationContract>
    Function GetCurrentFarmersMarketFoodInstrumentParticipations(ByVal FamilyID As Integer) As List(Of FarmersMarketParticipation)

    <OperationContract>
    Function GetCurrentFoodInstrumentParticipations(ByVal FamilyID As Integer) As List(Of Participation)

    ''' <summary>
    ''' Both IDs are required Integers, FamilyID first.
    ''' </summary>
    <OperationContract>
    Function GetCurrentMonthFoodInstrumentsByFamilyId(ByVal FamilyID As Integer, ByVal IndividualID As Integer) As List(Of FoodInstrument)

    <OperationContract>
    Function GetCurrentMonthFoodInstrumentsByFosterIndividualID(ByVal IndividualID As Integer) As List(Of FoodInstrument)

    <OperationContract>
    Function GetCurrentMonthVoidedDetails(ByVal FamilyID As Integer, ByVal IndividualID As Integer) As List(Of EBTVoidDetail)

    ''' <summary>
    ''' No parameter is sent, so the caller has no say in which month is current.
    ''' </summary>
    <OperationContract>
    Function GetCurrentParticipationMonth() As ParticipationMonth

    <OperationContract>
    Function GetCurrentParticipationMonthFoodPrescriptions(ByVal IndividualIDList As List(Of Integer)) As List(Of FoodPrescription)

    ''' <summary>
    ''' The name is used as it stands. FamilyID and ClinicID are both Integers in that order.
    ''' </summary>
    <OperationContract>
    Function GetDealyedSignatureFoodInstrumentsbyFamilyId(ByVal FamilyID As Integer, ByVal ClinicID As Integer) As List(Of FoodInstrument)

    <OperationContract>
    Function GetDelayedSignatureFarmersMarketFoodInstrumentParticipationsByClinicID(ByVal ClinicID As Integer) As List(Of DelayedSignatureFMFoodInstrumentFMParticipation)

    ''' <summary>
    ''' The farmers market form takes two Integers. The normal form below also takes a ClinicID.
    ''' </summary>
    <OperationContract>
    Function GetDelayedSignatureFarmersMarketFoodInstrumentParticipationsByFICreationStatusID(ByVal FamilyID As Integer, ByVal FICreationStatusID As Integer) As List(Of DelayedSignatureFMFoodInstrumentFMParticipation)

    <OperationContract>
    Function GetDelayedSignatureFarmersMarketFoodInstrumentParticipationsByFamilyID(ByVal FamilyID As Integer) As List(Of DelayedSignatureFMFoodInstrumentFMParticipation)

    <OperationContract>
    Function GetDelayedSignatureFarmersMarketFoodInstrumentParticipationsByIndividualID(ByVal IndividualID As Integer) As List(Of DelayedSignatureFMFoodInstrumentFMParticipation)

    <OperationContract>
    Function GetDelayedSignatureFoodInstrumentParticipationsByClinicID(ByVal ClinicID As Integer) As List(Of DelayedSignatureFoodInstrumentParticipation)

    ''' <summary>
    ''' FamilyID, FICreationStatusID and ClinicID are three Integers in that order. Swapping them
    ''' compiles.
    ''' </summary>
    <OperationContract>
    Function GetDelayedSignatureFoodInstrumentParticipationsByFICreationStatusID(ByVal FamilyID As Integer, ByVal FICreationStatusID As Integer, ByVal ClinicID As Integer) As List(Of DelayedSignatureFoodInstrumentParticipation)

    <OperationContract>
    Function GetDelayedSignatureFoodInstrumentParticipationsByFIIDList(ByVal FoodInstrumentIDList As List(Of Integer)) As List(Of DelayedSignatureFoodInstrumentParticipation)

    <OperationContract>
    Function GetDelayedSignatureFoodInstrumentParticipationsByFamilyID(ByVal FamilyID As Integer) As List(Of DelayedSignatureFoodInstrumentParticipation)

    <OperationContract>
    Function GetDelayedSignatureFoodInstrumentParticipationsByIndividualID(ByVal IndividualID As Integer) As List(Of DelayedSignatureFoodInstrumentParticipation)

    ''' <summary>
    ''' This takes a single FoodInstrumentID, while the ByFIIDList variant above takes a list.
    ''' </summary>
    <OperationContract>
    Function GetDelayedSignatureFoodInstrumenttoParticipationsbyFoodInstrumentId(ByVal FoodInstrumentID As Integer) As List(Of DelayedSignatureFoodInstrumentParticipation)

    ''' <summary>
    ''' Results come back only through the two ByRef lists. ParticipationMonth is sent in full as a
    ''' ByVal object.
    ''' </summary>
    <OperationContract>
    Sub GetEBTBenefitActivityDetails(ByRef FoodBenefitsIssued As List(Of CatHelper), ByRef FoodBenefitsVoided As List(Of CatHelper), ByVal ParticipationMonth As ParticipationMonth, ByVal StateAgencyID As Integer)

    <OperationContract>
    Function GetEBTBenefitActivitybyId(ByVal ID As Integer) As EBTBenefitActivity

    ''' <summary>
    ''' The parameter shape matches GetFoodBenefitDetails exactly: three ByRef CatHelper lists, then
    ''' ParticipationMonth and StateAgencyID.
    ''' </summary>
    <OperationContract>
    Sub GetEBTBenefitDetails(ByRef BenefitsIssued As List(Of CatHelper), ByRef BenefitsVoided As List(Of CatHelper), ByRef BenefitsRedeemed As List(Of CatHelper), ByVal ParticipationMonth As ParticipationMonth, ByVal StateAgencyID As Integer)

    ''' <summary>
    ''' StartDate and EndDate are required DateTime values. IncludeOutcomes is a required Boolean.
    ''' </summary>
    <OperationContract>
    Function GetEBTBenefitReconciliationExceptionsbyDateandOutcome(ByVal StartDate As DateTime, ByVal EndDate As DateTime, ByVal IncludeOutcomes As Boolean) As List(Of EBTBenefitReconciliationException)

    ''' <summary>
    ''' This returns one FoodInstrument. GetEBTFamilyAggregatedBenefitBalanceFIList takes the same
    ''' parameters and returns a list.
    ''' </summary>
    <OperationContract>
    Function GetEBTCurrentMonthAggregatedBenefitBalanceFoodInstrument(ByVal FamilyID As Integer, ByVal FamilyWICID As String) As FoodInstrument

    <OperationContract>
    Function GetEBTFamilyAggregatedBenefitBalanceFIList(ByVal FamilyID As Integer, ByVal FamilyWICID As String) As List(Of FoodInstrument)

    ''' <summary>
    ''' TakeThisMany and SkipThisMany are plain Integers with no range set. The filter has the same
    ''' type as the result elements.
    ''' </summary>
    <OperationContract>
    Function GetEBTRedemptionDiscrepancies(ByVal IncludeDismissed As Boolean, ByVal TakeThisMany As Integer, ByVal SkipThisMany As Integer, ByVal SortFields As List(Of SortDescription), ByVal Filter As EBTRedemptionDiscrepancySearchObject) As List(Of EBTRedemptionDiscrepancySearchObject)

    ''' <summary>
    ''' IncludeDismissed and Filter match the paged query above, so the count is computed over the
    ''' same inputs as the page.
    ''' </summary>
    <OperationContract>
    Function GetEBTRedemptionDiscrepancyCount(ByVal IncludeDismissed As Boolean, ByVal Filter As EBTRedemptionDiscrepancySearchObject) As Integer

    <OperationContract>
    Function GetEBTRedemptionTransactionByID(ByVal EBTRedemptionTransactionID As Integer) As EBTRedemptionTransaction

    <OperationContract>
    Function GetEBTRedemptionTransactionDetail(ByVal EBTRedemptionTransactionDetailID As Integer) As EBTRedemptionTransactionDetail

    ''' <summary>
    ''' Item1 is the transaction, and Item2 is a nested Tuple of three Strings. A caller reads those
    ''' as Item2.Item1, Item2.Item2 and Item2.Item3, by position only.
    ''' </summary>
    <OperationContract>
    Function GetEBTRedemptionTransactionDetails(ByVal EBTTransactionID As Integer) As Tuple(Of EBTRedemptionTransaction, Tuple(Of String, String, String))

    ''' <summary>
    ''' StartDate is nullable, but EndDate is not, so only the start can be sent as Nothing.
    ''' </summary>
    <OperationContract>
    Function GetEBTTransactionDetailsByPaidDate(ByVal StartDate As DateTime?, ByVal EndDate As DateTime) As List(Of EBTRedemptionTransactionDetail)

    <OperationContract>
    Function GetEBTVoidTransactionbyId(ByVal ID As Integer) As EBTVoidTransaction

    <OperationContract>
    Function GetEBTVoidbyId(ByVal ID As Integer) As EBTVoid

    ''' <summary>
    ''' StartRecord and RecordCount are plain Integers with no range set. SortFields can be Nothing
    ''' or empty.
    ''' </summary>
    <OperationContract>
    Function GetFISearchResultPage(ByVal StartRecord As Integer, ByVal RecordCount As Integer, ByVal SortFields As List(Of SortDescription), ByVal Filter As FISearchFilter) As List(Of FoodInstrumentSearchHelperClass)

    ''' <summary>
    ''' The return type comes from Lookup.
    ''' </summary>
    <OperationContract>
    Function GetFarmersMarketAgeCategory(ByVal FarmersMarketAgeCategoryID As Integer) As Lookup.FarmersMarketAgeCategory

    <OperationContract>
    Function GetFarmersMarketCategoryEligibilities(ByVal StateEligibilityID As Integer) As List(Of FarmersMarketCategoryEligibility)

    ''' <summary>
    ''' The three Integer? IDs can each be Nothing, and FMNPAccountNumber is a String.
    ''' </summary>
    <OperationContract>
    Function GetFarmersMarketEBANumber(ByVal ID As Integer?, ByVal FamilyID As Integer?, ByVal IndividualID As Integer?, ByVal FMNPAccountNumber As String) As List(Of FarmersMarketEBANumber)

    <OperationContract>
    Function GetFarmersMarketEBTRedemptionTransaction(ByVal IndividualID As Integer, ByVal FamilyID As Integer, ByVal StartDate As Date, ByVal EndDate As Date) As List(Of FarmersMarketEBTRedemptionTransaction)

    ''' <summary>
    ''' EBANumber is an Integer here. GetFarmersMarketFoodInstrumentsEBTByEBANumber takes it as a
    ''' String.
    ''' </summary>
    <OperationContract>
    Function GetFarmersMarketEBTRedemptionTransactionByEBAID(ByVal EBANumber As Integer) As List(Of FarmersMarketEBTRedemptionTransaction)

    <OperationContract>
    Function GetFarmersMarketEBTRedemptionTransactionByFoodInstrumentID(ByVal FoodInstrumentID As Integer, ByVal FamilyID As Integer, ByVal IndividualID As Integer) As List(Of FarmersMarketEBTRedemptionTransaction)

    ''' <summary>
    ''' SerialNumber is a Decimal, so its digits are sent exactly.
    ''' </summary>
    <OperationContract>
    Function GetFarmersMarketEBTRedemptionTransactionBySerialNumber(ByVal SerialNumber As Decimal) As List(Of FarmersMarketEBTRedemptionTransaction)

    ''' <summary>
    ''' This returns one instrument. GetFarmersMarketFoodInstrumentEBTBySerialNumber takes the same
    ''' Decimal and returns a list.
    ''' </summary>
    <OperationContract>
    Function GetFarmersMarketFoodInstrumentBySerialNumber(ByVal SerialNumber As Decimal) As FarmersMarketFoodInstrument

    <OperationContract>
    Function GetFarmersMarketFoodInstrumentEBTBySerialNumber(ByVal SerialNumber As Decimal) As List(Of FarmersMarketFoodInstrument)

    <OperationContract>
    Function GetFarmersMarketFoodInstrumentVoid(ByVal FarmersMarketFoodInstrumentID As Integer) As FarmersMarketFoodInstrumentVoid

    <OperationContract>
    Function GetFarmersMarketFoodInstrumentsByFamily(ByVal FamilyID As Integer) As List(Of FarmersMarketFoodInstrument)

    <OperationContract>
    Function GetFarmersMarketFoodInstrumentsByIndividualID(ByVal IndividualID As Integer) As List(Of FarmersMarketFoodInstrument)

    ''' <summary>
    ''' FromDate and ToDate are required. CurrentFamilyID is a String here, as in the other EBT
    ''' farmers market searches.
    ''' </summary>
    <OperationContract>
    Function GetFarmersMarketFoodInstrumentsEBTByDateRange(ByVal FromDate As DateTime, ByVal ToDate As DateTime, ByVal CurrentFamilyID As String) As List(Of FarmersMarketFoodInstrument)

    <OperationContract>
    Function GetFarmersMarketFoodInstrumentsEBTByEBANumber(ByVal EBANumber As String, ByVal CurrentFamilyID As String) As List(Of FarmersMarketFoodInstrument)

    ''' <summary>
    ''' FamilyID is a String in this operation, not an Integer.
    ''' </summary>
    <OperationContract>
    Function GetFarmersMarketFoodInstrumentsEBTByFamilyID(ByVal FamilyID As String, ByVal CurrentFamilyID As String) As List(Of FarmersMarketFoodInstrument)

    ''' <summary>
    ''' IndividualID is a String here as well.
    ''' </summary>
    <OperationContract>
    Function GetFarmersMarketFoodInstrumentsEBTByIndividualID(ByVal IndividualID As String, ByVal CurrentFamilyID As String) As List(Of FarmersMarketFoodInstrument)

    <OperationContract>
    Function GetFarmersMarketLocationEligibilities(ByVal StateEligibilityID As Integer) As List(Of FarmersMarketLocationEligibility)

    <OperationContract>
    Function GetFarmersMarketRedemptionPeriodsBySeasonID(ByVal SeasonID As Integer) As List(Of FarmersMarketRedemptionPeriod)

    <OperationContract>
    Function GetFarmersMarketSeason(ByVal SeasonID As Integer) As FarmersMarketSeason

    ''' <summary>
    ''' FiscalYearID comes first and StateAgencyID second. The CurrentYear variant below takes no
    ''' parameters.
    ''' </summary>
    <OperationContract>
    Function GetFarmersMarketStateEligibility(ByVal FiscalYearID As Integer, ByVal StateAgencyID As Integer) As FarmersMarketStateEligibility

    <OperationContract>
    Function GetFarmersMarketStateEligibilityforCurrentYear() As FarmersMarketStateEligibility

    <OperationContract>
    Function GetFoodBenefitData(ByVal FamilyID As Integer) As List(Of FoodBenefitData)

    <OperationContract>
    Sub GetFoodBenefitDetails(ByRef BenefitsIssued As List(Of CatHelper), ByRef BenefitsVoided As List(Of CatHelper), ByRef BenefitsRedeemed As List(Of CatHelper), ByVal ParticipationMonth As ParticipationMonth, ByVal StateAgencyID As Integer)

    <OperationContract>
    Function GetFoodByFoodClassification(ByVal FoodClassificationID As Integer) As List(Of Food)

    <OperationContract>
    Function GetFoodByFoodSubcategory(ByVal FoodSubcategoryID As Integer) As List(Of Food)

    ''' <summary>
    ''' This takes four inputs, including FoodAgeCategoryID and a Boolean, and returns one
    ''' classification. GetFoodClassifications takes no age category and returns a list.
    ''' </summary>
    <OperationContract>
    Function GetFoodClassification(ByVal WicCategoryID As Integer, ByVal FoodAgeCategoryID As Integer, ByVal FormulaGivenAmountID As Integer, ByVal IsMotherOfMultiples As Boolean) As FoodClassification

    <OperationContract>
    Function GetFoodClassificationByID(ByVal FoodClassificationID As Integer) As FoodClassification

    <OperationContract>
    Function GetFoodClassifications(ByVal WicCategoryID As Integer, ByVal FormulaGivenAmountID As Integer, ByVal IsMotherOfMultiples As Boolean) As List(Of FoodClassification)

    <OperationContract>
    Function GetFoodInstrument(ByVal ID As Integer) As FoodInstrument

    ''' <summary>
    ''' SerialNumber is a Decimal, matching the other serial number lookups except the Integer? and
    ''' Long searches.
    ''' </summary>
    <OperationContract>
    Function GetFoodInstrumentBySerialNumber(ByVal SerialNumber As Decimal) As FoodInstrument

    ''' <summary>
    ''' A whole FoodInstrument is serialized into the request just to get an Integer count back.
    ''' </summary>
    <OperationContract>
    Function GetFoodInstrumentDetailsCount(ByVal FoodInstrument As FoodInstrument) As Integer

    <OperationContract>
    Function GetFoodInstrumentDetailsForMultipleFoodInstruments(ByVal FoodInstrumentIDs As List(Of Integer)) As List(Of FoodInstrumentDetail)

    <OperationContract>
    Function GetFoodInstrumentDetailsList(ByVal FoodInstrumentID As Integer) As List(Of FoodInstrumentDetail)

    ''' <summary>
    ''' StartDate and EndDate are required, and ClinicIDs is a list.
    ''' </summary>
    <OperationContract>
    Function GetFoodInstrumentIssuanceByDateRangeAndClinicIDList(ByVal StartDate As Date, ByVal EndDate As Date, ByVal ClinicIDs As List(Of Integer)) As List(Of FoodInstrument)

    <OperationContract>
    Function GetFoodInstrumentParticipationforCurrentMonthbyFamilyId(ByVal FamilyID As Integer) As List(Of Participation)

    <OperationContract>
    Function GetFoodInstrumentParticipationforCurrentMonthbyFoodInstrumentId(ByVal FoodInstrumentID As Integer) As List(Of Participation)

    <OperationContract>
    Function GetFoodInstrumentParticipationsByFoodInstrumentID(ByVal FoodInstrumentID As Integer) As List(Of FoodInstrumentParticipation)

    <OperationContract>
    Function GetFoodInstrumentVoid(ByVal FoodInstrumentID As Integer) As FoodInstrumentVoid

    <OperationContract>
    Function GetFoodInstrumentsByIds(ByVal FoodInstrumentIDs As List(Of Integer)) As List(Of FoodInstrument)

    ''' <summary>
    ''' ComplianceBuyOnly is Boolean?, so it has three states: True, False and Nothing.
    ''' </summary>
    <OperationContract>
    Function GetFoodInstrumentsBySerialNumberRangeandFICreationStatus(ByVal StartingSerialNumber As Decimal, ByVal EndingSerialNumber As Decimal, ByVal FICreationStatusID As Integer, ByVal ComplianceBuyOnly As Boolean?) As List(Of FoodInstrument)

    <OperationContract>
    Function GetFoodInstrumentsbyFamilyIDandFICreationStatus(ByVal FamilyID As Integer, ByVal FICreationStatusID As Integer) As List(Of FoodInstrument)

    <OperationContract>
    Function GetFoodManufacturer(ByVal ManufacturerID As Integer) As Manufacturer

    <OperationContract>
    Function GetFoodPrescription(ByVal IndividualID As Integer) As List(Of FoodPrescription)

    <OperationContract>
    Function GetFoodPrescriptionAggregatedByIndividual(ByVal IndividualIDs As List(Of Integer)) As List(Of FoodPrescriptionAggregation)

    ''' <summary>
    ''' A single prescription comes back for one date. The reply can be Nothing.
    ''' </summary>
    <OperationContract>
    Function GetFoodPrescriptionByFDTU(ByVal IndividualID As Integer, ByVal AsOfThisDate As DateTime) As FoodPrescription

    <OperationContract>
    Function GetFoodPrescriptionDetailsForPrescription(ByVal FoodPrescriptionID As Integer) As List(Of FoodPrescriptionDetail)

    <OperationContract>
    Function GetFoodPrescriptionHistoryByIndividualID(ByVal IndividualID As Integer) As List(Of FoodPrescription)

    ''' <summary>
    ''' The signature is identical to GetFoodPrescriptionsUsedForTheBenefitsIssued. The two differ
    ''' only by operation name.
    ''' </summary>
    <OperationContract>
    Function GetFoodPrescriptionsByIndividualIDs(ByVal IndividualIDs As List(Of Integer), ByVal AsOfThisDate As DateTime) As List(Of FoodPrescription)

    <OperationContract>
    Function GetFoodPrescriptionsUsedForTheBenefitsIssued(ByVal IndividualIDs As List(Of Integer), ByVal AsOfThisDate As DateTime) As List(Of FoodPrescription)

    <OperationContract>
    Function GetFoodSubCatsAvailableOnPriceSurvey(ByVal PeerGroupID As Integer) As List(Of FoodSubcategory)

    <OperationContract>
    Function GetFoodSubcategory(ByVal FoodSubcategoryID As Integer) As FoodSubcategory

    <OperationContract>
    Function GetFoodSubcategoryToProductbyProductId(ByVal ProductID As Integer) As FoodSubcategoryProduct

    <OperationContract>
    Function GetFoodinstrumentTypeDetails(ByVal FoodInstrumentTypeID As Integer) As List(Of FoodInstrumentTypeDetail)

    <OperationContract>
    Function GetFormulaGivenAmountByID(ByVal FormulaGivenAmountID As Integer) As Lookup.FormulaGivenAmount

    ''' <summary>
    ''' Month and Year are separate Integers with no range set. GetParticipantsByClinicIDList takes
    ''' the same three parameters but returns Individual objects.
    ''' </summary>
    <OperationContract>
    Function GetFormulaIssuancesByClinicIDList(ByVal Month As Integer, ByVal Year As Integer, ByVal ClinicIDs As List(Of Integer)) As List(Of Participation)

    <OperationContract>
    Function GetFosterChildCurrentMonthEBTAggregatedBenefitBalanceFoodInstrument(ByVal IndividualID As Integer, ByVal FamilyIdentifier As String) As FoodInstrument

    <OperationContract>
    Function GetFosterChildEBTAggregatedBenefitBalanceFIList(ByVal IndividualID As Integer, ByVal FamilyIdentifier As String) As List(Of FoodInstrument)

    ''' <summary>
    ''' IndividualIDs and FDTUList are two independent lists. The contract does not tie their
    ''' lengths or orders, and each result Tuple is read by position.
    ''' </summary>
    <OperationContract>
    Function GetIndividualFoodPrescriptionsByFDTU(ByVal IndividualIDs As List(Of Integer), ByVal FDTUList As List(Of DateTime)) As List(Of Tuple(Of DateTime, FoodPrescription, List(Of FoodPrescriptionDetail)))

    ''' <summary>
    ''' FamilyIssuanceDay and CertificationEndDate are nullable. CertificationStartDate is always
    ''' required.
    ''' </summary>
    <OperationContract>
    Function GetIndividualsFutureIssuanceStatus(ByVal IndividualID As Integer, ByVal FamilyIssuanceDay As Integer?, ByVal CertificationStartDate As Date, ByVal CertificationEndDate As Date?) As List(Of IndividualFutureIssuanceStatus)

    <OperationContract>
    Function GetIssuedFoodInstrumentParticipationsByFamilyID(ByVal FamilyID As Integer) As List(Of FoodInstrumentParticipation)

    <OperationContract>
    Function GetLatestUpcWholesalePrice(ByVal UpcID As Integer) As UpcWholesalePrice

    ''' <summary>
    ''' Both serial numbers are required Decimals.
    ''' </summary>
    <OperationContract>
    Function GetManualFoodInsrumentsSearchResults(ByVal StartingSerialNumber As Decimal, ByVal EndingSerialNumber As Decimal) As List(Of FoodInstrument)

    <OperationContract>
    Function GetManualTemplate(ByVal ID As Integer) As ManualTemplate

    <OperationContract>
    Function GetManualTemplateTypes(ByVal TemplateType As ManualFoodInstrumentType) As List(Of ManualTemplate)

    ''' <summary>
    ''' A whole ManualTemplate is sent, not an ID.
    ''' </summary>
    <OperationContract>
    Function GetManulTemplateDetailsList(ByVal ManualTemplate As ManualTemplate) As List(Of ManualTemplateDetail)

    <OperationContract>
    Function GetMedicalDocumentation(ByVal ID As Integer) As MedicalDocumentation

    <OperationContract>
    Function GetMedicalDocumentationScannedDocuments(ByVal MedicalDocumentationID As Integer) As List(Of MedicalDocumentationScannedDocument)

    <OperationContract>
    Function GetMonthWicCategoryTotals(ByVal StateAgencyID As Integer, ByVal ParticipationMonthID As Integer) As List(Of MonthlyTotalWICCategory)

    <OperationContract>
    Function GetMonthlyTotalsbyYear(ByVal Year As Integer) As List(Of MonthEndClose)

    ''' <summary>
    ''' No parameter is sent, so the span of years is fixed by the service.
    ''' </summary>
    <OperationContract>
    Function GetMonthlyTotalsforthePastThreeYears() As List(Of MonthEndClose)

    <OperationContract>
    Function GetNTECycle(ByVal CycleID As Integer) As NTECycle

    ''' <summary>
    ''' ExactEffectiveDate is a required Boolean sent beside the date.
    ''' </summary>
    <OperationContract>
    Function GetNTEPrices(ByVal EffectiveDate As Date, ByVal ExactEffectiveDate As Boolean) As List(Of NTEPrices)

    ''' <summary>
    ''' UpcIDs is a list, while PeerGroupID and EffectiveDate are single values that go with every
    ''' ID.
    ''' </summary>
    <OperationContract>
    Function GetNtePricesByUpcIDs(ByVal UpcIDs As List(Of Integer), ByVal PeerGroupID As Integer, ByVal EffectiveDate As Date) As List(Of NTEPrices)

    ''' <summary>
    ''' A Dictionary keyed by Integer holds at most one rule for each key. GetNteUpcRulesByUpcID
    ''' returns a plain List instead.
    ''' </summary>
    <OperationContract>
    Function GetNteRulesByUpcIDs(ByVal UpcIDs As List(Of Integer)) As Dictionary(Of Integer, NTEFoodCatSubcatUPCRule)

    <OperationContract>
    Function GetNteStats(ByVal UpcID As Integer, ByVal PeerGroupID As Integer, ByVal EffectiveDate As Date) As NTEStats

    <OperationContract>
    Function GetNteUpcCategoryRules() As List(Of NTEFoodCatSubcatUPCRule)

    <OperationContract>
    Function GetNteUpcDefaultRule() As NTEFoodCatSubcatUPCRule

    ''' <summary>
    ''' The parameter is a list named UpcIDs, even though the operation name is singular.
    ''' </summary>
    <OperationContract>
    Function GetNteUpcRulesByUpcID(ByVal UpcIDs As List(Of Integer)) As List(Of NTEFoodCatSubcatUPCRule)

    <OperationContract>
    Function GetNteUpcSubcategoryRules(ByVal CategoryID As Integer) As List(Of NTEFoodCatSubcatUPCRule)

    <OperationContract>
    Function GetParticipantsByClinicIDList(ByVal Month As Integer, ByVal Year As Integer, ByVal ClinicIDs As List(Of Integer)) As List(Of Individual)

    <OperationContract>
    Function GetParticipatedIndividualByFoodInstrumentID(ByVal FoodInstrumentID As Integer) As Individual

    ''' <summary>
    ''' FromMonth, FromYear, ToMonth and ToYear are four positional Integers. Swapping a month with
    ''' a year still compiles.
    ''' </summary>
    <OperationContract>
    Function GetParticipationMonthsInRange(ByVal FromMonth As Integer, ByVal FromYear As Integer, ByVal ToMonth As Integer, ByVal ToYear As Integer) As List(Of ParticipationMonth)

    <OperationContract>
    Function GetParticipationsByFoodInstrumentIDList(ByVal FoodInstrumentIDList As List(Of Integer)) As List(Of Participation)

    <OperationContract>
    Function GetParticipationsByIndividualID(ByVal IndividualID As Integer) As List(Of Participation)

    <OperationContract>
    Function GetParticipationsbyFoodInstrumentId(ByVal FoodInstrumentID As Integer) As List(Of Participation)

    <OperationContract>
    Function GetPendingFoodInstrumentsList(ByVal SerialNumber As Decimal, ByVal PrintedDate As Date, ByVal StartingSerialNumber As Decimal, ByVal EndingSerialNumber As Decimal) As List(Of FoodInstrument)

    ''' <summary>
    ''' The parameters are the same four as GetPendingFoodInstrumentsList, with ClinicID added last.
    ''' PrintedDate is a required Date.
    ''' </summary>
    <OperationContract>
    Function GetPendingFoodInstrumentsListWithClinicID(ByVal SerialNumber As Decimal, ByVal PrintedDate As Date, ByVal StartingSerialNumber As Decimal, ByVal EndingSerialNumber As Decimal, ByVal ClinicID As Integer) As List(Of FoodInstrument)

    <OperationContract>
    Function GetPricingTierByID(ByVal PricingTierID As Integer) As FoodSubcategoryPricingTier

    <OperationContract>
    Function GetPricingTiersBySubcatID(ByVal FoodSubcategoryID As Integer) As List(Of FoodSubcategoryPricingTier)

    <OperationContract>
    Function GetProcessedNteResults() As List(Of NTEResult)

    <OperationContract>
    Function GetProductByFoodSubCategoryID(ByVal FoodSubcategoryID As Integer) As Product

    ''' <summary>
    ''' NumberOfDays is a Long, not an Integer.
    ''' </summary>
    <OperationContract>
    Function GetProrationRule(ByVal NumberOfDays As Long) As ProrationRule

    <OperationContract>
    Function GetPurchaseSize(ByVal FoodSubcategoryID As Integer) As List(Of FoodPurchaseSize)

    <OperationContract>
    Function GetRebateContractScannedDocuments(ByVal RebateContractID As Integer) As List(Of RebateContractScannedDocument)

    ''' <summary>
    ''' FormulaSupplierID is an Integer, ContractId is a String and AsOfDate is a required Date.
    ''' </summary>
    <OperationContract>
    Function GetRebateContractThatWasEffective(ByVal FormulaSupplierID As Integer, ByVal ContractId As String, ByVal AsOfDate As Date) As RebateContract

    <OperationContract>
    Function GetRebateContractbyId(ByVal ID As Integer) As RebateContract

    <OperationContract>
    Function GetRecentMonthWICCategoryTotals(ByVal StateAgencyID As Integer) As List(Of MonthlyTotalWICCategory)

    <OperationContract>
    Function GetRecentOneYearMonthlyTotals() As List(Of MonthEndClose)

    <OperationContract>
    Function GetRecentOneYearWICCategoryMonthlyTotals(ByVal StateAgencyID As Integer) As List(Of MonthlyTotalWICCategory)

    <OperationContract>
    Function GetReturnedFormula(ByVal ReturnedFormulaID As Integer) As ReturnedFormula

    <OperationContract>
    Function GetStandardFoodPackageTypes() As List(Of ManualTemplate)

    <OperationContract>
    Function GetSubcatAuthorizations(ByVal FoodCategoryID As Integer) As List(Of FoodSubcategoryAuthorization)

    ''' <summary>
    ''' No date is passed, so which day counts as today is settled by the service, not the caller.
    ''' </summary>
    <OperationContract>
    Function GetTodayMedicaidVerification(ByVal IndividualID As Integer) As MedicaidVerification

    <OperationContract>
    Function GetUPCByCode(ByVal UpcCode As String) As UPC

    ''' <summary>
    ''' This takes no input and returns the same NTEResult list type as GetProcessedNteResults and
    ''' SaveNteResults.
    ''' </summary>
    <OperationContract>
    Function GetUnprocessedNteResults() As List(Of NTEResult)

    <OperationContract>
    Function GetUpc(ByVal UpcID As Integer) As UPC

    <OperationContract>
    Function GetUpcAuthorization(ByVal UpcID As Integer) As UpcAuthorization

    <OperationContract>
    Function GetUpcAuthorizations(ByVal UpcID As Integer) As List(Of UpcAuthorization)

    <OperationContract>
    Function GetUpcNutritionAssessmentAnswers(ByVal UpcID As Integer) As List(Of UpcNutritionAssessmentAnswer)

    <OperationContract>
    Function GetUpcNutritionAssessmentQuestions(ByVal FoodCategoryID As Integer) As List(Of UpcNutritionAssessmentQuestion)

    <OperationContract>
    Function GetUpcsBySubcategoryID(ByVal FoodSubcategoryID As Integer, ByVal ExcludeGeneric As Boolean) As List(Of UPC)

    <OperationContract>
    Function GetWICCategoryMonthlyTotalsInRange(ByVal StateAgencyID As Integer, ByVal StartDate As Date, ByVal EndDate As Date) As List(Of MonthlyTotalWICCategory)

    <OperationContract>
    Function GetWICCategoryMonthlyTotalsInRangeByParticipationMonth(ByVal StateAgencyID As Integer, ByVal StartParticipationMonthID As Integer, ByVal EndParticipationMonthID As Integer) As List(Of MonthlyTotalWICCategory)

    <OperationContract>
    Function GetYearEndClosePage(ByVal StartRecord As Integer, ByVal RecordCount As Integer, ByVal Filter As YearEndCloseFilter) As List(Of ParticipationMonth)

    ''' <summary>
    ''' This Sub returns data only through its two ByRef Integer lists. The participations list
    ''' itself is ByVal.
    ''' </summary>
    <OperationContract>
    Sub InsertDelayedSignatureFMParticipations(ByVal FMParticipations As List(Of DelayedSignatureFarmersMarketParticipation), ByRef InsertedDSFMParticipationIds As List(Of Integer), ByRef InsertedFMFIp2FMIDs As List(Of Integer))

    ''' <summary>
    ''' This has the same pattern as the farmers market form above: one ByVal list in and two ByRef
    ''' ID lists back.
    ''' </summary>
    <OperationContract>
    Sub InsertDelayedSignatureParticipations(ByVal Participations As List(Of DelayedSignatureParticipation), ByRef DelayedSignatureParticipationIds As List(Of Integer), ByRef DelayedSignatureFoodInstrumentParticipationIds As List(Of Integer))

    <OperationContract>
    Function InsertFMParticipations(ByVal FMParticipations As List(Of FarmersMarketParticipation)) As List(Of Integer)

    <OperationContract>
    Function InsertFoodInstrumentParticipations(ByVal FoodInstrumentParticipationList As List(Of FoodInstrumentParticipation)) As List(Of Integer)

    ''' <summary>
    ''' A List of Participation objects goes in and a List(Of Integer) comes out.
    ''' </summary>
    <OperationContract>
    Function InsertParticipations(ByVal Participations As List(Of Participation)) As List(Of Integer)

    ''' <summary>
    ''' ContainsSubcategory is the reply type, so a change to it alters this reply.
    ''' </summary>
    <OperationContract>
    Function IsInExistingMedicalDocumentation(ByVal IndividualID As Integer, ByVal PrescriptionDate As Date, ByVal FoodSubcategoryID As Integer) As ContainsSubcategory

    ''' <summary>
    ''' FoodInstrumentType is an enum parameter, and FamilyIdentifier is a String. The foster child
    ''' variant takes a String ParticipantID in that position.
    ''' </summary>
    <OperationContract>
    Function IssueEBTFoodBenefitsByFamilyIdentifier(ByVal DisconnectedServerID As Integer, ByVal SelectedClinicID As Integer, ByVal FamilyIdentifier As String, ByVal FoodInstrument As FoodInstrument, ByVal FoodInstrumentType As FoodInstrumentTypeEnum) As FoodIssuanceReturnObject

    <OperationContract>
    Function IssueEBTFoodBenefitsForFosterChild(ByVal DisconnectedServerID As Integer, ByVal SelectedClinicID As Integer, ByVal ParticipantID As String, ByVal FoodInstrument As FoodInstrument, ByVal FoodInstrumentType As FoodInstrumentTypeEnum) As FoodIssuanceReturnObject

    ''' <summary>
    ''' A FarmersMarketFoodInstrument takes the place of FoodInstrument. Otherwise the signature
    ''' matches IssueEBTFoodBenefitsByFamilyIdentifier.
    ''' </summary>
    <OperationContract>
    Function IssueFMEBTFoodBenefitsByFamilyIdentifier(ByVal DisconnectedServerID As Integer, ByVal SelectedClinicID As Integer, ByVal FamilyIdentifier As String, ByVal FMFoodInstrument As FarmersMarketFoodInstrument, ByVal FoodInstrumentType As FoodInstrumentTypeEnum) As FoodIssuanceReturnObject

    ''' <summary>
    ''' FoodInstruments is an IList, and the result is a List of the same element type.
    ''' FamilyIssuanceDay is a required Integer.
    ''' </summary>
    <OperationContract>
    Function IssueFoodInstrumentsByServerID(ByVal ServerID As Integer, ByVal FoodInstruments As IList(Of FoodInstrument), ByVal FamilyIssuanceDay As Integer, ByVal IsDisconnected As Boolean) As List(Of FoodInstrument)

    ''' <summary>
    ''' FICreationStatusID is an Integer here. ProcessNormalFoodInstrumentsDelayedSignatures takes
    ''' an enum in that position.
    ''' </summary>
    <OperationContract>
    Sub ProcessFarmersMarketFoodInstrumentsDelayedSignatures(ByVal FamilyID As Integer, ByVal FICreationStatusID As Integer, ByVal ProvidedDSFMParticipations As List(Of DelayedSignatureFarmersMarketParticipation), ByVal ProvidedFMParticipations As List(Of FarmersMarketParticipation), ByVal DsFMPartToFMFIs As List(Of DelayedSignatureFMFoodInstrumentFMParticipation))

    ''' <summary>
    ''' The three lists travel ByVal and the operation is a Sub, so no changes to them return to the
    ''' caller.
    ''' </summary>
    <OperationContract>
    Sub ProcessNormalFoodInstrumentsDelayedSignatures(ByVal FamilyID As Integer, ByVal CreationStatus As Lookup.FICreationStatusEnum, ByVal ProvidedDSParticipations As List(Of DelayedSignatureParticipation), ByVal ProvidedParticipations As List(Of Participation), ByVal DsPartToFI As List(Of DelayedSignatureFoodInstrumentParticipation))

    ''' <summary>
    ''' Two FoodInstrumentDetail lists of the same type are told apart only by position.
    ''' </summary>
    <OperationContract>
    Function ReplaceFoodInstrumentDetails(ByVal FoodInstrumentID As Integer, ByVal FoodInstrumentDetails As List(Of FoodInstrumentDetail), ByVal UpdatedFoodInstrumentDetails As List(Of FoodInstrumentDetail)) As FoodIssuanceReturnObject

    <OperationContract>
    Sub SaveAlternatingQuantityDefinition(ByVal FoodClassificationID As Integer, ByVal AlternatingQuantities As List(Of FoodAlternatingQuantity))

    ''' <summary>
    ''' The outcome of the whole batch is a single Boolean.
    ''' </summary>
    <OperationContract>
    Function SaveAutoBenefitsBatchIssuances(ByVal Issuances As List(Of AutoBenefitsBatchIssuance)) As Boolean

    ''' <summary>
    ''' IsDisconnected is a required Boolean. The Sub returns nothing.
    ''' </summary>
    <OperationContract>
    Sub SaveDelayedSignatureIssuanceForReplacement(ByVal FoodInstruments As List(Of FoodInstrument), ByVal ExistingParticipationIDs As List(Of Integer), ByVal IsDisconnected As Boolean)

    <OperationContract>
    Function SaveEBTACHPaymentRequest(ByVal EBTACHPaymentRequest As EBTACHPaymentRequest) As Integer

    ''' <summary>
    ''' The three Save transaction operations here and WICVendorOperationalActivationTransaction
    ''' share the Tuple(Of Boolean, String) reply.
    ''' </summary>
    <OperationContract>
    Function SaveEBTDailyBenefitTransaction(ByVal EBTDailyBenefitTransactionList As List(Of EBTBenefitActivity)) As Tuple(Of Boolean, String)

    <OperationContract>
    Function SaveEBTRedemptionTransaction(ByVal EBTRedemptionTransactionList As List(Of EBTRedemptionTransaction)) As Tuple(Of Boolean, String)

    <OperationContract>
    Function SaveFMRedemptionTransaction(ByVal FMRedemptionTransactionList As List(Of FarmersMarketEBTRedemptionTransaction)) As Tuple(Of Boolean, String)

    <OperationContract>
    Function SaveFarmersMarketEBANumber(ByVal FMEBANumber As FarmersMarketEBANumber) As Boolean

    ''' <summary>
    ''' The reply type FoodPrescriptionSaveResultObject is used only by this operation.
    ''' </summary>
    <OperationContract>
    Function SaveFoodPrescription(ByVal FoodPrescription As FoodPrescription, ByVal FoodPrescriptionDetails As List(Of FoodPrescriptionDetail)) As FoodPrescriptionSaveResultObject

    <OperationContract>
    Function SaveFoodSubcategoryAuthorization(ByVal Authorization As FoodSubcategoryAuthorization) As Integer

    ''' <summary>
    ''' EffectiveDate is a single required Date for the whole list.
    ''' </summary>
    <OperationContract>
    Sub SaveNteResults(ByVal NteResultList As List(Of NTEResult), ByVal EffectiveDate As Date)

    <OperationContract>
    Function SaveOrUpdateDelayedSignatureFMParticipationToFMFIs(ByVal DsFMPtoFMFIList As List(Of DelayedSignatureFMFoodInstrumentFMParticipation)) As Boolean

    <OperationContract>
    Function SaveOrUpdateEBTRedemptionOverride(ByVal EBTRedemptionOverride As EBTRedemptionOverride) As Integer

    <OperationContract>
    Sub SaveOrUpdateEBTRedemptionOverrideItems(ByVal EBTRedemptionOverrideItems As List(Of EBTRedemptionOverride))

    ''' <summary>
    ''' The reply is a separate RebateContract copy. The caller's instance stays unchanged.
    ''' </summary>
    <OperationContract>
    Function SaveOrUpdateRebateContract(ByVal RebateContract As RebateContract) As RebateContract

    <OperationContract>
    Function SavePricingTierList(ByVal PricingTierList As List(Of FoodSubcategoryPricingTier)) As Boolean

    <OperationContract>
    Function SaveScannedFileInformation(ByVal ScannedDocument As ACHPaymentRequestToScannedDocument) As Integer

    <OperationContract>
    Function SaveorUpdateDelayedSignatureParticipationToFoodInstruments(ByVal DelayedSignatureParticipationToFoodInstruments As List(Of DelayedSignatureFoodInstrumentParticipation)) As Boolean

    ''' <summary>
    ''' This returns a new instance of the type it receives. Values set by the service appear only
    ''' in the returned object.
    ''' </summary>
    <OperationContract>
    Function SaveorUpdateEBTBenefitReconciliationException(ByVal EBTBenefitReconciliationException As EBTBenefitReconciliationException) As EBTBenefitReconciliationException

    ''' <summary>
    ''' This Sub sends the object ByVal, so nothing the service sets on it comes back.
    ''' </summary>
    <OperationContract>
    Sub SaveorUpdateFarmersMarketFoodInstrument(ByVal FarmersMarketFoodInstrument As FarmersMarketFoodInstrument)

    ''' <summary>
    ''' A list of the same element type returns. The caller's input list is not updated in place.
    ''' </summary>
    <OperationContract>
    Function SaveorUpdateFoodInstrumentDetailsList(ByVal FoodInstrumentDetailsList As List(Of FoodInstrumentDetail)) As List(Of FoodInstrumentDetail)

    <OperationContract>
    Function SaveorUpdateFoodInstrumentParticipations(ByVal FoodInstrumentParticipations As List(Of FoodInstrumentParticipation)) As Boolean

    <OperationContract>
    Function SaveorUpdateFoodInstrumentsList(ByVal FoodInstrumentsList As List(Of FoodInstrument)) As Boolean

    <OperationContract>
    Function SaveorUpdateManualTemplateDetailsList(ByVal ManualTemplateDetailsList As List(Of ManualTemplateDetail)) As List(Of ManualTemplateDetail)

    ''' <summary>
    ''' Each Tuple holds a transaction detail, the transaction and a Nullable(Of Decimal), read by
    ''' position. Item3 can be Nothing.
    ''' </summary>
    <OperationContract>
    Function SearchEBTRedemptionFoodItems(ByVal SearchCriteria As EBTRedemptionOverrideSearchCriteria) As List(Of Tuple(Of EBTRedemptionTransactionDetail, EBTRedemptionTransaction, Nullable(Of Decimal)))

    ''' <summary>
    ''' CategoryItem and SubcategoryItem are both Strings, so swapped arguments compile.
    ''' </summary>
    <OperationContract>
    Function SearchFoodByName(ByVal CategoryItem As String, ByVal SubcategoryItem As String) As List(Of FoodSubcategory)

    ''' <summary>
    ''' Upc travels as a String here, beside an Integer FoodSubcategoryID and a String Description.
    ''' </summary>
    <OperationContract>
    Function SearchUpcsInSubcategoryExcludeGeneric(ByVal FoodSubcategoryID As Integer, ByVal Upc As String, ByVal Description As String) As List(Of UPC)

    ''' <summary>
    ''' Six required Date parameters sit in fixed pairs: current, new and gap first and last use
    ''' dates. All are Dates, so any two swapped still compile.
    ''' </summary>
    <OperationContract>
    Function TransferBenefits(ByVal DisconnectedServerID As Integer, ByVal CurrentFamilyID As Integer, ByVal ReceivingFamilyID As Integer, ByVal SelectedClinicID As Integer, ByVal CurrentFamilyFirstUseDate As Date, ByVal CurrentFamilyLastUseDate As Date, ByVal NewFirstUseDate As Date, ByVal NewLastUseDate As Date, ByVal GapFirstUseDate As Date, ByVal GapLastUseDate As Date, ByVal BenefitsTransferring As List(Of FoodIssuanceAggregation), ByVal GAPBenefits As List(Of FoodIssuanceAggregation), ByVal SelectedIndividualParticipations As List(Of Participation)) As List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest))

    <OperationContract>
    Sub UpdateFoodDetails(ByVal FoodDetails As List(Of Food))

    ''' <summary>
    ''' The list of sizes and the single FoodSubcategoryID travel together, and one Integer comes
    ''' back.
    ''' </summary>
    <OperationContract>
    Function UpdateFoodPurchaseSize(ByVal FoodPurchaseSizes As List(Of FoodPurchaseSize), ByVal FoodSubcategoryID As Integer) As Integer

    ''' <summary>
    ''' The status parameter is the Lookup.FICreationStatus type, not the
    ''' Lookup.FICreationStatusEnum used by ProcessNormalFoodInstrumentsDelayedSignatures.
    ''' </summary>
    <OperationContract>
    Function UpdateManualFoodInstrumentsFICreationStatus(ByVal StartingSerialNumber As Decimal, ByVal EndingSerialNumber As Decimal, ByVal FICreationStatus As Lookup.FICreationStatus) As Boolean

    <OperationContract>
    Function WICVendorOperationalActivationTransaction(ByVal WICVendorOperationalActivationList As List(Of VendorEBTOperationalActivation)) As Tuple(Of Boolean, String)

    ''' <summary>
    ''' This takes a FoodCategoryID. GetAllFoodSubcategories returns every subcategory with no
    ''' filter.
    ''' </summary>
    <OperationContract>
    Function GetFoodSubcategories(ByVal FoodCategoryID As Integer) As List(Of FoodSubcategory)

End Interface
