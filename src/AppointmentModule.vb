' Declares the scheduling enumerations and exposes a module-wide facade for appointments,
' templates, holidays, staff, assets, nutrition education classes, staff events and telehealth
' requests. Most functions fetch the appointment data service from DataServicesFactory on each
' call and return its result unchanged. A few add logic of their own: calendar searches link each
' slot and asset back to its day, saves and cancellations may forward changes through
' SendAppointmentChangeToPhalcon, single-item lookups try Clinic.Current before asking the
' service, and certification due days follow category rules. The bit helpers treat a day as
' 15-minute positions and build availability and open-access byte arrays and strings from time
' spans. The only mutable module state is the lazily built time-preference list.
Imports Tormevo.Framework.Attributes
Imports Tormevo.Logging.Logger
Imports System.Reflection
Imports Tormevo.Framework
Imports System.ServiceModel
Imports System.Data.SqlClient
Imports System.Text

Partial Public Module AppointmentModule

#Region "enums"

    ''' <summary>
    ''' Each member carries a StringEnumValue attribute holding its text form, a pattern every enum
    ''' in this module follows; the text and the member name are separate, so renaming one leaves
    ''' the other as it was.
    ''' </summary>
    Public Enum AppointmentTemplateDurationType As Integer
#Region "AppointmentTemplateDurationType"
        <StringEnumValue("Day")> Day = 1
        <StringEnumValue("Week")> Week = 2
        <StringEnumValue("Month")> Month = 3
#End Region
    End Enum

    ''' <summary>
    ''' Last has its own value 6 rather than sharing Fifth's 5, so code that turns a WeekNumber into
    ''' an ordinal position must handle Last as a separate case.
    ''' </summary>
    Public Enum WeekNumber As Byte
#Region "WeekNumber"
        <StringEnumValue("First")> First = 1
        <StringEnumValue("Second")> Second = 2
        <StringEnumValue("Third")> Third = 3
        <StringEnumValue("Fourth")> Fourth = 4
        <StringEnumValue("Fifth")> Fifth = 5
        <StringEnumValue("Last")> Last = 6
#End Region
    End Enum

    ''' <summary>
    ''' Members 2, 7 and 11 are named After_Selected_Number_of_... while their text reads "Every
    ''' Selected Number of ...", so matching by name and matching by text give different strings for
    ''' the same value.
    ''' </summary>
    Public Enum ApplyOption As Byte
#Region "ApplyOption"
        <StringEnumValue("Every Day")> Every_Day = 1
        <StringEnumValue("Every Selected Number of Days")> After_Selected_Number_of_Days = 2
        <StringEnumValue("Selected Days of the Week")> Selected_Days_of_the_Week = 3
        <StringEnumValue("Selected Date Every Month")> Selected_Date_Every_Month = 4
        <StringEnumValue("Selected Date of Selected Month")> Selected_Date_of_Selected_Month = 5
        <StringEnumValue("Every Week")> Every_Week = 6
        <StringEnumValue("Every Selected Number of Weeks")> After_Selected_Number_of_Weeks = 7
        <StringEnumValue("Selected Week of the Month")> Selected_Week_of_the_Month = 8
        <StringEnumValue("Selected Week of Selected Month")> Selected_Week_of_Selected_Month = 9
        <StringEnumValue("Every Month")> Every_Month = 10
        <StringEnumValue("Every Selected Number of Months")> After_Selected_Number_of_Months = 11
        <StringEnumValue("Selected Months of the Year")> Selected_Months_of_the_Year = 12
#End Region
    End Enum

    ''' <summary>
    ''' The text values use "Working Day" where the member names use Workday, so the two forms are
    ''' not interchangeable when matching strings.
    ''' </summary>
    Public Enum ExceptionOption As Byte
        <StringEnumValue("Do Not Apply")> Do_Not_Apply = 1
        <StringEnumValue("Apply to Previous Working Day")> Apply_To_Previous_Workday = 2
        <StringEnumValue("Apply to Next Working Day")> Apply_To_Next_Workday = 3
        <StringEnumValue("Apply")> Apply = 4
    End Enum

    Public Enum TimeFramStandards As Integer
#Region "Time Frame Standards"

        <StringEnumValue("TimeFram10")> TimeFram10 = 10
        <StringEnumValue("TimeFram20")> TimeFram20 = 20

#End Region
    End Enum

    ''' <summary>
    ''' CheckIfTemplateNameIsAlreadyExists and GetTemplateAuditDetails take this enum to say which
    ''' kind of template a name or ID belongs to.
    ''' </summary>
    Public Enum TemplateType As Byte
        <StringEnumValue("Hours of Operation")> Hours_of_Operation_Template = 1
        <StringEnumValue("Resource Based Appointment Slots")> Resource_based_Template = 2
        <StringEnumValue("Number Based Appointment Slots")> Number_based_Template = 3
        <StringEnumValue("Assets")> Asset_Template = 4
        <StringEnumValue("Nutrition Education Classes")> Nutrition_Education_Class_Template = 5
    End Enum

    Public Enum AppointmentStatus As Integer
        <StringEnumValue("Booked")> Booked = 1
        <StringEnumValue("Rescheduled")> Rescheduled = 2
        <StringEnumValue("Cancelled")> Cancelled = 3
        <StringEnumValue("Missed")> Missed = 4
        <StringEnumValue("Attended")> Attended = 5
    End Enum

    Public Enum NutritionEducationStatus As Integer
        <StringEnumValue("Scheduled")> Scheduled = 1
        <StringEnumValue("Completed")> Completed = 2
        <StringEnumValue("Missed")> Missed = 3
        <StringEnumValue("Completed Inappropriate")> CompletedInappropriate = 4
        <StringEnumValue("Cancelled")> Cancelled = 5
    End Enum

    Public Enum PendingListStatus As Integer
        <StringEnumValue("Pending")> Pending = 1
        <StringEnumValue("Rescheduled")> Rescheduled = 2
        <StringEnumValue("Expired")> Expired = 3
        <StringEnumValue("Removed")> Removed = 4
    End Enum

    ''' <summary>
    ''' Numbering starts at 0 here while the other enums in this module start at 1, so an
    ''' uninitialised Byte of this type already reads as InitialCertification.
    ''' </summary>
    Public Enum SystemDefiniedAppointmentType As Byte
#Region "System Defined Appointment Type"

        <StringEnumValue("Initial Certification")> InitialCertification = 0
        <StringEnumValue("Subsequent Certification")> SubsequentCertification = 1
        <StringEnumValue("Nutrition Education - Individual")> NutritionEducation = 2
        ''' <summary>
        ''' The member name FoodInstrument differs from its text "Food Benefit Issuance"; code uses
        ''' the member, while the attribute holds the text.
        ''' </summary>
        <StringEnumValue("Food Benefit Issuance")> FoodInstrument = 3

#End Region
    End Enum

    Public Enum NutritionEducationType As Byte
#Region "Nutrition Education Types"

        <StringEnumValue("Primary")> Primary = 1
        <StringEnumValue("Secondary")> Secondary = 2
        <StringEnumValue("Other")> Other = 3
        <StringEnumValue("Both")> Both = 4
#End Region
    End Enum

    Public Enum NutritionEducationClassMode As Integer
        <StringEnumValue("Scheduled")> Scheduled = 1
        <StringEnumValue("Started")> Started = 2
        <StringEnumValue("Completed")> Completed = 3
        <StringEnumValue("Cancelled")> Cancelled = 4
    End Enum

    ''' <summary>
    ''' Group = 3 is the same number GetNutritionEducationTopicsByClassType compares MethodID
    ''' against as a literal, so renumbering Group leaves that filter on the old value.
    ''' </summary>
    Public Enum NutritionEducationMethod As Byte
        <StringEnumValue("Videotape")> VideoTape = 1
        <StringEnumValue("Online/Internet")> OnlineOrInternet = 2
        <StringEnumValue("Group")> Group = 3
        <StringEnumValue("Individual")> Individual = 4
    End Enum

    Public Enum StaffEventStatus As Integer
        <StringEnumValue("Scheduled")> Scheduled = 1
        <StringEnumValue("Cancelled")> Cancelled = 2
    End Enum

    Public Enum StaffEventType As Byte
        <StringEnumValue("Staff Event")> StaffEvent = 1
        <StringEnumValue("Vendor Training")> VendorTraining = 2
        <StringEnumValue("Staff Training")> StaffTraining = 3
    End Enum
    Public Enum AppointmentMadeType As Integer
        <StringEnumValue("Clinic")> Clinic = 1
        <StringEnumValue("Telephone")> Telephone = 2
        <StringEnumValue("Video Conference")> VideoConference = 3
    End Enum

#End Region


#Region "getters"
#Region "GetAppointment..."
    ''' <summary>
    ''' The availability and open-access pairs share the numbers 1 and 0, so each byte in the arrays
    ''' built below is a flag for one 15-minute position.
    ''' </summary>
    Public Const c_AvailableIndicator As Byte = 1
    Public Const c_NotAvailableIndicator As Byte = 0
    Public Const c_OpenAccessIndicator As Byte = 1
    Public Const c_NonOpenAccessIndicator As Byte = 0

    ''' <summary>
    ''' Minutes covered by one bit position; index n stands for n × 15 minutes after midnight, so a
    ''' full day spans indices 0 to 95. GetAvailabilityOrOpenAccessBitsIndex and
    ''' GetTimeSlotValueForAvailabilityOrOpenAccessBitIndex read this constant, while the converters
    ''' further down divide by a literal 15.
    ''' </summary>
    Public Const c_ConfiguredBitTimeSlotValue As Integer = 15

    ''' <summary>
    ''' Like most functions in this module, it asks DataServicesFactory for the appointment data
    ''' service on every call and returns the service's result unchanged, so any filtering, sorting
    ''' or error handling for the list happens inside that service. GetAllClinicHoursTemplatesList
    ''' further down calls the service method of the same name without Active in it.
    ''' </summary>
    Public Function GetAllActiveClinicHoursTemplatesList(clinicID As Integer) As List(Of AppointmentTemplateListItem)
#Region "Templates List - Hours of Operation"

        Return DataServicesFactory.GetAppointmentDataService().GetAllActiveClinicHoursTemplatesList(clinicID)

#End Region
    End Function

    ''' <summary>
    ''' The duration type arrives as a plain Integer, not as AppointmentTemplateDurationType, so a
    ''' caller holding the enum converts it before calling.
    ''' </summary>
    Public Function GetAllClinicHoursTemplatesListByDurationType(ClinicID As Integer, AppointmentTemplateDurationTypeID As Integer) As List(Of AppointmentTemplateListItem)
#Region "Templates List by Duration Type - Hours of Operation"

        Return DataServicesFactory.GetAppointmentDataService().GetAllClinicHoursTemplatesListByDurationType(ClinicID, AppointmentTemplateDurationTypeID)
#End Region
    End Function


    Public Function GetClinicHoursTemplateByID(ID As Integer) As ClinicHoursTemplate
#Region "Get Clinic Hours Template by ID"

        Return DataServicesFactory.GetAppointmentDataService().GetClinicHoursTemplateByID(ID)

#End Region
    End Function


    ''' <summary>
    ''' The time slots are fetched by template ID separately from GetClinicHoursTemplateByID, so a
    ''' caller needing the template and its slots makes two service calls.
    ''' </summary>
    Public Function GetClinicHoursTemplateTimeSlotsByTemplateID(TemplateID As Integer) As List(Of ClinicHoursTemplateTimeSlot)
