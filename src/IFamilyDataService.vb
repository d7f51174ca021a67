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

    <OperationContract()>
    Function DataDecode(ByVal DecodeMe As Byte()) As String

    <OperationContract()>
    Function GetFamilyHeaderDetails(ByVal FamilyID As Integer) As FamilyHeaderDetails

    <OperationContract()>
    Function GetFamilyTimeStamp(ByVal FamilyID As Integer) As Date

    <OperationContract()>
    Function GetChildTimeStamp(ByVal ChildID As Integer) As Date

    <OperationContract()>
    Function GetWomanTimeStamp(ByVal WomanID As Integer) As Date

    <OperationContract()>
    Function GetParentGuardian1FullName(ByVal FamilyID As Integer) As String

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

    <OperationContract()>
    Function GetIndividualsTimeStamp(ByVal FamilyID As Integer) As Date

    <OperationContract()>
    Function GetIndividualFullName(ByVal IndividualID As Integer) As String

    <OperationContract()>
    Function GetEnrolleeCountByStateAgencyAndMonth(StateAgencyID As Integer, Month As Integer, Year As Integer) As Integer

    <OperationContract()>
    Function GetEnrolleeCountByLocalAgencyAndMonth(LocalAgencyID As Integer, Month As Integer, Year As Integer) As Integer

    <OperationContract()>
    Function GetEnrolleeCountByClinicAndMonth(ClinicID As Integer, Month As Integer, Year As Integer) As Integer

    <OperationContract()>
    Function CreateFamilyFromPhalcon(ByVal FamilyData As PhalconFamilyData) As PhalconNewFamilyDataResponse

    <OperationContract()>
    Function GetUniqueFamilyID(ClinicID As Integer) As String

    <OperationContract()>
    Function UpdateFamilyFromPhalcon(ByVal FamilyData As PhalconFamilyData) As Boolean

    <OperationContract()>
    Function UpdateFamilyDetailsOnSaveNewParticipants(ByVal FamilyID As Integer) As Boolean

    <OperationContract()>
    Function UpdatePrimaryTelephone(ByVal FamilyID As Integer, ByVal PhoneID As Integer) As Boolean

    <OperationContract()>
    Function DeleteParentGuardian2(ByVal FamilyID As Integer) As Boolean

    <OperationContract()>
    Function DeleteCareTaker(ByVal FamilyID As Integer) As Boolean

    <OperationContract()>
    Function DeletePhysicalAddress(ByVal FamilyID As Integer) As Boolean

    <OperationContract()>
    Function DeleteMailingAddress(ByVal FamilyID As Integer) As Boolean

    <OperationContract()>
    Function DeleteTelephone(ByVal FamilyID As Integer, ByVal PhoneID As Integer) As Boolean

    ''' <summary>
    ''' The list is serialized into the message, so the service works on its own copy and changes to
    ''' it never reach the caller.
    ''' </summary>
    <OperationContract()>
    Function DeleteTelephones(ByVal FamilyID As Integer, ByVal PhoneIDs As IList(Of Integer)) As Boolean

    <OperationContract()>
    Function DeleteProxy1(ByVal FamilyID As Integer) As Boolean

    <OperationContract()>
    Function DeleteProxy2(ByVal FamilyID As Integer) As Boolean

    <OperationContract()>
    Function DeleteFamily(ByVal FamilyID As Integer) As Boolean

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

    <OperationContract()>
    Function UpdateFamilyIssuanceDay(ByVal FamilyID As Integer, ByVal IssuanceDay As Integer, ByVal SelectedClinicID As Integer, ByVal IsDisconnected As Boolean) As Boolean

    <OperationContract()>
    function UpdateFamilyIssuanceFrequency(ByVal FamilyID As Integer, ByVal IssuanceFrequencyID As Integer) As Boolean

    ''' <summary>
    ''' ClinicId is nullable, so a client may legitimately send no clinic. Implementations must
    ''' handle Nothing here rather than assume a value.
    ''' </summary>
    <OperationContract()>
    Function UpdateOnlineFamilyStatusAndClinic(ByVal FamilyID As Integer, ByVal IndividualIDs As List(Of Integer), ByVal Mode As String, ByVal IsClinicDiferrent As Boolean, ByVal ClinicId As Integer?) As Boolean

    <OperationContract()>
    Function UpdateFamilyProxyInactiveDate(ByVal _FamilyProxyActivationID As Integer, ByVal _InactiveDate As Date) As Boolean

    ''' <summary>
    ''' The reply carries a Date and a String by position. Swapping the type arguments silently
    ''' changes which value a client reads as Item1.
    ''' </summary>
    <OperationContract()>
    Function GetFamilyAuditDetails(ByVal FamilyID As Integer) As Tuple(Of Date, String)

    <OperationContract()>
    Function UpdateFamilyAuditFields(ByVal FamilyID As Integer) As Boolean

    <OperationContract()>
    Function CloseCaseFile(ByVal CaseFileNumber As String, ByVal CaseFileFinalAssessmentID As Integer, ByVal Comments As String) As Boolean

    ''' <summary>
    ''' IsOneWay is not set on this or any other Sub, so each one is still request-reply. The caller
    ''' waits for the operation to finish and receives any fault it raises.
    ''' </summary>
    <OperationContract()>
     Sub DeleteCaseInvestigators(ByVal _CaseInvestigationID As Integer)


    <OperationContract()>
    Sub SaveSanctionedIndividuals(ByVal _IDs As List(Of Integer), ByVal _CaseSanctionID As Integer)

    <OperationContract()>
    Function GetSanctionedIndividualIDs(ByVal _CaseSanctionID As Integer) As List(Of Integer)

    <OperationContract()>
    Function GetSanctionedIndividuals(ByVal _CaseSanctionID As Integer) As List(Of String)


    <OperationContract()>
    Sub SetIndividualDQStatus()

    <OperationContract()>
    Sub RemoveIndividualDQStatus()

    <OperationContract()>
    Function SearchDualEnrollments(ByVal SearchFilter As DualParticipationSearchFilter) As List(Of DualParticipationSearchResult)

    <OperationContract()>
    Function SearchDualIndividuals(ByVal SearchFilter As DualParticipationSearchFilter) As List(Of DualParticipationSearchResult)

    <OperationContract()>
    Function SearchDualParticipations(ByVal SearchFilter As DualParticipationSearchFilter) As List(Of DualParticipationSearchResult)

    <OperationContract()>
    Function SearchDualRedemptions(ByVal SearchFilter As DualParticipationSearchFilter) As List(Of DualParticipationSearchResult)

    <OperationContract()>
    Function SearchArbitraryParticipations(ByVal SearchFilter As ArbitraryParticipationSearchFilter) As List(Of DualParticipationSearchResult)

    <OperationContract()>
    Function CndsPersonLookupById(ByVal id As String) As CreateCndsPersonResponse

    <OperationContract()>
    Function CndsPersonMerge(ByVal sourceid As String, ByVal targetid As String, ByVal personid As Integer) As MergeCndsPersonResponse

    <OperationContract()>
    Function ProcessCndsBatchJob() As Boolean

    <OperationContract()>
    Function GetFamilyIDByEBTCardNo(ByVal EBTCardNo As String) As Integer

    ''' <summary>
    ''' NewCndsId is ByRef, so the service's value for it is returned in the reply along with the
    ''' Boolean result. The caller's value is also sent in the request.
    ''' </summary>
    <OperationContract()>
    Function GenerateOrReplaceCndsId(ByVal OldCndsId As String, GenerateNewId As Boolean, ByRef NewCndsId As String) As Boolean

    <OperationContract()>
    Function ConvertCndsIdToOriginalFormat(ByVal CndsId As String) As Boolean

    <OperationContract()>
    Function GetStateAgencyIDListByFamilyWICID(ByVal FamilyWICIDList As List(Of String)) As List(Of Tuple(Of String, Integer))

    <OperationContract()>
    Function GetParticipantInfoFromHis(ByVal CndsId As String, ByVal FipsCode As String) As Tormevo.Model.His.wicResultResponse

    ''' <summary>
    ''' Both individual IDs are nullable, so either may arrive as Nothing from a client. WICStaffID
    ''' is not nullable and is always sent.
    ''' </summary>
    <OperationContract()>
    Function SaveDuplicateIndividualStaffDecision(ByVal SelectedIndividualID As Integer?, ByVal CreatedIndividualID As Integer?, ByVal DecisionMade As String, ByVal WICStaffID As Integer) As Boolean

    <OperationContract()>
    Sub DeleteOtherStateparticipations(ByVal stateAbbreviationviation As String)

    <OperationContract()>
    Function UnLink(ByVal PrimaryIndividualID as Integer,
                    ByVal DuplicateIndividualID As Integer) As Boolean

    <OperationContract()>
    Function GetDuplicateIndividualLinksWithCndsIdCountByIndividualID(ByVal IndividualID As Integer,
                                                                      ByVal IsFetchingPrimaryLinks As Boolean) As Integer

    <OperationContract()>
    Function CanAddDuplicateIndividualLink(ByVal PrimaryIndividualID As Integer,
                                           ByVal DuplicateIndividualID As Integer) As DuplicateIndividualValidation

    <OperationContract()>
    Function DualParticipationBuild() As Boolean
    
    <OperationContract()>
    Function GetIDFromCndsTransactionHistory(ByVal ParticipantID As String) As Integer

    <OperationContract()>
    Function GetTelehealthPortalData(ByVal FamilyID As Integer,
                                             ByVal DataType As TelehealthDataType) As TelehealthPortalData

    <OperationContract()>
    Function IsTelehealthDataAvailableForFamily(ByVal FamilyID As Integer,
                                                ByVal DataType As TelehealthDataType) As Boolean

    <OperationContract()>
    Function IsTelehealthDocumentsAvailableForFamily(ByVal FamilyID As Integer,
                                                ByVal DataType As TelehealthDataType) As Boolean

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

    <OperationContract()>
    Function IsTelehealthSignatureAvailable(ByVal FamilyID As Integer, ByVal SignatureTypes As List(Of TelehealthSignatureType)) As Boolean

    <OperationContract()>
    Function IsFamilyInPortalDashboard(ByVal FamilyID As Integer) As Boolean

    <OperationContract()>
    Function GetTelehealthCommDocByLocation(ByVal ClinicIDList As List(Of Integer), ByVal Direction As Integer) As List(Of TelehealthCommSearchResult)

    <OperationContract()>
    Function GetTelehealthCommMessageByLocation(ByVal ClinicIDList As List(Of Integer), ByVal Direction As Integer) As List(Of TelehealthCommSearchResult)

    <OperationContract()>
    Function GetTelehealthGoogleMeetLink(ByVal AppointmentID As Integer) As String

    <OperationContract()>
    Sub LinkPregnancyOutcomeForChild(ByVal ChildID As Integer, ByVal PregnancyoutcomeID As Integer)

    <OperationContract()>
    Sub UnlinkPregnancyOutcomeForChild(ByVal ChildID As Integer, ByVal PregnancyOutcomeID As Integer)

    <OperationContract()>
    Function AddChildMedicalHealthCondition(ByVal PregnancyOutcomeID As Integer, ByVal HealthConditionID As Integer, ByVal CommentThreadID As Integer?) As Integer

    <OperationContract()>
    Sub DeleteAllChildMedicalHealthConditions(ByVal PregnancyOutcomeID As Integer)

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

    <OperationContract()>
    Function AddPregnancyLaborMedication(ByVal PregnancyID As Integer, ByVal LaborMedicationID As Integer) As Integer

    <OperationContract()>
    Sub DeleteAllPregnancyLaborMedications(ByVal PregnancyID As Integer)

    <OperationContract()>
    Sub RemovePregnancyOutcome(ByVal PregnancyOutcomeID As Integer)

    <OperationContract()>
    Sub LinkPregnancyOutcomeForPregnancy(ByVal PregnancyID As Integer, ByVal PregnancyOutcomeID As Integer)

    <OperationContract()>
    Sub UnlinkPregnancyOutcomeForPregnancy(ByVal PregnancyID As Integer, ByVal PregnancyOutcomeID As Integer, ByVal CanBeAutoDYADLinked As Boolean, ByVal UnlinkDyadFromChildHealth As Boolean)

    <OperationContract()>
    Sub UpdatePregnancyOutcomeGestationalAge(ByVal PregnancyOutcomeID As Integer, ByVal WeeksGestation As Integer?)

    <OperationContract()>
    Sub UpdatePregnancyWeightAtDelivery(ByVal PregnancyId As Integer, ByVal WeightAtDeliveryInGrams As Decimal)

    ''' <summary>
    ''' CommentThreadID is nullable, so a transfer can be requested without a comment thread.
    ''' </summary>
    <OperationContract()>
    Function TransferClinic(ByVal FamilyID As Integer, ByVal OldClinicID As Integer, ByVal NewClinicID As Integer, ByVal CommentThreadID As Integer?) As Boolean

    <OperationContract()>
    Function TransferFamily(ByVal IndividualIDs As IList(Of Integer), ByVal OldFamilyID As Integer, ByVal NewFamilyID As Integer, ByVal CommentThreadID As Integer?) As Boolean

    <OperationContract()>
    Function SoftDeleteParticipationDuringTransfer(ByVal IndividualIDs As IList(Of Integer), ByVal ParticipationMonthID As Integer) As Boolean

    
End Interface
