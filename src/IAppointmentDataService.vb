Imports System.ServiceModel
Imports Tormevo.Common.WebServices

''' <summary>
''' The namespace string is part of the contract's identity on the wire, and
''' ICarePlanDataService uses the same value. Changing it here breaks clients and configuration
''' bound to the current value.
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
    ''' Returns an unnamed three-part tuple (Integer, String, Boolean). Callers read it only by
    ''' Item1 to Item3 position, so any change to the order or types breaks every caller, even
    ''' if it still compiles.
    ''' </summary>
    <OperationContract()>
    Function FindLeastLoadedStaffOrGenricRoleID(CalendarDate As Date, ClinicID As Integer, Time As TimespanBase, AppointmentTypeID As Integer) As Tuple(Of Integer, String, Boolean)

    ''' <summary>
    ''' Each result is a positional tuple of Integer, Date, Date and Integer. The two Dates have
    ''' the same type, so swapping them would compile and still give wrong results.
    ''' </summary>
    <OperationContract()>
    Function GetNextPossibleAppointments(ByVal ClinicID As Integer, ByVal FamilyID As Integer) As List(Of Tuple(Of Integer, Date, Date, Integer))


    ''' <summary>
    ''' Takes a list of appointment IDs but returns one Boolean for the whole set, not one
    ''' answer per appointment.
    ''' </summary>
    <OperationContract()>
    Function IsAppointmentRescheduleAttemptWithinAllowedLimitForParticipants(ByVal AppointmentIDs As List(Of Integer)) As Boolean


    ''' <summary>
    ''' Takes a single appointment ID, unlike the reschedule check above, which takes a list.
    ''' </summary>
    <OperationContract()>
    Function IsAppointmentCancellationAttemptWithinAllowedLimitForParticipants(ByVal AppointmentID As Integer) As Boolean

    ''' <summary>
    ''' Answers for one individual, not for a whole family.
    ''' </summary>
    <OperationContract()>
    Function IsIndividualNeedsNutritionEducationIndividualAppointment(ByVal IndividualID As Integer) As Boolean

    ''' <summary>
    ''' Unlike the other deletes in this contract, this one returns an Integer, not a Boolean.
    ''' It is scoped to one user within one clinic.
    ''' </summary>
    <OperationContract()>
    Function DeleteAppUserCalendarCriteriaByAppUserID(ByVal AppUserID As Integer, ByVal ClinicID As Integer) As Integer


    ''' <summary>
    ''' Takes no parameters, so what gets cleaned up is decided entirely on the service side,
    ''' not by the caller.
    ''' </summary>
    <OperationContract()>
    Function CleanupMasterCalendarSlots() As Boolean

    ''' <summary>
    ''' WCF builds message part names from parameter names, so the leading underscore is part of
    ''' the contract. Renaming the parameter changes the message shape that existing clients
    ''' send.
    ''' </summary>
    <OperationContract()>
    Function GetNutritionEducationClassWICCategoryByClassID(_ClassID As Integer) As List(Of Integer)

    ''' <summary>
    ''' NutritionEducationClassID is nullable, so callers may send Nothing. The service must
    ''' keep accepting it.
    ''' </summary>
    <OperationContract()>
    Function CancelNutritionEducationClassForFamily(FamilyID As Integer, IndividualIDs As List(Of Integer), NutritionEducationClassID As Integer?) As Boolean

    ''' <summary>
    ''' Both parameter names keep their leading underscore on the wire. The return type is a
    ''' plain Integer, not a nullable one.
    ''' </summary>
    <OperationContract()>
    Function GetBookedNutritionEducationClassIDForAttendeeByTopicID(_TopicID As Integer, _IndividualID As Integer) As Integer

    ''' <summary>
    ''' Gives one flag for the whole family. The clinic-scoped version below returns a list of
    ''' IDs instead.
    ''' </summary>
    <OperationContract()>
    Function IsNutritionEducationClassScheduledForFamily(FamilyID As Integer) As Boolean

    ''' <summary>
    ''' Returns an empty list rather than a flag, limited to one clinic.
    ''' </summary>
    <OperationContract()>
    Function NutritionEducationClassScheduledForFamilyClinic(FamilyID As Integer, ClinicID As Integer) As List(Of Integer)

    ''' <summary>
    ''' Cancels by explicit class IDs within the family, not by clinic.
    ''' </summary>
    <OperationContract()>
    Function CancelNutritionEducationClassForFamilyClinic(FamilyID As Integer, ClassIDs As List(Of Integer)) As Boolean

    ''' <summary>
    ''' A single operation covers both adding and updating, keyed by AppointmentID.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateCommentThreadIDOnAppointment(AppointmentID As Integer, CommentThreadID As Integer) As Boolean

    ''' <summary>
    ''' The underscore parameter name is part of the message contract. Keep it in step with
    ''' AddOrUpdateToCommunicationQueueByAppointmentID below.
    ''' </summary>
    <OperationContract()>
    Function RescheduleCommunicationQueue(_NewAppointmentID As Integer) As Boolean

    ''' <summary>
    ''' Keyed by a single appointment ID, with the same underscore parameter naming as the
    ''' reschedule operation above.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateToCommunicationQueueByAppointmentID(_NewAppointmentID As Integer) As Boolean

    ''' <summary>
    ''' One cancel reason applies to every appointment in the list. DeletePendingList travels in
    ''' the same call.
    ''' </summary>
    <OperationContract()>
    Function CancelAppointment(AppointmentIDs As List(Of Integer), SelectedCancelReasonID As Integer, DeletePendingList As Boolean) As Boolean

    ''' <summary>
    ''' Source and destination are separate clinic IDs. SelectedMappingAppointmentIDs comes
    ''' before the appointment type lists here but after them in SaveAppointmentTemplateImport.
    ''' WCF matches parameters by name, but Visual Basic callers passing arguments by position
    ''' must follow each signature separately. The Integer? in each mapping tuple allows the
    ''' middle item to be Nothing.
    ''' </summary>
    <OperationContract()>
    Function ImportingClinicTemplateInformation(SourceClinicID As Integer, DestinationClinicID As Integer, SelectedTemplatedIDs As Dictionary(Of Integer, String), SelectedAssetIDs As List(Of Integer), SelectedResourceBasedIDs As Dictionary(Of Integer, List(Of Integer)),
                                                SelectedNumberBasedIDs As List(Of Integer), SelectedNEClassIDs As List(Of Integer), SelectedMappingAppointmentIDs As List(Of Tuple(Of Integer, Integer?, String)),
                                                SelectedSystemDefinedAppointmentTypeIDs As List(Of Integer), SelectedUserDefinedAppointmentTypes As List(Of Integer)) As Boolean

    ''' <summary>
    ''' Same selections as ImportingClinicTemplateInformation, but every selection is a flat ID
    ''' list instead of a dictionary, and the parameter order is different.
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
    ''' Takes no parameters and reports only success or failure, so a caller cannot narrow which
    ''' queue entries are processed.
    ''' </summary>
    <OperationContract()>
    Function ProcessEmailManageCommunicationQueueBatch() As Boolean


    ''' <summary>
    ''' Takes no parameters. Each communication channel (email, SMS, autodialer, missed) has its
    ''' own batch operation, and they can be scheduled independently.
    ''' </summary>
    <OperationContract()>
    Function ProcessSMSCommunicationBatch() As Boolean

    ''' <summary>
    ''' Takes no parameters and returns only a Boolean, the same as the email and SMS batches.
    ''' </summary>
    <OperationContract()>
    Function ProcessAutoDialerManageCommunicationQueueBatch() As Boolean

    ''' <summary>
    ''' Takes no parameters. It handles the missed-communication queue separately from the
    ''' per-channel batches above.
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
    ''' The lower-case underscore parameter names are part of the message contract. Renaming
    ''' them changes what existing clients send.
    ''' </summary>
    <OperationContract()>
    Function SendTextCommunication(_flowdocument As String, _phonenumber As String, _fromemailaddress As String, _subject As String, _carrier As String) As Boolean

    ''' <summary>
    ''' The Optional default applies only to callers compiled against this interface. It is not
    ''' part of the WSDL, so clients built from generated proxies must pass QueueIDList
    ''' themselves, or Nothing.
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


End Interface