#Region "Get List of Clinic Hours Template TimeSlots by TemplateID"

        Return DataServicesFactory.GetAppointmentDataService().GetClinicHoursTemplateTimeSlotsByTemplateID(TemplateID)

#End Region
    End Function


    ''' <summary>
    ''' TimeSlotIDs is ByRef, so the service may assign a new list to the caller's variable rather
    ''' than only filling the one passed in; callers should read the IDs from their variable after
    ''' the call, not from a reference taken before it.
    ''' </summary>
    Public Function AddOrUpdateClinicDefaultHoursOfOperation(TimeSlots As List(Of ClinicDefaultHoursOfOperation), ByRef TimeSlotIDs As List(Of Integer)) As Boolean
#Region "Add/Update Clinic Hours of Operation (TimeSlot)"

        Return DataServicesFactory.GetAppointmentDataService().AddOrUpdateClinicDefaultHoursOfOperation(TimeSlots, TimeSlotIDs)

#End Region
    End Function
    ''' <summary>
    ''' The service method called is GetDefaultClinicWorkingHours, whose name differs from this
    ''' function's; search for that name when following the call.
    ''' </summary>
    Public Function GetClinicDefaultHoursOfOperation(ClinicID As Integer) As List(Of ClinicDefaultHoursOfOperation)
#Region "Get Clinic Default Hours of Operation"

        Return DataServicesFactory.GetAppointmentDataService().GetDefaultClinicWorkingHours(ClinicID)

#End Region
    End Function

    Public Function GetDefaultWorkingDay(ClinicID As Integer) As ClinicDefaultWorkingDay
        Return DataServicesFactory.GetAppointmentDataService().GetClinicDefaultWorkingDay(ClinicID)
    End Function
    ''' <summary>
    ''' HolidayIDs is ByRef for the same reason as TimeSlotIDs above; the clinic ID travels
    ''' separately from the Holiday list.
    ''' </summary>
    Public Function AddOrUpdateClinicHolidays(ClinicID As Integer, Holidays As List(Of Holiday), ByRef HolidayIDs As List(Of Integer)) As Boolean
#Region "Add/Update Clinic Holiday (Blackout)"

        Return DataServicesFactory.GetAppointmentDataService().AddOrUpdateClinicHolidays(ClinicID, Holidays, HolidayIDs)

#End Region
    End Function

    ''' <summary>
    ''' The clinic, state and local agency holiday getters come in by-year and all-years pairs, each
    ''' forwarding its ID and, where given, the year to the service without changes.
    ''' </summary>
    Public Function GetClinicHolidaysByYear(ClinicID As Integer, Year As Integer) As List(Of Holiday)
#Region "Get Clinic Holiday by Year"
        Return DataServicesFactory.GetAppointmentDataService().GetClinicHolidaysByYear(ClinicID, Year)

#End Region
    End Function

    Public Function GetStateHolidaysByYear(StateID As Integer, Year As Integer) As List(Of Holiday)
#Region "Get State Holidays by Year"
        Return DataServicesFactory.GetAppointmentDataService().GetStateHolidaysByYear(StateID, Year)
#End Region
    End Function

    ''' <summary>
    ''' Takes a clinic ID where GetAllLocalAgencyHolidays takes a LocalAgencyID, so the two local
    ''' agency getters need different IDs from the caller.
    ''' </summary>
    Public Function GetLocalAgencyHolidaysByYear(ClinicID As Integer, Year As Integer) As List(Of Holiday)
#Region "Get Local Agency Holidays by Year"
        Return DataServicesFactory.GetAppointmentDataService().GetLocalAgencyHolidaysByYear(ClinicID, Year)
#End Region
    End Function

    Public Function GetAllStateHolidays(StateID As Integer) As List(Of Holiday)
#Region "Get State Holidays"
        Return DataServicesFactory.GetAppointmentDataService().GetAllStateHolidays(StateID)
#End Region
    End Function

    Public Function GetAllLocalAgencyHolidays(LocalAgencyID As Integer) As List(Of Holiday)
#Region "Get Local Agency Holidays"
        Return DataServicesFactory.GetAppointmentDataService().GetAllLocalAgencyHolidays(LocalAgencyID)
#End Region
    End Function

    Public Function GetAllClinicHolidays(ClinicID As Integer) As List(Of Holiday)
#Region "Get Clinic Holidays"
        Return DataServicesFactory.GetAppointmentDataService().GetAllClinicHolidays(ClinicID)
#End Region
    End Function

    ''' <summary>
    ''' GetAllAppointmentTypes and GetActiveAppointmentTypes differ only in the service method they
    ''' call; neither filters here.
    ''' </summary>
    Public Function GetAllAppointmentTypes(ClinicID As Integer) As List(Of AppointmentType)
#Region "Get Appointment Types - All"
        Return DataServicesFactory.GetAppointmentDataService().GetAllAppointmentTypes(ClinicID)
#End Region
    End Function

    Public Function GetActiveAppointmentTypes(ClinicID As Integer) As List(Of AppointmentType)
#Region "Get Appointment Types - Active"
        Return DataServicesFactory.GetAppointmentDataService().GetActiveAppointmentTypes(ClinicID)
#End Region
    End Function

    Public Function GetAppointmentTypeByID(AppointmentTypeID As Integer) As AppointmentType
#Region "Get Appointment Type by ID"
        Return DataServicesFactory.GetAppointmentDataService().GetAppointmentTypeByID(AppointmentTypeID)
#End Region
    End Function

    Public Function GetSubtypeAppointmentTypes(ClinicID As Integer) As List(Of AppointmentType)
#Region "Get SubType Appointment Types"
        Return DataServicesFactory.GetAppointmentDataService().GetSubTypeAppointmentTypes(ClinicID)
#End Region
    End Function

    Public Function GetAllClinicHoursTemplatesList(clinicID As Integer) As List(Of AppointmentTemplateListItem)
#Region "Templates List - Hours of Operation"

        Return DataServicesFactory.GetAppointmentDataService().GetAllClinicHoursTemplatesList(clinicID)

#End Region
    End Function


    ''' <summary>
    ''' Returns appointment type matching Id and name parameters
    ''' </summary>
    ''' <param name="ClinicID"></param>
    ''' <param name="Name"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAppointmentTypes(ClinicID As Integer, Name As String) As List(Of AppointmentType)
        ' Name is passed as given, Nothing or empty included; how it is matched is decided by the
        ' service.
        Return DataServicesFactory.GetAppointmentDataService().GetAppointmentTypes(ClinicID, Name)
    End Function


    ''' <summary>
    ''' The date range is passed through unchecked, so a StartDate after EndDate reaches the service
    ''' as is.
    ''' </summary>
    Public Function GetClinicHoursOfOperation(ClinicID As Integer, StartDate As Date, EndDate As Date) As List(Of ClinicHoursOfOperation)
#Region "Get Clinic Hours of Operation"

        Return DataServicesFactory.GetAppointmentDataService().GetClinicHoursOfOperation(ClinicID, StartDate, EndDate)
#End Region
    End Function


    ''' <summary>
    ''' Returns list of telehealth appointment types (i.e., general informational call, routine appointment)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTelehealthAppointmentTypes() As List(Of ctApptType)
        ' Takes no clinic or user input; the list depends only on the service.
        Return DataServicesFactory.GetAppointmentDataService().GetTelehealthAppointmentTypes()
    End Function

    ''' <summary>
    ''' Returns list of upcoming telehealth appointments for the given clinics
    ''' </summary>
    ''' <param name="ClinicIDs"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetUpcomingTelehealthAppointments(ClinicIDs As List(Of Integer)) As List(Of TelehealthAppointment)
        ' The clinic ID list is forwarded as is; the telehealth request getters that follow take
        ' the same list shape.
        Return DataServicesFactory.GetAppointmentDataService().GetUpcomingTelehealthAppointments(ClinicIDs)
    End Function

    ''' <summary>
    ''' Returns list af telehealth new appointment requests for given clinics
    ''' </summary>
    ''' <param name="ClinicIDs"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNewTelehealthAppointmentRequestList(ClinicIDs As List(Of Integer)) As List(Of TelehealthApptRequest)
        Return DataServicesFactory.GetAppointmentDataService().GetNewTelehealthAppointmentRequestList(ClinicIDs)
    End Function

    ''' <summary>
    ''' Returns list of the telehealth cancellation requests from the patients 
    ''' </summary>
    ''' <param name="ClinicIDs"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCancelTelehealthAppointmentRequestList(ClinicIDs As List(Of Integer)) As List(Of TelehealthApptCancel)
        Return DataServicesFactory.GetAppointmentDataService().GetCancelTelehealthAppointmentRequestList(ClinicIDs)
    End Function

    ''' <summary>
    ''' Returns TelehealthApptRequest, the same type as GetNewTelehealthAppointmentRequestList, so a
    ''' caller tells reschedule requests from new ones only by which function produced the list.
    ''' </summary>
    Public Function GetRescheduleTelehealthAppointmentRequestList(ClinicIDs As List(Of Integer)) As List(Of TelehealthApptRequest)
        Return DataServicesFactory.GetAppointmentDataService().GetRescheduleTelehealthAppointmentRequestList(ClinicIDs)
    End Function

    ''' <summary>
    ''' Sets the specified telehealth request to completed
    ''' </summary>
    ''' <param name="NewRequestID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetTelehealthAppointmentRequestComplete(NewRequestID As Integer?) As Boolean
        ' The ID is nullable and forwarded as is, Nothing included; the returned Boolean comes
        ' straight from the service.
        Return DataServicesFactory.GetAppointmentDataService().SetTelehealthAppointmentRequestComplete(NewRequestID)
    End Function

    ''' <summary>
    ''' Updates the UpdateStatus flag on the specified telehealth appointment
    ''' </summary>
    ''' <param name="AppointmentID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpdateTelehealthAppointmentUpdateStatus(AppointmentID As Integer) As Boolean
        Return DataServicesFactory.GetAppointmentDataService().UpdateTelehealthAppointmentUpdateStatus(AppointmentID)
    End Function

    ''' <summary>
    ''' Takes no arguments; the scope of the clean-up and its Boolean result are decided by the
    ''' service.
    ''' </summary>
    Public Function ProcessTelehealthPortalDataCleanup() As Boolean
        Return DataServicesFactory.GetAppointmentDataService().ProcessTelehealthPortalDataCleanup()
    End Function

    ''' <summary>
    ''' GetAsset further down calls this when Clinic.Current has no matching asset or there is no
    ''' current clinic.
    ''' </summary>
    Public Function GetAssetByID(AssetID As Integer) As Asset
#Region "Get Asset By ID"
        Return DataServicesFactory.GetAppointmentDataService().GetAssetByID(AssetID)
