Imports System.ServiceModel
Imports Tormevo.Common.WebServices

''' <summary>
''' The Namespace string is part of the wire contract. Changing it changes the XML namespace of
''' every message, so existing clients would stop matching this service. All service contracts
''' in this set use the same value.
''' </summary>
<ServiceContract([Namespace]:="www.fns.usda.gov/WIC/Tormevo")>
Public Interface ICertificationDataService
    Inherits IServiceContract

    ''' <summary>
    ''' Each operation name must be unique within the contract, so VB overloads would need an
    ''' explicit Name on OperationContract. Parameter names become message part names, so
    ''' renaming one breaks existing callers.
    ''' </summary>
    <OperationContract()>
    Function GetIndividualHeaderDetails(ByVal IndividualID As Integer, ByVal FamilyID As Integer) As IndividualHeaderDetails

    ''' <summary>
    ''' Each tuple pairs an individual ID with a nullable date, so an entry may carry no date at
    ''' all. The contract allows duplicate IDs in the list and does not say how the service
    ''' handles them.
    ''' </summary>
    <OperationContract()>
    Function GetAllIndividualsHeaderDetails(ByVal IndividualIDs As List(Of Tuple(Of Integer, Date?)), ByVal FamilyID As Integer) As List(Of IndividualHeaderDetails)

    ''' <summary>
    ''' The request carries only the individual ID, so the caller cannot choose which day is
    ''' checked. To test a chosen day, IsIndividualCertifiedAsOfThisDate sends the date as a second
    ''' part of the message.
    ''' </summary>
    <OperationContract()>
    Function IsCertifiedToday(ByVal IndividualID As Integer) As Boolean

    ''' <summary>
    ''' This has the same shape as IsCertifiedToday: one Integer in and one Boolean out. The two are
    ''' separate wire actions, so a client cannot switch from one to the other by changing only the
    ''' argument.
    ''' </summary>
    <OperationContract()>
    Function IsIndividualCertified(ByVal IndividualID As Integer) As Boolean

    ''' <summary>
    ''' The single Boolean carries no reason for a False answer. A caller that needs certification
    ''' and wait-list state separately can call IsIndividualCertified and IsIndividualOnWaitList,
    ''' which return them as two independent results.
    ''' </summary>
    <OperationContract()>
    Function IsIndividualCertifiedAndNotOnWaitlist(ByVal IndividualID As Integer) As Boolean

    ''' <summary>
    ''' Nothing in the signature requires the start date to be on or before the end date. The
    ''' service receives the two dates in whatever order the caller sends them.
    ''' </summary>
    <OperationContract()>
    Function IsIndividualCertifiedAnyDayBetweenTheseDates(ByVal IndividualID As Integer, ByVal AsOfThisStartDate As Date, ByVal AsOfThisEndDate As Date) As Boolean

    ''' <summary>
    ''' With the default DataContractSerializer, the Date is written together with its DateTimeKind.
    ''' A Local value is read back in the service's local time, so across time zones it can land on
    ''' a different calendar day.
    ''' </summary>
    <OperationContract()>
    Function IsIndividualCertifiedAsOfThisDate(ByVal IndividualID As Integer, ByVal AsOfThisDate As Date) As Boolean

    ''' <summary>
    ''' The Boolean alone does not separate an unknown individual from one for whom the answer is
    ''' False. Only a fault raised by the service would mark that case.
    ''' </summary>
    <OperationContract()>
    Function IsIndividualTemporarilyCertified(ByVal IndividualID As Integer) As Boolean

    ''' <summary>
    ''' Unlike IsIndividualCertifiedAnyDayBetweenTheseDates, no period is sent, so the caller cannot
    ''' limit how far back the service looks.
    ''' </summary>
    <OperationContract()>
    Function IsIndividualCertifiedAtleastOnce(ByVal IndividualID As Integer) As Boolean

    ''' <summary>
    ''' This takes a FamilyID, while the foster variant below takes an IndividualID. Both are plain
    ''' Integers, so passing the wrong kind of ID compiles and is sent without complaint.
    ''' </summary>
    <OperationContract()>
    Function CheckCertificationForIDCardIssuance(ByVal FamilyID As Integer) As Boolean

    ''' <summary>
    ''' This is keyed by a single individual rather than a family. See the note on
    ''' CheckCertificationForIDCardIssuance about mixing up the two kinds of ID.
    ''' </summary>
    <OperationContract()>
    Function CheckFosterCertificationForIDCardIssuance(ByVal IndividualID As Integer) As Boolean

    ''' <summary>
    ''' DataContractSerializer writes List(Of IncomeHistoryItem) as a plain array, so a generated
    ''' proxy may expose it as an array unless it is set to use List. An empty list and Nothing are
    ''' distinct on the wire.
    ''' </summary>
    <OperationContract()>
    Function GetFosterIncomeContactHistory(ByVal IndividualID As Integer) As List(Of IncomeHistoryItem)

    ''' <summary>
    ''' This is the family-keyed counterpart of GetFosterIncomeContactHistory. It returns the same
    ''' item type, so the same caller code can handle both results.
    ''' </summary>
    <OperationContract()>
    Function GetIncomeContactHistoryByFamily(ByVal FamilyID As Integer) As List(Of IncomeHistoryItem)

    ''' <summary>
    ''' DateTime here carries a time of day, unlike the Date parameters elsewhere. Any time part
    ''' the caller sets reaches the service.
    ''' </summary>
    <OperationContract()>
    Function AfterCertificationUpdateWomanBreastFeedingorNonBFCategory(ByVal IndividualID As Integer, ByVal WicCategoryID As Integer,
                                                                       ByVal CurrentCertificationID As Integer, ByVal CurrentCertificationStartDate As DateTime) As Boolean

    ''' <summary>
    ''' FosterIndividualID is nullable, so callers may send Nothing. Both dictionaries use
    ''' String keys and String values, and keys are unique within each one. The result is only a
    ''' Boolean, so no detail of a failure comes back through the return value.
    ''' </summary>
    <OperationContract()>
    Function SendIncomeHL7MessageToPhalcon(ByVal FosterIndividualID As Integer?, ByVal FamilyId As Integer, ByVal username As String,
                                           ByVal ClinicID As Integer, ByVal IndividualPhalconIDAssociation As Dictionary(Of String, String),
                                           ByVal IndividualChrNumberAssociation As Dictionary(Of String, String)) As Boolean

    ''' <summary>
    ''' OperationContract defaults to request-reply, not one-way. The caller therefore waits for
    ''' this Sub, and a service fault still comes back as an exception. The same holds for every
    ''' Sub in these contracts.
    ''' </summary>
    <OperationContract()>
    Sub AddEDDHistory(ByVal _PregnancyID As Integer, ByVal _EDD As Date, ByVal LatestEDD As Date)

    ''' <summary>
    ''' IList(Of Integer) is sent as a plain array. The contract says nothing of an empty list
    ''' or of IDs that do not exist.
    ''' </summary>
    <OperationContract()>
    Function DeleteAssessmentAnswers(ByVal AssessmentAnswerIDs As IList(Of Integer)) As Boolean

    ''' <summary>
    ''' One Boolean covers the whole list, so the reply gives no outcome per ID. A caller that must
    ''' know which IDs were removed needs another way to check.
    ''' </summary>
    <OperationContract()>
    Function DeleteAssessmentQuestionAnswers(ByVal AssessmentQuestionAnswerIDs As IList(Of Integer)) As Boolean

    ''' <summary>
    ''' There is no return value, so deleting an ID that exists and deleting one that does not look
    ''' the same to the caller unless the service raises a fault.
    ''' </summary>
    <OperationContract()>
    Sub DeleteBloodworkContact(ByVal ID As Integer)

    ''' <summary>
    ''' This has the same shape as DeleteBloodworkContact: an ID in and nothing back.
    ''' </summary>
    <OperationContract()>
    Sub DeleteLeadTestContact(ByVal ID As Integer)

    ''' <summary>
    ''' IncomeContactID has no ByVal, which is the VB default, so it behaves like the other
    ''' parameters. The three ID lists travel independently, and the contract does not require
    ''' them to belong to the given income contact.
    ''' </summary>
    <OperationContract()>
    Sub DeleteIncomeContactByID(IncomeContactID As Integer, ByVal IncDetailIds As List(Of Integer), ByVal AdjDetailIds As List(Of Integer),
                                ByVal ScanDocIds As List(Of Integer))

    ''' <summary>
    ''' This takes a certification ID, not the individual ID the Is operations use. None of those
    ''' operations returns a certification ID, so the caller must already hold one.
    ''' </summary>
    <OperationContract()>
    Function EndCurrentCertification(ByVal CertificationID As Integer) As Boolean

    ''' <summary>
    ''' CertificationHistoryItem is also the return type of
    ''' GetCertificationHistoryItemSummaryDetails. A change to that data contract therefore affects
    ''' both operations and their clients at once.
    ''' </summary>
    <OperationContract()>
    Function GetCertificationHistory(ByVal IndividualID As Integer) As List(Of CertificationHistoryItem)

    <OperationContract()>
    Function GetCertificationHistoryItemSummaryDetails(ByVal CertificationID As Integer) As CertificationHistoryItem

    ''' <summary>
    ''' An older client that receives a response with added data members drops the unknown ones
    ''' during deserialization, unless the type implements IExtensibleDataObject to keep them.
    ''' </summary>
    <OperationContract()>
    Function VerifyExternalAdjunctProgramParticipation(ByVal ProgramVerificationCriteria As AdjunctProgramVerificationCriteria) As AdjunctProgramVerificationResponse

    <OperationContract()>
    Function GetIndividualDetail(ByVal IndividualID As Integer) As IndividualDetail

    ''' <summary>
    ''' The parameter is named WomanID, not IndividualID. Parameter names become message part names
    ''' and XML names are case-sensitive, so this name is part of the contract.
    ''' </summary>
    <OperationContract()>
    Function WasEverPresumptivelyCertified(ByVal WomanID As Integer) As Boolean

    ''' <summary>
    ''' The result is the custom Length type. Like any reference-type result, the reply may carry
    ''' Nothing, and callers should allow for that.
    ''' </summary>
    <OperationContract()>
    Function GetWomanLatestHeight(ByVal PregnancyID As Integer) As Length

    ''' <summary>
    ''' The child and woman history operations return different item types,
    ''' ChildAnthropometricContactHistoryItem and WomanAnthropometricContactHistoryItem, so one list
    ''' variable cannot hold both results.
    ''' </summary>
    <OperationContract()>
    Function GetAnthropometricContactHistoryForChild(ByVal ChildID As Integer) As List(Of ChildAnthropometricContactHistoryItem)

    <OperationContract()>
    Function GetAnthropometricContactHistoryForWoman(ByVal WomanID As Integer) As List(Of WomanAnthropometricContactHistoryItem)

    ''' <summary>
    ''' RemoveAnthropometricContact and DeleteAnthropometricContactHistoryItem below both take a
    ''' bare ID and return nothing. The contract does not tie either one to a child record or a
    ''' woman record.
    ''' </summary>
    <OperationContract()>
    Sub RemoveAnthropometricContact(ByVal ID As Integer)

    ''' <summary>
    ''' The weight is in grams as a Decimal, so 3.5 kg is sent as 3500.
    ''' </summary>
    <OperationContract()>
    Sub UpdateWomanAnthropometricContactWeight(AnthropometricContactID As Integer, TotalWeightInGrams As Decimal)

    <OperationContract()>
    Sub DeleteAnthropometricContactHistoryItem(ByVal ID As Integer)

    ''' <summary>
    ''' The returned Date comes from the service and need not equal LatestEDD. Callers that need
    ''' the stored value should use the result.
    ''' </summary>
    <OperationContract()>
    Function UpdatePregnancyEDD(ByVal ParticipantId As Integer, ByVal LatestEDD As Date) As Date

    ''' <summary>
    ''' Only the pregnancy ID is sent. The contract does not say what happens to the EDD history or
    ''' the outcomes recorded against that pregnancy.
    ''' </summary>
    <OperationContract()>
    Sub DeletePregnancyFromHistory(ByVal PregnancyID As Integer)

    <OperationContract()>
    Sub DeletePregnancyOutcome(ByVal PregnancyOutcomeID As Integer)

    ''' <summary>
    ''' FindWicParticipationDuringPregnancy and FindWhetherMotherWasWicParticipantDuringPregnancy
    ''' have the same shape, but their first parts are named IndividualID and WomanID, so the
    ''' messages differ even for the same values.
    ''' </summary>
    <OperationContract()>
    Function FindWicParticipationDuringPregnancy(ByVal IndividualID As Integer, ByVal PregnancyID As Integer) As Boolean

    <OperationContract()>
    Function FindWhetherMotherWasWicParticipantDuringPregnancy(ByVal WomanID As Integer, ByVal PregnancyID As Integer) As Boolean

    ''' <summary>
    ''' This returns bare IDs. GetPregnancyOutcomeForLinkedChildrenIDsLessThanOneYearOld takes the
    ''' same FamilyID and returns full PregnancyOutcome objects instead.
    ''' </summary>
    <OperationContract()>
    Function GetLinkedChildrenIDsLessThanOneYearOld(ByVal FamilyID As Integer) As List(Of Integer)

    <OperationContract()>
    Sub DeleteBreastfeedingContact(ByVal BreastFeedingContactID As Integer)

    ''' <summary>
    ''' This takes only the contact ID, while DeleteBreastfeedingContactComplications below also
    ''' sends a list of complication IDs.
    ''' </summary>
    <OperationContract()>
    Sub DeleteAllBreastfeedingContactComplications(ByVal BreastfeedingContactID As Integer)

    ''' <summary>
    ''' An empty ComplicationIds list is still a valid message, and the contract does not define its
    ''' effect.
    ''' </summary>
    <OperationContract()>
    Sub DeleteBreastfeedingContactComplications(ByVal BreastfeedingContactID As Integer, ByVal ComplicationIds As List(Of Integer))

    ''' <summary>
    ''' This takes a WomanID and returns child IDs. An empty list and Nothing are both possible on
    ''' the wire.
    ''' </summary>
    <OperationContract()>
    Function GetChildIDsOfMultiples(ByVal WomanID As Integer) As List(Of Integer)

    ''' <summary>
    ''' Like the other AddOrUpdate and Update operations, this reports its outcome only as a
    ''' Boolean.
    ''' </summary>
    <OperationContract()>
    Function UpdateApplicationAndWomanWICCategory(ByVal ApplicationID As Integer, ByVal WomanID As Integer, ByVal WICCategoryID As Integer) As Boolean

    ''' <summary>
    ''' Both arguments are Integers, so swapping ApplicationID and ImmunizationContactID compiles
    ''' and is sent unchanged. The same holds for each two-ID AddOrUpdate operation from here down
    ''' to AddOrUpdateReferralContact, since all of them take ApplicationID first.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateImmunizationContactForApplication(ByVal ApplicationID As Integer, ByVal ImmunizationContactID As Integer) As Boolean

    ''' <summary>
    ''' Unlike its neighbours, this name has no ForApplication suffix, but it takes the same
    ''' ApplicationID-first pair.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdatePregnancy(ByVal ApplicationID As Integer, ByVal PregnancyID As Integer) As Boolean

    <OperationContract()>
    Function AddOrUpdateBloodworkContactForApplication(ByVal ApplicationID As Integer, ByVal BloodworkContactID As Integer) As Boolean

    <OperationContract()>
    Function AddOrUpdateLeadTestContactForApplication(ByVal ApplicationID As Integer, ByVal LeadTestContactID As Integer) As Boolean

    <OperationContract()>
    Function AddOrUpdateAnthropometricContactForApplication(ByVal ApplicationID As Integer, ByVal AnthropometricContactID As Integer) As Boolean

    <OperationContract()>
    Function AddOrUpdatePregnancyOutcome(ByVal ApplicationID As Integer, ByVal PregnancyOutcomeID As Integer) As Boolean

    <OperationContract()>
    Function AddOrUpdateSocialContactForApplication(ByVal ApplicationID As Integer, ByVal SocialContactID As Integer) As Boolean

    <OperationContract()>
    Function AddOrUpdateDietaryContactForApplication(ByVal ApplicationID As Integer, ByVal DietaryContactID As Integer) As Boolean

    <OperationContract()>
    Function AddOrUpdateRiskContactForApplication(ByVal ApplicationID As Integer, ByVal RiskContactID As Integer) As Boolean

    ''' <summary>
    ''' This has the same pair shape. Like AddOrUpdatePregnancy and AddOrUpdatePregnancyOutcome, it
    ''' is named without ForApplication.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateReferralContact(ByVal ApplicationID As Integer, ByVal ReferralContactID As Integer) As Boolean

    ''' <summary>
    ''' This and GetWomanAnthroContactSummary both take an ApplicationID and return
    ''' AnthroContactSummary. The operation name chooses the child or woman variant; no argument
    ''' does.
    ''' </summary>
    <OperationContract()>
    Function GetChildAnthroContactSummary(ByVal ApplicationID As Integer) As AnthroContactSummary

    ''' <summary>
    ''' Three Integers of different meaning sit side by side, so argument order is the only thing
    ''' that keeps the reason ID apart from the user ID.
    ''' </summary>
    <OperationContract()>
    Function UpdateApplicationAsInEligible(ByVal ApplicationID As Integer, ByVal InEligibilityReasonID As Integer, ByVal InEligibilityDeterminedByAppUserID As Integer) As Boolean

    ''' <summary>
    ''' Only the application ID is sent. Unlike UpdateApplicationAsInEligible, the message carries
    ''' no reason ID or user ID.
    ''' </summary>
    <OperationContract()>
    Function UpdateApplicationAsExpired(ByVal ApplicationID As Integer) As Boolean

    <OperationContract()>
    Function GetWomanAnthroContactSummary(ByVal ApplicationID As Integer) As AnthroContactSummary

    ''' <summary>
    ''' The biochemical summary has its own type rather than AnthroContactSummary, so callers read
    ''' it with different code.
    ''' </summary>
    <OperationContract()>
    Function GetBioChemicalContactSummary(ByVal ApplicationID As Integer) As BioChemicalContactSummary

    <OperationContract()>
    Function GetWomanHealthSummary(ByVal ApplicationID As Integer) As WomanHealthSummary

    <OperationContract()>
    Function GetChildHealthSummary(ByVal ApplicationID As Integer) As ChildHealthSummary

    ''' <summary>
    ''' IdentificationProofID is nullable, so Nothing is a valid value to send. What the service
    ''' stores for it is not defined by this contract.
    ''' </summary>
    <OperationContract()>
    Function UpdateIdentityDocumentforApplication(ApplicationID As Integer, IdentificationProofID As Integer?) As Boolean

    ''' <summary>
    ''' ResidenceProofID is nullable like IdentificationProofID above, but this operation is keyed
    ''' by FamilyID rather than ApplicationID.
    ''' </summary>
    <OperationContract()>
    Function UpdateResidenceProofforFamily(ByVal FamilyID As Integer, ByVal ResidenceProofID As Integer?) As Boolean

    <OperationContract()>
    Function GetIndividualWICStatus(ByVal IndividualID As Integer) As WicStatus

    ''' <summary>
    ''' This Sub takes a nullable proof ID, so Nothing may be sent. Unlike the two proof updates
    ''' above, it returns no Boolean.
    ''' </summary>
    <OperationContract()>
    Sub UpdatePregnanyProofVerification(IndividualID As Integer, ProofOfPregnancyID As Integer?)

    <OperationContract()>
    Function CheckAndMarkCertificationAsFullForPresumptiveRF(ByVal IndividualID As Integer) As Boolean

    ''' <summary>
    ''' The dictionary keys are strings that the contract does not enumerate. Each key appears
    ''' at most once in the result.
    ''' </summary>
    <OperationContract()>
    Function GetApplicationContactStatus(ApplicationID As Integer) As Dictionary(Of String, Integer)

    ''' <summary>
    ''' Two Booleans and two Integers come in a row. The flags are positional, so swapping
    ''' IsHighRisk and IsActive compiles but changes the request.
    ''' </summary>
    <OperationContract()>
    Function UpdateRiskCodeAndRiskAssignmentType(ByVal RiskCodeID As Integer, ByVal IsHighRisk As Boolean, ByVal IsActive As Boolean, ByVal TypeID As Integer) As Boolean

    ''' <summary>
    ''' The LatestUpdate functions return a non-nullable DateTime. That leaves no separate value
    ''' to signal that no update exists.
    ''' </summary>
    <OperationContract()>
    Function GetWICElementThresholdsLatestUpdate() As DateTime

    ''' <summary>
    ''' Like every LatestUpdate operation in this contract, this takes no input, so the caller
    ''' cannot narrow the timestamp to a clinic or a state.
    ''' </summary>
    <OperationContract()>
    Function GetWICElementRangeValidationsLatestUpdate() As DateTime

    <OperationContract()>
    Function GetRiskFactorsLatestUpdate() As DateTime

    <OperationContract()>
    Function GetRiskCodesLatestUpdate() As DateTime

    <OperationContract()>
    Function GetAnemiaCutOffsLatestUpdate() As DateTime

    <OperationContract()>
    Function GetIncomeEligibilitiesLatestUpdate() As DateTime

    <OperationContract()>
    Function GetSelfDeclaredIncomeRangesLatestUpdate() As DateTime

    <OperationContract()>
    Function GetAdjunctProgramsLatestUpdate() As DateTime

    ''' <summary>
    ''' DeceasedDate is nullable, so Nothing can be sent alongside a category ID.
    ''' </summary>
    <OperationContract()>
    Function UpdateIndividualDeceasedDate(ByVal IndividualID As Integer, ByVal DeceasedDate As Date?, ByVal WicCategoryID As Integer) As Boolean

    ''' <summary>
    ''' The Process batch operations take no input. Their Boolean result is the only outcome the
    ''' caller sees.
    ''' </summary>
    <OperationContract()>
    Function ProcessCertificationBatch() As Boolean

    <OperationContract()>
    Function ProcessClinicNutritionEducation() As Boolean

    <OperationContract()>
    Function ProcessClinicAutoDialer() As Boolean

    <OperationContract()>
    Function ProcessAutoEmailer() As Boolean

    <OperationContract()>
    Function ProcessAutoSMS() As Boolean

    <OperationContract()>
    Function ProcessClinicCheckOut() As Boolean

    ''' <summary>
    ''' The File and FTP variants are separate calls. Nothing in the contract requires one to run
    ''' before the other.
    ''' </summary>
    <OperationContract()>
    Function ProcessParticipantAndProgramCharacteristicsStudyFile() As Boolean

    <OperationContract()>
    Function ProcessParticipantAndProgramCharacteristicsStudyFTP() As Boolean

    ''' <summary>
    ''' The audit detail comes back as Item1 (a DateTime) and Item2 (a String). The tuple has no
    ''' named fields, so callers must rely on this order.
    ''' </summary>
    <OperationContract()>
    Function GetBloodWorkAuditDetails(ByVal IndividualID As Integer) As Tuple(Of DateTime, String)

    ''' <summary>
    ''' This has the same Tuple(Of DateTime, String) shape as GetBloodWorkAuditDetails. Tuple is a
    ''' reference type, so a reply of Nothing is possible.
    ''' </summary>
    <OperationContract()>
    Function GetLeadTestAuditDetails(ByVal IndividualID As Integer) As Tuple(Of DateTime, String)

    <OperationContract()>
    Function GetWomanAnthropometricAuditDetails(ByVal IndividualID As Integer) As Tuple(Of DateTime, String)

    <OperationContract()>
    Function GetChildAnthopometricAuditDetails(ByVal IndividualID As Integer) As Tuple(Of DateTime, String)

    ''' <summary>
    ''' Like the other TimeStamp operations, this returns a non-nullable DateTime.
    ''' </summary>
    <OperationContract()>
    Function GetIndividualApplicationTimeStamp(ByVal IndividualID As Integer) As DateTime

    ''' <summary>
    ''' This is keyed by IndividualID, like GetIndividualApplicationTimeStamp above. The TimeStamp
    ''' operations below take a record-specific ID instead, such as DietaryContactID or PregnancyID.
    ''' </summary>
    <OperationContract()>
    Function GetIndividualActiveCertificationTimeStamp(ByVal IndividualID As Integer) As DateTime

    <OperationContract()>
    Function GetDietaryContactTimeStamp(ByVal DietaryContactID As Integer) As DateTime

    ''' <summary>
    ''' GetChildSocialContactTimeStamp and GetWomanSocialContactTimeStamp both take a part named
    ''' SocialContactID, so only the operation name says which kind of social contact the ID refers
    ''' to.
    ''' </summary>
    <OperationContract()>
    Function GetChildSocialContactTimeStamp(ByVal SocialContactID As Integer) As DateTime

    <OperationContract()>
    Function GetWomanSocialContactTimeStamp(ByVal SocialContactID As Integer) As DateTime

    <OperationContract()>
    Function GetIncomeContactTimeStamp(ByVal IncomeContactID As Integer) As DateTime

    <OperationContract()>
    Function GetFamilyAssessmentContactTimeStamp(ByVal FamilyAssessmentContactID As Integer) As DateTime

    <OperationContract()>
    Function GetRiskContactTimeStamp(ByVal RiskContactID As Integer) As DateTime

    <OperationContract()>
    Function GetBloodworkContactTimeStamp(ByVal BloodworkContactID As Integer) As DateTime

    <OperationContract()>
    Function GetLeadTestContactTimeStamp(ByVal LeadTestContactID As Integer) As DateTime

    ''' <summary>
    ''' The same holds for anthro contacts: the child and woman variants both take AnthroContactID.
    ''' </summary>
    <OperationContract()>
    Function GetChildAnthroContactTimeStamp(ByVal AnthroContactID As Integer) As DateTime

    <OperationContract()>
    Function GetWomanAnthroContactTimeStamp(ByVal AnthroContactID As Integer) As DateTime

    <OperationContract()>
    Function GetPregnancyTimeStamp(ByVal PregnancyID As Integer) As DateTime

    <OperationContract()>
    Function GetPregnancyOutcomeTimeStamp(ByVal PregnancyOutcomeID As Integer) As DateTime

    ''' <summary>
    ''' Each of these twelve statistics LatestUpdate operations pairs by name with a
    ''' Get...Statistics operation further down, and that operation returns the full table.
    ''' </summary>
    <OperationContract()>
    Function GetHCToAgeStatisticsLatestUpdate() As DateTime

    <OperationContract()>
    Function GetBMIToAgeStatisticsLatestUpdate() As DateTime

    <OperationContract()>
    Function GetLengthToAgeStatisticsLatestUpdate() As DateTime

    <OperationContract()>
    Function GetStatureToAgeStatisticsLatestUpdate() As DateTime

    <OperationContract()>
    Function GetWeightToAgeStatisticsLatestUpdate() As DateTime

    <OperationContract()>
    Function GetWeightToGestationStatisticsLatestUpdate() As DateTime

    <OperationContract()>
    Function GetWeightToLengthStatisticsLatestUpdate() As DateTime

    <OperationContract()>
    Function GetWeightToStatureStatisticsLatestUpdate() As DateTime

    ''' <summary>
    ''' The WHO operations are separate from the similarly named non-WHO ones. They have their own
    ''' timestamps and their own result types.
    ''' </summary>
    <OperationContract()>
    Function GetWHOWeightToAgeStatisticsLatestUpdate() As DateTime

    <OperationContract()>
    Function GetWHOLengthToAgeStatisticsLatestUpdate() As DateTime

    <OperationContract()>
    Function GetWHOHCToAgeStatisticsLatestUpdate() As DateTime

    <OperationContract()>
    Function GetWHOWeightToLengthStatisticsLatestUpdate() As DateTime

    ''' <summary>
    ''' The parameter name here starts in lowercase (individualID). Message part names are
    ''' case-sensitive XML names, so it does not match IndividualID as used elsewhere in the
    ''' contract.
    ''' </summary>
    <OperationContract()>
    Function IsIndividualOnWaitList(ByVal individualID As Integer) As Boolean

    <OperationContract()>
    Sub WaitListNotifyForAppointment(ByVal waitListID As Integer)

    ''' <summary>
    ''' This takes a clinic ID, so the answer is per clinic. IsIndividualOnWaitList answers per
    ''' individual.
    ''' </summary>
    <OperationContract()>
    Function IsWaitListActive(ByVal clinicID As Integer) As Boolean

    ''' <summary>
    ''' The middle tuple member is typed Object. DataContractSerializer can carry primitive
    ''' values there, but a custom type needs to be a known type or serialization fails at call
    ''' time.
    ''' </summary>
    <OperationContract()>
    Function GetParticipationCountByWaitListCriterias(ByVal StateAgencyID As Integer?, ByVal LocalAgencyID As Integer?, ByVal ClinicID As Integer?, ByVal TreeNodeValues As List(Of Tuple(Of Integer, Object, Integer))) As Integer

    ''' <summary>
    ''' Only a clinic ID and an application ID are sent. MeetsWaitListCriteriaByCriteria below sends
    ''' the individual criterion values instead.
    ''' </summary>
    <OperationContract()>
    Function MeetsWaitListCriteria(ByVal clinicID As Integer, applicationID As Integer) As Boolean

    ''' <summary>
    ''' Every criterion except clinicID is nullable, so a caller can leave any of them as
    ''' Nothing.
    ''' </summary>
    <OperationContract()>
    Function MeetsWaitListCriteriaByCriteria(ByVal clinicID As Integer, ByVal priorityLevelID As Integer?, ByVal wicCategoryID As Integer?, ByVal highRisk As Boolean?, ByVal riskScore As Integer?, ByVal dateOfBirth As Date?) As Boolean

    <OperationContract()>
    Function DeleteWaitListCriteria(ByVal WaitListCriteriaID As Integer) As Boolean

    <OperationContract()>
    Sub WaitListActivate(ByVal waitListID As Integer)

    ''' <summary>
    ''' This is the per-individual check for the call list. It is shaped like IsIndividualOnWaitList
    ''' and uses the same lowercase parameter name.
    ''' </summary>
    <OperationContract()>
    Function IsIndividualOnCallList(ByVal individualID As Integer) As Boolean

    <OperationContract()>
    Sub CallListNotifyForAppointment(ByVal callListID As Integer)

    ''' <summary>
    ''' Three Integers with different meanings are sent, so positional order is what keeps the user
    ''' ID and the removal reason ID apart.
    ''' </summary>
    <OperationContract()>
    Sub CallListRemove(ByVal callListID As Integer, ByVal appUserID As Integer, ByVal removalReasonID As Integer)

    ''' <summary>
    ''' Unlike MeetsWaitListCriteriaByCriteria, wicCategoryID and dateOfBirth are not nullable here,
    ''' so the caller cannot send Nothing for either.
    ''' </summary>
    <OperationContract()>
    Function MeetsCallListCriteria(ByVal clinicID As Integer, ByVal wicCategoryID As Integer, ByVal dateOfBirth As Date) As Boolean

    ''' <summary>
    ''' All three agency and clinic IDs are nullable, so any combination may be Nothing. The two
    ''' Boolean flags are sent independently, and the contract does not stop both from being
    ''' True.
    ''' </summary>
    <OperationContract()>
    Function WaitListCriteriaRepeated(ByVal StateAgencyID As Integer?, ByVal LocalAgencyID As Integer?,
                                      ByVal ClinicID As Integer?, ByVal EffectiveDate As DateTime,
                                      ByVal isForecastModel As Boolean, ByVal isWaitlist As Boolean) As Boolean

    <OperationContract()>
    Function DeleteCallListCriteria(ByVal CallListCriteriaID As Integer) As Boolean

    <OperationContract()>
    Function IsCallListActive(ByVal clinicID As Integer) As Boolean

    ''' <summary>
    ''' Like the Process operations, this takes no input and returns only a Boolean.
    ''' </summary>
    <OperationContract()>
    Function CreateWicParticipantList() As Boolean

    ''' <summary>
    ''' The name says Get, but the result is only a Boolean, so no extract data comes back in the
    ''' reply.
    ''' </summary>
    <OperationContract()>
    Function GetEnvironmentalHealthExtract() As Boolean

    <OperationContract()>
    Function ProcessMAROParticipantsList() As Boolean

    ''' <summary>
    ''' The request and response objects are the only parts of this message. Adding members to
    ''' them changes the data contract, not the operation signature.
    ''' </summary>
    <OperationContract>
    Function UpdateDataItem(ByVal Request As UpdateDataItemRequest) As UpdateDataItemResponse

    ''' <summary>
    ''' This is keyed by certification ID. The Active and Recent operations below are keyed by
    ''' individual, and the service chooses the certification.
    ''' </summary>
    <OperationContract()>
    Function GetCertificationByID(ByVal CertificationID As Integer) As Certification

    <OperationContract()>
    Function GetAllPreviousCertificationsForIndividual(ByVal IndividualID As Integer) As List(Of Certification)

    ''' <summary>
    ''' GetActiveCertification and GetRecentCertification both return a single Certification for an
    ''' IndividualID, and either reply may be Nothing. Their Details variants return
    ''' CertificationDetail instead.
    ''' </summary>
    <OperationContract()>
    Function GetActiveCertification(ByVal IndividualID As Integer) As Certification

    <OperationContract()>
    Function GetActiveCertificationDetails(ByVal IndividualID As Integer) As CertificationDetail

    <OperationContract()>
    Function GetRecentCertification(ByVal IndividualID As Integer) As Certification

    <OperationContract()>
    Function GetRecentCertificationDetails(ByVal IndividualID As Integer) As CertificationDetail

    ''' <summary>
    ''' This returns a list of CertificationDetail, the same type that the two Details operations
    ''' above return one at a time.
    ''' </summary>
    <OperationContract()>
    Function GetCertificationDetailsListForIndividual(ByVal IndividualID As Integer) As List(Of CertificationDetail)

    ''' <summary>
    ''' The whole termination object goes over the wire and only an Integer comes back. Changes the
    ''' service makes to the sent object are not returned.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateCertificationTermination(ByVal CertificationTermination As CertificationTermination) As Integer

    ''' <summary>
    ''' This returns a single Application for an individual, while GetApplications below returns a
    ''' list for the same ID. The service decides which application this one returns.
    ''' </summary>
    <OperationContract()>
    Function GetApplication(ByVal IndividualID As Integer) As Application

    <OperationContract()>
    Function GetApplications(ByVal IndividualID As Integer) As List(Of Application)

    ''' <summary>
    ''' The Application is sent by value and only the Integer comes back, so a caller holding the
    ''' object does not see any edits the service makes to it.
    ''' </summary>
    <OperationContract()>
    Function SaveApplication(ByVal Application As Application) As Integer

    <OperationContract()>
    Function UpdateApplicationWithWICCategoryChangeProcess(ByVal Application As Application) As Boolean

    ''' <summary>
    ''' Application, Individual and Family are all serialized into the request. Edits the service
    ''' makes to them do not reach the caller; only the returned Application does.
    ''' </summary>
    <OperationContract()>
    Function StartNewApplicationForChild(ByVal NewApplication As Application, ByVal Individual As Individual, ByVal Family As Family) As Application

    ''' <summary>
    ''' This follows the same pattern as the child variant, with a Woman object and an explicit
    ''' WicCategoryID added.
    ''' </summary>
    <OperationContract()>
    Function StartNewApplicationForWoman(ByVal NewApplication As Application, ByVal Woman As Woman, ByVal WicCategoryID As Integer, ByVal Family As Family) As Application

    ''' <summary>
    ''' A whole Individual object is sent to get back a String, and the contract does not define the
    ''' string's format.
    ''' </summary>
    <OperationContract()>
    Function GetIndividualDetailedCarePlan(ByVal Individual As Individual) As String

    <OperationContract()>
    Function GetIndividualByBioChemicalContactID(ByVal BioChemicalContactID As Integer) As Individual

    <OperationContract()>
    Function GetIndividualScannedDocuments(ByVal FamilyID As Integer, ByVal IndividualID As Integer, ByVal IsWoman As Boolean) As List(Of IndividualScannedDocument)

    ''' <summary>
    ''' Only a date of birth is sent, with no individual ID.
    ''' </summary>
    <OperationContract()>
    Function GetDietaryAgeCategory(ByVal DateOfBirth As Date) As Lookup.DietaryAgeCategory

    ''' <summary>
    ''' All three filters are nullable and Optional with Nothing as the default. Leaving all three
    ''' unset is a valid call, but the contract does not say whether Nothing means no filter.
    ''' </summary>
    <OperationContract()>
    Function GetAssessmentQuestions(Optional ByVal WicCategory As WicCategory? = Nothing, Optional ByVal DietaryAgeCategoryID As Integer? = Nothing,
                                    Optional ByVal QuestionTypeID As Integer? = Nothing) As List(Of AssessmentQuestion)

    ''' <summary>
    ''' GetAllActiveAssessmentQuestions and GetAllAssessmentQuestions both take no input and return
    ''' List(Of AssessmentQuestion). Only the service distinguishes them.
    ''' </summary>
    <OperationContract()>
    Function GetAllActiveAssessmentQuestions() As List(Of AssessmentQuestion)

    <OperationContract()>
    Function GetAllAssessmentQuestions() As List(Of AssessmentQuestion)

    <OperationContract()>
    Function GetAllAssessmentQuestionAnswers() As List(Of AssessmentQuestionAnswer)

    ''' <summary>
    ''' The single Boolean is the only input. The result type AssessmentQuestionModel is also the
    ''' type that AddOrUpdateAllAssessmentQuestions accepts.
    ''' </summary>
    <OperationContract()>
    Function GetAllAssessementQuestionModule(ByVal IsVendorAssessment As Boolean) As List(Of AssessmentQuestionModel)

    <OperationContract()>
    Function AddOrUpdateAssessmentQuestion(ByVal AssessmentQuestion As AssessmentQuestion) As Integer

    <OperationContract()>
    Function AddOrUpdateAssessmentQuestionAnswer(ByVal AssessmentQuestionAnswer As AssessmentQuestionAnswer) As Integer

    ''' <summary>
    ''' Questions and answers travel as two separate lists. The contract does not link an answer to
    ''' its question, so any link must be carried inside the objects.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateAssessmentQuestions(ByVal AssessmentQuestions As List(Of AssessmentQuestion), ByVal AssessmentQuestionAnswers As List(Of AssessmentQuestionAnswer)) As Boolean

    <OperationContract()>
    Function AddOrUpdateAllAssessmentQuestions(ByVal AssessmentQuestionModels As List(Of AssessmentQuestionModel)) As Boolean

    <OperationContract()>
    Function GetAssessmentAnswers() As List(Of AssessmentAnswer)

    <OperationContract()>
    Function AddOrUpdateAssessmentAnswers(ByVal AssessmentAnswers As List(Of AssessmentAnswer)) As Boolean

    ''' <summary>
    ''' The two ID lists are ByRef: the service fills them with the IDs of the saved scanned
    ''' documents and inappropriate nutrition practices, in the order of the contact's lists.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateDietaryContact(ByVal DietaryContact As DietaryContact, ByVal ApplicationID As Integer,
                                       ByRef ScannedDocumentIDs As List(Of Integer), ByRef InappropriateNutritionPracticeIDs As List(Of Integer)) As Integer

    ''' <summary>
    ''' The ByRef lists are sent in the request as well as returned, so whatever the caller put in
    ''' them reaches the service. RemovedAssessmentAnswerIDs is ByVal, so the caller's list is not
    ''' updated.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateDietaryContactWithAssessmentAnswers(ByVal DietaryContact As DietaryContact, ByVal AssessmentAnswers As List(Of AssessmentAnswer),
                                                            ByVal RemovedAssessmentAnswerIDs As List(Of Integer), ByVal ApplicationID As Integer,
                                                            ByRef ScannedDocumentIDs As List(Of Integer), ByRef InappropriateNutritionPracticeIDs As List(Of Integer)) As Integer

    <OperationContract()>
    Function GetDietaryContactHistory(ByVal IndividualID As Integer) As List(Of DietaryContact)

    <OperationContract()>
    Function AddOrUpdateFamilyAssessmentContact(ByVal FamilyAssessmentContact As FamilyAssessmentContact) As Integer

    ''' <summary>
    ''' This uses the same answers-plus-removed-IDs pattern as the dietary variant, but it has no
    ''' ByRef ID lists, so only the Integer result comes back.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateFamilyAssessmentContactWithAssessmentAnswers(ByVal FamilyAssessmentContact As FamilyAssessmentContact, ByVal AssessmentAnswers As List(Of AssessmentAnswer),
                                                                     ByVal RemovedAssessmentAnswerIDs As List(Of Integer)) As Integer

    ''' <summary>
    ''' This returns one FamilyAssessmentContact for a family. GetFamilyAssessmentContactHistory
    ''' below returns the list for the same ID.
    ''' </summary>
    <OperationContract()>
    Function GetFamilyAssessmentContactByFamilyID(ByVal FamilyID As Integer) As FamilyAssessmentContact

    <OperationContract()>
    Function GetFamilyAssessmentContactHistory(ByVal FamilyID As Integer) As List(Of FamilyAssessmentContact)

    ''' <summary>
    ''' Nothing requires StartDate to come before EndDate, and an empty ClinicIDs list is still a
    ''' valid message. The contract leaves both cases to the service.
    ''' </summary>
    <OperationContract()>
    Function GetFamilyAssessmentContactsByDateRangeAndClinicIDList(ByVal StartDate As DateTime, ByVal EndDate As DateTime, ByVal ClinicIDs As List(Of Integer)) As List(Of FamilyAssessmentContact)

    ''' <summary>
    ''' The ID lists are ByRef: the service fills them with the IDs of the saved income details,
    ''' adjunct details and scanned documents, in the order of the contact's lists.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateIncomeContact(ByVal IncomeContact As IncomeContact, ByVal FamilyID As Integer, ByRef IncomeDetailIDs As List(Of Integer),
                                      ByRef AdjunctDetailIDs As List(Of Integer), ByRef ScannedDocumentIDs As List(Of Integer)) As Integer

    ''' <summary>
    ''' GetIncomeContactByID, GetIncomeContactByFamily and GetFosterIncomeContact all return
    ''' IncomeContact. They are keyed by contact ID, family ID and individual ID respectively.
    ''' </summary>
    <OperationContract()>
    Function GetIncomeContactByID(ByVal IncomeContactID As Integer) As IncomeContact

    <OperationContract()>
    Function GetIncomeContactByFamily(ByVal FamilyID As Integer) As IncomeContact

    <OperationContract()>
    Function GetFosterIncomeContact(ByVal IndividualID As Integer) As IncomeContact

    <OperationContract()>
    Function GetIncomeDetails(ByVal IncomeContactID As Integer) As List(Of IncomeDetail)

    <OperationContract()>
    Function GetAdjunctDetails(ByVal IncomeContactID As Integer) As List(Of AdjunctDetail)

    ''' <summary>
    ''' This is keyed by FamilyID, unlike GetAdjunctDetails above, which takes an IncomeContactID.
    ''' </summary>
    <OperationContract()>
    Function GetAdjunctDetailsForAllIndividualsInFamily(ByVal FamilyID As Integer) As List(Of AdjunctDetail)

    ''' <summary>
    ''' Both lists are ByRef and come back filled with the contact's income and adjunct details.
    ''' </summary>
    <OperationContract()>
    Sub GetIncomeContactAllDetailsByID(ByVal IncomeContactID As Integer, ByRef IncomeDetails As List(Of IncomeDetail), ByRef AdjunctDetails As List(Of AdjunctDetail))

    <OperationContract()>
    Function GetAdjunctPrograms() As List(Of AdjunctProgram)

    <OperationContract()>
    Function GetAdjunctProgramByID(ByVal AdjunctProgramID As Integer) As AdjunctProgram

    ''' <summary>
    ''' No input such as a date is sent, so the caller cannot ask for a subset.
    ''' </summary>
    <OperationContract()>
    Function GetCurrentIncomeEligibilities() As List(Of IncomeEligibilityAmount)

    <OperationContract()>
    Function GetSelfDeclaredIncomeRanges() As List(Of SelfDeclaredIncomeRange)

    ''' <summary>
    ''' The risk contact detail ID lists are ByRef: the service fills them with the IDs of the
    ''' details it added and removed.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateRiskContact(ByVal RiskContact As RiskContact, ByVal IndividualID As Integer, ByRef AddedRiskContactDetailIDs As List(Of Integer),
                                    ByRef RemovedRiskContactDetailIDs As List(Of Integer)) As Integer

    <OperationContract()>
    Function GetRiskContactByID(ByVal RiskContactID As Integer) As RiskContact

    <OperationContract()>
    Function GetAllRiskContacts(ByVal IndividualID As Integer) As List(Of RiskContact)

    ''' <summary>
    ''' The entries have no named fields: Item1 is the RiskContact, Item2 and Item3 are two Dates,
    ''' and Item4 is an Integer. Callers must keep to this order.
    ''' </summary>
    <OperationContract()>
    Function GetRiskContactHistory(ByVal IndividualID As Integer) As List(Of Tuple(Of RiskContact, Date, Date, Integer))

    ''' <summary>
    ''' This returns RiskContactDetail items, the kind of record whose IDs AddOrUpdateRiskContact
    ''' reports as added or removed.
    ''' </summary>
    <OperationContract()>
    Function GetAssignedRiskContactDetails(ByVal IndividualID As Integer) As List(Of RiskContactDetail)

    <OperationContract()>
    Function GetRiskFactorAssignmentTypes() As List(Of Lookup.RiskFactorAssignmentType)

    <OperationContract()>
    Function GetRiskFactorDefaults() As List(Of RiskFactorDefault)

    <OperationContract()>
    Function GetRiskThresholds() As List(Of RiskThreshold)

    <OperationContract()>
    Function GetRiskAgeCategories() As List(Of Lookup.RiskAgeCategory)

    <OperationContract()>
    Function GetFoodAgeCategories() As List(Of Lookup.FoodAgeCategory)

    ''' <summary>
    ''' Operator is a VB keyword, so the type is written as Lookup.[Operator]. The brackets only
    ''' escape the keyword and do not change the type's name.
    ''' </summary>
    <OperationContract()>
    Function GetOperators() As List(Of Lookup.[Operator])

    <OperationContract()>
    Function GetOrderedWICCategory() As List(Of Lookup.WICCategory)

    <OperationContract()>
    Function GetAltitudeBloodWorkAdjustments() As List(Of Lookup.AltitudeBloodWorkAdjustment)

    ''' <summary>
    ''' The scanned document ID list is ByRef, here and in the other AddOrUpdate contact
    ''' operations: the service fills it with the IDs of the saved documents, in order.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateBloodworkContact(ByVal BloodworkContact As BloodworkContact, ByVal IndividualID As Integer, ByRef ScannedDocumentIDs As List(Of Integer)) As Integer

    <OperationContract()>
    Function GetAllBloodworkContacts(ByVal IndividualID As Integer) As List(Of BloodworkContact)

    <OperationContract()>
    Function GetPreviousBloodworkContacts(ByVal IndividualID As Integer, ByVal CollectedDate As Date) As List(Of BloodworkContact)

    ''' <summary>
    ''' FromDate is nullable but ToDate is not, so a caller can leave the start open but must send
    ''' an end.
    ''' </summary>
    <OperationContract()>
    Function GetBloodworkContacts(ByVal IndividualID As Integer, ByVal FromDate As Date?, ByVal ToDate As Date) As List(Of BloodworkContact)

    <OperationContract()>
    Function AddOrUpdateLeadTestContact(ByVal LeadTestContact As LeadTestContact, ByVal IndividualID As Integer, ByRef ScannedDocumentIDs As List(Of Integer)) As Integer

    <OperationContract()>
    Function GetAllLeadTestContacts(ByVal IndividualID As Integer) As List(Of LeadTestContact)

    <OperationContract()>
    Function AddOrUpdateImmunizationContact(ByVal ImmunizationContact As ImmunizationContact, ByVal IndividualID As Integer, ByVal ApplicationID As Integer,
                                            ByRef ScannedDocumentIDs As List(Of Integer)) As Integer

    ''' <summary>
    ''' This takes both the individual ID and the contact ID, whereas GetImmunizationContactByID
    ''' below needs only the contact ID.
    ''' </summary>
    <OperationContract()>
    Function GetImmunizationContact(ByVal IndividualID As Integer, ByVal ImmunizationContactID As Integer) As ImmunizationContact

    <OperationContract()>
    Function GetImmunizationContactByID(ByVal ImmunizationContactID As Integer) As ImmunizationContact

    ''' <summary>
    ''' The result is an unnamed Tuple(Of String, String), so callers must know which string is
    ''' Item1. LoggedInUser is sent as a plain String.
    ''' </summary>
    <OperationContract()>
    Function CheckImmunizationStatus(ByVal Individual As Individual, ByVal LoggedInUser As String, ByVal ClinicID As Integer) As Tuple(Of String, String)

    ''' <summary>
    ''' ErrorMessage is ByRef: the service's message comes back in the reply.
    ''' </summary>
    <OperationContract()>
    Function GetImmunizationHistory(ByVal Individual As Individual, ByVal LoggedInUser As String, ByVal ClinicID As Integer, ByRef ErrorMessage As String) As List(Of ImmunizationHistoryItem)

    ''' <summary>
    ''' Here the child ID comes before the contact, while AddOrUpdateSocialContact below puts the
    ''' contact first. The parameter order differs between these operations.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateAnthropometricContact(ByVal ChildID As Integer, ByVal Contact As ChildAnthropometricContact, ByRef ScannedDocumentIDs As List(Of Integer)) As Integer

    ''' <summary>
    ''' No individual ID is sent, unlike the child variant above, so any link to the woman must
    ''' travel inside the contact object.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateWomanAnthropometricContact(ByVal WomanAnthropometricContact As WomanAnthropometricContact, ByRef ScannedDocumentIDs As List(Of Integer)) As Integer

    <OperationContract()>
    Function AddOrUpdateSocialContact(ByVal ChildSocialContact As ChildSocialContact, ByVal ChildID As Integer, ByRef ScannedDocumentIDs As List(Of Integer)) As Integer

    <OperationContract()>
    Function GetChildSocialContactHistory(ByVal IndividualID As Integer) As List(Of ChildSocialContact)

    <OperationContract()>
    Function AddOrUpdateWomanSocialContact(ByVal WomanSocialContact As WomanSocialContact, ByVal WomanID As Integer, ByRef ScannedDocumentIDs As List(Of Integer)) As Integer

    <OperationContract()>
    Function GetWomanSocialContactHistory(ByVal IndividualID As Integer) As List(Of WomanSocialContact)

    ''' <summary>
    ''' Only the contact object is sent, with no individual ID and no ScannedDocumentIDs, so only
    ''' the Integer comes back.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateBreastfeedingContact(ByVal BreastFeedingContact As BreastFeedingContact) As Integer

    <OperationContract()>
    Function GetBreastfeedingContact(ByVal BreastFeedingContactID As Integer) As BreastFeedingContact

    <OperationContract()>
    Function GetBreastfeedingContactForChild(ByVal ChildID As Integer) As BreastFeedingContact

    <OperationContract()>
    Function GetBreastfeedingContactForWoman(ByVal WomanID As Integer) As BreastFeedingContact

    ''' <summary>
    ''' IsWoman is sent as a plain flag beside the ID. A flag that does not match the individual
    ''' still produces a valid message.
    ''' </summary>
    <OperationContract()>
    Function GetBreastfeedingContactsByIndividual(ByVal IndividualID As Integer, ByVal IsWoman As Boolean) As List(Of BreastFeedingContact)

    ''' <summary>
    ''' LinkedChildID is a plain Integer, not nullable, so the caller has no Nothing to send for it.
    ''' </summary>
    <OperationContract()>
    Function GetBreastfeedingContactByIndividualAndDate(ByVal IndividualID As Integer, ByVal IsWoman As Boolean, ByVal ContactDate As DateTime, ByVal LinkedChildID As Integer) As BreastFeedingContact

    <OperationContract()>
    Function GetLatestBreastfeedingContactByIndividual(ByVal IndividualID As Integer, ByVal LinkedChildID As Integer) As BreastFeedingContact

    <OperationContract()>
    Function GetBreastfeedingContactComplications(ByVal BreastFeedingContactID As Integer) As List(Of BreastFeedingContactComplication)

    ''' <summary>
    ''' This returns the created BreastFeedingContactComplication object rather than an ID.
    ''' </summary>
    <OperationContract()>
    Function AddBreastfeedingContactComplication(ByVal BreastFeedingContactID As Integer, ByVal BreastFeedingComplicationID As Integer) As BreastFeedingContactComplication

    <OperationContract()>
    Function GetEDDHistory(ByVal PregnancyID As Integer) As List(Of EDDHistory)

    <OperationContract()>
    Function GetPregnancyByPregnancyID(ByVal PregnancyID As Integer) As Pregnancy

    <OperationContract()>
    Function GetPregnancyByWomanIdAndMeasurementDate(ByVal WomanID As Integer, ByVal MeasurementDate As DateTime) As Pregnancy

    ''' <summary>
    ''' CreatePregnancyOutcome returns an object, SavePregnancyOutcome returns an Integer, and
    ''' UpdatePregnancyOutcome returns nothing, so callers read the result differently for each.
    ''' </summary>
    <OperationContract()>
    Function CreatePregnancyOutcome(ByVal PregnancyBirthResultID As Integer, ByVal ChildID As Integer) As PregnancyOutcome

    <OperationContract()>
    Function SavePregnancyOutcome(ByVal PregnancyOutcome As PregnancyOutcome) As Integer

    ''' <summary>
    ''' This is a Sub, so the caller does not see any edits the service makes to the sent outcome.
    ''' </summary>
    <OperationContract()>
    Sub UpdatePregnancyOutcome(ByVal PregnancyOutcome As PregnancyOutcome)

    <OperationContract()>
    Function GetPregnancyOutcomeByID(ByVal PregnancyOutcomeID As Integer) As PregnancyOutcome

    <OperationContract()>
    Function GetPregnancyOutcomesByPregnancyID(ByVal PregnancyID As Integer) As List(Of PregnancyOutcome)

    <OperationContract()>
    Function GetPregnancyOutcomeForLinkedChildrenIDsLessThanOneYearOld(ByVal FamilyID As Integer) As List(Of PregnancyOutcome)

    <OperationContract()>
    Function GetLinkedChildrenByFamilyID(ByVal FamilyID As Integer) As List(Of Individual)

    ''' <summary>
    ''' This takes a PregnancyOutcomeID, not a child ID, and returns a Child.
    ''' </summary>
    <OperationContract()>
    Function GetChild(ByVal PregnancyOutcomeID As Integer) As Child

    <OperationContract()>
    Function GetChildScannedDocuments(ByVal ChildID As Integer) As List(Of ChildScannedDocument)

    ''' <summary>
    ''' This returns a Signature object instead of an ID. The call does not update the instance the
    ''' caller sent, so callers should continue with the returned one.
    ''' </summary>
    <OperationContract()>
    Function SaveorUpdateSignature(ByVal Signature As Signature) As Signature

    <OperationContract()>
    Function GetSignaturebyId(ByVal SignatureID As Integer) As Signature

    <OperationContract()>
    Function GetAllSignaturesForCertification(ByVal CertificationID As Integer) As List(Of Signature)

    ''' <summary>
    ''' CertificationSignature uses the same object-returning pattern.
    ''' </summary>
    <OperationContract()>
    Function SaveorUpdateCertificationSignature(ByVal CertificationSignature As CertificationSignature) As CertificationSignature

    <OperationContract()>
    Function GetCertificationSignaturebyId(ByVal CertificationSignatureID As Integer) As CertificationSignature

    <OperationContract()>
    Function GetCertificationSignaturebyfamilyId(ByVal FamilyID As Integer) As CertificationSignature

    <OperationContract()>
    Function SaveWaitList(ByVal WaitList As WaitList) As Integer

    <OperationContract()>
    Function GetWaitListByID(ByVal WaitListID As Integer) As WaitList

    ''' <summary>
    ''' FirstName and LastName are Strings and WaitListStatus is nullable. The contract does not say
    ''' which values act as no filter.
    ''' </summary>
    <OperationContract()>
    Function GetWaitListWithExtendedProperties(ByVal ClinicID As Integer, ByVal FirstName As String, ByVal LastName As String, ByVal WaitListStatus As WaitListStatus?) As List(Of WaitList)

    <OperationContract()>
    Function SaveOrUpdateWaitListCriteria(ByVal WaitListCriteria As WaitListCriteria) As Integer

    <OperationContract()>
    Function GetWaitListCriteriaByID(ByVal WaitListCriteriaID As Integer) As WaitListCriteria

    <OperationContract()>
    Function GetWaitListCriterias(ByVal IncludeActive As Boolean) As List(Of WaitListCriteria)

    <OperationContract()>
    Function SaveOrUpdateWaitListCriteriaSetting(ByVal WaitListCriteriaSetting As WaitListCriteriaSetting) As Integer

    <OperationContract()>
    Function GetWaitListCriteriaSettingByID(ByVal WaitListCriteriaSettingID As Integer) As WaitListCriteriaSetting

    <OperationContract()>
    Function GetCurrentWaitListCriteriaSetting() As WaitListCriteriaSetting

    <OperationContract()>
    Function CallListSave(ByVal CallList As CallList) As Integer

    <OperationContract()>
    Function GetCallListByID(ByVal CallListID As Integer) As CallList

    ''' <summary>
    ''' The status filter is typed WaitListStatus? even though this is the call list, so both lists
    ''' share the same status type.
    ''' </summary>
    <OperationContract()>
    Function GetCallListWithExtendedProperties(ByVal ClinicID As Integer, ByVal FirstName As String, ByVal LastName As String, ByVal CallListStatus As WaitListStatus?) As List(Of CallList)

    <OperationContract()>
    Function SaveOrUpdateCallListCriteria(ByVal CallListCriteria As CallListCriteria) As Integer

    <OperationContract()>
    Function GetCallListCriterias(ByVal IncludeActive As Boolean) As List(Of CallListCriteria)

    ''' <summary>
    ''' The statistics Get operations take no input and return whole tables. Each has a LatestUpdate
    ''' counterpart above with the same name stem.
    ''' </summary>
    <OperationContract()>
    Function GetHCToAgeStatistics() As List(Of HCToAge)

    <OperationContract()>
    Function GetBMIToAgeStatistics() As List(Of BMIToAge)

    <OperationContract()>
    Function GetLengthToAgeStatistics() As List(Of LengthToAge)

    <OperationContract()>
    Function GetStatureToAgeStatistics() As List(Of StatureToAge)

    <OperationContract()>
    Function GetWeightToAgeStatistics() As List(Of WeightToAge)

    <OperationContract()>
    Function GetWeightToGestationStatistics() As List(Of WeightToGestation)

    <OperationContract()>
    Function GetWeightToLengthStatistics() As List(Of WeightToLength)

    <OperationContract()>
    Function GetWeightToStatureStatistics() As List(Of WeightToStature)

    <OperationContract()>
    Function GetWHOWeightToAgeStatistics() As List(Of WHOWeightToAge)

    <OperationContract()>
    Function GetWHOLengthToAgeStatistics() As List(Of WHOLengthToAge)

    <OperationContract()>
    Function GetWHOHCToAgeStatistics() As List(Of WHOHCToAge)

    <OperationContract()>
    Function GetWHOWeightToLengthStatistics() As List(Of WHOWeightToLength)

    <OperationContract()>
    Function GetDietaryContact(ByVal DietaryContactID As Integer) As DietaryContact

    <OperationContract()>
    Function GetChildSocialContact(ByVal SocialContactID As Integer) As ChildSocialContact

    <OperationContract()>
    Function GetWomanSocialContact(ByVal SocialContactID As Integer) As WomanSocialContact

    <OperationContract()>
    Function GetChildAnthropometricContact(ByVal AnthroContactID As Integer) As ChildAnthropometricContact

    <OperationContract()>
    Function GetWomanAnthropometricContact(ByVal AnthroContactID As Integer) As WomanAnthropometricContact

    <OperationContract()>
    Function GetBloodworkContactByID(ByVal BloodworkContactID As Integer) As BloodworkContact

    <OperationContract()>
    Function GetLeadTestContactByID(ByVal LeadTestContactID As Integer) As LeadTestContact

    <OperationContract()>
    Function GetFamilyAssessmentContact(ByVal FamilyAssessmentContactID As Integer) As FamilyAssessmentContact

    ''' <summary>
    ''' GetWICElementRangeValidations, GetWICElementThresholds, GetRiskFactors, GetRiskCodes and
    ''' GetAnemiaCutOffs each pair with a LatestUpdate operation above that has the same stem.
    ''' </summary>
    <OperationContract()>
    Function GetWICElementRangeValidations() As List(Of WICElementRangeValidation)

    <OperationContract()>
    Function GetWICElementThresholds() As List(Of WICElementThreshold)

    <OperationContract()>
    Function GetRiskFactors() As List(Of RiskFactor)

    <OperationContract()>
    Function GetRiskCodes() As List(Of RiskCode)

    ''' <summary>
    ''' This returns items of Lookup.AnemiaCutOff, while the other lists near here use types without
    ''' the Lookup qualifier.
    ''' </summary>
    <OperationContract()>
    Function GetAnemiaCutOffs() As List(Of Lookup.AnemiaCutOff)

End Interface
