Imports Tormevo.Common.WebServices
Imports System.ServiceModel

''' <summary>
''' This namespace is part of every message's action and element names, so changing it breaks every
''' client built against the current contract.
''' </summary>
<ServiceContract(namespace:="www.fns.usda.gov/WIC/Tormevo")>
Public Interface IFamilyDataService
    Inherits IServiceContract

    ''' <summary>
    ''' Operation and parameter names form the wire contract, so renaming a method or parameter
    ''' changes what a client must send. Every operation name here is unique, and WCF needs an
    ''' explicit Name before two operations can share one.
    ''' </summary>
    <OperationContract()>
    Function DataEncode(ByVal EncodeMe As String) As Byte()

    ''' <summary>
    ''' DataDecode's parameter has the same Byte() type that DataEncode returns, so a client can
    ''' pass that result straight back. The contract names no text encoding or byte format, so the
    ''' implementation decides them.
    ''' </summary>
    <OperationContract()>
    Function DataDecode(ByVal DecodeMe As Byte()) As String

    ''' <summary>
    ''' FamilyHeaderDetails is serialized into the reply, so adding or renaming one of its members
    ''' changes what clients of this operation receive.
    ''' </summary>
    <OperationContract()>
    Function GetFamilyHeaderDetails(ByVal FamilyID As Integer) As FamilyHeaderDetails

    ''' <summary>
    ''' The timestamp operations return Date, a value type, so a successful reply carries a date
    ''' value. The contract has no null for a missing timestamp, and the value used for that case is
    ''' chosen by the implementation.
    ''' </summary>
    <OperationContract()>
    Function GetFamilyTimeStamp(ByVal FamilyID As Integer) As Date

    ''' <summary>
    ''' This operation is keyed by ChildID, and GetFamilyTimeStamp by FamilyID. Both return the same
    ''' Date shape.
    ''' </summary>
    <OperationContract()>
    Function GetChildTimeStamp(ByVal ChildID As Integer) As Date

    <OperationContract()>
    Function GetWomanTimeStamp(ByVal WomanID As Integer) As Date

    ''' <summary>
    ''' The result is the parent guardian's full name as one String, not as separate name parts.
    ''' </summary>
    <OperationContract()>
    Function GetParentGuardian1FullName(ByVal FamilyID As Integer) As String

    ''' <summary>
    ''' GetFamilyWICID and GetFamilyIDByWicID map in opposite directions between the Integer family
    ''' ID and the String WIC ID. In the second one the parameter is spelled wicID, which is its
    ''' name on the wire.
    ''' </summary>
    <OperationContract()>
    Function GetFamilyWICID(ByVal FamilyID As Integer) As String

    <OperationContract()>
    Function GetFamilyIDByWicID(ByVal wicID As String) As Integer

    ''' <summary>
    ''' Because AppUserName is ByRef, it travels both ways: the client's value is sent in the
    ''' request, and the service's final value comes back in the reply.
    ''' </summary>
    <OperationContract()>
    Function IsFamilyAssociatedWithAppUser(ByVal FamilyID As Integer, ByRef AppUserName As String) As Boolean

    ''' <summary>
    ''' The operation is keyed by FamilyID rather than by an individual ID, and it returns a single
    ''' Date even though its name is plural.
    ''' </summary>
    <OperationContract()>
    Function GetIndividualsTimeStamp(ByVal FamilyID As Integer) As Date

    <OperationContract()>
    Function GetIndividualFullName(ByVal IndividualID As Integer) As String

    ''' <summary>
    ''' Month and Year have no ByVal keyword, but VB passes by value by default, so they travel only
    ''' in the request. As plain Integers, they have no range set by the contract.
    ''' </summary>
    <OperationContract()>
    Function GetEnrolleeCountByStateAgencyAndMonth(StateAgencyID As Integer, Month As Integer, Year As Integer) As Integer

    ''' <summary>
    ''' The three enrollee-count operations share the (location ID, Month, Year) shape and differ
    ''' only in the kind of location ID they take.
    ''' </summary>
    <OperationContract()>
    Function GetEnrolleeCountByLocalAgencyAndMonth(LocalAgencyID As Integer, Month As Integer, Year As Integer) As Integer

    <OperationContract()>
    Function GetEnrolleeCountByClinicAndMonth(ClinicID As Integer, Month As Integer, Year As Integer) As Integer

    ''' <summary>
    ''' PhalconFamilyData is the request type here and in UpdateFamilyFromPhalcon, so changing that
    ''' type alters both operations' requests at once.
    ''' </summary>
    <OperationContract()>
    Function CreateFamilyFromPhalcon(ByVal FamilyData As PhalconFamilyData) As PhalconNewFamilyDataResponse

    ''' <summary>
    ''' The unique ID is returned as a String, while FamilyID is an Integer in most other
    ''' operations. ClinicID is passed by value by default.
    ''' </summary>
    <OperationContract()>
    Function GetUniqueFamilyID(ClinicID As Integer) As String

    ''' <summary>
    ''' Unlike the create operation, this one returns a Boolean rather than a
    ''' PhalconNewFamilyDataResponse, so no response object comes back.
    ''' </summary>
    <OperationContract()>
    Function UpdateFamilyFromPhalcon(ByVal FamilyData As PhalconFamilyData) As Boolean

    <OperationContract()>
    Function UpdateFamilyDetailsOnSaveNewParticipants(ByVal FamilyID As Integer) As Boolean

    ''' <summary>
    ''' The Boolean result is the only outcome signal apart from a fault.
    ''' </summary>
    <OperationContract()>
    Function UpdatePrimaryTelephone(ByVal FamilyID As Integer, ByVal PhoneID As Integer) As Boolean

    ''' <summary>
    ''' The Delete operations from here to DeleteFamily take FamilyID and return Boolean, and the
    ''' telephone ones also take phone IDs. A False result and a fault are separate outcomes that a
    ''' client has to handle separately.
    ''' </summary>
    <OperationContract()>
    Function DeleteParentGuardian2(ByVal FamilyID As Integer) As Boolean

    <OperationContract()>
    Function DeleteCareTaker(ByVal FamilyID As Integer) As Boolean

    <OperationContract()>
    Function DeletePhysicalAddress(ByVal FamilyID As Integer) As Boolean

    <OperationContract()>
    Function DeleteMailingAddress(ByVal FamilyID As Integer) As Boolean

    ''' <summary>
    ''' DeleteTelephone takes a single PhoneID. DeleteTelephones, below, takes a list of them for
    ''' the same family.
    ''' </summary>
    <OperationContract()>
    Function DeleteTelephone(ByVal FamilyID As Integer, ByVal PhoneID As Integer) As Boolean

    ''' <summary>
    ''' The list is serialized into the message, so the service works on its own copy and changes to
    ''' it never reach the caller.
    ''' </summary>
    <OperationContract()>
    Function DeleteTelephones(ByVal FamilyID As Integer, ByVal PhoneIDs As IList(Of Integer)) As Boolean

    ''' <summary>
    ''' Proxy 1 and proxy 2 each have their own delete operation. GetFamilyProxyActivation, in
    ''' contrast, chooses between them with its IsProxy1 flag.
    ''' </summary>
    <OperationContract()>
    Function DeleteProxy1(ByVal FamilyID As Integer) As Boolean

    <OperationContract()>
    Function DeleteProxy2(ByVal FamilyID As Integer) As Boolean

    <OperationContract()>
    Function DeleteFamily(ByVal FamilyID As Integer) As Boolean

    ''' <summary>
    ''' GetIndividualIDByParticipantID and GetIndividualParticipantIDByID map in opposite directions
    ''' between the Integer individual ID and the String participant ID.
    ''' GetIDFromCndsTransactionHistory has the same String-to-Integer shape but is a separate
    ''' operation.
    ''' </summary>
    <OperationContract()>
    Function GetIndividualIDByParticipantID(ByVal ParticipantID As String) As Integer

    <OperationContract()>
    Function GetIndividualParticipantIDByID(ByVal IndividualID As Integer) As String

    ''' <summary>
    ''' Tuples are serialized by their Item fields, so reordering or changing the type arguments
    ''' changes what existing clients deserialize.
    ''' </summary>
    <OperationContract()>
    Function GetActiveTelehealthFamiliesPerClinic(ByVal ClinicId As IList(Of Integer)) As IList(Of Tuple(Of Integer, Integer))

    ''' <summary>
    ''' IssuanceDay is a plain Integer, so the contract puts no range on it. SelectedClinicID and
    ''' IsDisconnected are not nullable, so every request must carry them.
    ''' </summary>
    <OperationContract()>
    Function UpdateFamilyIssuanceDay(ByVal FamilyID As Integer, ByVal IssuanceDay As Integer, ByVal SelectedClinicID As Integer, ByVal IsDisconnected As Boolean) As Boolean

    ''' <summary>
    ''' VB keywords are not case-sensitive, so the lowercase "function" declares an operation
    ''' exactly like the others.
    ''' </summary>
    <OperationContract()>
    function UpdateFamilyIssuanceFrequency(ByVal FamilyID As Integer, ByVal IssuanceFrequencyID As Integer) As Boolean

    ''' <summary>
    ''' ClinicId is nullable, so a client may legitimately send no clinic. Implementations must
    ''' handle Nothing here rather than assume a value.
    ''' </summary>
    <OperationContract()>
    Function UpdateOnlineFamilyStatusAndClinic(ByVal FamilyID As Integer, ByVal IndividualIDs As List(Of Integer), ByVal Mode As String, ByVal IsClinicDiferrent As Boolean, ByVal ClinicId As Integer?) As Boolean

    ''' <summary>
    ''' The leading underscores are part of the parameter names and therefore part of the wire
    ''' contract. This operation finds an activation by its own ID, not by FamilyID.
    ''' </summary>
    <OperationContract()>
    Function UpdateFamilyProxyInactiveDate(ByVal _FamilyProxyActivationID As Integer, ByVal _InactiveDate As Date) As Boolean

    ''' <summary>
    ''' The reply carries a Date and a String by position. Swapping the type arguments silently
    ''' changes which value a client reads as Item1.
    ''' </summary>
    <OperationContract()>
    Function GetFamilyAuditDetails(ByVal FamilyID As Integer) As Tuple(Of Date, String)

    ''' <summary>
    ''' The request carries nothing but the family ID. GetFamilyAuditDetails reads back a Date and a
    ''' String for the same family.
    ''' </summary>
    <OperationContract()>
    Function UpdateFamilyAuditFields(ByVal FamilyID As Integer) As Boolean

    ''' <summary>
    ''' This operation is keyed by the String case file number, whereas GetCaseFile takes an Integer
    ''' CaseFileID.
    ''' </summary>
    <OperationContract()>
    Function CloseCaseFile(ByVal CaseFileNumber As String, ByVal CaseFileFinalAssessmentID As Integer, ByVal Comments As String) As Boolean

    ''' <summary>
    ''' IsOneWay is not set on this or any other Sub, so each one is still request-reply. The caller
    ''' waits for the operation to finish and receives any fault it raises.
    ''' </summary>
    <OperationContract()>
     Sub DeleteCaseInvestigators(ByVal _CaseInvestigationID As Integer)


    ''' <summary>
    ''' As a Sub, this operation returns no value, so a client learns of failure only through a
    ''' fault. The _IDs list is serialized into the request, so the service works on its own copy.
    ''' </summary>
    <OperationContract()>
    Sub SaveSanctionedIndividuals(ByVal _IDs As List(Of Integer), ByVal _CaseSanctionID As Integer)

    ''' <summary>
    ''' Both sanctioned-individual reads take the same _CaseSanctionID. One returns Integer IDs and
    ''' the other returns Strings.
    ''' </summary>
    <OperationContract()>
    Function GetSanctionedIndividualIDs(ByVal _CaseSanctionID As Integer) As List(Of Integer)

    <OperationContract()>
    Function GetSanctionedIndividuals(ByVal _CaseSanctionID As Integer) As List(Of String)


    ''' <summary>
    ''' These two Subs take no parameters, so the request carries no data and the service alone
    ''' decides which individuals are affected.
    ''' </summary>
    <OperationContract()>
    Sub SetIndividualDQStatus()

    <OperationContract()>
    Sub RemoveIndividualDQStatus()

    ''' <summary>
    ''' The four Dual searches share DualParticipationSearchFilter and
    ''' DualParticipationSearchResult. Changing either type changes all four, and
    ''' SearchArbitraryParticipations as well, since it reuses the result type.
    ''' </summary>
    <OperationContract()>
    Function SearchDualEnrollments(ByVal SearchFilter As DualParticipationSearchFilter) As List(Of DualParticipationSearchResult)

    <OperationContract()>
    Function SearchDualIndividuals(ByVal SearchFilter As DualParticipationSearchFilter) As List(Of DualParticipationSearchResult)

    <OperationContract()>
    Function SearchDualParticipations(ByVal SearchFilter As DualParticipationSearchFilter) As List(Of DualParticipationSearchResult)

    <OperationContract()>
    Function SearchDualRedemptions(ByVal SearchFilter As DualParticipationSearchFilter) As List(Of DualParticipationSearchResult)

    ''' <summary>
    ''' This search takes its own filter type but returns the same result type as the Dual searches,
    ''' so its results can be handled by the same client code.
    ''' </summary>
    <OperationContract()>
    Function SearchArbitraryParticipations(ByVal SearchFilter As ArbitraryParticipationSearchFilter) As List(Of DualParticipationSearchResult)

    ''' <summary>
    ''' CreateCndsPersonResponse is also the reply type of CndsPersonCreate and CndsPersonUpdate, so
    ''' changes to that type reach all three operations.
    ''' </summary>
    <OperationContract()>
    Function CndsPersonLookupById(ByVal id As String) As CreateCndsPersonResponse

    ''' <summary>
    ''' sourceid and targetid are Strings, while personid is an Integer. The lowercase names are the
    ''' wire names exactly as written.
    ''' </summary>
    <OperationContract()>
    Function CndsPersonMerge(ByVal sourceid As String, ByVal targetid As String, ByVal personid As Integer) As MergeCndsPersonResponse

    ''' <summary>
    ''' This operation takes no parameters and is request-reply, so the caller waits until the job
    ''' returns, for no longer than the client binding's timeouts allow.
    ''' </summary>
    <OperationContract()>
    Function ProcessCndsBatchJob() As Boolean

    ''' <summary>
    ''' This maps an EBT card number String to an Integer family ID, as GetFamilyIDByWicID does for
    ''' a WIC ID.
    ''' </summary>
    <OperationContract()>
    Function GetFamilyIDByEBTCardNo(ByVal EBTCardNo As String) As Integer

    ''' <summary>
    ''' NewCndsId is ByRef, so the service's value for it is returned in the reply along with the
    ''' Boolean result. The caller's value is also sent in the request.
    ''' </summary>
    <OperationContract()>
    Function GenerateOrReplaceCndsId(ByVal OldCndsId As String, GenerateNewId As Boolean, ByRef NewCndsId As String) As Boolean

    ''' <summary>
    ''' CndsId is ByVal and the result is a Boolean, so this operation cannot return a converted ID.
    ''' GenerateOrReplaceCndsId, by contrast, returns one through its ByRef NewCndsId.
    ''' </summary>
    <OperationContract()>
    Function ConvertCndsIdToOriginalFormat(ByVal CndsId As String) As Boolean

    ''' <summary>
    ''' Each Tuple pairs a String as Item1 with an Integer as Item2. The contract does not tie reply
    ''' positions to request positions, so the String identifies each pair.
    ''' </summary>
    <OperationContract()>
    Function GetStateAgencyIDListByFamilyWICID(ByVal FamilyWICIDList As List(Of String)) As List(Of Tuple(Of String, Integer))

    ''' <summary>
    ''' The reply type is named by its full namespace, and its lowercase type name is kept as
    ''' declared.
    ''' </summary>
    <OperationContract()>
    Function GetParticipantInfoFromHis(ByVal CndsId As String, ByVal FipsCode As String) As Tormevo.Model.His.wicResultResponse

    ''' <summary>
    ''' Both individual IDs are nullable, so either may arrive as Nothing from a client. WICStaffID
    ''' is not nullable and is always sent.
    ''' </summary>
    <OperationContract()>
    Function SaveDuplicateIndividualStaffDecision(ByVal SelectedIndividualID As Integer?, ByVal CreatedIndividualID As Integer?, ByVal DecisionMade As String, ByVal WICStaffID As Integer) As Boolean

    ''' <summary>
    ''' The parameter name stateAbbreviationviation is part of the wire contract as spelled, so a
    ''' client must send it under that name.
    ''' </summary>
    <OperationContract()>
    Sub DeleteOtherStateparticipations(ByVal stateAbbreviationviation As String)

    ''' <summary>
    ''' UnLink takes the same PrimaryIndividualID and DuplicateIndividualID pair as
    ''' CanAddDuplicateIndividualLink, below.
    ''' </summary>
    <OperationContract()>
    Function UnLink(ByVal PrimaryIndividualID as Integer,
                    ByVal DuplicateIndividualID As Integer) As Boolean

    ''' <summary>
    ''' IsFetchingPrimaryLinks also appears in GetDuplicateIndividualLinksByIndividualID, so this
    ''' count and that list are requested with the same pair of arguments.
    ''' </summary>
    <OperationContract()>
    Function GetDuplicateIndividualLinksWithCndsIdCountByIndividualID(ByVal IndividualID As Integer,
                                                                      ByVal IsFetchingPrimaryLinks As Boolean) As Integer

    ''' <summary>
    ''' The reply is a DuplicateIndividualValidation object rather than a Boolean, so its content is
    ''' whatever that type carries.
    ''' </summary>
    <OperationContract()>
    Function CanAddDuplicateIndividualLink(ByVal PrimaryIndividualID As Integer,
                                           ByVal DuplicateIndividualID As Integer) As DuplicateIndividualValidation

    ''' <summary>
    ''' The operation takes no arguments, so nothing about the build travels in the request. The
    ''' caller waits for the Boolean result.
    ''' </summary>
    <OperationContract()>
    Function DualParticipationBuild() As Boolean
    
    <OperationContract()>
    Function GetIDFromCndsTransactionHistory(ByVal ParticipantID As String) As Integer

    ''' <summary>
    ''' The telehealth queries come in family and individual pairs that each take a
    ''' TelehealthDataType. The family versions key on FamilyID and the individual versions on
    ''' IndividualID.
    ''' </summary>
    <OperationContract()>
    Function GetTelehealthPortalData(ByVal FamilyID As Integer,
                                             ByVal DataType As TelehealthDataType) As TelehealthPortalData

    <OperationContract()>
    Function IsTelehealthDataAvailableForFamily(ByVal FamilyID As Integer,
                                                ByVal DataType As TelehealthDataType) As Boolean

    <OperationContract()>
    Function IsTelehealthDocumentsAvailableForFamily(ByVal FamilyID As Integer,
                                                ByVal DataType As TelehealthDataType) As Boolean

    ''' <summary>
    ''' Unlike its neighbours, this declaration keeps both parameters on one line. The layout has no
    ''' effect on the contract.
    ''' </summary>
    <OperationContract()>
    Function IsTelehealthDocumentsAvailableForIndividual(ByVal IndividualID As Integer, ByVal DataType As TelehealthDataType) As Boolean

    ''' <summary>
    ''' The whole document travels in one reply message, so its size counts against the binding's
    ''' message size limits.
    ''' </summary>
    <OperationContract()>
    Function GetTelehealthPortalDocument(ByVal TelehealthDocumentID As Integer) As Byte()

    <OperationContract()>
    Function IsTelehealthDataAvailableForIndividual(ByVal IndividualID As Integer,
                                                ByVal DataType As TelehealthDataType) As Boolean

    <OperationContract()>
    Function GetTelehealthPortalDataForIndividual(ByVal IndividualID As Integer,
                                             ByVal DataType As TelehealthDataType) As TelehealthPortalData

    ''' <summary>
    ''' SignatureTypes is a list, so one request can ask about several signature types.
    ''' GetLatestTelehealthSignature takes the same arguments.
    ''' </summary>
    <OperationContract()>
    Function IsTelehealthSignatureAvailable(ByVal FamilyID As Integer, ByVal SignatureTypes As List(Of TelehealthSignatureType)) As Boolean

    <OperationContract()>
    Function IsFamilyInPortalDashboard(ByVal FamilyID As Integer) As Boolean

    ''' <summary>
    ''' Direction is a plain Integer, so the contract names no set of allowed values. The document
    ''' and message lookups share this shape and result type.
    ''' </summary>
    <OperationContract()>
    Function GetTelehealthCommDocByLocation(ByVal ClinicIDList As List(Of Integer), ByVal Direction As Integer) As List(Of TelehealthCommSearchResult)

    <OperationContract()>
    Function GetTelehealthCommMessageByLocation(ByVal ClinicIDList As List(Of Integer), ByVal Direction As Integer) As List(Of TelehealthCommSearchResult)

    ''' <summary>
    ''' The link is read by AppointmentID. InsertTelehealthGoogleMeetLink, at the end of the
    ''' contract, writes a TelehealthMeetingLink.
    ''' </summary>
    <OperationContract()>
    Function GetTelehealthGoogleMeetLink(ByVal AppointmentID As Integer) As String

    ''' <summary>
    ''' The parameter is spelled PregnancyoutcomeID here and PregnancyOutcomeID in
    ''' UnlinkPregnancyOutcomeForChild. Each spelling is the wire name for its own operation.
    ''' </summary>
    <OperationContract()>
    Sub LinkPregnancyOutcomeForChild(ByVal ChildID As Integer, ByVal PregnancyoutcomeID As Integer)

    <OperationContract()>
    Sub UnlinkPregnancyOutcomeForChild(ByVal ChildID As Integer, ByVal PregnancyOutcomeID As Integer)

    ''' <summary>
    ''' The health-condition adds return an Integer and take a nullable CommentThreadID, so a
    ''' condition can be added with no comment thread. Each matching DeleteAll operation takes only
    ''' the parent ID.
    ''' </summary>
    <OperationContract()>
    Function AddChildMedicalHealthCondition(ByVal PregnancyOutcomeID As Integer, ByVal HealthConditionID As Integer, ByVal CommentThreadID As Integer?) As Integer

    <OperationContract()>
    Sub DeleteAllChildMedicalHealthConditions(ByVal PregnancyOutcomeID As Integer)

    ''' <summary>
    ''' PrePregnancyBMI has no ByVal keyword but is passed by value by default. Decimal keeps exact
    ''' decimal digits in the message, unlike a floating-point type.
    ''' </summary>
    <OperationContract()>
    Sub UpdatePrePregnancyBMI(ByVal PregnancyId As integer, PrePregnancyBMI As Decimal)

    <OperationContract()>
    Function AddPregnancyInducedHealthCondition(ByVal PregnancyID As Integer, ByVal HealthConditionID As Integer, ByVal CommentThreadID As Integer?) As Integer

    <OperationContract()>
    Sub DeleteAllPregnancyInducedHealthConditions(ByVal PregnancyID As Integer)

    <OperationContract()>
    Function AddPregnancyNutritionRelatedHealthCondition(ByVal PregnancyID As Integer, ByVal HealthConditionID As Integer, ByVal CommentThreadID As Integer?) As Integer

    <OperationContract()>
    Sub DeleteAllPregnancyNutritionRelatedHealthConditions(ByVal PregnancyID As Integer)

    ''' <summary>
    ''' Unlike the health-condition adds, this operation takes no CommentThreadID.
    ''' </summary>
    <OperationContract()>
    Function AddPregnancyLaborMedication(ByVal PregnancyID As Integer, ByVal LaborMedicationID As Integer) As Integer

    <OperationContract()>
    Sub DeleteAllPregnancyLaborMedications(ByVal PregnancyID As Integer)

    <OperationContract()>
    Sub RemovePregnancyOutcome(ByVal PregnancyOutcomeID As Integer)

    <OperationContract()>
    Sub LinkPregnancyOutcomeForPregnancy(ByVal PregnancyID As Integer, ByVal PregnancyOutcomeID As Integer)

    ''' <summary>
    ''' Neither Boolean flag is nullable, so every request must carry both.
    ''' LinkPregnancyOutcomeForPregnancy takes no flags.
    ''' </summary>
    <OperationContract()>
    Sub UnlinkPregnancyOutcomeForPregnancy(ByVal PregnancyID As Integer, ByVal PregnancyOutcomeID As Integer, ByVal CanBeAutoDYADLinked As Boolean, ByVal UnlinkDyadFromChildHealth As Boolean)

    ''' <summary>
    ''' WeeksGestation is nullable, so a client can send Nothing for it.
    ''' </summary>
    <OperationContract()>
    Sub UpdatePregnancyOutcomeGestationalAge(ByVal PregnancyOutcomeID As Integer, ByVal WeeksGestation As Integer?)

    ''' <summary>
    ''' The parameter name fixes the unit as grams, and the Decimal type carries fractional values
    ''' exactly.
    ''' </summary>
    <OperationContract()>
    Sub UpdatePregnancyWeightAtDelivery(ByVal PregnancyId As Integer, ByVal WeightAtDeliveryInGrams As Decimal)

    ''' <summary>
    ''' CommentThreadID is nullable, so a transfer can be requested without a comment thread.
    ''' </summary>
    <OperationContract()>
    Function TransferClinic(ByVal FamilyID As Integer, ByVal OldClinicID As Integer, ByVal NewClinicID As Integer, ByVal CommentThreadID As Integer?) As Boolean

    ''' <summary>
    ''' IndividualIDs is serialized into the request together with both family IDs. CommentThreadID
    ''' is nullable here, as it is in TransferClinic.
    ''' </summary>
    <OperationContract()>
    Function TransferFamily(ByVal IndividualIDs As IList(Of Integer), ByVal OldFamilyID As Integer, ByVal NewFamilyID As Integer, ByVal CommentThreadID As Integer?) As Boolean

    <OperationContract()>
    Function SoftDeleteParticipationDuringTransfer(ByVal IndividualIDs As IList(Of Integer), ByVal ParticipationMonthID As Integer) As Boolean

    
    ''' <summary>
    ''' These four operations reach a Family by FamilyID, WIC ID, app user ID or individual ID. Each
    ''' reply is a deserialized copy, so a client's edits stay local until it sends them back
    ''' through UpdateFamily.
    ''' </summary>
    <OperationContract()>
    Function GetFamily(ByVal FamilyID As Integer) As Family

    <OperationContract()>
    Function GetFamilyByWICID(ByVal WICID As String) As Family

    <OperationContract()>
    Function GetFamilyByAppUserID(ByVal AppUserID As Integer) As Family

    <OperationContract()>
    Function GetFamilyByIndividualId(ByVal IndividualID As Integer) As Family

    <OperationContract()>
    Function GetAllFamiliesWithIDs(ByVal FamilyIDs As IList(Of Integer)) As List(Of Family)

    ''' <summary>
    ''' Here FamilyID is a String, not the Integer it is in most operations, so a client passes it
    ''' as text.
    ''' </summary>
    <OperationContract()>
    Function LookupFamilies(ByVal FamilyID As String, ByVal FirstName As String, ByVal LastName As String) As List(Of Family)

    ''' <summary>
    ''' WicID and PhoneIDs are ByRef: the service sends back the family's new WIC ID and the IDs of
    ''' the saved telephones, in the order of the family's telephone list.
    ''' </summary>
    <OperationContract()>
    Function CreateFamily(ByVal Family As Family, ByRef WicID As String, ByVal ParentGuardian1ID As Integer, ByVal ParentGuardian2ID As Integer,
                          ByVal CareTakerID As Integer, ByVal Proxy1ID As Integer, ByVal Proxy2ID As Integer, ByRef PhoneIDs As List(Of Integer)) As Integer

    ''' <summary>
    ''' UpdatePhoneNumbers must always be sent. AddOrUpdateTelephone and UpdateTelephones offer
    ''' separate routes for changing phones.
    ''' </summary>
    <OperationContract()>
    Function UpdateFamily(ByVal Family As Family, ByVal UpdatePhoneNumbers As Boolean) As Boolean

    ''' <summary>
    ''' Each Lookup-typed parameter is serialized as whatever type Lookup declares, so a change to
    ''' one of those types changes this request. CommentThreadID is the only parameter declared with
    ''' ?.
    ''' </summary>
    <OperationContract()>
    Function UpdateBasicInfo(ByVal FamilyID As Integer, ByVal WicID As String, ByVal HomelessStatus As Lookup.HomelessStatus, ByVal MigrantStatus As Lookup.MigrantStatus,
                             ByVal MilitaryStatus As Lookup.MilitaryStatus, ByVal EmailAddress As String, ByVal IsConfidentiality As Boolean,
                             ByVal LanguageRead As Lookup.LanguageRead, ByVal LanguageSpoken As Lookup.LanguageSpoken, ByVal IsInterpreterNeeded As Boolean,
                             ByVal IsSignLanguageInterpreterNeeded As Boolean, ByVal VoterRegistration As Lookup.VoterRegistration,
                             ByVal ResidenceProof As Lookup.ResidenceProof, ByVal IsFoster As Boolean, ByVal IsProxyRefused As Boolean,
                             ByVal CommentThreadID As Integer?, ByVal PreferredMethodOfContact As Lookup.PreferredMethodOfContact) As Boolean

    ''' <summary>
    ''' ParentGuardianCareTaker is the type used here and by AddParentGaurdian2, AddCareTaker and
    ''' UpdateParentGuardian.
    ''' </summary>
    <OperationContract()>
    Function GetParentGuardianCareTaker(ByVal ParentGuardianCareTakerID As Integer) As ParentGuardianCareTaker

    ''' <summary>
    ''' AddParentGaurdian2 keeps that spelling as its operation name on the wire. Like AddCareTaker,
    ''' it returns an Integer.
    ''' </summary>
    <OperationContract()>
    Function AddParentGaurdian2(ByVal FamilyID As Integer, ByVal ParentGuardian2 As ParentGuardianCareTaker) As Integer

    <OperationContract()>
    Function AddCareTaker(ByVal FamilyID As Integer, ByVal CareTaker As ParentGuardianCareTaker) As Integer

    <OperationContract()>
    Function UpdateParentGuardian(ByVal ParentGuardianCareTaker As ParentGuardianCareTaker) As Boolean

    <OperationContract()>
    Function GetProxy(ByVal ProxyID As Integer) As Proxy

    ''' <summary>
    ''' The activation is selected by FamilyID plus the IsProxy1 flag.
    ''' UpdateFamilyProxyInactiveDate, by contrast, addresses an activation by its own ID.
    ''' </summary>
    <OperationContract()>
    Function GetFamilyProxyActivation(ByVal FamilyID As Integer, ByVal IsProxy1 As Boolean) As FamilyProxyActivation

    ''' <summary>
    ''' The Add operation returns an Integer, while UpdateFamilyProxyActivation returns a Boolean.
    ''' </summary>
    <OperationContract()>
    Function AddFamilyProxyActivation(ByVal FamilyProxyActivation As FamilyProxyActivation) As Integer

    <OperationContract()>
    Function UpdateFamilyProxyActivation(ByVal FamilyProxyActivation As FamilyProxyActivation) As Boolean

    <OperationContract()>
    Function GetAddress(ByVal AddressID As Integer) As Address

    ''' <summary>
    ''' IsMailingAddress selects the address kind here and in UpdateAddress. Adding, by contrast,
    ''' uses two separate operations.
    ''' </summary>
    <OperationContract()>
    Function GetCurrentAddress(ByVal FamilyID As Integer, ByVal IsMailingAddress As Boolean) As Address

    <OperationContract()>
    Function AddPhysicalAddress(ByVal FamilyID As Integer, ByVal Address As Address) As Integer

    <OperationContract()>
    Function AddMailingAddress(ByVal FamilyID As Integer, ByVal Address As Address) As Integer

    ''' <summary>
    ''' Unlike most Update operations in this contract, UpdateAddress returns an Integer rather than
    ''' a Boolean.
    ''' </summary>
    <OperationContract()>
    Function UpdateAddress(ByVal FamilyID As Integer, ByVal IsMailingAddress As Boolean, ByVal Address As Address) As Integer

    <OperationContract()>
    Function GetTelephone(ByVal PhoneID As Integer) As Phone

    ''' <summary>
    ''' This operation saves a single telephone and returns an Integer. UpdateTelephones works on a
    ''' list with a primary index.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateTelephone(ByVal FamilyID As Integer, ByVal Telephone As Phone) As Integer

    ''' <summary>
    ''' PhoneIDs is ByRef: the service fills it with the IDs of the saved telephones, in the order
    ''' of Telephones.
    ''' </summary>
    <OperationContract()>
    Function UpdateTelephones(ByVal FamilyID As Integer, ByVal Telephones As IList(Of Phone), ByVal PrimaryPhoneIndex As Integer, ByRef PhoneIDs As List(Of Integer)) As Boolean

    <OperationContract()>
    Function GetIndividual(ByVal IndividualID As Integer) As Individual

    <OperationContract()>
    Function GetIndividuals(ByVal FamilyID As Integer) As List(Of Individual)

    ''' <summary>
    ''' GetIndividualByParticipantId and GetIndividualorNothingByParticipantId have identical
    ''' signatures, so a client tells them apart only by operation name.
    ''' </summary>
    <OperationContract()>
    Function GetIndividualByParticipantId(ByVal ParticipantID As String) As Individual

    <OperationContract()>
    Function GetIndividualorNothingByParticipantId(ByVal ParticipantID As String) As Individual

    ''' <summary>
    ''' The reply list has no size bound in the contract, so large results count against the
    ''' binding's message size limits.
    ''' </summary>
    <OperationContract()>
    Function GetIndividualsByClinicIDList(ByVal ClinicIDs As List(Of Integer)) As List(Of Individual)

    ''' <summary>
    ''' DateOfBirth is a non-nullable Date here, so a client must send a date. GetSearchResults
    ''' takes a nullable one.
    ''' </summary>
    <OperationContract()>
    Function FindDuplicates(ByVal FirstName As String, ByVal LastName As String, ByVal MaidenName As String, ByVal DateOfBirth As Date, ByVal Address As String, ByVal ZipCode As String, ByVal SSN As String) As List(Of IndividualDuplicateSearchResult)

    ''' <summary>
    ''' DateOfBirth is the only parameter declared with ?, so it can be sent as Nothing.
    ''' SearchLocationOption is a Short, and changing its type would alter the request.
    ''' </summary>
    <OperationContract()>
    Function GetSearchResults(ByVal IsParentGuardianSearch As Boolean, ByVal IsIndividualSearch As Boolean, ByVal IsCaretakerSearch As Boolean, ByVal IsProxySearch As Boolean,
                              ByVal FirstName As String, ByVal IsFirstNameExact As Boolean, ByVal LastName As String, ByVal IsLastNameExact As Boolean, ByVal MiddleName As String,
                              ByVal DateOfBirth As Date?, ByVal IsDateOfBirthExact As Boolean, ByVal ParticipantID As String, ByVal WicCategory As String,
                              ByVal TelephoneNumber As String, ByVal AliasName As String, ByVal FamilyWicID As String, ByVal SSN As String, ByVal MedicaidNumber As String,
                              ByVal SearchLocationOption As Short, ByVal SearchLocationID As Integer, ByVal IsOnlineSearch As Boolean, ByVal EBTCardNumber As String,
                              ByVal ShowActive As Boolean) As List(Of FamilySearch_Result)

    ''' <summary>
    ''' ParticipantID is ByRef: the service sends back the participant ID it assigned.
    ''' </summary>
    <OperationContract()>
    Function AddChild(ByVal FamilyID As Integer, ByVal Child As Child, ByRef ParticipantID As String) As Integer

    <OperationContract()>
    Function GetChild(ByVal ChildID As Integer) As Child

    ''' <summary>
    ''' UpdateChild and UpdateWoman put the entity first and FamilyID second, the reverse of
    ''' AddChild and AddWoman.
    ''' </summary>
    <OperationContract()>
    Function UpdateChild(ByVal Child As Child, ByVal FamilyID As Integer) As Boolean

    <OperationContract()>
    Function GetChildsByDOB(ByVal DateOfBirth As Date) As List(Of Child)

    ''' <summary>
    ''' ParticipantID is ByRef: the service sends back the participant ID it assigned.
    ''' </summary>
    <OperationContract()>
    Function AddWoman(ByVal FamilyID As Integer, ByVal Woman As Woman, ByRef ParticipantID As String) As Integer

    <OperationContract()>
    Function GetWoman(ByVal WomanID As Integer) As Woman

    <OperationContract()>
    Function UpdateWoman(ByVal Woman As Woman, ByVal FamilyID As Integer) As Boolean

    <OperationContract()>
    Function GetAllWomanWithPregnancyOutcomesOnDeliveryDateWithNoChildren(ByVal DeliveryDate As Date) As List(Of Woman)

    ''' <summary>
    ''' A list of applicants goes out and a list of responses comes back in one exchange, so both
    ''' lists count against message size limits.
    ''' </summary>
    <OperationContract()>
    Function AddIndividualsWithApplication(ByVal NewApplicants As List(Of NewApplicant)) As List(Of NewApplicantResponse)

    ''' <summary>
    ''' ScannedDocumentIDs is ByRef, here and in UpdatePregnancy: the service fills it with the
    ''' IDs of the saved scanned documents, in the order of the pregnancy's documents.
    ''' </summary>
    <OperationContract()>
    Function AddPregnancy(ByVal WomanID As Integer, ByVal Pregnancy As Pregnancy, ByRef ScannedDocumentIDs As List(Of Integer)) As Integer

    ''' <summary>
    ''' Although UpdatePregnancy is a Sub, it still has a reply that carries ScannedDocumentIDs. WCF
    ''' does not allow ByRef parameters on a one-way operation, so it cannot be made one-way while
    ''' this parameter stays ByRef.
    ''' </summary>
    <OperationContract()>
    Sub UpdatePregnancy(ByVal Pregnancy As Pregnancy, ByRef ScannedDocumentIDs As List(Of Integer))

    <OperationContract()>
    Function GetAllPregnancies(ByVal WomanID As Integer) As List(Of Pregnancy)

    ''' <summary>
    ''' The whole outcome object is sent here, while the remove and link operations work by ID.
    ''' </summary>
    <OperationContract()>
    Function AddPregnancyOutcome(ByVal PregnancyOutcome As PregnancyOutcome) As Integer

    ''' <summary>
    ''' GetPregnancyOutcome is keyed by ChildID and returns one outcome. GetPregnancyOutcomes is
    ''' keyed by PregnancyID and returns a list.
    ''' </summary>
    <OperationContract()>
    Function GetPregnancyOutcome(ByVal ChildID As Integer) As PregnancyOutcome

    <OperationContract()>
    Function GetPregnancyOutcomes(ByVal PregnancyID As Integer) As List(Of PregnancyOutcome)

    <OperationContract()>
    Function CndsPersonCreate(ByVal Individual As Individual) As CreateCndsPersonResponse

    <OperationContract()>
    Function CndsPersonUpdate(ByVal Individual As Individual) As CreateCndsPersonResponse

    ''' <summary>
    ''' IsSSNVisible must always be sent. How it affects the SearchCndsPersonResponse is decided by
    ''' the service.
    ''' </summary>
    <OperationContract()>
    Function CndsPersonSearch(ByVal Individual As Individual, ByVal IsSSNVisible As Boolean) As SearchCndsPersonResponse

    <OperationContract()>
    Function AddDuplicateIndividualLink(ByVal DuplicateIndividualLink As DuplicateIndividualLink) As Integer

    <OperationContract()>
    Function GetDuplicateIndividualLinksByIndividualID(ByVal IndividualID As Integer, ByVal IsFetchingPrimaryLinks As Boolean) As List(Of DuplicateIndividualLink)

    <OperationContract()>
    Function AddOrUpdateDisassociateParticipant(ByVal DisassociateParticipant As DisassociateParticipant) As Integer

    <OperationContract()>
    Function GetAllDisassociateParticipantsByIndividualIDs(ByVal IndividualIDs As List(Of Integer)) As List(Of DisassociateParticipant)

    ''' <summary>
    ''' This returns a Long, the only 64-bit result in this contract, so a client must hold it as a
    ''' Long rather than an Integer.
    ''' </summary>
    <OperationContract()>
    Function AddorUpdateOtherStateParticipant(ByVal OtherStateParticipant As OtherStateParticipant) As Long

    ''' <summary>
    ''' The reply is a deserialized TransferLogVOC, not the instance the client sent, so a client
    ''' wanting the saved values must read them from the returned object.
    ''' </summary>
    <OperationContract()>
    Function AddorUpdateTransferLogVOC(ByVal TransferLogVOC As TransferLogVOC) As TransferLogVOC

    ''' <summary>
    ''' TransferLogVOC can be read by IndividualID here or by TransferLogVOCID below.
    ''' </summary>
    <OperationContract()>
    Function GetTransferLogVOC(ByVal IndividualID As Integer) As TransferLogVOC

    <OperationContract()>
    Function GetTransferLogVOCByID(ByVal TransferLogVOCID As Integer) As TransferLogVOC

    <OperationContract()>
    Function GetFamilyTransferClinic(ByVal FamilyID As Integer) As TransferLogClinic

    ''' <summary>
    ''' This takes no filter, so its result comes back in one reply. LookupWICStaff filters by name.
    ''' </summary>
    <OperationContract()>
    Function GetWICStaff() As List(Of AppUser)

    <OperationContract()>
    Function LookupWICStaff(ByVal Username As String, ByVal FirstName As String, ByVal LastName As String) As List(Of AppUser)

    <OperationContract()>
    Function GetAllFormulaGivenAmount() As List(Of Lookup.FormulaGivenAmount)

    <OperationContract()>
    Function GetAllMedicalDocumentationPhysician() As List(Of MedicalDocumentationPhysician)

    ''' <summary>
    ''' The merge returns a String, and all of its inputs, including the secondary contact fields,
    ''' travel in the request.
    ''' </summary>
    <OperationContract()>
    Function FamilyCommunicationMailMerge(ByVal CommunicationQueue As CommunicationQueue, ByVal CommunicationTemplate As CommunicationTemplate, ByVal SecondaryFirstName As String,
                                          ByVal SecondaryLastName As String, ByVal SecondaryPhoneNumber As String) As String

    <OperationContract()>
    Function GetSurveyDistributionList(ByVal SampleLevel As String, ByVal SampleLevelLocationID As Integer) As List(Of SurveyDistributionList)

    ''' <summary>
    ''' SaveScannedDocument returns an Integer, while AddPregnancy and UpdatePregnancy report
    ''' scanned document IDs through their ByRef lists.
    ''' </summary>
    <OperationContract()>
    Function SaveScannedDocument(ByVal ScannedDocument As ScannedDocument) As Integer

    <OperationContract()>
    Function GetCaseFile(ByVal CaseFileID As Integer) As CaseFile

    ''' <summary>
    ''' CaseFileCreateDate and SelectedStaff are nullable. The String filters carry no nullable
    ''' marker, but as reference types they can also arrive as Nothing.
    ''' </summary>
    <OperationContract()>
    Function GetCaseFiles(ByVal CaseFileNumber As String, ByVal CaseFileCreateDate As Date?, ByVal CaseFileStatus As String, ByVal WICID As String, ByVal SelectedStaff As Integer?) As List(Of CaseFile)

    ''' <summary>
    ''' CreateStaffCaseFile and CreateWICCaseFile return the CaseFile itself rather than an ID.
    ''' </summary>
    <OperationContract()>
    Function CreateStaffCaseFile(ByVal StaffID As Integer) As CaseFile

    <OperationContract()>
    Function CreateWICCaseFile(ByVal WICID As String) As CaseFile

    <OperationContract()>
    Function SaveCaseFileScannedFileInformation(ByVal ScannedDocument As CaseFileToScannedDocument) As Integer

    <OperationContract()>
    Function SaveCaseAppeal(ByVal CaseAppeal As CaseAppeal) As Integer

    <OperationContract()>
    Function SaveCaseFairHearing(ByVal CaseFairHearing As CaseFairHearing) As Integer

    ''' <summary>
    ''' The case Save operations return Integers. DeleteCaseInvestigators and GetCaseInvestigators
    ''' work on an investigation's investigators by CaseInvestigationID.
    ''' </summary>
    <OperationContract()>
    Function SaveCaseInvestigation(ByVal CaseInvestigation As CaseInvestigation) As Integer

    <OperationContract()>
    Function SaveCaseInvestigator(ByVal CaseInvestigator As CaseInvestigator) As Integer

    <OperationContract()>
    Function GetCaseInvestigators(ByVal CaseInvestigationID As Integer) As List(Of CaseInvestigator)

    <OperationContract()>
    Function SaveCaseSanction(ByVal CaseSanction As CaseSanction) As Integer

    ''' <summary>
    ''' The comm message and comm document operations follow one pattern: a list read by FamilyID, a
    ''' single read by ID, and an Insert and an Update that return Boolean.
    ''' </summary>
    <OperationContract()>
    Function GetTelehealthFamilyCommMessages(ByVal FamilyID As Integer) As List(Of TelehealthCommMessage)

    <OperationContract()>
    Function GetTelehealthFamilyCommMessage(ByVal MessageID As Integer) As TelehealthCommMessage

    <OperationContract()>
    Function InsertTelehealthFamilyCommMessage(ByVal Message As TelehealthCommMessage) As Boolean

    <OperationContract()>
    Function UpdateTelehealthFamilyCommMessage(ByVal Message As TelehealthCommMessage) As Boolean

    <OperationContract()>
    Function GetTelehealthFamilyCommDocs(ByVal FamilyID As Integer) As List(Of TelehealthCommDocument)

    <OperationContract()>
    Function GetTelehealthFamilyCommDoc(ByVal DocumentID As Integer) As TelehealthCommDocument

    <OperationContract()>
    Function InsertTelehealthFamilyCommDocument(ByVal Document As TelehealthCommDocument) As Boolean

    <OperationContract()>
    Function UpdateTelehealthFamilyCommDocument(ByVal Document As TelehealthCommDocument) As Boolean

    ''' <summary>
    ''' The PDF bytes travel in the request together with the document, so their size counts against
    ''' the binding's request message limits.
    ''' </summary>
    <OperationContract()>
    Function InsertTelehealthDocumentList(ByVal Document As TelehealthCommDocument, ByVal ContentPdf As Byte()) As Boolean

    ''' <summary>
    ''' InsertTelehealthDocumentContent returns an Integer rather than the Boolean that the other
    ''' telehealth inserts return.
    ''' </summary>
    <OperationContract()>
    Function GetTelehealthDocumentContent(ByVal DocumentID As Integer) As TelehealthDocumentContent

    <OperationContract()>
    Function InsertTelehealthDocumentContent(ByVal Content As TelehealthDocumentContent) As Integer

    <OperationContract()>
    Function GetTelehealthPortalDocumentResultsForFamily(ByVal FamilyID As Integer, ByVal DataType As TelehealthDataType) As List(Of TelehealthDocumentResult)

    <OperationContract()>
    Function GetTelehealthPortalDocumentResultsForIndividual(ByVal IndividualID As Integer, ByVal DataType As TelehealthDataType) As List(Of TelehealthDocumentResult)

    ''' <summary>
    ''' This returns a TelehealthSignature for the given arguments, while
    ''' IsTelehealthSignatureAvailable returns only a Boolean for the same ones.
    ''' </summary>
    <OperationContract()>
    Function GetLatestTelehealthSignature(ByVal FamilyID As Integer, ByVal SignatureTypes As List(Of TelehealthSignatureType)) As TelehealthSignature

    <OperationContract()>
    Function GetTelehealthUserList(ByVal Criteria As TelehealthUserSearchCriteria) As List(Of TelehealthUser)

    ''' <summary>
    ''' The whole user list is sent in one request, and the outcome comes back as one Boolean.
    ''' </summary>
    <OperationContract()>
    Function UpdateTelehealthUserList(ByVal TelehealthUsers As List(Of TelehealthUser)) As Boolean

    ''' <summary>
    ''' This writes a TelehealthMeetingLink, while GetTelehealthGoogleMeetLink reads a String by
    ''' AppointmentID.
    ''' </summary>
    <OperationContract()>
    Function InsertTelehealthGoogleMeetLink(ByVal MeetingLink As TelehealthMeetingLink) As Boolean

End Interface