#End Region
    End Function

    ''' <summary>
    ''' LocationID and LocationContext are forwarded together, unchanged.
    ''' </summary>
    Public Function GetAllAssetsByLocationID(LocationID As Integer, LocationContext As LocationContext) As List(Of Asset)
#Region "Get Asset By LocationID "
        Return DataServicesFactory.GetAppointmentDataService().GetAllAssetsByLocationID(LocationID, LocationContext)
#End Region
    End Function

    ''' <summary>
    ''' IsActiveOnly is forwarded to the service; GetActiveAssetTemplatesListByClinicID and
    ''' GetAllAssetTemplatesList below take neither a duration type nor a flag.
    ''' </summary>
    Public Function GetAssetTemplatesListByClinicIDAndDurationType(ClinicID As Integer, DurationTypeID As Integer, IsActiveOnly As Boolean) As List(Of AppointmentTemplateListItem)
#Region "Assets Templates List by ClinicID"
        Return DataServicesFactory.GetAppointmentDataService().GetAssetTemplatesListByClinicIDAndDurationType(ClinicID, DurationTypeID, IsActiveOnly)
#End Region
    End Function

    Public Function GetActiveAssetTemplatesListByClinicID(clinicID As Integer) As List(Of AppointmentTemplateListItem)
#Region "Get Active (not archived) Asset templates list for a clinic"

        Return DataServicesFactory.GetAppointmentDataService().GetActiveAssetTemplatesListByClinicID(clinicID)
#End Region
    End Function

    Public Function GetAssetTemplateByID(AssetTemplateID As Integer) As AssetTemplate
#Region "Get Asset Template by ID"

        Return DataServicesFactory.GetAppointmentDataService().GetAssetTemplateByID(AssetTemplateID)
#End Region
    End Function

    Public Function GetAllAssetTemplatesList(clinicID As Integer) As List(Of AppointmentTemplateListItem)
#Region "Get All Asset Templates list for a clinic"

        Return DataServicesFactory.GetAppointmentDataService().GetAllAssetTemplatesList(clinicID)
#End Region
    End Function

    ''' <summary>
    ''' Calls the service's GetAllResourceBasedAppointmentSlotTemplateList; the function name drops
    ''' "Slot" and "List", so search by the service name when tracing.
    ''' </summary>
    Public Function GetAllResourceBasedAppointmentTemplates(ClinicID As Integer) As List(Of AppointmentTemplateListItem)
#Region "Get list of resource based appointment templates list for a given clinic"

        Return DataServicesFactory.GetAppointmentDataService().GetAllResourceBasedAppointmentSlotTemplateList(ClinicID)

#End Region
    End Function

    ''' <summary>
    ''' Gets list of active resource based appointment templates list for a given clinic
    ''' </summary>
    ''' <param name="ClinicID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetActiveResourceBasedAppointmentTemplates(ClinicID As Integer) As List(Of AppointmentTemplateListItem)
        Return DataServicesFactory.GetAppointmentDataService().GetActiveResourceBasedAppointmentSlotTemplateList(ClinicID)
    End Function

    ''' <summary>
    ''' Mirrors the resource-based functions above for number-based templates: an All and an Active
    ''' variant, plus GetNumberBasedAppointmentTemplateList with a duration type and IsActiveOnly
    ''' flag.
    ''' </summary>
    Public Function GetAllNumberBasedAppointmentTemplates(ClinicID As Integer) As List(Of AppointmentTemplateListItem)
#Region "Get list of number based appointment templates list for a given clinic"

        Return DataServicesFactory.GetAppointmentDataService().GetAllNumberBasedAppointmentSlotTemplateList(ClinicID)

#End Region
    End Function

    ''' <summary>
    ''' Gets list of active number based appointment templates list for a given clinic
    ''' </summary>
    ''' <param name="ClinicID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetActiveNumberBasedAppointmentTemplates(ClinicID As Integer) As List(Of AppointmentTemplateListItem)
        Return DataServicesFactory.GetAppointmentDataService().GetActiveNumberBasedAppointmentSlotTemplateList(ClinicID)
    End Function

    Public Function GetNumberBasedAppointmentTemplateList(ClinicID As Integer, AppointmentTemplateDurationTypeID As Integer, IsActiveOnly As Boolean) As List(Of AppointmentTemplateListItem)
#Region "Get number based appointment templates list for a given clinic"

        Return DataServicesFactory.GetAppointmentDataService().GetNumberBasedAppointmentSlotTemplateList(ClinicID, AppointmentTemplateDurationTypeID, IsActiveOnly)

#End Region
    End Function

    Public Function GetResourceBasedAppointmentTemplateList(ClinicID As Integer, AppointmentTemplateDurationTypeID As Integer, IsActiveOnly As Boolean) As List(Of AppointmentTemplateListItem)
#Region "Get resource based appointment templates list for a given clinic"

        Return DataServicesFactory.GetAppointmentDataService().GetResourceBasedAppointmentSlotTemplateList(ClinicID, AppointmentTemplateDurationTypeID, IsActiveOnly)

#End Region
    End Function

    ''' <summary>
    ''' GetWICStaff further down consults Clinic.Current.WICStaffs first and uses GetWICStaffByID
    ''' below only as a fallback.
    ''' </summary>
    Public Function GetWICStaffsByClinicID(ClinicID As Integer) As List(Of WICStaff)
#Region "Get WIC Staffs list for a given clinic"

        Return DataServicesFactory.GetAppointmentDataService().GetWICStaffsByClinicID(ClinicID)

#End Region
    End Function

    Public Function GetWICStaffByID(WICStaffID As Integer) As WICStaff
#Region "Get WIC Staff"

        Return DataServicesFactory.GetAppointmentDataService().GetWICStaffByID(WICStaffID)

#End Region
    End Function

    ''' <summary>
    ''' Same fallback arrangement as the WIC staff getters: GetGenericStaffRole tries Clinic.Current
    ''' first and calls GetGenericStaffRoleByID only when needed.
    ''' </summary>
    Public Function GetGenericStaffRolesByClinicID(ClinicID As Integer) As List(Of GenericStaffRole)
#Region "Get Generic Staff Roles list for a given clinic"

        Return DataServicesFactory.GetAppointmentDataService().GetGenericStaffRolesByClinicID(ClinicID)

#End Region
    End Function

    Public Function GetGenericStaffRoleByID(GenericStaffRoleID As Integer) As GenericStaffRole
#Region "Get Generic Staff Role"

        Return DataServicesFactory.GetAppointmentDataService().GetGenericStaffRoleByID(GenericStaffRoleID)

#End Region
    End Function

    ''' <summary>
    ''' Returns the template itself; its time slots and their languages come from the two functions
    ''' that follow.
    ''' </summary>
    Public Function GetAppointmentSlotTemplate(AppointmentSlotTemplateID As Integer) As AppointmentSlotTemplate
#Region "Get Appointment Slot Template for given ID"

        Return DataServicesFactory.GetAppointmentDataService().GetAppointmentSlotTemplate(AppointmentSlotTemplateID)

#End Region
    End Function

    ''' <summary>
    ''' Alternate languages are fetched per time slot ID, separately from
    ''' GetAppointmentSlotTemplateTimeSlots, so listing languages for a whole template takes one
    ''' call per slot.
    ''' </summary>
    Public Function GetAppointmentSlotTemplateTimeSlotLanguages(AppointmentSlotTemplateTimeSlotID As Integer) As List(Of AppointmentSlotTemplateTimeSlotLanguage)
#Region "Gets list of alternate languages for a given timeslot"

        Return DataServicesFactory.GetAppointmentDataService().GetAppointmentSlotTemplateTimeSlotLanguages(AppointmentSlotTemplateTimeSlotID)

#End Region
    End Function

    Public Function GetAppointmentSlotTemplateTimeSlots(AppointmentSlotTemplateID As Integer) As List(Of AppointmentSlotTemplateTimeSlot)
#Region "Gets list of timeslots for a given template"

        Return DataServicesFactory.GetAppointmentDataService().GetAppointmentSlotTemplateTimeSlots(AppointmentSlotTemplateID)

#End Region
    End Function

    Public Function GetStaffEventByID(ID As Integer) As StaffEvent
#Region "Get Staff Event by ID"

        Return DataServicesFactory.GetAppointmentDataService().GetStaffEventByID(ID)

#End Region
    End Function


    ''' <summary>
    ''' Checks resources availability
    ''' </summary>
    ''' <param name="StaffEventID">If this parameter is valid then existing staff event is being modified and 
    ''' must be excluded from "Resource Availability" query.</param>
    ''' <param name="ScheduledDate">Staff event scheduled date</param>
    ''' <param name="StartTime">Staff event start time</param>
    ''' <param name="EndTime">Staff event end time</param>
    ''' <param name="InputCriteria"></param>
    ''' <returns></returns>
    Public Function CheckStaffEventResourcesAvailability(StaffEventID As Integer, ScheduledDate As Date, StartTime As TimeSpan, EndTime As TimeSpan, InputCriteria As List(Of StaffEventResourceAvailability)) As List(Of StaffEventResourceAvailability)
#Region "Check Staff Event Resources Availability"

        ' The data service takes the start and end as one TimespanBase, so the two TimeSpan
        ' arguments are packed here; no check is made that StartTime precedes EndTime.
        Dim Time As TimespanBase = New TimespanBase With {
        .StartTime = StartTime,
        .EndTime = EndTime
    }

        ' StaffEventID, ScheduledDate and InputCriteria pass through unchanged; the returned list
        ' is the service's answer for the criteria given.
        Return DataServicesFactory.GetAppointmentDataService().CheckStaffEventResourcesAvailability(StaffEventID, ScheduledDate, Time, InputCriteria)

#End Region

    End Function
    ''' <summary>
    ''' All IDs go to the service in one call; the Boolean result covers the whole batch, not each
    ''' event.
    ''' </summary>
    Public Function CancelStaffEvents(StaffEventIDs As List(Of Integer)) As Boolean
#Region "Cancel Staff Events"

        Return DataServicesFactory.GetAppointmentDataService().CancelStaffEvents(StaffEventIDs)

#End Region

    End Function

    ''' <summary>
    ''' The criteria object is forwarded as is; GetWICStaffAccessibleLocations below returns the
    ''' same result type for one staff member.
    ''' </summary>
    Public Function GetAvailableWICStaffForStaffEvent(Criteria As StaffEventWICStaffSearchCriteria) As List(Of StaffEventWICStaffSearchResult)
#Region "Get available WIC Staff for Staff Event"

        Return DataServicesFactory.GetAppointmentDataService().GetAvailableWICStaffForStaffEvent(Criteria)

#End Region

    End Function

    Public Function GetWICStaffAccessibleLocations(WICStaffID As Integer) As List(Of StaffEventWICStaffSearchResult)
        Return DataServicesFactory.GetAppointmentDataService().GetWICStaffAccessibleLocations(WICStaffID)
    End Function

    Public Function StaffEventSearchByLocation(Criteria As ScheduledStaffEventSearchCriteria) As List(Of StaffEvent)
#Region "Search for Staff Event by location"

        Return DataServicesFactory.GetAppointmentDataService().StaffEventSearchByLocation(Criteria)

#End Region
    End Function

    ''' <summary>
    ''' Fetches straight from the service; unlike GetAppointmentType, no Clinic.Current lookup comes
    ''' first.
    ''' </summary>
    Public Function GetAppointmentByID(ID As Integer) As Appointment
#Region "Get appointment by id"

        Return DataServicesFactory.GetAppointmentDataService().GetAppointmentByID(ID)

#End Region
    End Function

#End Region

    ''' <summary>
    ''' Saves through the service first, then, when the selected state agency (or the first state
    ''' agency when none is selected) is StateID.AL and PhalconIntegrated is set, hands the same
    ''' appointment list to the background sender below. The IDs from the save are returned whether
    ''' or not that second step runs.
    ''' </summary>
    Public Function AddOrUpdateAppointments(Appts As List(Of Appointment), Optional MarkAppointmentSlotsAsAvailable As Boolean = True, Optional MarkAssetSlotsAsAvailable As Boolean = True) As List(Of Integer)
#Region "Add or update normal families' appointments. for schedule screen"
        Dim Result As List(Of Integer)

        ' Both flags default to True and are forwarded to the service as given.
        Result = DataServicesFactory.GetAppointmentDataService().AddOrUpdateAppointments(Appts, MarkAppointmentSlotsAsAvailable, MarkAssetSlotsAsAvailable)
        If AppUser.SelectedStateAgency Is Nothing Then
            ' Take(1).SingleOrDefault picks the first state agency GetAllStateAgencies returns, or
            ' Nothing when it returns none.
            Dim stateAgency = Clinic.GetAllStateAgencies().Take(1).SingleOrDefault
            If stateAgency.StateID = StateID.AL AndAlso SystemConfiguration.Current.PhalconIntegrated Then SendAppointmentChangeToPhalcon(Appts)
        Else
            If AppUser.SelectedStateAgency.StateID = StateID.AL AndAlso SystemConfiguration.Current.PhalconIntegrated Then SendAppointmentChangeToPhalcon(Appts)
        End If
        ' Returned as soon as the background send has been started; it does not wait for that send
        ' to finish.
        Return Result
#End Region
    End Function

    ''' <summary>
    ''' Private one-argument overload; the three-argument public function of the same name does the
    ''' work, and starting it on a task keeps the save path from waiting on the send.
    ''' </summary>
    Private Sub SendAppointmentChangeToPhalcon(Appts As List(Of Appointment))
        ' The lambda reads AppUser.LoggedInUser.UserName when the task runs, not when this sub is
        ' called, and passes Nothing for the ID list so only the appointment objects are sent.
        Dim run As New Action(Sub() SendAppointmentChangeToPhalcon(AppUser.LoggedInUser.UserName, Appts, Nothing))
        ' The task is neither awaited nor kept, so its Boolean result and any exception it throws
        ' do not reach the caller of AddOrUpdateAppointments.
        Task.Factory.StartNew(run)
    End Sub

    ''' <summary>
    ''' The tuple is filled by the service; this function adds nothing to the search for the least
    ''' loaded staff or role.
    ''' </summary>
    Public Function FindLeastLoadedStaffOrGenricRoleID(CalendarDate As Date, ClinicID As Integer, Time As TimespanBase, AppointmentTypeID As Integer) As Tuple(Of Integer, String, Boolean)
#Region "auto staff assignment"
        Return DataServicesFactory.GetAppointmentDataService().FindLeastLoadedStaffOrGenricRoleID(CalendarDate, ClinicID, Time, AppointmentTypeID)
#End Region
    End Function


#Region "Send Phalcon/Registry Appointment Changes"

    ''' <summary>
    ''' The service takes appointmentIDs before Appts, the reverse of this function's parameter
    ''' order; either list may be Nothing, as the private overload passes no IDs and
    ''' CancelAppointment passes no appointments.
    ''' </summary>
    Public Function SendAppointmentChangeToPhalcon(username As String, Appts As List(Of Appointment), appointmentIDs As List(Of Integer)) As Boolean
        Return DataServicesFactory.GetAppointmentDataService().SendAppointmentChangeToPhalcon(username, appointmentIDs, Appts)
    End Function

