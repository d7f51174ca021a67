Imports System.ServiceModel
Imports Tormevo.Common.WebServices

''' <summary>
''' Uses the same namespace string as IAppointmentDataService. It is part of the contract's
''' identity on the wire, so changing it breaks clients and configuration built against the
''' current value.
''' </summary>
<ServiceContract([Namespace]:="www.fns.usda.gov/WIC/Tormevo")>
Public Interface ICarePlanDataService
    Inherits IServiceContract

    ''' <summary>
    ''' Get latest updated date of Nutrition education topics from Interim table
    ''' </summary>
    ''' <returns>latest updated date of Nutrition Education Topic</returns>
    <OperationContract()>
    Function GetNutritionEducationTopicsLatestUpdate() As Date

    ''' <summary>
    ''' DeleteNutritionEducationContactDetail
    ''' </summary>
    ''' <param name="NtritionalEducationContactDetailID">NutritionEducationContactDetailID to be deleted</param>
    ''' <returns>true/false</returns>
    <OperationContract()>
    Function DeleteNutritionEducationContactDetail(ByVal NtritionalEducationContactDetailID As Integer) As Boolean

    ''' <summary>
    ''' Takes no parameters and returns only a Boolean. The caller cannot choose which records
    ''' the end-of-day run processes; that is decided entirely on the service side. A False
    ''' result gives no further detail, so failures have to be traced in the service itself.
    ''' </summary>
    <OperationContract()>
    Function NutritionEducationEODProcess() As Boolean

    ''' <summary>
    ''' Deletes the record from BreastPumpIssuanceAnswers for specified answer ID(s)
    ''' </summary>
    ''' <returns>True/False</returns>
    <OperationContract()>
    Function DeleteBreastPumpIssuanceAnswers(ByVal BreastPumpIssuanceContactID As Integer, ByVal BreastPumpIssuanceAnswerIDs As IList(Of Integer)) As Boolean

    ''' <summary>
    ''' Remove BreastPumpIssuanceQuestion record and related answers
    ''' </summary>
    ''' <param name="BreastPumpIssuanceQuestionID">BreastPumpIssuanceQuestionID to remove</param>
    <OperationContract()>
    Sub RemoveBreastPumpIssuanceQuestion(ByVal BreastPumpIssuanceQuestionID As Integer)

    ''' <summary>
    ''' Remove BreastPumpIssuanceQuestionAnswer record
    ''' </summary>
    ''' <param name="BreastPumpIssuanceQuestionAnswerID">BreastPumpIssuanceQuestionAnswerID to remove</param>
    <OperationContract()>
    Sub RemoveBreastPumpIssuanceQuestionAnswer(ByVal BreastPumpIssuanceQuestionAnswerID As Integer)

    ''' <summary>
    ''' Remove all BreastPumpIssuanceAnswer record in case of user has changed "Yes" to "No" or "No" to Null, removing all BreastPumpIssuanceAnswers for question prior to save
    ''' </summary>
    ''' <param name="BreastPumpIssuanceQuestionID">BreastPumpIssuanceQuestionID to remove</param>
    <OperationContract()>
    Sub RemoveBreastPumpIssuanceAnswersForQuestion(ByVal BreastPumpIssuanceQuestionID As Integer)

    ''' <summary>
    ''' Deletes the record from PeerCounseling table
    ''' </summary>
    <OperationContract()>
    Function DeletePeerCounseling(PeerCounselingID As Integer) As Boolean

    ''' <summary>
    ''' Deletes the record from FreeFormCarePlanGoal table
    ''' </summary>
    <OperationContract()>
    Function DeleteFreeFormGoal(CarePlanGoalID As Integer) As Boolean

    ''' <summary>
    ''' Deletes the record from CarePlanGoalAssigned table
    ''' </summary>
    <OperationContract()>
    Function DeleteCarePlanGoalAssigned(CarePlanGoalAssignedID As Integer) As Boolean

    ''' <summary>
    ''' Deletes the record from Referral table
    ''' </summary>
    ''' <param name="ReferralContactDetailID">ReferralContactDetailID</param>
    <OperationContract()>
    Function DeleteReferralContactDetail(ReferralContactDetailID As Integer) As Boolean

    ''' <summary>Gets Individual's previous cert end date if prevcertenddate is with in 30 days of current cert start date.</summary>
    ''' <returns>Result</returns>
    <OperationContract()>
    Function PrevCertEndDateWithIn30DaysOfCertStartdate(CertId As Integer, IndId As Integer) As Date

    ''' <summary>
    ''' Every member of this interface carries OperationContract with no arguments, so each is a
    ''' request-reply operation whose wire name is the method name itself. Renaming a method or a
    ''' parameter changes the message shape that clients were built against. Two members sharing a
    ''' name would each need a distinct Name value, because the contract cannot hold overloads.
    ''' </summary>
    <OperationContract()>
    Function GetNutritionEducationTopics() As List(Of NutritionEducationTopic)

    ''' <summary>
    ''' The Integer argument is named contactDetailID, while
    ''' GetNutritionEducationTopicByClassMethodID below takes nutritionEducationTopicMethodID. Both
    ''' return a single NutritionEducationTopic, so a caller picks the lookup by which key it holds.
    ''' </summary>
    <OperationContract()>
    Function GetNutritionEducationTopic(ByVal contactDetailID As Integer) As NutritionEducationTopic

    <OperationContract()>
    Function GetNutritionEducationTopicByClassMethodID(ByVal nutritionEducationTopicMethodID As Integer) As NutritionEducationTopic

    ''' <summary>
    ''' Arguments are serialized across the wire by value. Any change the service makes to the topic
    ''' reaches the caller only through the returned NutritionEducationTopic. A caller that keeps
    ''' using the object it passed in still holds the state from before the save.
    ''' </summary>
    <OperationContract()>
    Function SaveOrUpdateNutritionEducationTopic(ByVal nutritionEducationTopic As NutritionEducationTopic) As NutritionEducationTopic

    <OperationContract()>
    Function GetNutritionEducationTopicMethodByID(ByVal nutritionEducationTopicMethodID As Integer) As NutritionEducationTopicMethod

    ''' <summary>
    ''' Takes no arguments, so the caller cannot narrow which providers come back; any filtering
    ''' happens on the service side.
    ''' </summary>
    <OperationContract()>
    Function GetNutritionEducationProviders() As List(Of NutritionalEducationProvider)

    <OperationContract()>
    Function GetNutritionalEducationProviderByID(ByVal nutritionalEducationProviderID As Integer) As NutritionalEducationProvider

    ''' <summary>
    ''' Unlike SaveOrUpdateNutritionEducationTopic, this returns an Integer rather than the saved
    ''' object. The caller gets back only that number, not any other field the service sets on the
    ''' provider.
    ''' </summary>
    <OperationContract()>
    Function SaveOrUpdateNutritionEducationProvider(ByVal nutritionEducationProvider As NutritionalEducationProvider) As Integer

    <OperationContract()>
    Function GetNutritionEducationContact(ByVal id As Integer) As NutritionEducationContact

    <OperationContract()>
    Function GetNutritionEducationContacts(ByVal individualID As Integer) As List(Of NutritionEducationContact)

    ''' <summary>
    ''' Has the same result type as GetNutritionEducationContacts but also takes certificationID.
    ''' Both IDs are plain Integers here, so this signature cannot send Nothing for the
    ''' certification, unlike GetCarePlanGoalAssignsForCertificationPeriod, which takes Integer?.
    ''' </summary>
    <OperationContract()>
    Function GetNutritionEducationContactsByIndividualAndCertID(ByVal individualID As Integer, ByVal certificationID As Integer) As List(Of NutritionEducationContact)

    ''' <summary>
    ''' An empty list and Nothing serialize differently and reach the service as different values;
    ''' how each is treated is decided by the implementation.
    ''' </summary>
    <OperationContract()>
    Function GetNutritionEducationContactByIndividual(ByVal individualIDs As List(Of Integer)) As List(Of NutritionEducationContact)

    ''' <summary>
    ''' mode is a plain String, so the contract places no limit on its values; which values are
    ''' accepted is decided by the service.
    ''' </summary>
    <OperationContract()>
    Function GetNutritionEducationContactByIndividualAndDate(ByVal individualIDs As List(Of Integer), ByVal contactDate As DateTime, ByVal mode As String) As List(Of NutritionEducationContact)

    ''' <summary>
    ''' The whole list goes out by value and a single Integer comes back, so the
    ''' NutritionEducationContact objects the caller holds are not updated by the save.
    ''' </summary>
    <OperationContract()>
    Function SaveNutrionEducationContact(ByVal nutritionEducationContacts As List(Of NutritionEducationContact)) As Integer

    <OperationContract()>
    Function GetNutritionEducationContactDetailsByContactDetailID(ByVal nutritionEducationContactDetailID As Integer) As NutritionEducationContactDetail

    ''' <summary>
    ''' Takes several individual IDs where GetNutritionEducationContactDetailsByIndividual below
    ''' takes one, so a caller can fetch details for many individuals in one round trip.
    ''' </summary>
    <OperationContract()>
    Function GetNutritionEducationContactDetailsByFamily(ByVal individualIDs As List(Of Integer)) As List(Of NutritionEducationContactDetail)

    <OperationContract()>
    Function GetNutritionEducationContactDetailsByIndividual(ByVal individualID As Integer) As List(Of NutritionEducationContactDetail)

    <OperationContract()>
    Function GetNutritionEducationContactDetailsByNutritionEducationContactID(ByVal nutritionEducationContactID As Integer) As List(Of NutritionEducationContactDetail)

    ''' <summary>
    ''' The detail and an individualID travel as separate arguments. SaveOrUpdatePeerCounseling,
    ''' AddOrUpdateBreastPumpIssuanceContact and SaveOrUpdateReferralContactDetail use the same
    ''' shape: an entity followed by an Integer.
    ''' </summary>
    <OperationContract()>
    Function SaveOrUpdateNutritionEducationContactDetail(ByVal nutritionEducationContactDetail As NutritionEducationContactDetail, ByVal individualID As Integer) As Integer

    <OperationContract()>
    Function GetNutritionEducationContactRefusedByContactID(ByVal contactID As Integer) As List(Of NutritionEducationContactRefusal)

    ''' <summary>
    ''' Has no Get prefix but returns a list, built from two Date bounds and a list of clinic IDs.
    ''' Whether the bounds are inclusive is decided by the implementation.
    ''' </summary>
    <OperationContract()>
    Function NutritionEducationClassRefusalsByClinicIDList(ByVal startDate As Date, ByVal endDate As Date, ByVal clinicIDs As List(Of Integer)) As List(Of NutritionEducationContactRefusal)

    <OperationContract()>
    Function GetCarePlanGoal(ByVal carePlanGoalID As Integer) As CarePlanGoal

    ''' <summary>
    ''' The only input is a Boolean, so each call returns the set of goals for one value of
    ''' canApplyToFamily.
    ''' </summary>
    <OperationContract()>
    Function GetCarePlanGoals(ByVal canApplyToFamily As Boolean) As List(Of CarePlanGoal)

    <OperationContract()>
    Function GetCarePlanGoalsByFamily(ByVal familyID As Integer) As List(Of CarePlanGoal)

    ''' <summary>
    ''' This contract has no separate update operation for CarePlanGoal; it offers only adding,
    ''' reading and DeleteFreeFormGoal.
    ''' </summary>
    <OperationContract()>
    Function AddCarePlanGoal(ByVal carePlanGoal As CarePlanGoal) As Integer

    <OperationContract()>
    Function GetCarePlanGoalAssigns(ByVal individualID As Integer) As List(Of CarePlanGoalAssigned)

    ''' <summary>
    ''' certificationID is Integer?, so callers may send Nothing. What the service returns in that
    ''' case is not fixed by this signature.
    ''' </summary>
    <OperationContract()>
    Function GetCarePlanGoalAssignsForCertificationPeriod(ByVal individualID As Integer, ByVal certificationID As Integer?) As List(Of CarePlanGoalAssigned)

    <OperationContract()>
    Function GetCarePlanGoalFamilyAssigns(ByVal familyID As Integer) As List(Of CarePlanGoalAssigned)

    ''' <summary>
    ''' The history lookups come as an individual/family pair taking one Integer each, matching the
    ''' GetCarePlanGoalAssigns and GetCarePlanGoalFamilyAssigns pair above.
    ''' </summary>
    <OperationContract()>
    Function GetCarePlanGoalAssignsHistoryForIndividual(ByVal individualID As Integer) As List(Of CarePlanGoalAssigned)

    <OperationContract()>
    Function GetCarePlanGoalAssignsHistoryForFamily(ByVal familyID As Integer) As List(Of CarePlanGoalAssigned)

    ''' <summary>
    ''' The single-item form returns an Integer. The list forms below return only a Boolean.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateCarePlanGoalAssigned(ByVal carePlanGoalAssigned As CarePlanGoalAssigned) As Integer

    ''' <summary>
    ''' carePlanGoalsAssigned is ByRef, so the caller's list is replaced with the one the service
    ''' sends back.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateCarePlanGoalAssignedAll(ByRef carePlanGoalsAssigned As List(Of CarePlanGoalAssigned)) As Boolean

    ''' <summary>
    ''' Unlike AddOrUpdateCarePlanGoalAssignedAll, the list here is ByVal. The caller's objects are
    ''' never replaced, and only a Boolean comes back.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateCarePlanGoalAssigns(ByVal carePlanGoalsAssigned As List(Of CarePlanGoalAssigned)) As Boolean

    <OperationContract()>
    Function GetIndividualCarePlanStatements(ByVal individualID As Integer) As List(Of CarePlanStatement)

    <OperationContract()>
    Function GetFamilyCarePlanStatements(ByVal familyID As Integer) As List(Of CarePlanStatement)

    ''' <summary>
    ''' A Sub under a plain OperationContract still waits for the reply, so service faults reach the
    ''' caller. It returns no value, so the caller learns no key from this call.
    ''' </summary>
    <OperationContract()>
    Sub AddOrUpdateCarePlanStatement(ByVal carePlanStatement As CarePlanStatement)

    ''' <summary>
    ''' Takes the whole Individual object rather than an ID, so the full Individual graph is
    ''' serialized on every call, along with a CarePlanType.
    ''' </summary>
    <OperationContract()>
    Function GetPregnantWomanDetailedCarePlanData(ByVal individual As Individual, ByVal type As CarePlanType) As IndividualDetailedCarePlan

    <OperationContract()>
    Function GetPeerCounselingContacts(ByVal individualID As Integer) As List(Of BreastFeedingPeerCounseling)

    <OperationContract()>
    Function SaveOrUpdatePeerCounseling(ByVal peerCounseling As BreastFeedingPeerCounseling, ByVal individualID As Integer) As Integer

    <OperationContract()>
    Function GetBreastPumpIssuanceContact(ByVal individualID As Integer) As List(Of BreastPumpIssuanceContact)

    ''' <summary>
    ''' Keyed by product type alone. The reservations variant below adds an asOfDate, so its result
    ''' depends on the date sent as well as the type.
    ''' </summary>
    <OperationContract()>
    Function GetBreastPumpIssuanceContactByProductType(ByVal productTypeID As Integer) As List(Of BreastPumpIssuanceContact)

    <OperationContract()>
    Function GetBreastPumpIssuanceContactReservationsByProductType(ByVal productTypeID As Integer, ByVal asOfDate As Date) As List(Of BreastPumpIssuanceContact)

    <OperationContract()>
    Function GetBreastPumpIssuanceContactByInventoryTransactionID(ByVal transactionID As Integer) As BreastPumpIssuanceContact

    <OperationContract()>
    Function AddOrUpdateBreastPumpIssuanceContact(ByVal breastPumpIssuanceContact As BreastPumpIssuanceContact, ByVal individualID As Integer) As Integer

    <OperationContract()>
    Function GetBreastPumpIssuanceAnswers(ByVal breastPumpIssuanceContactID As Integer) As List(Of BreastPumpIssuanceAnswer)

    ''' <summary>
    ''' The argument order here puts the contact ID first and the answer second, the reverse of
    ''' AddOrUpdateBreastPumpIssuanceContact, where the entity comes first.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateBreastPumpIssuanceAnswer(ByVal breastPumpIssuanceContactID As Integer, ByVal breastPumpIssuanceAnswer As BreastPumpIssuanceAnswer) As Integer

    ''' <summary>
    ''' activeOnly is the only filter, so a caller gets either the set restricted by it or the
    ''' unrestricted set.
    ''' </summary>
    <OperationContract()>
    Function GetBreastPumpIssuanceQuestions(ByVal activeOnly As Boolean) As List(Of BreastPumpIssuanceQuestion)

    ''' <summary>
    ''' Takes a question ID and returns a single BreastPumpIssuanceQuestion.
    ''' </summary>
    <OperationContract()>
    Function GetDefaultNextQuestion(ByVal breastPumpIssuanceQuestionID As Integer) As BreastPumpIssuanceQuestion

    <OperationContract()>
    Function AddOrUpdateBreastPumpIssuanceQuestion(ByVal breastPumpIssuanceQuestion As BreastPumpIssuanceQuestion) As Integer

    <OperationContract()>
    Function GetBreastPumpIssuanceQuestionAnswer(ByVal questionAnswerID As Integer) As BreastPumpIssuanceQuestionAnswer

    <OperationContract()>
    Function GetBreastPumpIssuanceQuestionAnswersForQuestion(ByVal breastPumpIssuanceQuestionID As Integer) As List(Of BreastPumpIssuanceQuestionAnswer)

    ''' <summary>
    ''' Returns an Integer rather than the saved object, like AddOrUpdateBreastPumpIssuanceQuestion
    ''' above, so the caller's BreastPumpIssuanceQuestionAnswer is not refreshed.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateBreastPumpIssuanceQuestionAnswer(ByVal breastPumpIssuanceQuestionAnswer As BreastPumpIssuanceQuestionAnswer) As Integer

    <OperationContract()>
    Function GetReferalContact(ByVal referralContactID As Integer) As ReferralContact

    <OperationContract()>
    Function GetReferralContactHistory(ByVal individualIDs As List(Of Integer)) As List(Of ReferralContact)

    ''' <summary>
    ''' A list goes in and only a Boolean comes back, so the caller cannot see from the result which
    ''' items were saved.
    ''' </summary>
    <OperationContract()>
    Function SaveOrUpdateReferralContact(ByVal referralContacts As List(Of ReferralContact)) As Boolean

    <OperationContract()>
    Function SaveOrUpdateReferralContactDetail(ByVal referralContactDetail As ReferralContactDetail, ByVal referralContactID As Integer) As Integer

    ''' <summary>
    ''' Every numeric input is nullable, and searchType and zipCode are Strings, so the caller can
    ''' leave out any combination. Which combinations the service accepts is decided by the
    ''' implementation.
    ''' </summary>
    <OperationContract()>
    Function GetListOfReferredOrganization(ByVal homeLatitude As Decimal?, ByVal homeLongitude As Decimal?, ByVal clinicLatitude As Decimal?, ByVal clinicLongitude As Decimal?, ByVal programID As Integer?,
                                           ByVal miles As Integer?, ByVal searchType As String, ByVal countyID As Integer?, ByVal zipCode As String) As List(Of Organization)

    ''' <summary>
    ''' Unlike GetListOfReferredOrganization, all three inputs are non-nullable, so a caller must
    ''' always supply coordinates and a distance.
    ''' </summary>
    <OperationContract()>
    Function GetListOfClinicsByProximity(ByVal clinicLatitude As Decimal, ByVal clinicLongitude As Decimal, ByVal miles As Integer) As List(Of ClinicSearch)

    <OperationContract()>
    Function GetAllOrganizations() As List(Of Organization)

    <OperationContract()>
    Function GetOrganization(ByVal organizationID As Integer) As Organization

    ''' <summary>
    ''' Returns the Organization itself rather than an Integer, so the caller should keep the
    ''' returned instance instead of the one it sent.
    ''' </summary>
    <OperationContract()>
    Function SaveOrUpdateReferralOrganization(ByVal organization As Organization) As Organization

    <OperationContract()>
    Function GetOrganizationHoursOfOperation(ByVal organizationID As Integer) As List(Of HoursOfOperation)

    <OperationContract()>
    Function GetAddressByID(ByVal physicalAddressID As Integer) As Address

    <OperationContract()>
    Function GetContactPerson(ByVal contactPersonID As Integer) As Person

    ''' <summary>
    ''' Takes the same arguments as GetAllActivityHistory below plus activityID.
    ''' </summary>
    <OperationContract()>
    Function GetSelectedActivityHistory(ByVal individualIDs As List(Of Integer), ByVal activityID As Integer, ByVal familyID As Integer, ByVal startDate As Date, ByVal endDate As Date,
                                        ByVal isEBTEnabled As Boolean, ByVal isDisconnected As Boolean, ByVal isSelectedAllParticipant As Boolean) As List(Of JournalTransactionHistory)

    <OperationContract()>
    Function GetAllActivityHistory(ByVal individualIDs As List(Of Integer), ByVal familyID As Integer, ByVal startDate As Date, ByVal endDate As Date,
                                   ByVal isEBTEnabled As Boolean, ByVal isDisconnected As Boolean, ByVal isSelectedAllParticipant As Boolean) As List(Of JournalTransactionHistory)

    ''' <summary>
    ''' From here to the end of the interface, each operation takes one Integer key and returns one
    ''' object. They have no list or save counterparts in this block.
    ''' </summary>
    <OperationContract()>
    Function GetCertificationInformation(ByVal certificationID As Integer) As Certification

    <OperationContract()>
    Function GetNutritionEducationInformation(ByVal nutritionID As Integer) As NutritionEducationContactDetail

    <OperationContract()>
    Function GetBreastPumpInformation(ByVal breastPumpIssuanceContactID As Integer) As BreastPumpIssuanceContact

    <OperationContract()>
    Function GetReferralInformation(ByVal referralContactDetailID As Integer) As ReferralContactDetail

    <OperationContract()>
    Function GetPeerInformation(ByVal peerID As Integer) As BreastFeedingPeerCounseling

    <OperationContract()>
    Function GetGoalsInformation(ByVal carePlanGoalAssignedID As Integer) As CarePlanGoalAssigned

    <OperationContract()>
    Function GetFoodInstrumentInformation(ByVal foodInstrumentID As Integer) As FoodInstrument

    <OperationContract()>
    Function GetFoodPrescribedInformation(ByVal foodPrescribedID As Integer) As FoodPrescriptionDetail

    <OperationContract()>
    Function GetCardIssuanceInformation(ByVal cardIssuanceID As Integer) As CardIssuance

    ''' <summary>
    ''' Named without the Get prefix that the surrounding lookups use. It is called by this name as
    ''' it stands, since the method name is the operation name on the wire.
    ''' </summary>
    <OperationContract()>
    Function CardDeactivationInformation(ByVal cardIssuanceID As Integer) As CardDeactivation

    <OperationContract()>
    Function GetTransferLogClinicInformation(ByVal transferLogClinicID As Integer) As TransferLogClinic

    <OperationContract()>
    Function GetTransferLogFamilyInformation(ByVal transferLogFamilyID As Integer) As TransferLogFamily

End Interface
