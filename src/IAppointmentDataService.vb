' Defines the WCF service contract that clients use to schedule and manage appointments,
' master-calendar slots and templates, clinic hours and holidays, communication queues, staff and
' vendor training events, nutrition education classes and telehealth requests. Each operation is a
' request and a reply, so every argument and result, including lists, dictionaries and tuples, is
' serialized into the messages. ByRef parameters travel both ways and come back in the reply next
' to the return value. No operation is marked one-way, so callers wait for every reply. WCF needs
' unique operation names, so any overload would need its own Name.
Imports System.ServiceModel
Imports Tormevo.Common.WebServices

''' <summary>
''' The contract namespace qualifies the service's message and metadata names, so changing it breaks
''' clients generated against the current value.
''' </summary>
<ServiceContract([Namespace]:="www.fns.usda.gov/WIC/Tormevo")>
Public Interface IAppointmentDataService
    Inherits IServiceContract

    ''' <summary>
    ''' Get All Appointment Types and Their Latest Update date
    ''' </summary>
    ''' <returns>Latest Update Datetime</returns>
    <OperationContract()>
    Function GetAllAppointmentTypesLatestUpdate(ClinicID As Integer) As Date

    ''' <summary>
    ''' Deletes the appUserAppointment Type.
    ''' </summary>
    ''' <param name="AppointmentTypeID">Data object to delete.</param>
    ''' <returns>True/False Boolean flag.</returns>
    <OperationContract()>
    Function DeleteAppointmentType(ByVal AppointmentTypeID As Integer, AppointmentTypeWicCategoryIDs As List(Of Integer)) As Boolean

    ''' <summary>
    ''' Checks whether AppointmentTypeID has been used in Master Calnedar Slot/Slot Templates
    ''' </summary>
    ''' <returns>Boolean flag True/False</returns>
    <OperationContract()>
    Function AppointmentTypeIsUsedInMasterCalenderOrSlotTemplate(ByVal AppointmentTypeID As Integer) As Boolean

    ''' <summary>Saves the display order of appointment types</summary>
    <OperationContract()>
    Function SaveAppointmentTypeDisplayOrder(ByVal DisplayOrderChangeIDs As Dictionary(Of Integer, Integer)) As Boolean

    ''' <summary>
    ''' Get Audit information
    ''' </summary>
    ''' <param name="AppointmentTypeID">audit filer ID</param>
    ''' <returns>audit details created/modified by information</returns>
    <OperationContract()>
    Function GetAppointmentTypeAuditDetails(ByVal AppointmentTypeID As Integer) As Tuple(Of Date, String)

    ''' <summary>
    ''' Get All the Resource Based Appointment Slot Templates for Primary Clinic - Active and Inactive 
    ''' </summary>
    <OperationContract()>
    Function GetAllResourceBasedAppointmentSlotTemplateList(ClinicID As Integer) As List(Of AppointmentTemplateListItem)

    ''' <summary>
    ''' Get the Resource Based Appointment Slot Templates for Primary Clinic based on Active/Inactive status and Selected Duration Type
    ''' </summary>
    <OperationContract()>
    Function GetResourceBasedAppointmentSlotTemplateList(ClinicID As Integer, AppointmentTemplateDurationTypeID As Integer, IsActiveOnly As Boolean) As List(Of AppointmentTemplateListItem)

    ''' <summary>
    ''' Get the Number Based Appointment Slot Templates for Primary Clinic
    ''' </summary>
    <OperationContract()>
    Function GetNumberBasedAppointmentSlotTemplateList(ClinicID As Integer, AppointmentTemplateDurationTypeID As Integer, IsActiveOnly As Boolean) As List(Of AppointmentTemplateListItem)

    ''' <summary>
    ''' Get All the Resource Based Appointment Slot Templates for Primary Clinic - Only Active 
    ''' </summary>
    <OperationContract()>
    Function GetActiveResourceBasedAppointmentSlotTemplateList(ClinicID As Integer) As List(Of AppointmentTemplateListItem)

    ''' <summary>
    ''' Get All the Number Based Appointment Slot Templates for Primary Clinic - Active and Inactive 
    ''' </summary>
    <OperationContract()>
    Function GetAllNumberBasedAppointmentSlotTemplateList(ClinicID As Integer) As List(Of AppointmentTemplateListItem)

    ''' <summary>
    ''' Get All the Number Based Appointment Slot Templates for Primary Clinic - Only Active 
    ''' </summary>
    <OperationContract()>
    Function GetActiveNumberBasedAppointmentSlotTemplateList(ClinicID As Integer) As List(Of AppointmentTemplateListItem)

    ''' <summary>
    ''' Checks whether custom template name exists for Primary Clinc before adding from AppointmnetMaster UI page
    ''' </summary>
    ''' <returns>True/False</returns>
    <OperationContract()>
    Function CheckIfTemplateNameIsAlreadyExists(ByVal Name As String, AppointmentTemplateType As AppointmentModule.TemplateType, ClinicID As Integer) As Boolean

    ''' <summary>
    ''' Get Audit information
    ''' </summary>
    ''' <param name="TemplateID">audit filer ID</param>
    ''' <returns>audit details created/modified by information</returns>
    <OperationContract()>
    Function GetTemplateAuditDetails(ByVal TemplateID As Integer, ByVal TemplateType As AppointmentModule.TemplateType) As AuditDetails

    ''' <summary>
    ''' Get the Asset Templates for Primary Clinic based on Active/Inactive status and Selected Duration Type
    ''' </summary>
    <OperationContract()>
    Function GetAssetTemplatesListByClinicIDAndDurationType(ClinicID As Integer, DurationTypeID As Integer, IsActiveOnly As Boolean) As List(Of AppointmentTemplateListItem)

    ''' <summary>
    ''' Get the Asset Templates for Primary Clinic - Only Active
    ''' </summary>
    <OperationContract()>
    Function GetActiveAssetTemplatesListByClinicID(ClinicID As Integer) As List(Of AppointmentTemplateListItem)

    ''' <summary>
    ''' Get the Asset Templates for Primary Clinic - Active and Inactive
    ''' </summary>
    <OperationContract()>
    Function GetAllAssetTemplatesList(ClinicID As Integer) As List(Of AppointmentTemplateListItem)

    ''' <summary>
    ''' Get All the ClinicHours Templates for Primary Clinic - ActiveOnly
    ''' </summary>
    <OperationContract()>
    Function GetAllActiveClinicHoursTemplatesList(clinicID As Integer) As List(Of AppointmentTemplateListItem)

    ''' <summary>
    '''  Get the Clinic Hours Templates for Primary Clinic based on Duration Type - Active and Inactive
    ''' </summary>
    <OperationContract()>
    Function GetAllClinicHoursTemplatesListByDurationType(ClinicID As Integer, AppointmentTemplateDurationTypeID As Integer) As List(Of AppointmentTemplateListItem)

    ''' <summary>
    ''' Get Holiday latest update date
    ''' </summary>
    ''' <returns>latest update date</returns>
    <OperationContract()>
    Function GetAllClinicHolidaysLatestUpdate(ClinincID As Integer) As Date

    ''' <summary>
    ''' Gets all ClinicHours Templates of Primary Clinic - Active and Inactive
    ''' </summary>
    <OperationContract()>
    Function GetAllClinicHoursTemplatesList(clinicID As Integer) As List(Of AppointmentTemplateListItem)

    ''' <summary>
    ''' Get Latest update date for ClinicHours collection
    ''' </summary>
    ''' <returns>Latest Update Datetime</returns>
    <OperationContract()>
    Function GetCurrentYearClinicHoursOfOperationLatestUpdate(ByVal ClinicID As Integer) As Date

    ''' <summary>Check for the resources availiblity</summary>
    <OperationContract()>
    Function CheckStaffEventResourcesAvailability(StaffEventID As Integer, ScheduledDate As Date, RequiredTime As TimespanBase, InputCriteria As List(Of StaffEventResourceAvailability)) As List(Of StaffEventResourceAvailability)

    ''' <summary>Search for available wic staff</summary>
    <OperationContract()>
    Function GetAvailableWICStaffForStaffEvent(Criteria As StaffEventWICStaffSearchCriteria) As List(Of StaffEventWICStaffSearchResult)

    ''' <summary>Searches for the list of WICStaff LocationIDs</summary>
    ''' <param name="ID">WICStaffID</param>
    <OperationContract()>
    Function GetWICStaffAccessibleLocations(ID As Integer) As List(Of StaffEventWICStaffSearchResult)

    ''' <summary>Cancel staffing events</summary>
    <OperationContract()>
    Function CancelStaffEvents(StaffEventIDs As List(Of Integer)) As Boolean

    ''' <summary>Cancel training Event for Vendor</summary>
    <OperationContract()>
    Function CancelTrainingEventRegistrationForVendor(ByVal StaffEventID As Integer, VendorID As Integer) As Boolean

    ''' <summary>Gets all the future vendor training events for the vendor</summary>
    ''' <param name="VendorID">Vendor ID</param>
    <OperationContract()>
    Function GetFutureVendorTrainingEventsByVendorID(VendorID As Integer) As List(Of VendorTrainingEventDisplay)

    ''' <summary>To get vendor tipreport</summary>
    ''' <param name="VendorWICID">VendorWICID</param>
    ''' <param name="FiscalYear">FiscalYear</param>
    <OperationContract()>
    Function GetVendorTrainingTypeforTIPReport(VendorWICID As String, FiscalYear As Integer) As String

    ''' <summary>
    ''' Check if we can apply template to selected dates
    ''' </summary>
    <OperationContract()>
    Function CheckIfWeCanApplyTemplateOnSelectedDates(ClinicID As Integer, TemplateType As AppointmentModule.TemplateType, TemplateOption As AppointmentModule.AppointmentTemplateDurationType,
                                                      TemplateID As Integer, StartDate As Date, EndDate As Date, ListOfSelectedDates As List(Of Date), IsInPreviewMode As Boolean) As List(Of MasterCalendarConflict)

    ''' <summary>
    ''' Applies Template on Selected Dates
    ''' </summary>
    <OperationContract()>
    Function ApplyTemplateOnSelectedDates(ClinicID As Integer, TemplateType As AppointmentModule.TemplateType, TemplateOption As AppointmentModule.AppointmentTemplateDurationType, AppointmentAllTemplateApplyOptionID As Integer, ApplyOptionData As String,
                                                      TemplateID As Integer, StartDate As Date, EndDate As Date, ListOfSelectedDates As List(Of Date)) As Boolean

    ''' <summary>
    ''' Get the List of Nutrition Education Class Templates for Primary Clinic
    ''' </summary>
    <OperationContract()>
    Function GetNutritionEducationClassTemplatesListByClinicIDAndDurationType(ClinicID As Integer, DurationTypeID As Integer, IsActiveOnly As Boolean) As List(Of AppointmentTemplateListItem)

    ''' <summary>
    ''' Get the List of Nutrition Education Class Templates for Primary Clinic
    ''' </summary>
    <OperationContract()>
    Function GetActiveNutritionEducationClassTemplatesListByClinicID(ClinicID As Integer) As List(Of AppointmentTemplateListItem)

    ''' <summary>
    ''' Get the List of Nutrition Education Class Templates for Primary Clinic
    ''' </summary>
    <OperationContract()>
    Function GetAllNutritionEducationClassTemplatesList(ClinicID As Integer) As List(Of AppointmentTemplateListItem)

    ''' <summary>
    ''' Returns an unnamed three-part tuple of an integer, a string and a flag. Clients read it by
    ''' position, so the item order is part of the contract.
    ''' </summary>
    <OperationContract()>
    Function FindLeastLoadedStaffOrGenricRoleID(CalendarDate As Date, ClinicID As Integer, Time As TimespanBase, AppointmentTypeID As Integer) As Tuple(Of Integer, String, Boolean)

    ''' <summary>
    ''' Each result item is a positional tuple of an integer, two dates and another integer.
    ''' Reordering the items would silently swap fields for existing callers.
    ''' </summary>
    <OperationContract()>
    Function GetNextPossibleAppointments(ByVal ClinicID As Integer, ByVal FamilyID As Integer) As List(Of Tuple(Of Integer, Date, Date, Integer))


    ''' <summary>
    ''' Takes a list of appointment IDs and gives back one flag for the whole list, unlike the
    ''' cancellation check below, which takes a single ID.
    ''' </summary>
    <OperationContract()>
    Function IsAppointmentRescheduleAttemptWithinAllowedLimitForParticipants(ByVal AppointmentIDs As List(Of Integer)) As Boolean


    ''' <summary>
    ''' Checks one appointment only, so callers with several appointments must call once per ID.
    ''' </summary>
    <OperationContract()>
    Function IsAppointmentCancellationAttemptWithinAllowedLimitForParticipants(ByVal AppointmentID As Integer) As Boolean

    <OperationContract()>
    Function IsIndividualNeedsNutritionEducationIndividualAppointment(ByVal IndividualID As Integer) As Boolean

    ''' <summary>
    ''' Returns an Integer rather than the Boolean that DeleteCommunicationQueue and
    ''' DeletePendingList return, and is scoped by both a user ID and a clinic ID.
    ''' </summary>
    <OperationContract()>
    Function DeleteAppUserCalendarCriteriaByAppUserID(ByVal AppUserID As Integer, ByVal ClinicID As Integer) As Integer


    ''' <summary>
    ''' Takes no input, so the slots it acts on are chosen entirely on the server, and its Boolean
    ''' is the only feedback.
    ''' </summary>
    <OperationContract()>
    Function CleanupMasterCalendarSlots() As Boolean

    ''' <summary>
    ''' Returns the WIC category IDs for one class as a plain integer list.
    ''' </summary>
    <OperationContract()>
    Function GetNutritionEducationClassWICCategoryByClassID(_ClassID As Integer) As List(Of Integer)

    ''' <summary>
    ''' The class ID is nullable, so Nothing can be sent for it. The family ID is a plain Integer
    ''' and always carries a value.
    ''' </summary>
    <OperationContract()>
    Function CancelNutritionEducationClassForFamily(FamilyID As Integer, IndividualIDs As List(Of Integer), NutritionEducationClassID As Integer?) As Boolean

    ''' <summary>
    ''' Returns the booked class ID as a plain Integer, so the result type has no Nothing value with
    ''' which to signal a not-found case.
    ''' </summary>
    <OperationContract()>
    Function GetBookedNutritionEducationClassIDForAttendeeByTopicID(_TopicID As Integer, _IndividualID As Integer) As Integer

    <OperationContract()>
    Function IsNutritionEducationClassScheduledForFamily(FamilyID As Integer) As Boolean

    ''' <summary>
    ''' Returns class IDs for a family at one clinic, the same list shape that
    ''' CancelNutritionEducationClassForFamilyClinic takes.
    ''' </summary>
    <OperationContract()>
    Function NutritionEducationClassScheduledForFamilyClinic(FamilyID As Integer, ClinicID As Integer) As List(Of Integer)

    ''' <summary>
    ''' Takes explicit class IDs and no clinic ID, unlike the query above it.
    ''' </summary>
    <OperationContract()>
    Function CancelNutritionEducationClassForFamilyClinic(FamilyID As Integer, ClassIDs As List(Of Integer)) As Boolean

    <OperationContract()>
    Function AddOrUpdateCommentThreadIDOnAppointment(AppointmentID As Integer, CommentThreadID As Integer) As Boolean

    ''' <summary>
    ''' Takes a single appointment ID, the same input as
    ''' AddOrUpdateToCommunicationQueueByAppointmentID below.
    ''' </summary>
    <OperationContract()>
    Function RescheduleCommunicationQueue(_NewAppointmentID As Integer) As Boolean

    <OperationContract()>
    Function AddOrUpdateToCommunicationQueueByAppointmentID(_NewAppointmentID As Integer) As Boolean

    ''' <summary>
    ''' One cancel reason ID and one pending-list flag are sent for the whole list of appointments,
    ''' so appointments needing different reasons need separate calls.
    ''' </summary>
    <OperationContract()>
    Function CancelAppointment(AppointmentIDs As List(Of Integer), SelectedCancelReasonID As Integer, DeletePendingList As Boolean) As Boolean

    ''' <summary>
    ''' Takes the import selections as dictionaries, lists and positional tuples of an integer, an
    ''' optional integer and a string. SaveAppointmentTemplateImport takes a flatter, list-only
    ''' shape.
    ''' </summary>
    <OperationContract()>
    Function ImportingClinicTemplateInformation(SourceClinicID As Integer, DestinationClinicID As Integer, SelectedTemplatedIDs As Dictionary(Of Integer, String), SelectedAssetIDs As List(Of Integer), SelectedResourceBasedIDs As Dictionary(Of Integer, List(Of Integer)),
                                                SelectedNumberBasedIDs As List(Of Integer), SelectedNEClassIDs As List(Of Integer), SelectedMappingAppointmentIDs As List(Of Tuple(Of Integer, Integer?, String)),
                                                SelectedSystemDefinedAppointmentTypeIDs As List(Of Integer), SelectedUserDefinedAppointmentTypes As List(Of Integer)) As Boolean

    ''' <summary>
    ''' Carries the same kinds of selections as ImportingClinicTemplateInformation, but the template
    ''' and resource-based IDs are flat lists and the mapping tuples come last. Arguments therefore
    ''' cannot be reused by position unchanged between the two calls.
    ''' </summary>
    <OperationContract()>
    Function SaveAppointmentTemplateImport(SourceClinicID As Integer, DestinationClinicID As Integer, SelectedTemplatedIDs As List(Of Integer), SelectedAssetIDs As List(Of Integer),
                                           SelectedResourceBasedIDs As List(Of Integer), SelectedNumberBasedIDs As List(Of Integer), SelectedNEClassIDs As List(Of Integer),
                                           SelectedSystemDefinedAppointmentTypeIDs As List(Of Integer), SelectedUserDefinedAppointmentTypes As List(Of Integer),
                                           SelectedMappingAppointmentIDs As List(Of Tuple(Of Integer, Integer?, String))) As Boolean

    ''' <summary>
    ''' EndOfDayCheckoutProcess
    ''' </summary>
    <OperationContract()>
    Function EndOfDayCheckoutProcess() As Boolean

    ''' <summary>
    ''' A parameterless batch entry point: the queue it works on is chosen on the server, and only a
    ''' Boolean comes back.
    ''' </summary>
    <OperationContract()>
    Function ProcessEmailManageCommunicationQueueBatch() As Boolean


    ''' <summary>
    ''' Same parameterless batch shape as the email queue batch above.
    ''' </summary>
    <OperationContract()>
    Function ProcessSMSCommunicationBatch() As Boolean

    <OperationContract()>
    Function ProcessAutoDialerManageCommunicationQueueBatch() As Boolean

    ''' <summary>
    ''' Same parameterless batch shape as the other queue batches.
    ''' </summary>
    <OperationContract()>
    Function ProcessMissedManageCommunicationQueueBatch() As Boolean

    ''' <summary>
    ''' CheckInFamily
    ''' </summary>
    <OperationContract()>
    Function CheckInFamilyByAppointmentIDs(ClinicID As Integer, AppointmentID As List(Of Integer), FamilyID As Integer, CheckInTime As Date) As List(Of Integer)

    ''' <summary>
    ''' CheckOutFamilyByAppointmentIDs
    ''' </summary>
    <OperationContract()>
    Function CheckOutFamilyByAppointmentIDs(ClinicID As Integer, AppointmentIDs As List(Of Integer), CheckOutTime As Date) As Boolean

    ''' <summary>
    ''' CheckOutFamilyAppointmentsForToday of ceratin OrganizationSite
    ''' </summary>
    <OperationContract()>
    Function CheckOutFamilyAppointmentsForToday(ClinicID As Integer, FamilyID As Integer, CheckOutTime As Date) As Boolean

    ''' <summary>
    ''' All five arguments are plain strings, so the contract checks no phone number or address
    ''' format.
    ''' </summary>
    <OperationContract()>
    Function SendTextCommunication(_flowdocument As String, _phonenumber As String, _fromemailaddress As String, _subject As String, _carrier As String) As Boolean

    ''' <summary>
    ''' The Optional default of Nothing applies only to direct calls on the interface. Service
    ''' metadata carries no default, so callers through a generated proxy pass the list explicitly.
    ''' </summary>
    <OperationContract()>
    Function AutodialProcess(processStateId As Integer, Optional QueueIDList As List(Of Integer) = Nothing) As Integer

    ''' <summary>
    ''' Unavailability Save Function-Marks Unavailability
    ''' </summary>
    <OperationContract()>
    Function MarkUnavailability(ClinicID As Integer, StartDate As Date, EndDate As Date, Time As TimespanBase, WICStaffIDs As List(Of Integer), GenericStaffIDs As List(Of Integer), NumberOfConcurrentSlots As Integer, AppointmentTypeIDs As List(Of Integer)) As MarkUnAvailabilityResponse

    ''' <summary>
    ''' processing after the call is done.
    ''' </summary>
    ''' <returns>Result</returns>
    <OperationContract()>
    Function UpdateTelehealthAppointmentUpdateStatus(AppointmentID As Integer) As Boolean

    ''' <summary>
    ''' get upcoming telehealth appointments.
    ''' </summary>
    ''' <returns>Result</returns>
    <OperationContract()>
    Function GetUpcomingTelehealthAppointments(ByVal ClinicIDs As List(Of Integer)) As List(Of TelehealthAppointment)

    ''' <summary>
    ''' set telehealth appointment request as complete.
    ''' </summary>
    ''' <returns>Result</returns>
    <OperationContract()>
    Function SetTelehealthAppointmentRequestComplete(NewRequestID As Integer?) As Boolean

    ''' <summary>
    ''' This batch process is to find and remove any expired appointement data from CRM that are stored in interim telehealth portal database.
    ''' </summary>
    ''' <returns>Result</returns>
    <OperationContract()>
    Function ProcessTelehealthPortalDataCleanup() As Boolean


    ''' <summary>
    ''' Saves a batch and returns integer IDs as a list. Both flags are sent once per call, so they
    ''' apply to the whole batch.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateAppointments(Appointments As List(Of Appointment), MarkAppointmentSlotsAsAvailable As Boolean, MarkAssetSlotsAsAvailable As Boolean) As List(Of Integer)

    ''' <summary>
    ''' ByRef makes WCF send the template back in the reply, so the caller's variable receives the
    ''' service's copy along with the integer result.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateAppointmentSlotTemplate(ByRef AppointmentSlotTemplate As AppointmentSlotTemplate) As Integer

    ''' <summary>
    ''' NewSlotIDs is ByRef, so the IDs the service produces come back in the reply next to the
    ''' returned integer.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateAssetTemplate(AssetTemplate As AssetTemplate, ByRef NewSlotIDs As List(Of Integer)) As Integer

    ''' <summary>
    ''' Returns a Boolean, while the time-slot IDs come back through the ByRef list.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateClinicDefaultHoursOfOperation(TimeSlots As List(Of ClinicDefaultHoursOfOperation), ByRef TimeSlotIDs As List(Of Integer)) As Boolean

    <OperationContract()>
    Function AddOrUpdateClinicDefaultWorkingDay(ClinicDefaultWorkingDay As ClinicDefaultWorkingDay) As Integer

    ''' <summary>
    ''' The clinic ID is sent separately from the holiday list, and the holiday IDs return through
    ''' the ByRef list.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateClinicHolidays(ClinicID As Integer, Holidays As List(Of Holiday), ByRef HolidayIDs As List(Of Integer)) As Boolean

    ''' <summary>
    ''' Follows the asset template save pattern: an Integer result plus time-slot IDs returned
    ''' through a ByRef list.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateClinicHoursTemplate(ClinicHoursTemplate As ClinicHoursTemplate, ByRef TimeSlotIDs As List(Of Integer)) As Integer

    ''' <summary>
    ''' Saves a template and its content together in one call and returns an Integer.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateCommunicationTemplate(_CommunicationTemplate As CommunicationTemplate, _CommunicationTemplateContent As CommunicationTemplateContent) As Integer

    <OperationContract()>
    Function AddOrUpdateCommunicationType(CommunicationType As CommunicationType) As Integer

    ''' <summary>
    ''' Takes the same slot and calendar-day pair as GetConflictingMasterCalendarSlots, so both
    ''' calls can be made from one set of arguments.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateMasterCalendarSlot(Slot As MasterCalendarSlot, MasterCalendarData As MasterCalendarDay) As Boolean

    ''' <summary>
    ''' ByRef, like AddOrUpdateAppointmentSlotTemplate, so the class template object is also
    ''' returned in the reply.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateNutritionEducationClassTemplate(ByRef NutritionEducationClassTemplate As NutritionEducationClassTemplate) As Integer

    ''' <summary>
    ''' Takes the whole attendee list and returns one Boolean for all of it.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateNutritionEducationToCommunicationQueue(_ClassAttendeesToBeScheduled As List(Of NutritionEducationClassAttendee)) As Boolean

    ''' <summary>
    ''' Returns a list of integers for the list saved. AddOrUpdateToPendingList below saves a single
    ''' item and returns one Integer.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdatePendingLists(PendingLists As List(Of PendingList)) As List(Of Integer)

    ''' <summary>
    ''' Three separate ByRef lists carry the asset, staff and role link IDs back alongside the
    ''' returned Integer.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateStaffEvent(StaffEvent As StaffEvent, ByRef StaffEventAssetIDs As List(Of Integer), ByRef StaffEventStaffIDs As List(Of Integer), ByRef StaffEventToRoleIDs As List(Of Integer)) As Integer

    <OperationContract()>
    Function AddOrUpdateStaffEventScannedDocument(ScannedDocument As StaffEventToScannedDocument) As Integer

    <OperationContract()>
    Function AddOrUpdateToCommunicationQueue(CommunicationQueue As CommunicationQueue) As Boolean

    ''' <summary>
    ''' Sends the queue entry together with a flow document string in the same request.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateToCommunicationQueueResults(CommunicationQueue As CommunicationQueue, _flowdoc As String) As Boolean

    <OperationContract()>
    Function AddOrUpdateToPendingList(PendingList As PendingList) As Integer

    ''' <summary>
    ''' Saves a training event with four child lists in one call and returns a StaffEvent rather
    ''' than an ID.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateTrainingEvent(StaffEvent As StaffEvent, StaffEventStaffs As List(Of StaffEventStaff), StaffEventToVendors As List(Of StaffEventToVendor), StaffEventToVendorRepresentatives As List(Of StaffEventToVendorRepresentative), StaffEventAssets As List(Of StaffEventAsset)) As StaffEvent

    ''' <summary>
    ''' Returns a list of the same type it receives, so callers get the service's versions of the
    ''' records back.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateVendorTrainingEventHistories(VendorTrainingEventHistories As List(Of VendorTrainingEventHistory)) As List(Of VendorTrainingEventHistory)

    ''' <summary>
    ''' The location is given as an ID together with a LocationContext, the same pair
    ''' GetAllAssetsByLocationID takes.
    ''' </summary>
    <OperationContract()>
    Function CheckCanChangeAssetEndDate(LocationID As Integer, LocationContext As LocationContext, AssetID As Integer, NewEndDate As DateTime) As List(Of AssetEndDateConflictDetails)

    ''' <summary>
    ''' Uses the end-date conflict type for the start-date check as well, so both checks share one
    ''' result shape.
    ''' </summary>
    <OperationContract()>
    Function CheckCanChangeAssetStartDate(LocationID As Integer, LocationContext As LocationContext, AssetID As Integer, NewStartDate As DateTime) As List(Of AssetEndDateConflictDetails)

    ''' <summary>
    ''' A Sub with no IsOneWay setting is still request-reply, so callers wait for completion and
    ''' receive any fault.
    ''' </summary>
    <OperationContract()>
    Sub CheckInWalkInAppointments(Appointments As List(Of Appointment))

    ''' <summary>
    ''' Uses AppointmentSearchCriteriaBase, the same filter type as DefaultStaffEventSearch,
    ''' GetAssetsAvailabilityData and GetDefaultAppointmentData.
    ''' </summary>
    <OperationContract()>
    Function DefaultNutritionalEducationClassSearch(Filter As AppointmentSearchCriteriaBase) As List(Of NutritionEducationClass)

    <OperationContract()>
    Function DefaultStaffEventSearch(Filter As AppointmentSearchCriteriaBase) As List(Of StaffEvent)

    ''' <summary>
    ''' Deletes by passing a whole object rather than an ID, so the full object is serialized in the
    ''' request. The next two deletes do the same.
    ''' </summary>
    <OperationContract()>
    Function DeleteCommunicationQueue(CommunicationQueue As CommunicationQueue) As Boolean

    <OperationContract()>
    Function DeleteCommunicationType(CommunicationType As CommunicationType) As Boolean

    <OperationContract()>
    Function DeletePendingList(PendingLists As List(Of PendingList)) As Boolean

    ''' <summary>
    ''' The count and the index are plain integers outside the criteria object, and the contract
    ''' sets no range on them.
    ''' </summary>
    <OperationContract()>
    Function FindAppointmentAvailability(Criteria As AppointmentAvailabilitySearchCriteria, NoOfAvailableAppointmentsToBeReturned As Integer, ResultsSetIndex As Integer) As List(Of Appointment)

    ''' <summary>
    ''' The filter maps each integer key to a list of strings. Dictionary keys are unique, so each
    ''' key appears only once per request.
    ''' </summary>
    <OperationContract()>
    Function FindFutureDuplicateAppointments(StartDate As DateTime, EndDate As DateTime, FamilyID As Integer, IndividualAppointmentFilter As Dictionary(Of Integer, List(Of String))) As List(Of Appointment)

    ''' <summary>
    ''' Takes a list of family IDs, where FindFutureDuplicateAppointments takes one.
    ''' </summary>
    <OperationContract()>
    Function FindFutureFamilyAppointments(StartDate As DateTime, EndDate As DateTime, FamilyIDs As List(Of Integer)) As List(Of Appointment)

    ''' <summary>
    ''' Takes one integer option instead of the count and index that FindAppointmentAvailability
    ''' uses.
    ''' </summary>
    <OperationContract()>
    Function FindNthAppointmentAvailability(Criteria As AppointmentAvailabilitySearchCriteria, NthAvailabilityOption As Integer) As List(Of Appointment)

    ''' <summary>
    ''' Active and all appointment types share the ClinicID input and the AppointmentType result.
    ''' </summary>
    <OperationContract()>
    Function GetActiveAppointmentTypes(ClinicID As Integer) As List(Of AppointmentType)

    <OperationContract()>
    Function GetAllAppointmentTypes(ClinicID As Integer) As List(Of AppointmentType)

    <OperationContract()>
    Function GetAllAssets() As List(Of Asset)

    <OperationContract()>
    Function GetAllAssetsByLocationID(LocationID As Integer, LocationContext As LocationContext) As List(Of Asset)

    <OperationContract()>
    Function GetAllAssetTemplateTimeSlotsByTemplateID(TemplateID As Integer) As List(Of AssetTemplateTimeSlot)

    ''' <summary>
    ''' Holiday lists come from three scopes (clinic, local agency and state), each keyed by its own
    ''' ID.
    ''' </summary>
    <OperationContract()>
    Function GetAllClinicHolidays(ClinicID As Integer) As List(Of Holiday)

    <OperationContract()>
    Function GetAllCommunicationFunctionalAreas() As List(Of CommunicationFunctionalArea)

    ''' <summary>
    ''' Despite the plural name, returns a single CommunicationFunctionalArea for one ID.
    ''' </summary>
    <OperationContract()>
    Function GetAllCommunicationFunctionalAreasByFunctionalAreaID(_CommunicationFunctionalAreaID As Integer) As CommunicationFunctionalArea

    ''' <summary>
    ''' Queue reads exist per clinic, filtered per clinic, per local agency and per state agency.
    ''' </summary>
    <OperationContract()>
    Function GetAllCommunicationQueue(ClinicID As Integer) As List(Of CommunicationQueue)

    ''' <summary>
    ''' Adds a CommunicationQueueFilter to the clinic-scoped read above.
    ''' </summary>
    <OperationContract()>
    Function GetAllCommunicationQueueFiltered(ClinicID As Integer, Filter As CommunicationQueueFilter) As List(Of CommunicationQueue)

    <OperationContract()>
    Function GetAllCommunicationQueueforLocalAgency(LocalAgencyID As Integer) As List(Of CommunicationQueue)

    <OperationContract()>
    Function GetAllCommunicationQueueforStateAgency(StateAgencyID As Integer) As List(Of CommunicationQueue)

    ''' <summary>
    ''' Has the same parameterless signature and result type as GetCommunicationTemplateFields
    ''' further down.
    ''' </summary>
    <OperationContract()>
    Function GetAllCommunicationTemplateFields() As List(Of CommunicationTemplateFields)

    <OperationContract()>
    Function GetAllctNavModule() As List(Of ctNavModule)

    <OperationContract()>
    Function GetAllctReportCategory() As List(Of ctReportCategory)

    <OperationContract()>
    Function GetAllLocalAgencyHolidays(LocalAgencyID As Integer) As List(Of Holiday)

    <OperationContract()>
    Function GetAllStateHolidays(StateID As Integer) As List(Of Holiday)

    <OperationContract()>
    Function GetAllWICStaff() As List(Of WICStaff)

    <OperationContract()>
    Function GetAppointmentByID(AppointmentID As Integer) As Appointment

    ''' <summary>
    ''' StaffID is nullable, so Nothing can be sent. AptExportType is a bare integer with no enum in
    ''' the contract.
    ''' </summary>
    <OperationContract()>
    Function GetAppointmentsForExport(AptExportType As Integer, ClinicID As Integer, StaffID As Integer?, DateStart As Date, DateEnd As Date) As List(Of AppointmentICSExport)

    <OperationContract()>
    Function GetAppointmentSlotTemplate(AppointmentSlotTemplateID As Integer) As AppointmentSlotTemplate

    ''' <summary>
    ''' Takes a single time-slot ID, as does the languages call below.
    ''' GetAppointmentSlotTemplateTimeSlots takes the template ID instead.
    ''' </summary>
    <OperationContract()>
    Function GetAppointmentSlotTemplateTimeSlotAppointmentTypes(AppointmentSlotTemplateTimeSlotID As Integer) As List(Of AppointmentType)

    <OperationContract()>
    Function GetAppointmentSlotTemplateTimeSlotLanguages(AppointmentSlotTemplateTimeSlotID As Integer) As List(Of AppointmentSlotTemplateTimeSlotLanguage)

    <OperationContract()>
    Function GetAppointmentSlotTemplateTimeSlots(AppointmentSlotTemplateID As Integer) As List(Of AppointmentSlotTemplateTimeSlot)

    ''' <summary>
    ''' Uses the same source and destination clinic pair as the import save operations.
    ''' </summary>
    <OperationContract()>
    Function GetAppointmentTemplateImport(SourceClinicID As Integer, DestinationClinicID As Integer) As List(Of AppointmentTemplateImport)

    <OperationContract()>
    Function GetAppointmentTimeFrameList() As List(Of ctApptRequestedTimeFrame)

    <OperationContract()>
    Function GetAppointmentTiming(AppointmentID As Integer) As AppointmentTiming

    <OperationContract()>
    Function GetAppointmentTypeByID(AppointmentTypeID As Integer) As AppointmentType

    ''' <summary>
    ''' Filters by clinic and by a name string together.
    ''' </summary>
    <OperationContract()>
    Function GetAppointmentTypes(ClinicID As Integer, Name As String) As List(Of AppointmentType)

    ''' <summary>
    ''' Takes a whole AppUser object, while DeleteAppUserCalendarCriteriaByAppUserID takes only the
    ''' user ID.
    ''' </summary>
    <OperationContract()>
    Function GetAppUserCalendarCriteria(AppUser As AppUser, ClinicID As Integer) As AppUserCalendarCriteria

    <OperationContract()>
    Function GetAssetByID(AssetID As Integer) As Asset

    <OperationContract()>
    Function GetAssetsAvailabilityData(Filter As AppointmentSearchCriteriaBase) As List(Of MasterCalendarDay)

    <OperationContract()>
    Function GetAssetTemplateByID(AssetTemplateID As Integer) As AssetTemplate

    ''' <summary>
    ''' Takes a list of clinic IDs, like the other telehealth request lists.
    ''' </summary>
    <OperationContract()>
    Function GetCancelTelehealthAppointmentRequestList(ClinicIDs As List(Of Integer)) As List(Of TelehealthApptCancel)

    <OperationContract()>
    Function GetClinicDefaultWorkingDay(ClinicID As Integer) As ClinicDefaultWorkingDay

    <OperationContract()>
    Function GetClinicHolidaysByYear(ClinicID As Integer, Year As Integer) As List(Of Holiday)

    ''' <summary>
    ''' Takes a date range, whereas GetClinicOperatingHoursForSelectedDays takes an explicit list of
    ''' days. Both return ClinicHoursOfOperation lists.
    ''' </summary>
    <OperationContract()>
    Function GetClinicHoursOfOperation(ClinicID As Integer, StartDate As Date, EndDate As Date) As List(Of ClinicHoursOfOperation)

    <OperationContract()>
    Function GetClinicHoursTemplateByID(ClinicHoursTemplateID As Integer) As ClinicHoursTemplate

    <OperationContract()>
    Function GetClinicHoursTemplateTimeSlotsByTemplateID(TemplateID As Integer) As List(Of ClinicHoursTemplateTimeSlot)

    ''' <summary>
    ''' Takes a criteria object instead of a clinic ID and dates, but returns the same
    ''' ClinicHoursOfOperation list.
    ''' </summary>
    <OperationContract()>
    Function GetClinicOperatingHours(SearchCriteria As AppointmentSearchCriteriaBase) As List(Of ClinicHoursOfOperation)

    <OperationContract()>
    Function GetClinicOperatingHoursForSelectedDays(ClinicID As Integer, CalendarDays As List(Of DateTime)) As List(Of ClinicHoursOfOperation)

    <OperationContract()>
    Function GetClinicPhoneByClinicID(ClinicID As Integer) As Phone

    <OperationContract()>
    Function GetCommunicationFunctionalAreaToCommunicationTemplateFieldsByFunctionalAreaID(_FunctionalAreaID As Integer) As List(Of CommunicationFunctionalAreaToCommunicationTemplateFields)

    <OperationContract()>
    Function GetCommunicationQueueByID(_CommunicationQueueID As Integer) As CommunicationQueue

    <OperationContract()>
    Function GetCommunicationResultByID(_CommunicationResultID As Integer) As CommunicationResults

    <OperationContract()>
    Function GetCommunicationResultsByFamilyID(_FamilyID As Integer) As List(Of CommunicationResults)

    ''' <summary>
    ''' Returns one template for a permission code. GetCommunicationTemplatesByAppPermissionCode
    ''' returns a list for the same input.
    ''' </summary>
    <OperationContract()>
    Function GetCommunicationTemplateByAppPermissionCode(AppPermissionCode As Integer) As CommunicationTemplate

    <OperationContract()>
    Function GetCommunicationTemplateByID(_CommunicationTemplateID As Integer) As CommunicationTemplate

    ''' <summary>
    ''' Content is looked up by language ID and template ID together.
    ''' </summary>
    <OperationContract()>
    Function GetCommunicationTemplateContentByLanguageID(_lkLanguageReadID As Integer, _CommunicationTemplateID As Integer) As CommunicationTemplateContent

    <OperationContract()>
    Function GetCommunicationTemplateContentList(_CommunicationTemplateID As Integer) As List(Of CommunicationTemplateContent)

    <OperationContract()>
    Function GetCommunicationTemplateFieldHeaders() As List(Of CommunicationTemplateFieldHeader)

    <OperationContract()>
    Function GetCommunicationTemplateFields() As List(Of CommunicationTemplateFields)

    <OperationContract()>
    Function GetCommunicationTemplatesByAppPermissionCode(AppPermissionCode As Integer) As List(Of CommunicationTemplate)

    <OperationContract()>
    Function GetCommunicationTemplatesByCommunicationType(CommunicationTypeID As Integer) As List(Of CommunicationTemplate)

    ''' <summary>
    ''' Scopes the template list by a LocationContext rather than by separate agency and clinic IDs.
    ''' </summary>
    <OperationContract()>
    Function GetCommunicationTemplatesByLocationContext(CommunicationTypeID As Integer, SelectedLocation As LocationContext) As List(Of CommunicationTemplate)

    <OperationContract()>
    Function GetCommunicationTemplatesByTemplateEnumID(_TemplateEnumID As Integer, CommunicationTypeID As Integer) As List(Of CommunicationTemplate)

    <OperationContract()>
    Function GetCommunicationTemplatesForClinicByCommunicationType(CommunicationTypeID As Integer, ClinicID As Integer) As List(Of CommunicationTemplate)

    <OperationContract()>
    Function GetCommunicationTemplatesForLocalAgencyByCommunicationType(CommunicationTypeID As Integer, LocalAgencyID As Integer, ClinicID As Integer) As List(Of CommunicationTemplate)

    ''' <summary>
    ''' Each wider scope adds an ID: the clinic call takes a clinic, the local agency call adds a
    ''' local agency, and this one also adds a state agency.
    ''' </summary>
    <OperationContract()>
    Function GetCommunicationTemplatesForStateAgencyByCommunicationType(CommunicationTypeID As Integer, StateAgencyID As Integer, LocalAgencyID As Integer, ClinicID As Integer) As List(Of CommunicationTemplate)

    <OperationContract()>
    Function GetCommunicationTypeByAppointmentTypeID(AppointmentTypeID As Integer) As CommunicationType

    ''' <summary>
    ''' Communication types can be read by appointment type, clinic, local agency or state agency.
    ''' </summary>
    <OperationContract()>
    Function GetCommunicationTypeByClinicID(ClinicID As Integer) As List(Of CommunicationType)

    <OperationContract()>
    Function GetCommunicationTypeByID(CommunicationTypeID As Integer) As CommunicationType

    <OperationContract()>
    Function GetCommunicationTypeByLocalAgencyID(LocalAgencyID As Integer) As List(Of CommunicationType)

    <OperationContract()>
    Function GetCommunicationTypeByStateAgencyID(StateAgencyID As Integer) As List(Of CommunicationType)

    ''' <summary>
    ''' Returns a slot list for the same inputs as AddOrUpdateMasterCalendarSlot.
    ''' </summary>
    <OperationContract()>
    Function GetConflictingMasterCalendarSlots(Slot As MasterCalendarSlot, MasterCalendarData As MasterCalendarDay) As List(Of MasterCalendarSlot)

    <OperationContract()>
    Function GetctCommunicationTemplateTypes() As List(Of ctCommunicationTemplateTypes)

    ''' <summary>
    ''' Returns the appointments for one clinic on one date.
    ''' </summary>
    <OperationContract()>
    Function GetDailyAppointmentSchedule(ClinicID As Integer, ScheduleDate As Date) As List(Of Appointment)

    <OperationContract()>
    Function GetDefaultAppointmentData(Filter As AppointmentSearchCriteriaBase) As List(Of MasterCalendarDay)

    ''' <summary>
    ''' Takes the same filter and returns the same type as GetDefaultAppointmentData.
    ''' </summary>
    <OperationContract()>
    Function GetDefaultAppointmentDataWithoutScheduledAppointments(Filter As AppointmentSearchCriteriaBase) As List(Of MasterCalendarDay)

    <OperationContract()>
    Function GetDefaultClinicWorkingHours(ClinicID As Integer) As List(Of ClinicDefaultHoursOfOperation)

    ''' <summary>
    ''' Returns pairs of appointments as positional tuples and fills a second output list through
    ''' ByRef, so callers get two results from one reply.
    ''' </summary>
    <OperationContract()>
    Function GetFirstAvailabilityForRescheduleAppointmentsInMass(ClinicID As Integer, SelectedDate As DateTime, UseSameWICStaff As Boolean, AppointmentIDs As List(Of Integer), ByRef RescheduleAppointmentPrintFields As List(Of RescheduleParticipantAppointmentDetail)) As List(Of Tuple(Of Appointment, Appointment))

    <OperationContract()>
    Function GetFTEAssignedWICStaffByClinicID(ClinicID As Integer) As List(Of WICStaff)

    ''' <summary>
    ''' Filters by vendor IDs and status IDs together, plus a flag.
    ''' </summary>
    <OperationContract()>
    Function GetFutureOpenVendorTrainingEvents(VendorIDs As List(Of Integer), StatusIDs As List(Of Integer), IsOpenEvent As Boolean) As List(Of StaffEvent)

    <OperationContract()>
    Function GetGenericStaffRoleByID(GenericStaffRoleID As Integer) As GenericStaffRole

    <OperationContract()>
    Function GetGenericStaffRolesByClinicID(ClinicID As Integer) As List(Of GenericStaffRole)

    ''' <summary>
    ''' Takes a ClinicID, although GetAllLocalAgencyHolidays takes a LocalAgencyID.
    ''' </summary>
    <OperationContract()>
    Function GetLocalAgencyHolidaysByYear(ClinicID As Integer, Year As Integer) As List(Of Holiday)

    <OperationContract()>
    Function GetMasterCalendarDayAssetbyID(MasterCalendarDayAssetID As Integer) As MasterCalendarDayAsset

    ''' <summary>
    ''' Results are grouped as a list of date-and-list tuples, not a dictionary, so the type itself
    ''' does not stop a date appearing more than once.
    ''' </summary>
    <OperationContract()>
    Function GetMasterCalendarDayAssetsForSelectedDates(ClinicID As Integer, SelectedDates As List(Of Date)) As List(Of Tuple(Of Date, List(Of MasterCalendarDayAsset)))

    ''' <summary>
    ''' Adds an AssetID filter to the call above and returns the same grouping.
    ''' </summary>
    <OperationContract()>
    Function GetMasterCalendarDayAssetsForSelectedDatesByAssetID(ClinicID As Integer, SelectedDates As List(Of Date), AssetID As Integer) As List(Of Tuple(Of Date, List(Of MasterCalendarDayAsset)))

    <OperationContract()>
    Function GetMasterCalendarDayByID(MasterCalendarDayID As Integer) As MasterCalendarDay

    ''' <summary>
    ''' Uses the same per-date tuple grouping as the asset and slot reads.
    ''' </summary>
    <OperationContract()>
    Function GetMasterCalendarDayClinicHoursForSelectedDates(ClinicID As Integer, SelectedDates As List(Of Date)) As List(Of Tuple(Of Date, List(Of MasterCalendarDayClinicHour)))

    <OperationContract()>
    Function GetMasterCalendarSlotByID(SlotID As Integer) As MasterCalendarSlot

    ''' <summary>
    ''' Takes a whole Appointment and returns one slot ID as a plain Integer, so the result type has
    ''' no Nothing value for a missing slot.
    ''' </summary>
    <OperationContract()>
    Function GetMasterCalendarSlotIDForNewAppointment(Appointment As Appointment) As Integer

    ''' <summary>
    ''' A batch read by a list of slot IDs; GetMasterCalendarSlotByID reads one.
    ''' </summary>
    <OperationContract()>
    Function GetMasterCalendarSlots(SlotIDs As List(Of Integer)) As List(Of MasterCalendarSlot)

    <OperationContract()>
    Function GetMasterCalendarSlotsForSelectedDates(ClinicID As Integer, SelectedDates As List(Of Date)) As List(Of Tuple(Of Date, List(Of MasterCalendarSlot)))

    ''' <summary>
    ''' New and reschedule request lists share the TelehealthApptRequest type and a clinic-ID list
    ''' input, while cancellations use TelehealthApptCancel.
    ''' </summary>
    <OperationContract()>
    Function GetNewTelehealthAppointmentRequestList(ClinicIDs As List(Of Integer)) As List(Of TelehealthApptRequest)

    <OperationContract()>
    Function GetNutritionEducationClass(NutritionEducationClassID As Integer) As NutritionEducationClass

    ''' <summary>
    ''' Same shape as GetNutritionEducationClass: one integer in, one NutritionEducationClass out.
    ''' </summary>
    <OperationContract()>
    Function GetNutritionEducationClassByClassID(_ClassID As Integer) As NutritionEducationClass

    <OperationContract()>
    Function GetNutritionEducationClassTemplateByID(NutritionEducationClassTemplateID As Integer) As NutritionEducationClassTemplate

    ''' <summary>
    ''' Returns a single topic, not a list, for one integer ID.
    ''' </summary>
    <OperationContract()>
    Function GetNutritionEducationTopicsByClassTypeID(_TopicID As Integer) As NutritionEducationTopic

    ''' <summary>
    ''' The past searches each take their own criteria type.
    ''' </summary>
    <OperationContract()>
    Function GetPastAppointments(Criteria As PastAppointmentSearchCriteria) As List(Of Appointment)

    <OperationContract()>
    Function GetPastNutritionEducationClasses(Criteria As PastNutritionEducationClassSearchCriteria) As List(Of NutritionEducationClass)

    <OperationContract()>
    Function GetPastVendorTrainingEventsByVendorID(VendorID As Integer) As List(Of StaffEvent)

    <OperationContract()>
    Function GetPendingList(ClinicID As Integer) As List(Of PendingList)

    <OperationContract()>
    Function GetPendingListByAppointmentID(AppointmentID As Integer) As PendingList

    <OperationContract()>
    Function GetRescheduleTelehealthAppointmentRequestList(ClinicIDs As List(Of Integer)) As List(Of TelehealthApptRequest)

    <OperationContract()>
    Function GetScheduledAppointmentsForIndividuals(IndividualIDs As List(Of Integer)) As List(Of Appointment)

    ''' <summary>
    ''' Like the appointment read above, takes a list of individual IDs.
    ''' </summary>
    <OperationContract()>
    Function GetScheduledNutritionEducationClassForIndividuals(IndividualIDs As List(Of Integer)) As List(Of NutritionEducationClass)

    <OperationContract()>
    Function GetStaffEventByID(StaffEventID As Integer) As StaffEvent

    <OperationContract()>
    Function GetStateHolidaysByYear(StateID As Integer, Year As Integer) As List(Of Holiday)

    <OperationContract()>
    Function GetSubTypeAppointmentTypes(ClinicID As Integer) As List(Of AppointmentType)

    <OperationContract()>
    Function GetTelehealthAppointmentTypes() As List(Of ctApptType)

    <OperationContract()>
    Function GetTemplateApplieds(ClinicID As Integer) As List(Of TemplateApplied)

    <OperationContract()>
    Function GetTemplatesImported(ClinicID As Integer) As List(Of AppointmentTemplateImport)

    ''' <summary>
    ''' Takes the same StaffEventID and returns the same type as GetStaffEventByID.
    ''' </summary>
    <OperationContract()>
    Function GetTrainingEvent(StaffEventID As Integer) As StaffEvent

    ''' <summary>
    ''' Five ByRef lists return vendors, representatives and link records in the reply next to the
    ''' StaffEvent.
    ''' </summary>
    <OperationContract()>
    Function GetTrainingEventWithData(StaffEventID As Integer, ByRef Vendors As List(Of Vendor), ByRef VendorRepresentatives As List(Of VendorRepresentative), ByRef StaffEventToVendors As List(Of StaffEventToVendor), ByRef StaffEventToVendorRepresentatives As List(Of StaffEventToVendorRepresentative), ByRef StaffEventStaffs As List(Of StaffEventStaff)) As StaffEvent

    <OperationContract()>
    Function GetVendorTrainingEventHistoryForEvent(StaffEventID As Integer) As List(Of VendorTrainingEventHistory)

    <OperationContract()>
    Function GetWICStaffByID(WICStaffID As Integer) As WICStaff

    <OperationContract()>
    Function GetWICStaffsByClinicID(ClinicID As Integer) As List(Of WICStaff)

    ''' <summary>
    ''' Returns the updated StaffEvent rather than a flag.
    ''' </summary>
    <OperationContract()>
    Function InsertOrUpdateStaffEventVendorRepresentatives(StaffEventID As Integer, VendorID As Integer, ctEventTypeID As Integer, VendorRepresentatives As List(Of VendorRepresentative)) As StaffEvent

    <OperationContract()>
    Function InsertOrUpdateVendorTrainingEventHistory(VendorTrainingEventHistory As VendorTrainingEventHistory) As Integer

    ''' <summary>
    ''' Returns a String built from a queue entry and a template.
    ''' </summary>
    <OperationContract()>
    Function ManageCommunicationQueueMailMerge(CommunicationQueue As CommunicationQueue, CommunicationTemplate As CommunicationTemplate) As String

    ''' <summary>
    ''' Takes a date range and a list of clinic IDs and returns attendee records.
    ''' </summary>
    <OperationContract()>
    Function NutritionEducationClassTotalAttendanceByClinicIDList(StartDate As DateTime, EndDate As DateTime, ClinicIDs As List(Of Integer)) As List(Of NutritionEducationClassAttendee)

    <OperationContract()>
    Function SaveAssetDetails(Asset As Asset) As Integer

    ''' <summary>
    ''' Returns the saved AppointmentType object rather than its ID.
    ''' </summary>
    <OperationContract()>
    Function SaveOrUpdateAppointmentType(AppointmentType As AppointmentType) As AppointmentType

    <OperationContract()>
    Function SaveOrUpdateNutritionEducationClassAttendee(NutritionEducationClassAttendees As List(Of NutritionEducationClassAttendee)) As Boolean

    <OperationContract()>
    Function SavePendingListOutofOrderSelection(PendingList As PendingList) As Boolean

    <OperationContract()>
    Function ScheduledAppointmentSearch(Criteria As ScheduledAppointmentSearchCriteria) As List(Of Appointment)

    ''' <summary>
    ''' Takes the same ScheduledAppointmentSearchCriteria type as ScheduledAppointmentSearch.
    ''' </summary>
    <OperationContract()>
    Function ScheduledAppointmentSearchWithFamilyMemberDetails(SearchCriteria As ScheduledAppointmentSearchCriteria) As List(Of Appointment)

    <OperationContract()>
    Function SearchAppointmentsForAvailability(Filter As AppointmentAvailabilitySearchCriteria) As List(Of MasterCalendarDay)

    <OperationContract()>
    Function SearchNutritionEducationClassAvailability(Filter As NutritionEducationClassSearchCriteria) As List(Of NutritionEducationClass)

    ''' <summary>
    ''' The online variant adds a family ID to the same filter type.
    ''' </summary>
    <OperationContract()>
    Function SearchOnlineNutritionEducationClassAvailability(Filter As NutritionEducationClassSearchCriteria, _FamilyID As Integer) As List(Of NutritionEducationClass)

    ''' <summary>
    ''' Sends both appointment IDs and Appointment objects, along with a user name.
    ''' </summary>
    <OperationContract()>
    Function SendAppointmentChangeToPhalcon(UserName As String, AppointmentIDs As List(Of Integer), Appointments As List(Of Appointment)) As Boolean

    ''' <summary>
    ''' Attachments travel as a list of AttachmentsList items in the same request message.
    ''' </summary>
    <OperationContract()>
    Function SendEmailCommunication(_flowdocument As String, _emailaddress As String, _fromemailaddress As String, _subject As String, _attachments As List(Of AttachmentsList)) As Boolean

    ''' <summary>
    ''' Each event search takes its own criteria type and returns a StaffEvent list.
    ''' </summary>
    <OperationContract()>
    Function StaffEventSearchByLocation(Criteria As ScheduledStaffEventSearchCriteria) As List(Of StaffEvent)

    <OperationContract()>
    Function StaffTrainingAppointmentSearch(Criteria As ScheduledStaffTrainingEventSearchCriteria) As List(Of StaffEvent)

    ''' <summary>
    ''' Takes the class ID and a mode ID and returns the updated class.
    ''' </summary>
    <OperationContract()>
    Function UpdateNutritionEducationClass(NutritionEducationClassID As Integer, ctNutritionEducationClassModeID As Integer) As NutritionEducationClass

    <OperationContract()>
    Function VendorTrainingAppointmentSearch(Criteria As ScheduledVendorTrainingEventSearchCriteria) As List(Of StaffEvent)

    ''' <summary>
    ''' Shares the ClinicID input of GetCurrentYearClinicHoursOfOperationLatestUpdate, which returns
    ''' only a date.
    ''' </summary>
    <OperationContract()>
    Function GetCurrentYearClinicHoursOfOperation(ClinicID As Integer) As List(Of ClinicHoursOfOperation)
End Interface