#End Region

    Public Function GetActiveNutritionEducationClassTemplatesListByClinicID(ClinicID As Integer) As List(Of AppointmentTemplateListItem)
#Region "Get Active (not archived) Nutrition EducationClass templates list for a clinic"

        Return DataServicesFactory.GetAppointmentDataService().GetActiveNutritionEducationClassTemplatesListByClinicID(ClinicID)
#End Region
    End Function

    ''' <summary>
    ''' Works from the cached NutritionEducationTopic list rather than the data service.
    ''' </summary>
    Public Function GetNutritionEducationTopicsByClassType() As List(Of NutritionEducationTopic)
        Dim _Topics As New List(Of NutritionEducationTopic)

        ' Keeps topics whose NutritionEducationTopicMethods include MethodID 3, the value of
        ' NutritionEducationMethod.Group; the list created on the declaration line is replaced
        ' here, and the Select returns each topic unchanged.
        _Topics = Cache.RetrieveList(Of NutritionEducationTopic)(0).Where(Function(_T) _T.NutritionEducationTopicMethods.Any(Function(_TM) _TM.MethodID = 3)).Select(Function(_T) _T).ToList()

        Return _Topics
    End Function

    Public Function GetNutritionEducationClassTemplate(NutritionEducationClassTemplateID As Integer) As NutritionEducationClassTemplate
        Return DataServicesFactory.GetAppointmentDataService().GetNutritionEducationClassTemplateByID(NutritionEducationClassTemplateID)
    End Function

    Public Function GetNutritionEducationClassTemplatesListByClinicIDAndDurationType(ClinicID As Integer, AppointmentTemplateDurationTypeID As Integer, IsActiveOnly As Boolean) As List(Of AppointmentTemplateListItem)
#Region "Get nutrition Education Class templates list for a given clinic"
        Return DataServicesFactory.GetAppointmentDataService().GetNutritionEducationClassTemplatesListByClinicIDAndDurationType(ClinicID, AppointmentTemplateDurationTypeID, IsActiveOnly)
#End Region
    End Function

    Public Function GetAllNutritionEducationClassTemplatesList(clinicID As Integer) As List(Of AppointmentTemplateListItem)
#Region "Get All Nutrition Education Class Templates list for a clinic"

        Return DataServicesFactory.GetAppointmentDataService().GetAllNutritionEducationClassTemplatesList(clinicID)
#End Region
    End Function

    Public Function GetNutritionEducationClassByClassID(_ClassID As Integer) As NutritionEducationClass
        Return DataServicesFactory.GetAppointmentDataService().GetNutritionEducationClassByClassID(_ClassID)
    End Function

    ''' <summary>
    ''' IndividualIDs and a nullable class ID go to the service with the family ID; the signature
    ''' allows Nothing for the class ID and the service decides what that means.
    ''' </summary>
    Public Function CancelNutritionEducationClassForFamily(FamilyID As Integer, IndividualIDs As List(Of Integer), NutritionEducationClassID As Integer?) As Boolean
        Return DataServicesFactory.GetAppointmentDataService().CancelNutritionEducationClassForFamily(FamilyID, IndividualIDs, NutritionEducationClassID)
    End Function

    Public Function GetNutritionEducationTopicsByClassTypeID(_TopicID As Integer) As NutritionEducationTopic
        Return DataServicesFactory.GetAppointmentDataService().GetNutritionEducationTopicsByClassTypeID(_TopicID)
    End Function

    ''' <summary>
    ''' Returns an Integer straight from the service; what it returns when the attendee has no
    ''' booked class for the topic is decided there.
    ''' </summary>
    Public Function GetBookedNutritionEducationClassIDForAttendeeByTopicID(_TopicID As Integer, _IndividualID As Integer) As Integer
        Return DataServicesFactory.GetAppointmentDataService().GetBookedNutritionEducationClassIDForAttendeeByTopicID(_TopicID, _IndividualID)
    End Function

    ''' <summary>
    ''' Shared cache for GetListOfTimePreference; it stays Nothing until the first call and then
    ''' holds the same list instance for the life of the module.
    ''' </summary>
    Private m_ListOfTimePreference As List(Of TimePreference)
    ''' <summary>
    ''' Builds the list once and returns that same instance to every caller, so adding to or
    ''' changing an item in the result changes what later callers see.
    ''' </summary>
    Public Function GetListOfTimePreference() As List(Of TimePreference)
#Region "Get List of time slot"
        If m_ListOfTimePreference Is Nothing Then
            m_ListOfTimePreference = New List(Of TimePreference)
            ' Both values are used as times of day: 06:00 is the first hourly entry and 21:00 the
            ' last, and 21:00 is also the end of every hourly window.
            Dim MinSlotDuration As New TimeSpan(6, 0, 0)
            Dim MaxSlotDuration As New TimeSpan(21, 0, 0)
            ' ID 1 covers the whole day, 00:00:00 to 23:59:59.
            m_ListOfTimePreference.Add(New TimePreference With {
            .ID = 1,
            .Name = "Any",
            .DisplayOrder = 1,
            .IsActive = True,
            .TimeValue = New TimeSlot With {.StartTime = New TimeSpan(0, 0, 0), .EndTime = New TimeSpan(23, 59, 59)}
        })

            ' Morning ends at 12:00:00 and Afternoon starts one second later, so an exact noon
            ' start falls in Morning only.
            m_ListOfTimePreference.Add(New TimePreference With {
            .ID = 2,
            .Name = "Morning",
            .DisplayOrder = 2,
            .IsActive = True,
            .TimeValue = New TimeSlot With {.StartTime = New TimeSpan(0, 0, 0), .EndTime = New TimeSpan(12, 0, 0)}
        })
            Dim dateTime As Date
            m_ListOfTimePreference.Add(New TimePreference With {
            .ID = 3,
            .Name = "Afternoon",
            .DisplayOrder = 3,
            .IsActive = True,
            .TimeValue = New TimeSlot With {.StartTime = New TimeSpan(12, 0, 1), .EndTime = New TimeSpan(23, 59, 59)}
        })

            ' IDs and display order for the hourly entries start at 4, after the three fixed
            ' entries.
            Dim cnt As Integer = 4
            ' Runs for 06:00, 07:00, … 21:00, giving 16 entries with IDs 4 through 19, so the list
            ' ends with 19 items in all.
            While MinSlotDuration <= MaxSlotDuration

                dateTime = Date.Today
                dateTime += MinSlotDuration

                ' Adding the offset to today's date turns it into a clock time for formatting; 14
                ' hours gives "02:00 PM" under a culture using those designators, since "tt"
                ' follows the current culture.
                Dim TimePreferenceName As String = dateTime.ToString("hh:mm tt")

                ' Rebuilds the hour with zero minutes and seconds; MinSlotDuration always holds
                ' whole hours here, so the two are equal. Each window ends at 21:00, so ID 19
                ' (21:00) has equal start and end.
                Dim LastDayTimeslotDuration As New TimeSpan(MinSlotDuration.Hours, 0, 0)
                m_ListOfTimePreference.Add(New TimePreference With {
                .ID = cnt,
                .Name = TimePreferenceName,
                .DisplayOrder = cnt,
                .IsActive = True,
                .TimeValue = New TimeSlot With {.StartTime = LastDayTimeslotDuration, .EndTime = MaxSlotDuration}
            })
                ' Steps to the next whole hour; the loop stops after 21:00 because 22:00 exceeds
                ' MaxSlotDuration.
                MinSlotDuration = New TimeSpan(MinSlotDuration.Hours + 1, 0, 0)
                cnt += 1
            End While
        End If
        Return m_ListOfTimePreference
#End Region
    End Function


    ''' <summary>
    ''' Searches for free appointment time slots based on available filter properties
    ''' </summary>
    ''' <param name="Filter">A list of criteria for querying the time slots</param>
    ''' <returns>List of master calendar days</returns>
    ''' <remarks></remarks>
    Public Function SearchAppointmentsForAvailability(Filter As AppointmentAvailabilitySearchCriteria) As List(Of MasterCalendarDay)
#Region "Appointment"

#Region "Search for Appointments (first available, also test for FIC)"

        Dim result As List(Of MasterCalendarDay) = DataServicesFactory.GetAppointmentDataService.SearchAppointmentsForAvailability(Filter)

        ' Walks every day and sets MasterCalendarDay on each slot and each asset to the day
        ' containing it, so code handed only a slot or asset can reach its day. Nothing and empty
        ' results are returned without the loop.
        If result IsNot Nothing AndAlso result.Count > 0 Then
            For Each day As MasterCalendarDay In result
                For Each slot In day.MasterCalendarSlots
                    slot.MasterCalendarDay = day
                Next
                For Each asset In day.MasterCalendarDayAssets
                    asset.MasterCalendarDay = day
                Next
            Next
        End If

        Return result

#End Region

#End Region

    End Function


    ''' <summary>
    ''' NthAvailabilityOption is forwarded unchanged; its meaning is interpreted by the service.
    ''' </summary>
    Public Function FindNthAppointmentAvailability(Criteria As AppointmentAvailabilitySearchCriteria, NthAvailabilityOption As Integer) As List(Of Appointment)
#Region "find Nth first available appointments"
        Return DataServicesFactory.GetAppointmentDataService().FindNthAppointmentAvailability(Criteria, NthAvailabilityOption)
#End Region
    End Function

    ''' <summary>
    ''' ResultsSetIndex defaults to 1 and, with the count of appointments to return, is forwarded
    ''' unchanged.
    ''' </summary>
    Public Function FindAppointmentAvailability(Criteria As AppointmentAvailabilitySearchCriteria, NoOfAvailableAppointmentsToBeReturned As Integer, Optional ResultsSetIndex As Integer = 1) As List(Of Appointment)
#Region "find first available appointments"
        Return DataServicesFactory.GetAppointmentDataService().FindAppointmentAvailability(Criteria, NoOfAvailableAppointmentsToBeReturned, ResultsSetIndex)
#End Region
    End Function

    Public Function GetScheduledAppointmentsForIndividuals(IndividualIDs As List(Of Integer)) As List(Of Appointment)
#Region "Get Schedulded appointments for individuals"
        Return DataServicesFactory.GetAppointmentDataService().GetScheduledAppointmentsForIndividuals(IndividualIDs)
#End Region
    End Function

    Public Function SearchNutritionEducationClassAvailability(Filter As NutritionEducationClassSearchCriteria) As List(Of NutritionEducationClass)
        Return DataServicesFactory.GetAppointmentDataService().SearchNutritionEducationClassAvailability(Filter)
    End Function

    ''' <summary>
    ''' _FamilyID travels with the filter; the non-online search above takes the filter alone.
    ''' </summary>
    Public Function SearchOnlineNutritionEducationClassAvailability(Filter As NutritionEducationClassSearchCriteria, _FamilyID As Integer) As List(Of NutritionEducationClass)
        Return DataServicesFactory.GetAppointmentDataService().SearchOnlineNutritionEducationClassAvailability(Filter, _FamilyID)
    End Function

    Public Function GetNutritionEducationClassWICCategoryByClassID(_ClassID As Integer) As List(Of Integer)
        Return DataServicesFactory.GetAppointmentDataService().GetNutritionEducationClassWICCategoryByClassID(_ClassID)
    End Function

    Public Function DefaultNutritionalEducationClassSearch(Filter As AppointmentSearchCriteriaBase) As List(Of NutritionEducationClass)
#Region "Classes"

        Return DataServicesFactory.GetAppointmentDataService.DefaultNutritionalEducationClassSearch(Filter)

#End Region
    End Function

    ''' <summary>
    ''' Takes the same base criteria type as the calendar and class searches; the StaffEvent list is
    ''' returned unchanged, with no back-linking.
    ''' </summary>
    Public Function DefaultStaffEventSearch(Filter As AppointmentSearchCriteriaBase) As List(Of StaffEvent)
#Region "Staff Event"

        Return DataServicesFactory.GetAppointmentDataService.DefaultStaffEventSearch(Filter)

#End Region
    End Function

    ''' <summary>
    ''' Same back-linking as SearchAppointmentsForAvailability, applied to the service's
    ''' GetDefaultAppointmentDataWithoutScheduledAppointments result.
    ''' </summary>
    Public Function GetDefaultAppointmentDataWithoutScheduledAppointments(Filter As AppointmentSearchCriteriaBase) As List(Of MasterCalendarDay)
#Region "Search for without Appointments (first available, also test for FIC)"

        Dim result As List(Of MasterCalendarDay) = DataServicesFactory.GetAppointmentDataService().GetDefaultAppointmentDataWithoutScheduledAppointments(Filter)
        If result IsNot Nothing AndAlso result.Count > 0 Then
            For Each day As MasterCalendarDay In result
                For Each slot In day.MasterCalendarSlots
                    slot.MasterCalendarDay = day
                Next
                For Each asset In day.MasterCalendarDayAssets
                    asset.MasterCalendarDay = day
                Next
            Next
        End If

        Return result

#End Region
    End Function


    ''' <summary>
    ''' Same back-linking again for GetDefaultAppointmentData; a change to how slots or assets are
    ''' linked to their day has to be repeated in each of these search functions.
    ''' </summary>
    Public Function GetDefaultAppointmentData(Filter As AppointmentSearchCriteriaBase) As List(Of MasterCalendarDay)
#Region "Search for Appointments (first available, also test for FIC)"

        Dim result As List(Of MasterCalendarDay) = DataServicesFactory.GetAppointmentDataService().GetDefaultAppointmentData(Filter)

        If result IsNot Nothing AndAlso result.Count > 0 Then
            For Each day As MasterCalendarDay In result
                For Each slot In day.MasterCalendarSlots
                    slot.MasterCalendarDay = day
                Next
                For Each asset In day.MasterCalendarDayAssets
                    asset.MasterCalendarDay = day
                Next
            Next
        End If

        Return result

#End Region
    End Function


    ''' <summary>
    ''' Only assets are linked back to their day here; MasterCalendarSlots are left as the service
    ''' returned them.
    ''' </summary>
    Public Function GetAssetsAvailabilityData(Filter As AppointmentSearchCriteriaBase) As List(Of MasterCalendarDay)
#Region "Search for assets Availability (first available, also test for FIC)"

        Dim result As List(Of MasterCalendarDay) = DataServicesFactory.GetAppointmentDataService().GetAssetsAvailabilityData(Filter)

        If result IsNot Nothing AndAlso result.Count > 0 Then
            For Each day As MasterCalendarDay In result
                For Each asset In day.MasterCalendarDayAssets
                    asset.MasterCalendarDay = day
                Next
            Next
        End If

        Return result

#End Region
    End Function


    Public Function GetClinicOperatingHours(SearchCriteria As AppointmentSearchCriteriaBase) As List(Of ClinicHoursOfOperation)
#Region "Clinic working hours"
        Return DataServicesFactory.GetAppointmentDataService().GetClinicOperatingHours(SearchCriteria)
#End Region
    End Function

    ''' <summary>
    ''' This overload calls the service's GetClinicOperatingHoursForSelectedDays, taking a list of
    ''' days instead of a criteria object.
    ''' </summary>
    Public Function GetClinicOperatingHours(ClinicID As Integer, CalendarDays As List(Of DateTime)) As List(Of ClinicHoursOfOperation)
#Region "Clinic working hours"
        Return DataServicesFactory.GetAppointmentDataService().GetClinicOperatingHoursForSelectedDays(ClinicID, CalendarDays)
#End Region
    End Function


#Region "Appointments"

    Public Function ScheduledAppointmentSearch(Criteria As ScheduledAppointmentSearchCriteria) As List(Of Appointment)
        Return DataServicesFactory.GetAppointmentDataService.ScheduledAppointmentSearch(Criteria)
    End Function

#End Region

#Region "Vendor Training Appointments"

    ''' <summary>
    ''' The vendor and staff training searches each take their own criteria type and return
    ''' StaffEvent lists straight from the service.
    ''' </summary>
    Public Function VendorTrainingAppointmentSearch(Criteria As ScheduledVendorTrainingEventSearchCriteria) As List(Of StaffEvent)
#Region "Search for Appointments based on filtering criteria"

        Return DataServicesFactory.GetAppointmentDataService.VendorTrainingAppointmentSearch(Criteria)

#End Region
    End Function

#End Region


#Region "Staff Training Appointments"

    Public Function StaffTrainingAppointmentSearch(Criteria As ScheduledStaffTrainingEventSearchCriteria) As List(Of StaffEvent)
#Region "Search for Appointments based on filtering criteria"

        Return DataServicesFactory.GetAppointmentDataService.StaffTrainingAppointmentSearch(Criteria)

#End Region
    End Function

#End Region


    ''' <summary>
    ''' IndividualAppointmentFilter maps an integer key to a list of strings and is forwarded
    ''' unchanged, as are the date range and family ID.
    ''' </summary>
    Public Function FindFutureDuplicateAppointments(StartDate As DateTime, EndDate As DateTime, FamilyID As Integer, IndividualAppointmentFilter As Dictionary(Of Integer, List(Of String))) As List(Of Appointment)
#Region "to get existing(booked) appointments for indivduals selected for check for duplicate appointmnets"

        Return DataServicesFactory.GetAppointmentDataService().FindFutureDuplicateAppointments(StartDate, EndDate, FamilyID, IndividualAppointmentFilter)

#End Region
    End Function

    ''' <summary>
    ''' Accepts several families at once, unlike FindFutureDuplicateAppointments which takes one
    ''' FamilyID.
    ''' </summary>
    Public Function FindFutureFamilyAppointments(StartDate As DateTime, EndDate As DateTime, FamilyIDs As List(Of Integer)) As List(Of Appointment)
#Region "to get existing(booked) appointments for the given families"

        Return DataServicesFactory.GetAppointmentDataService().FindFutureFamilyAppointments(StartDate, EndDate, FamilyIDs)

#End Region
    End Function


    ''' <summary>
    ''' A slot fetched here does not go through the back-linking loop the search functions run, so
    ''' its MasterCalendarDay is whatever the service set.
    ''' </summary>
    Public Function GetMasterCalendarSlotByID(SlotID As Integer) As MasterCalendarSlot
#Region "Get Master Calendar Slot by ID"
        Return DataServicesFactory.GetAppointmentDataService().GetMasterCalendarSlotByID(SlotID)
#End Region
    End Function


    ''' <summary>
    ''' Gets the first availability for rescheduling multiple appointments in mass
    ''' </summary>
    ''' <param name="ClinicID"></param>
    ''' <param name="SelectedDate">startdate selected in reschedule slot pop up</param>
    ''' <param name="UseSameWICStaff">boolean value represents the "Use Same WIC Staff" flag</param>
    ''' <param name="AppointmentIDs">list of appointment Ids to be rescheduled</param>
    ''' <param name="RescheduleAppointmentPrintFields">[OUT] list of appointment information needed to be printed on reschedule letter</param>
    ''' <returns>A list of original appointments and newly scheduled ones</returns>
    ''' <remarks></remarks>
    Public Function GetFirstAvailabilityForRescheduleAppointmentsInMass(ClinicID As Integer, SelectedDate As DateTime, UseSameWICStaff As Boolean, AppointmentIDs As List(Of Integer), ByRef RescheduleAppointmentPrintFields As List(Of RescheduleParticipantAppointmentDetail)) As List(Of Tuple(Of Appointment, Appointment))
        ' RescheduleAppointmentPrintFields is ByRef and filled or replaced by the service, so the
        ' caller reads it from its own variable after the call.
        Return DataServicesFactory.GetAppointmentDataService().GetFirstAvailabilityForRescheduleAppointmentsInMass(ClinicID, SelectedDate, UseSameWICStaff, AppointmentIDs, RescheduleAppointmentPrintFields)
    End Function


    ''' <summary>
    ''' Like GetMasterCalendarSlotByID, the day returned here skips the back-linking loop, so its
    ''' slots' MasterCalendarDay is whatever the service set.
    ''' </summary>
    Public Function GetMasterCalendarDayByID(ID As Integer) As MasterCalendarDay
#Region "Get Master Calendar Day by ID"
        Return DataServicesFactory.GetAppointmentDataService().GetMasterCalendarDayByID(ID)
#End Region
    End Function


    ''' <summary>
    ''' Cancels through the service, then forwards the cancelled IDs when the selected state agency
    ''' is StateID.AL and PhalconIntegrated is set. Unlike AddOrUpdateAppointments, the send runs on
    ''' the calling thread and its result is discarded, so this function returns the service's
    ''' cancel result only after the send completes.
    ''' </summary>
    Public Function CancelAppointment(AppointmentIDs As List(Of Integer), SelectedCancelReasonID As Integer, DeletePendingList As Boolean) As Boolean
#Region "cancel current appointment by ID"
        Dim _Result As Boolean = DataServicesFactory.GetAppointmentDataService().CancelAppointment(AppointmentIDs, SelectedCancelReasonID, DeletePendingList)

        ' Passes Nothing for the appointment list and sends the IDs instead, the opposite of the
        ' background send used after saving.
        If AppUser.SelectedStateAgency.StateID = StateID.AL AndAlso SystemConfiguration.Current.PhalconIntegrated Then SendAppointmentChangeToPhalcon(AppUser.LoggedInUser.UserName, Nothing, AppointmentIDs)

        Return _Result
#End Region
    End Function

    Public Function GetDailyAppointmentSchedule(ClinicId As Integer) As List(Of Appointment)
#Region "Get daily appointments"

        ' Uses TormevoDate.Today, the same source the search-criteria builders below use
        ' for their start date.
        Return DataServicesFactory.GetAppointmentDataService().GetDailyAppointmentSchedule(ClinicId, TormevoDate.Today)

#End Region
    End Function


    Public Function ScheduledAppointmentSearchWithFamilyMemberDetails(SearchCriteria As ScheduledAppointmentSearchCriteria) As List(Of Appointment)
#Region "family appointments"
        Return DataServicesFactory.GetAppointmentDataService().ScheduledAppointmentSearchWithFamilyMemberDetails(SearchCriteria)
#End Region
    End Function

    Public Function GetPastAppointments(Criteria As PastAppointmentSearchCriteria) As List(Of Appointment)
#Region "get past appointments"
        Return DataServicesFactory.GetAppointmentDataService.GetPastAppointments(Criteria)
#End Region
    End Function

    Public Function GetPastNutritionEducationClasses(Criteria As PastNutritionEducationClassSearchCriteria) As List(Of NutritionEducationClass)
        Return DataServicesFactory.GetAppointmentDataService.GetPastNutritionEducationClasses(Criteria)
    End Function

    ''' <summary>
    ''' The appointment object is forwarded without changes; the slot ID comes from the service.
    ''' </summary>
    Public Function GetMasterCalendarSlotIDForNewAppointment(Appointment As Appointment) As Integer
        Return DataServicesFactory.GetAppointmentDataService().GetMasterCalendarSlotIDForNewAppointment(Appointment)
    End Function

    ''' <summary>
    ''' Takes many slot IDs in one call; GetMasterCalendarSlotByID above is the single-ID form.
    ''' </summary>
    Public Function GetMasterCalendarSlots(SlotIDs As List(Of Integer)) As List(Of MasterCalendarSlot)
        Return DataServicesFactory.GetAppointmentDataService().GetMasterCalendarSlots(SlotIDs)
    End Function

    ''' <summary>
    ''' The slot and its day are forwarded together; AddOrUpdateMasterCalendarSlot below takes the
    ''' same pair, so a caller can check conflicts before saving.
    ''' </summary>
    Public Function GetConflictingMasterCalendarSlots(Slot As MasterCalendarSlot, MasterCalendarData As MasterCalendarDay) As List(Of MasterCalendarSlot)
        Return DataServicesFactory.GetAppointmentDataService().GetConflictingMasterCalendarSlots(Slot, MasterCalendarData)
    End Function

    ''' <summary>
    ''' Saves the slot with its day and returns the service's Boolean; nothing here checks for
    ''' conflicts, so calling GetConflictingMasterCalendarSlots first is the caller's step.
    ''' </summary>
    Public Function AddOrUpdateMasterCalendarSlot(Slot As MasterCalendarSlot, MasterCalendarData As MasterCalendarDay) As Boolean
        Return DataServicesFactory.GetAppointmentDataService().AddOrUpdateMasterCalendarSlot(Slot, MasterCalendarData)
    End Function

    Public Function GetDaysRemaining(individual As Individual) As Integer
        ''' Intial certification due:	20 days
        ''' Recertification due:		10 days

        Dim _DaysRemaining As Integer = 0

        ' Compares by text: both the individual's category and the enum members are turned into
        ' strings before matching.
        Select Case individual.GetWICCategory().ToString()
            Case WicCategory.P.ToString()
                _DaysRemaining = 10
            Case WicCategory.I.ToString()
                _DaysRemaining = 10
            Case WicCategory.B.ToString()
                _DaysRemaining = 10
            Case Else
                ' HasValue is checked first so a Nothing status falls to 20 instead of being
                ' compared.
                If individual.Family.lkMigrantStatusID.HasValue AndAlso individual.Family.lkMigrantStatusID > 0 Then
                    _DaysRemaining = 10
                Else
                    _DaysRemaining = 20
                End If
        End Select
        Return _DaysRemaining
    End Function
    ''' <summary>
    ''' Same rules as the overload above, for callers holding the raw category number and migrant
    ''' status ID; a MigrantStatusID of 0 or below counts as none. Example: a Category equal to
    ''' WicCategory.I gives 10 whatever MigrantStatusID is.
    ''' </summary>
    Public Function GetDaysRemaining(Category As Integer, MigrantStatusID As Integer) As Integer
        ''' Intial certification due:	20 days
        ''' Recertification due:		10 days

        Dim _DaysRemaining As Integer = 0

        ' Category is an Integer compared directly with the enum members' numeric values, unlike
        ' the string comparison in the other overload.
        Select Case Category
            Case WicCategory.P
                _DaysRemaining = 10
            Case WicCategory.I
                _DaysRemaining = 10
            Case WicCategory.B
                _DaysRemaining = 10
            Case Else
                If MigrantStatusID > 0 Then
                    _DaysRemaining = 10
                Else
                    _DaysRemaining = 20
                End If
        End Select
        Return _DaysRemaining
    End Function
#End Region

#Region "Pending Lists"
    ''' <summary>
    ''' Returns the IDs the service reports for the saved pending lists.
    ''' </summary>
    Public Function AddOrUpdatePendingLists(PendingLists As List(Of PendingList)) As List(Of Integer)
        Return DataServicesFactory.GetAppointmentDataService().AddOrUpdatePendingLists(PendingLists)
    End Function
    ''' <summary>
    ''' Looks up by appointment ID, not by pending list ID.
    ''' </summary>
    Public Function GetPendingListByAppointmentID(ID As Integer) As PendingList
        Return DataServicesFactory.GetAppointmentDataService().GetPendingListByAppointmentID(ID)
    End Function
#End Region

#Region "Importing Templates from one Clinic to another Clinic Information"

    ''' <summary>
    ''' Every selection list goes to the service in the same order it arrives; the Boolean result
    ''' covers the whole import.
    ''' </summary>
    Public Function ImportingClinicTemplateInformation(SourceClinicID As Integer, DestinationClinicID As Integer, SelectedTemplatedIDs As Dictionary(Of Integer, String),
                                                       SelectedAssetIDs As List(Of Integer), SelectedResourceBasedIDs As Dictionary(Of Integer, List(Of Integer)),
                                                       SelectedNumberBasedIDs As List(Of Integer), SelectedNEClassIDs As List(Of Integer),
                                                       SelectedMappingAppointmentIDs As List(Of Tuple(Of Integer, Integer?, String)),
                                                       SelectedSystemDefinedAppointmentTypeIDs As List(Of Integer), SelectedUserDefinedAppointmentTypes As List(Of Integer)) As Boolean
        Return DataServicesFactory.GetAppointmentDataService().ImportingClinicTemplateInformation(SourceClinicID, DestinationClinicID, SelectedTemplatedIDs,
                                                                                                 SelectedAssetIDs, SelectedResourceBasedIDs,
                                                                                                 SelectedNumberBasedIDs, SelectedNEClassIDs,
                                                                                                 SelectedMappingAppointmentIDs,
                                                                                                 SelectedSystemDefinedAppointmentTypeIDs, SelectedUserDefinedAppointmentTypes)
    End Function
#End Region

#Region "Mark Unavailability"

    ''' <summary>
    ''' All eight arguments reach the service unchanged and its response object comes back as is.
    ''' </summary>
    Public Function MarkUnavailability(ClinicID As Integer, StartDate As Date, EndDate As Date, Time As TimespanBase, WICStaffIDs As List(Of Integer), GenericStaffIDs As List(Of Integer), NumberOfConcurrentSlots As Integer, AppointmentTypeIDs As List(Of Integer)) As MarkUnAvailabilityResponse
        Return DataServicesFactory.GetAppointmentDataService().MarkUnavailability(ClinicID, StartDate, EndDate, Time, WICStaffIDs, GenericStaffIDs, NumberOfConcurrentSlots, AppointmentTypeIDs)
    End Function

#End Region

    ''' <summary>
    ''' The two limit checks differ in input: cancellation takes one appointment ID, reschedule a
    ''' list.
    ''' </summary>
    Public Function IsAppointmentCancellationAttemptWithinAllowedLimitForParticipants(AppointmentID As Integer) As Boolean
        Return DataServicesFactory.GetAppointmentDataService().IsAppointmentCancellationAttemptWithinAllowedLimitForParticipants(AppointmentID)
    End Function

    Public Function IsAppointmentRescheduleAttemptWithinAllowedLimitForParticipants(AppointmentIDs As List(Of Integer)) As Boolean
        Return DataServicesFactory.GetAppointmentDataService().IsAppointmentRescheduleAttemptWithinAllowedLimitForParticipants(AppointmentIDs)
    End Function

    ''' <summary>
    ''' Name, template kind and clinic are forwarded together; how names are compared is decided by
    ''' the service.
    ''' </summary>
    Public Function CheckIfTemplateNameIsAlreadyExists(Name As String, AppointmentTemplateType As TemplateType, ClinicID As Integer) As Boolean
        Return DataServicesFactory.GetAppointmentDataService().CheckIfTemplateNameIsAlreadyExists(Name, AppointmentTemplateType, ClinicID)
    End Function

    ''' <summary>
    ''' Looks in Clinic.Current.AppointmentTypes first, then in the cached AppointmentType list
    ''' under key 0.
    ''' </summary>
    Public Function GetAppointmentType(AppointmentTypeID As Integer) As AppointmentType
        Dim _AppointmentType As AppointmentType = Nothing
        If Clinic.Current IsNot Nothing Then
            ' SingleOrDefault returns Nothing when the current clinic has no such type and throws
            ' InvalidOperationException if it has more than one with the ID.
            _AppointmentType = Clinic.Current.AppointmentTypes.Where(Function(_AT) _AT.ID = AppointmentTypeID).SingleOrDefault
        End If
        If _AppointmentType Is Nothing Then
            ' Single throws InvalidOperationException when the cache has no match or several, so
            ' this function never returns Nothing; callers with an unknown ID get the exception.
            _AppointmentType = Cache.RetrieveList(Of AppointmentType)(0).Where(Function(_AT) _AT.ID = AppointmentTypeID).Single
        End If
        Return _AppointmentType
    End Function

    ''' <summary>
    ''' Tries the current clinic's Assets first and otherwise asks GetAssetByID; when the clinic has
    ''' no match, the result is whatever that service lookup returns.
    ''' </summary>
    Public Function GetAsset(AssetID As Integer) As Asset
        Dim _Asset As Asset = Nothing
        If Clinic.Current IsNot Nothing Then
            ' SingleOrDefault throws if the clinic's list holds the same ID twice.
            _Asset = Clinic.Current.Assets.Where(Function(_A) _A.ID = AssetID).SingleOrDefault
            If _Asset Is Nothing Then
                _Asset = GetAssetByID(AssetID)
            End If
        Else
            _Asset = GetAssetByID(AssetID)
        End If
        Return _Asset
    End Function

    ''' <summary>
    ''' Same pattern as GetAsset, for WIC staff.
    ''' </summary>
    Public Function GetWICStaff(WICStaffID As Integer) As WICStaff
        Dim _Staff As WICStaff = Nothing
        If Clinic.Current IsNot Nothing Then
            _Staff = Clinic.Current.WICStaffs.Where(Function(_S) _S.ID = WICStaffID).SingleOrDefault
            If _Staff Is Nothing Then
                _Staff = GetWICStaffByID(WICStaffID)
            End If
        Else
            _Staff = GetWICStaffByID(WICStaffID)
        End If
        Return _Staff
    End Function

    ''' <summary>
    ''' Same pattern as GetAsset, for generic staff roles.
    ''' </summary>
    Public Function GetGenericStaffRole(GenericStaffRoleID As Integer) As GenericStaffRole
        Dim _Staff As GenericStaffRole = Nothing
        If Clinic.Current IsNot Nothing Then
            _Staff = Clinic.Current.GenericStaffRoles.Where(Function(_S) _S.ID = GenericStaffRoleID).SingleOrDefault
            If _Staff Is Nothing Then
                _Staff = GetGenericStaffRoleByID(GenericStaffRoleID)
            End If
        Else
            _Staff = GetGenericStaffRoleByID(GenericStaffRoleID)
        End If
        Return _Staff
    End Function

    Public Function GetTemplateAuditDetails(TemplateID As Integer, TemplateType As TemplateType) As AuditDetails
        Return DataServicesFactory.GetAppointmentDataService().GetTemplateAuditDetails(TemplateID, TemplateType)
    End Function

#Region "Availability and open access offset"
    ''' <summary>
    ''' This function will return a list of index corresponding to configured time slots bit values.
    ''' </summary>
    ''' <param name="StartTime">The start time span to convert to bit string</param>
    ''' <param name="EndTime">The end time span to convert to bit string</param>
    ''' <returns>List of integer</returns>
    ''' <remarks></remarks>
    Public Function GetAvailabilityOrOpenAccessBitsIndex(StartTime As TimeSpan, EndTime As TimeSpan) As List(Of Integer)
        Dim availabilityIndexArray As New List(Of Integer)

        ' Returns an empty list when EndTime is not after StartTime, so callers that loop over the
        ' result then change nothing.
        If EndTime.TotalMinutes > StartTime.TotalMinutes Then
            ' Dividing minutes by 15 gives the position counted from midnight; the Double is
            ' converted to Integer by rounding to nearest, half to even. Example: 09:00 to 10:30
            ' gives startIndex 540 / 15 = 36.
            Dim startIndex As Integer = StartTime.TotalMinutes / c_ConfiguredBitTimeSlotValue
            ' The -1 makes the end exclusive: 630 / 15 = 42 gives 41, so 09:00–10:30 yields
            ' indices 36 to 41, six positions of 15 minutes.
            Dim endIndex As Integer = CInt(EndTime.TotalMinutes / c_ConfiguredBitTimeSlotValue) - 1

            For i = startIndex To endIndex
                availabilityIndexArray.Add(i)
            Next
        End If

        Return availabilityIndexArray
    End Function

    ''' <summary>
    ''' This function will return time slot value (StartTime <-> EndTime), for a given bit number (represents time slot). For example, BitNumber 10 represents (StartTime 02:30 <-> EndTime 02:45)
    ''' </summary>
    ''' <param name="BitNumber">This is typically represents an index </param>
    ''' <returns>TimeSlot</returns>
    ''' <remarks></remarks>
    Public Function GetTimeSlotValueForAvailabilityOrOpenAccessBitIndex(BitNumber As Integer) As TimeSlot
        ' Zero or negative BitNumber leaves minutesOffset at 0, so those map to 00:00–00:15.
        Dim minutesOffset As Integer
        ' Example: BitNumber 36 gives 540 minutes, which TimeSpan(0, 540, 0) normalises to 09:00.
        If BitNumber > 0 Then minutesOffset = BitNumber * c_ConfiguredBitTimeSlotValue
        Dim timeSlot As New TimeSlot() With {
            .StartTime = New TimeSpan(0, minutesOffset, 0)
        }
        ' Each slot is exactly one bit wide, so 36 yields 09:00–09:15.
        timeSlot.EndTime = timeSlot.StartTime.Add(New TimeSpan(0, c_ConfiguredBitTimeSlotValue, 0))
        Return timeSlot
    End Function

    ''' <summary>
    ''' Unlike GetAvailabilityOrOpenAccessBitsIndex, index 0 here is StartTime itself, not midnight,
    ''' and every position is set to available.
    ''' </summary>
    Public Function ConvertTimeSpanToAvailabilityBits(StartTime As TimeSpan, EndTime As TimeSpan) As Byte()
        ' Example: 09:00 to 12:00 is 180 minutes, 180 / 15 = 12, so endIndex 11 and twelve bytes.
        ' Equal times give endIndex -1, and New Byte(-1) {} is an empty array.
        Dim endIndex As Integer = CInt((EndTime - StartTime).TotalMinutes / 15) - 1
        ' VB array sizes are inclusive upper bounds, so New Byte(endIndex) holds endIndex + 1
        ' entries.
        Dim _Bytes As Byte() = New Byte(endIndex) {}
        For i = 0 To endIndex
            _Bytes(i) = c_AvailableIndicator
        Next

        Return _Bytes
    End Function

    ''' <summary>
    ''' Returns the availability bits corresponding to the given time span value, this would 
    ''' return a string consisting of available indicator bits.
    ''' </summary>
    ''' <param name="Value">Length of the time span</param>
    ''' <returns></returns>
    Public Function MarkTimeSpanAsAvailable(Value As TimeSpan) As String
        ' Example: 45 minutes gives 3 - 1 = 2, so the loop appends three times and the string is
        ' "111".
        Dim endIndex As Integer = CInt(Value.TotalMinutes / 15) - 1

        Dim strBuilder As New StringBuilder(endIndex)
        For i = 0 To endIndex
            ' Appending a Byte appends its number as text, so each position becomes the character
            ' "1".
            strBuilder.Append(c_AvailableIndicator)
        Next
        Return strBuilder.ToString
    End Function

    ''' <summary>
    ''' Same as ConvertTimeSpanToAvailabilityBits but filled with c_OpenAccessIndicator; as both
    ''' constants are 1, the two arrays hold the same bytes.
    ''' </summary>
    Public Function ConvertTimeSpanToOpenAccessBits(StartTime As TimeSpan, EndTime As TimeSpan) As Byte()
        Dim endIndex As Integer = CInt((EndTime - StartTime).TotalMinutes / 15) - 1
        Dim _Bytes As Byte() = New Byte(endIndex) {}
        For i = 0 To endIndex
            _Bytes(i) = c_OpenAccessIndicator
        Next

        Return _Bytes
    End Function

    ''' <summary>
    ''' This function updates the given byte array with open access bits corresponding to start time and end time
    ''' parameters. 
    ''' </summary>
    ''' <param name="OriginalOpenAccessByteArray">Returns original open access byte list selectively replaced with 
    ''' set of bits</param>
    ''' <param name="StartTime">Start of the time span</param>
    ''' <param name="EndTime">End of the time span</param>
    Public Sub MarkTimeSpanAsOpenAccess(ByRef OriginalOpenAccessByteArray As Byte(), StartTime As TimeSpan, EndTime As TimeSpan)
        ' Positions come from GetAvailabilityOrOpenAccessBitsIndex, counted from midnight, so the
        ' array must be long enough for the last index; 96 entries cover a whole day, while an
        ' array built from a start time by the converters above is indexed differently.
        Dim openAccessIndex As List(Of Integer)

        ' Example: 13:00 to 14:00 sets positions 52 to 55; an end not after the start changes
        ' nothing.
        openAccessIndex = GetAvailabilityOrOpenAccessBitsIndex(StartTime, EndTime)

        ' update the byte array with open access indicator
        For Each i In openAccessIndex
            OriginalOpenAccessByteArray(i) = c_OpenAccessIndicator
        Next
    End Sub

    ''' <summary>
    ''' Reverse of MarkTimeSpanAsOpenAccess above: same positions, set to 0, with the same array
    ''' length precondition.
    ''' </summary>
    Public Sub MarkTimeSpanAsNonOpenAccess(ByRef OriginalOpenAccessByteArray As Byte(), StartTime As TimeSpan, EndTime As TimeSpan)
        Dim openAccessIndex As New List(Of Integer)
        openAccessIndex = GetAvailabilityOrOpenAccessBitsIndex(StartTime, EndTime)

        ' update the byte array with non open access indicator
        For Each i In openAccessIndex
            OriginalOpenAccessByteArray(i) = c_NonOpenAccessIndicator
        Next
    End Sub

    ''' <summary>
    ''' Returns bit string with open access indicators based on the given time span value.
    ''' </summary>
    ''' <param name="Value"></param>
    Public Function MarkTimeSpanAsOpenAccess(Value As TimeSpan) As String
        ' Math.Round rounds half to even: 40 minutes gives 2.67 → 3, 30 minutes gives 2, and 22.5
        ' minutes gives 1.5 → 2.
        Dim endIndex As Integer = Math.Round(Value.TotalMinutes / 15) - 1
        Dim strBuilder As New StringBuilder(endIndex)

        For i = 0 To endIndex
            ' Callers in this module use only the Length of the returned string, in
            ' GetOpenAccessBits.
            strBuilder.Append(c_AvailableIndicator)
        Next

        Return strBuilder.ToString
    End Function

    ''' <summary>
    ''' Returns byte array with open access indicators based on the given time span value.
    ''' </summary>
    ''' <param name="Value"></param>
    ''' <returns>array of byte</returns>
    Public Function ConvertTimeSpanToOpenAccessBits(Value As TimeSpan) As Byte()
        ' Same rounding as the string version above, returning bytes set to c_OpenAccessIndicator.
        Dim endIndex As Integer = Math.Round(Value.TotalMinutes / 15) - 1

        Dim _Bytes As Byte() = New Byte(endIndex) {}
        For i = 0 To endIndex
            _Bytes(i) = c_OpenAccessIndicator
        Next

        Return _Bytes
    End Function

    ''' <summary>
    ''' Returns Nothing when no slot count is given or it is zero or less; otherwise builds an array
    ''' the length of AvailabilityBits with the open-access block at its end.
    ''' </summary>
    Public Function GetOpenAccessBits(NumberOfOpenAccessSlots As Integer?, OpenAccessDuration As TimeSpan, AvailabilityBits As Byte()) As Byte()
        If NumberOfOpenAccessSlots.HasValue AndAlso NumberOfOpenAccessSlots.Value > 0 Then
            Dim openAccessBits As String = MarkTimeSpanAsOpenAccess(OpenAccessDuration)
            Dim _Bytes As Byte() = New Byte(AvailabilityBits.Length - 1) {}
            ' The block length is one duration's bit count times the slot count. Example: 12
            ' availability bits, a 30-minute duration ("11") and 2 slots give emptyIndex 12 - 4 =
            ' 8, so positions 8 to 11 are 1 and 0 to 7 are 0.
            Dim emptyIndex As Integer = AvailabilityBits.Length - (openAccessBits.Length * NumberOfOpenAccessSlots.Value)
            For I = 0 To AvailabilityBits.Length - 1
                ' When the block is longer than the array, emptyIndex is negative and every
                ' position becomes 1. The values in AvailabilityBits are not read, only its
                ' length.
                _Bytes(I) = If(I < emptyIndex, c_NonOpenAccessIndicator, c_OpenAccessIndicator)
            Next
            Return _Bytes
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' This function builds the open access bit array based on AvailabilityBits, NumberOfOpenAccessSlots and
    ''' existing available time slots.
    ''' </summary>
    ''' <param name="PercentageOfOpenAccess">Percentage of the available time used for open access.</param>
    ''' <param name="StartTime">Available slot start time</param>
    ''' <param name="EndTime">Available slot end time</param>
    ''' <param name="DefiniedAppointmentTypes">A list of defined existing appointment type</param>
    ''' <returns>array of byte</returns>
    ''' <remarks></remarks>
    Public Function GetOpenAccessBits(PercentageOfOpenAccess As Integer?, StartTime As TimeSpan, EndTime As TimeSpan, DefiniedAppointmentTypes As List(Of AppointmentType)) As Byte()
        ' Returns Nothing unless a positive percentage is given; otherwise sizes the open-access
        ' block from the percentage and the largest appointment-type timing, then places it at the
        ' end of the window's bits.
        If PercentageOfOpenAccess.HasValue AndAlso PercentageOfOpenAccess.Value > 0 Then
            ' Used only for its length: one byte per 15 minutes between StartTime and EndTime.
            Dim availabilityBits As Byte() = ConvertTimeSpanToAvailabilityBits(StartTime, EndTime)

            ' Get open access time from available time based on percentage value
            Dim incrementalDuration As Integer = DefiniedAppointmentTypes.Max(Function(_AT) _AT.IncreamentalDuration)
            ' The time frame in minutes is whichever is larger, the largest IncreamentalDuration
            ' or the largest MinimumTime across all given types, so one long type sets the unit
            ' for all.
            Dim minimumTime As Integer = DefiniedAppointmentTypes.Max(Function(_AT) _AT.MinimumTime)

            Dim myTimeFrame As Integer
            Dim myOpenAccessTime As TimeSpan

            myTimeFrame = If(incrementalDuration > minimumTime, incrementalDuration, minimumTime)
            myOpenAccessTime = New TimeSpan(0, myTimeFrame, 0)

            ' If open access time falls then we are creating bit array from the starts time from available time slot
            ' Since all open access settings falls under same available time bit array then open access bits can be part of same bit array
            Dim availableTime As Double = ((EndTime.TotalMinutes - StartTime.TotalMinutes) * (PercentageOfOpenAccess.Value / 100))
            ' Example: 09:00 to 12:00 (180 minutes) at 25 percent gives 45 minutes; the "/" is
            ' floating-point division, so 25 / 100 is 0.25, not 0.
            availableTime = Math.Round(availableTime, 0)

            ' Check if availableTime is longer than timeFrame then calculate the number of time frames along with remainder
            ' If remainder is less then timeframe/2 then do not add any time to open
            ' If the remainder is greater than timeframe/2 then add one more timeframe
            ' Add results to myOpenAccess time
            Dim remainderOpenTime As Integer
            ' With a 20-minute frame, 45 splits into 2 frames with 5 left over.
            Dim integerResult As Integer = Math.DivRem(CType(availableTime, Integer), myTimeFrame, remainderOpenTime)

            ' When fewer minutes than one frame are available (10 percent of 180 is 18, under 20),
            ' integerResult is 0 and the open-access time stays one full frame, so a positive
            ' percentage always reserves at least one frame.
            If integerResult > 0 Then
                ' The half-frame threshold is rounded half to even: a 15-minute frame gives 7.5 →
                ' 8, a 20-minute frame 10. In the example 5 is below 10, so the count stays 2 and
                ' 40 minutes are reserved.
                If remainderOpenTime >= CType(Math.Round(myTimeFrame / 2, 0), Integer) Then
                    integerResult = integerResult + 1
                End If

                ' reset myOpenAccessTime value to the final number of open access slots calculated or ( Time Frame * Number of Time Frames needed)
                myOpenAccessTime = New TimeSpan(0, myTimeFrame * integerResult, 0)

            End If

            ' 40 minutes converts to 3 positions (2.67 rounded), so in the 12-position example
            ' bytes 9 to 11 become 1 and 0 to 8 stay 0.
            Dim openAccessBits As String = MarkTimeSpanAsOpenAccess(myOpenAccessTime)
            Dim _Bytes As Byte() = New Byte(availabilityBits.Length - 1) {}
            ' A reserved time longer than the whole window makes emptyIndex negative, and then
            ' every position is marked open access.
            Dim emptyIndex As Integer = availabilityBits.Length - openAccessBits.Length
            For I = 0 To availabilityBits.Length - 1
                _Bytes(I) = If(I < emptyIndex, c_NonOpenAccessIndicator, c_OpenAccessIndicator)
            Next
            Return _Bytes
        Else
            Return Nothing
        End If
    End Function

#End Region

    ''' <summary>
    ''' Builds criteria for slots at the same clinic, with the same language, staff, role, type,
    ''' time, risk flag and assets as the given appointment.
    ''' </summary>
    Public Function GetAppointmentAvailabilitySearchCriteria(Appointment As Appointment) As AppointmentAvailabilitySearchCriteria
        Dim searchCriteria As New AppointmentAvailabilitySearchCriteria

        searchCriteria.ClinicID = Appointment.ClinicID
        ' StartDate is today's date at midnight and EndDate is the day before the scheduled date,
        ' so an appointment scheduled for today or earlier yields an EndDate before StartDate.
        searchCriteria.StartDate = TormevoDate.Today.Date
        searchCriteria.EndDate = Appointment.ScheduledDate.AddDays(-1) 'get availability for dates before the appt

        searchCriteria.LanguageSpokenID = Appointment.LanguageSpokenID
        searchCriteria.WICStaffID = Appointment.WICStaffID
        ' Both WIC staff and generic role are copied here, whereas the batch overload below keeps
        ' only one of them.
        searchCriteria.GenericStaffID = Appointment.GenericStaffRoleID

        Dim appointmentTypeSearchFilters As New List(Of AppointmentTypeSearchFilter)
        Dim filter As New AppointmentTypeSearchFilter With {
            .AppointmentTypeID = Appointment.AppointmentTypeID,
            .ExpectedAppointmentTime = Appointment.ScheduledTime,
            .IsHighRisk = Appointment.IsHighRisk
        }

        ' RequiredAssetIDs is set only when the appointment has assets; otherwise the filter keeps
        ' whatever value it was created with.
        If _
            Appointment.Assets IsNot Nothing AndAlso Appointment.Assets.Count > 0 _
            Then filter.RequiredAssetIDs = Appointment.Assets.Select(Function(_Asset) _Asset.AssetID).ToList()

        appointmentTypeSearchFilters.Add(filter)

        searchCriteria.AppointmentTypeSearchFilters = appointmentTypeSearchFilters
        Return searchCriteria
    End Function

    Public Function GetAppointmentAvailabilitySearchCriteria(Appointments As List(Of Appointment)) As AppointmentAvailabilitySearchCriteria
        'Used for batch scheduling for multiple appointments

        Dim searchCriteria As New AppointmentAvailabilitySearchCriteria

        ' Clinic and language come from the first appointment only; an empty list makes First
        ' throw InvalidOperationException.
        searchCriteria.ClinicID = Appointments.First.ClinicID
        searchCriteria.StartDate = TormevoDate.Today.Date
        ' The end date is the day before the latest scheduled date in the batch, with time of day
        ' removed. Example: appointments on the 10th and 14th give an end date of the 13th.
        searchCriteria.EndDate = Appointments.Max(Function(_A) _A.ScheduledDate).Date.AddDays(-1) 'get availability for dates before the appt

        searchCriteria.LanguageSpokenID = Appointments.First.LanguageSpokenID

        ' A WIC staff ID takes precedence over a generic role. As with clinic and language, the
        ' first appointment that carries a WIC staff ID (or, when none does, a generic role ID)
        ' gives it for the whole batch.
        If Appointments.Any(Function(_A) _A.WICStaffID.HasValue) Then
            searchCriteria.WICStaffID = Appointments.First(Function(_A) _A.WICStaffID.HasValue).WICStaffID.Value
        ElseIf Appointments.Any(Function(_A) _A.GenericStaffRoleID.HasValue) Then
            searchCriteria.GenericStaffID = Appointments.First(Function(_A) _A.GenericStaffRoleID.HasValue).GenericStaffRoleID.Value
        End If

        Dim appointmentTypeSearchFilters As New List(Of AppointmentTypeSearchFilter)
        ' One filter per appointment, in list order, so appointments of the same type produce
        ' separate filters.
        For Each _Appointment In Appointments
            Dim _Filter = _Appointment
            Dim filter As New AppointmentTypeSearchFilter With {
                .AppointmentTypeID = _Filter.AppointmentTypeID,
                .ExpectedAppointmentTime = _Filter.ScheduledTime,
                .IsHighRisk = _Filter.IsHighRisk
            }

            If _
                _Filter.Assets IsNot Nothing AndAlso _Filter.Assets.Count > 0 _
                Then filter.RequiredAssetIDs = _Filter.Assets.Select(Function(_Asset) _Asset.AssetID).ToList()

            appointmentTypeSearchFilters.Add(filter)
        Next

        searchCriteria.AppointmentTypeSearchFilters = appointmentTypeSearchFilters
        Return searchCriteria
    End Function

End Module
