' Entity Framework database-first context for the scheduling data: it connects through a named
' connection string, exposes each mapped entity set as a DbSet, and wraps three model function
' imports. Both constructors bind to the same connection entry, and one also attaches a data
' service object. OnModelCreating deliberately refuses to build a model from code, so the mapping
' must come from the designer metadata named in the connection string. The search wrappers turn
' each nullable argument into a typed ObjectParameter and call through the underlying
' ObjectContext. The two cleanup wrappers run parameterless functions and return their integer
' result.
Imports System.Data.Entity
Imports System.Data.Entity.Core.Objects
Imports System.Data.Entity.Infrastructure

Partial Public Class AppointmentContext
    Inherits ContextBase

    ''' <summary>
    ''' Default constructor for callers that need no data service. The "name=" form makes Entity
    ''' Framework look the entry up in the application configuration and fail if it is absent,
    ''' rather than treating the text as a database name.
    ''' </summary>
    Public Sub New()
        MyBase.New("name=AppointmentContext")
    End Sub

    ''' <summary>
    ''' Uses the same configuration entry as the default constructor and also keeps the supplied
    ''' service, which the default constructor never assigns.
    ''' </summary>
    Sub New(ByVal DataService As IDataService)
        MyBase.New("name=AppointmentContext")
        ' Assigned only after MyBase.New returns, so nothing that runs during base construction
        ' can see this service yet.
        Me.DataService = DataService
    End Sub


    ''' <summary>
    ''' Entity Framework calls this only when it has to build the model from code, which happens
    ''' when the connection string carries no designer metadata. In that case it throws rather than
    ''' letting a code-derived model drift from the designer mapping.
    ''' </summary>
    Protected Overrides Sub OnModelCreating(ByVal modelBuilder As DbModelBuilder)
        ' UnintentionalCodeFirstException is the standard Entity Framework signal for this case.
        ' Seeing it at runtime usually points at the configured connection string rather than at
        ' this class.
        Throw New UnintentionalCodeFirstException()
    End Sub


    ''' <summary>
    ''' DbSet properties with public setters are filled in by DbContext when the context is
    ''' constructed. Marking them Overridable lets test doubles or proxies replace individual sets.
    ''' Their names mix singular and plural forms, so callers must use each name as it stands.
    ''' </summary>
    Public Overridable Property AppointmentSlotTemplates() As DbSet(Of AppointmentSlotTemplate)
    Public Overridable Property CommunicationType() As DbSet(Of CommunicationType)
    Public Overridable Property CommunicationTemplate() As DbSet(Of CommunicationTemplate)
    Public Overridable Property ctCommunicationTemplateTypes() As DbSet(Of ctCommunicationTemplateTypes)
    Public Overridable Property ctNavModule() As DbSet(Of ctNavModule)
    Public Overridable Property ctReportCategory() As DbSet(Of ctReportCategory)
    Public Overridable Property CommunicationFunctionalArea() As DbSet(Of CommunicationFunctionalArea)
    Public Overridable Property CommunicationFunctionalAreaToCommunicationTemplateFields() As DbSet(Of CommunicationFunctionalAreaToCommunicationTemplateFields)
    Public Overridable Property CommunicationTemplateFields() As DbSet(Of CommunicationTemplateFields)
    Public Overridable Property CommunicationTemplateContent() As DbSet(Of CommunicationTemplateContent)
    Public Overridable Property CommunicationResults() As DbSet(Of CommunicationResults)
    Public Overridable Property CommunicationTemplateFieldHeader() As DbSet(Of CommunicationTemplateFieldHeader)
    Public Overridable Property ctCommunicationDeliveryMethod() As DbSet(Of ctCommunicationDeliveryMethod)
    Public Overridable Property CommunicationQueue() As DbSet(Of CommunicationQueue)
    Public Overridable Property AppointmentSlotTemplateTimeSlotLanguages() As DbSet(Of AppointmentSlotTemplateTimeSlotLanguage)
    Public Overridable Property AppointmentSlotTemplateTimeSlots() As DbSet(Of AppointmentSlotTemplateTimeSlot)
    Public Overridable Property AppointmentSlotTemplateTimeSlotAppointmentTypes() As DbSet(Of AppointmentSlotTemplateTimeSlotAppointmentType)
    Public Overridable Property AppointmentTypes() As DbSet(Of AppointmentType)
    Public Overridable Property AppointmentTypeWicCategories() As DbSet(Of AppointmentTypeWicCategory)
    Public Overridable Property Assets() As DbSet(Of Asset)
    Public Overridable Property AppointmentAssets() As DbSet(Of AppointmentAsset)
    Public Overridable Property AssetTemplates() As DbSet(Of AssetTemplate)
    Public Overridable Property AssetTemplateTimeSlots() As DbSet(Of AssetTemplateTimeSlot)
    Public Overridable Property ClinicHoursTemplateTimeSlots() As DbSet(Of ClinicHoursTemplateTimeSlot)
    Public Overridable Property ClinicHoursTemplates() As DbSet(Of ClinicHoursTemplate)
    Public Overridable Property MasterCalendarDays() As DbSet(Of MasterCalendarDay)
    Public Overridable Property MasterCalendarDayAssets() As DbSet(Of MasterCalendarDayAsset)
    Public Overridable Property MasterCalendarDayClinicHours() As DbSet(Of MasterCalendarDayClinicHour)
    Public Overridable Property MasterCalendarSlots() As DbSet(Of MasterCalendarSlot)
    Public Overridable Property MasterCalendarSlotLanguages() As DbSet(Of MasterCalendarSlotLanguage)
    Public Overridable Property MasterCalendarSlotAppointmentTypes() As DbSet(Of MasterCalendarSlotAppointmentType)
    Public Overridable Property ClinicDefaultHoursOfOperations() As DbSet(Of ClinicDefaultHoursOfOperation)
    Public Overridable Property ClinicDefaultWorkingDays() As DbSet(Of ClinicDefaultWorkingDay)
    Public Overridable Property Holidays() As DbSet(Of Holiday)
    Public Overridable Property Appointments() As DbSet(Of Appointment)
    Public Overridable Property NutritionEducationTopics() As DbSet(Of NutritionEducationTopic)
    Public Overridable Property NutritionEducationClassTemplates() As DbSet(Of NutritionEducationClassTemplate)
    Public Overridable Property NutritionEducationClassTemplateTimeSlots() As DbSet(Of NutritionEducationClassTemplateTimeSlot)
    Public Overridable Property StaffEvents() As DbSet(Of StaffEvent)
    Public Overridable Property NutritionEducationClassTemplateTimeSlotAssets() As DbSet(Of NutritionEducationClassTemplateTimeSlotAsset)
    Public Overridable Property NutritionEducationClassTemplateTimeSlotSpecialNeeds() As DbSet(Of NutritionEducationClassTemplateTimeSlotSpecialNeed)
    Public Overridable Property ScannedDocuments() As DbSet(Of ScannedDocument)
    Public Overridable Property StaffEventAssets() As DbSet(Of StaffEventAsset)
    Public Overridable Property StaffEventStaffs() As DbSet(Of StaffEventStaff)
    Public Overridable Property StaffEventToRoles() As DbSet(Of StaffEventToRole)
    Public Overridable Property GenericStaffRoles() As DbSet(Of GenericStaffRole)
    Public Overridable Property AppRoles() As DbSet(Of AppRole)
    Public Overridable Property WICStaffs() As DbSet(Of WICStaff)
    Public Overridable Property AppUserAppRoleClinics() As DbSet(Of AppUserAppRoleClinic)
    Public Overridable Property People() As DbSet(Of Person)
    Public Overridable Property PendingLists() As DbSet(Of PendingList)
    Public Overridable Property AppUserCalendarCriterias() As DbSet(Of AppUserCalendarCriteria)
    Public Overridable Property AppUserCalendarCriteriaDetails() As DbSet(Of AppUserCalendarCriteriaDetail)
    Public Overridable Property Families() As DbSet(Of Family)
    Public Overridable Property NutritionEducationClasses() As DbSet(Of NutritionEducationClass)
    Public Overridable Property NutritionEducationClassAssets() As DbSet(Of NutritionEducationClassAsset)
    Public Overridable Property NutritionEducationClassAttendees() As DbSet(Of NutritionEducationClassAttendee)
    Public Overridable Property NutritionEducationClassSpecialNeeds() As DbSet(Of NutritionEducationClassSpecialNeed)
    Public Overridable Property TemplateApplieds() As DbSet(Of TemplateApplied)
    Public Overridable Property TemplateAppliedDates() As DbSet(Of TemplateAppliedDate)
    Public Overridable Property Vendors() As DbSet(Of Vendor)
    Public Overridable Property VendorRepresentatives() As DbSet(Of VendorRepresentative)
    Public Overridable Property VendorToVendorRepresentatives() As DbSet(Of VendorToVendorRepresentative)
    Public Overridable Property Addresses() As DbSet(Of Address)
    Public Overridable Property Phones() As DbSet(Of Phone)
    Public Overridable Property VendorTrainingEventHistories() As DbSet(Of VendorTrainingEventHistory)
    Public Overridable Property AssetTemplateAssets() As DbSet(Of AssetTemplateAsset)
    Public Overridable Property AppointmentTimings() As DbSet(Of AppointmentTiming)

    ''' <summary>
    ''' The three template import sets are grouped apart from the rest but are mapped and filled in
    ''' the same way as the sets above.
    ''' </summary>
    Public Overridable Property AppointmentTemplateImports() As DbSet(Of AppointmentTemplateImport)
    Public Overridable Property AppointmentTemplateImportAppointmentTypes() As DbSet(Of AppointmentTemplateImportAppointmentType)
    Public Overridable Property AppointmentTemplateImportTemplates() As DbSet(Of AppointmentTemplateImportTemplate)

    ''' <summary>
    ''' Runs the "ScheduledAppointmentSearch" function import and materializes its rows as
    ''' Appointment entities, using the default AppendOnly merge option. Every argument is optional.
    ''' The parameter names built below must match the function import's parameter names in the
    ''' model, and the order here follows the signature. The returned ObjectResult is produced when
    ''' the call runs and can be enumerated only once, so callers that need it twice should copy it
    ''' into a list.
    ''' </summary>
    Public Overridable Function ScheduledAppointmentSearch(clinicID As Nullable(Of Integer), startDate As Nullable(Of Date), endDate As Nullable(Of Date), dateOfBirth As Nullable(Of Date), wicId As String, participantId As String, participantFirstName As String, isFirstNameExact As Nullable(Of Boolean), participantLastName As String, isLastNameExact As Nullable(Of Boolean), staffID As Nullable(Of Integer), genericStaffID As Nullable(Of Integer), appointmentSlotTypeID As Nullable(Of Integer)) As ObjectResult(Of Appointment)
        ' When a value is present, it is sent as is: clinicID = 5 yields a ClinicID parameter
        ' holding 5. When clinicID is Nothing, the type-only constructor produces a parameter with
        ' a null value that still declares Integer, so the database receives a typed NULL.
        Dim clinicIDParameter As ObjectParameter = If(clinicID.HasValue, New ObjectParameter("ClinicID", clinicID), New ObjectParameter("ClinicID", GetType(Integer)))
        Dim startDateParameter As ObjectParameter = If(startDate.HasValue, New ObjectParameter("StartDate", startDate), New ObjectParameter("StartDate", GetType(Date)))
        Dim endDateParameter As ObjectParameter = If(endDate.HasValue, New ObjectParameter("EndDate", endDate), New ObjectParameter("EndDate", GetType(Date)))
        Dim dateOfBirthParameter As ObjectParameter = If(dateOfBirth.HasValue, New ObjectParameter("DateOfBirth", dateOfBirth), New ObjectParameter("DateOfBirth", GetType(Date)))
        ' String arguments are tested with IsNot Nothing rather than HasValue, so an empty string
        ' counts as a value and is passed through instead of becoming NULL.
        Dim wICParameter As ObjectParameter = If(wicId IsNot Nothing, New ObjectParameter("WicId", wicId), New ObjectParameter("WicId", GetType(String)))
        Dim participantIDParameter As ObjectParameter = If(participantId IsNot Nothing, New ObjectParameter("ParticipantId", participantId), New ObjectParameter("ParticipantId", GetType(String)))
        Dim participantFirstNameParameter As ObjectParameter = If(participantFirstName IsNot Nothing, New ObjectParameter("ParticipantFirstName", participantFirstName), New ObjectParameter("ParticipantFirstName", GetType(String)))
        ' This flag travels with ParticipantFirstName. Nothing becomes a typed NULL Boolean,
        ' leaving its effect to the function's own handling of NULL.
        Dim isFirstNameExactParameter As ObjectParameter = If(isFirstNameExact.HasValue, New ObjectParameter("IsFirstNameExact", isFirstNameExact), New ObjectParameter("IsFirstNameExact", GetType(Boolean)))
        Dim participantLastNameParameter As ObjectParameter = If(participantLastName IsNot Nothing, New ObjectParameter("ParticipantLastName", participantLastName), New ObjectParameter("ParticipantLastName", GetType(String)))
        ' Same pairing for the last name as for the first name. Each exactness flag is built
        ' independently of whether its name argument was supplied.
        Dim isLastNameExactParameter As ObjectParameter = If(isLastNameExact.HasValue, New ObjectParameter("IsLastNameExact", isLastNameExact), New ObjectParameter("IsLastNameExact", GetType(Boolean)))
        Dim staffIDParameter As ObjectParameter = If(staffID.HasValue, New ObjectParameter("StaffID", staffID), New ObjectParameter("StaffID", GetType(Integer)))
        Dim genericStaffIDParameter As ObjectParameter = If(genericStaffID.HasValue, New ObjectParameter("GenericStaffID", genericStaffID), New ObjectParameter("GenericStaffID", GetType(Integer)))
        ' Typed nulls matter for every argument here. A parameter created without a value or a
        ' type gives the provider no way to infer the database type.
        Dim appointmentSlotTypeIDParameter As ObjectParameter = If(appointmentSlotTypeID.HasValue, New ObjectParameter("AppointmentSlotTypeID", appointmentSlotTypeID), New ObjectParameter("AppointmentSlotTypeID", GetType(Integer)))

        ' ExecuteFunction lives on ObjectContext, not DbContext. The cast to IObjectContextAdapter
        ' reaches the ObjectContext behind this context. Results are attached to that same
        ' context, so entities already tracked keep their current values under AppendOnly.
        Return DirectCast(Me, System.Data.Entity.Infrastructure.IObjectContextAdapter).ObjectContext.ExecuteFunction(Of Appointment)("ScheduledAppointmentSearch", clinicIDParameter, startDateParameter, endDateParameter, dateOfBirthParameter, wICParameter, participantIDParameter, participantFirstNameParameter, isFirstNameExactParameter, participantLastNameParameter, isLastNameExactParameter, staffIDParameter, genericStaffIDParameter, appointmentSlotTypeIDParameter)
    End Function

    ''' <summary>
    ''' Same search with a caller-chosen merge option. Its parameter construction duplicates the
    ''' overload above line for line, so any change to a parameter's name, type or order must be
    ''' made in both.
    ''' </summary>
    Public Overridable Function ScheduledAppointmentSearch(clinicID As Nullable(Of Integer), startDate As Nullable(Of Date), endDate As Nullable(Of Date), dateOfBirth As Nullable(Of Date), wicId As String, participantId As String, participantFirstName As String, isFirstNameExact As Nullable(Of Boolean), participantLastName As String, isLastNameExact As Nullable(Of Boolean), staffID As Nullable(Of Integer), genericStaffID As Nullable(Of Integer), appointmentSlotTypeID As Nullable(Of Integer), mergeOption As MergeOption) As ObjectResult(Of Appointment)
        Dim clinicIDParameter As ObjectParameter = If(clinicID.HasValue, New ObjectParameter("ClinicID", clinicID), New ObjectParameter("ClinicID", GetType(Integer)))
        Dim startDateParameter As ObjectParameter = If(startDate.HasValue, New ObjectParameter("StartDate", startDate), New ObjectParameter("StartDate", GetType(Date)))
        Dim endDateParameter As ObjectParameter = If(endDate.HasValue, New ObjectParameter("EndDate", endDate), New ObjectParameter("EndDate", GetType(Date)))
        Dim dateOfBirthParameter As ObjectParameter = If(dateOfBirth.HasValue, New ObjectParameter("DateOfBirth", dateOfBirth), New ObjectParameter("DateOfBirth", GetType(Date)))
        Dim wICParameter As ObjectParameter = If(wicId IsNot Nothing, New ObjectParameter("WicId", wicId), New ObjectParameter("WicId", GetType(String)))
        Dim participantIDParameter As ObjectParameter = If(participantId IsNot Nothing, New ObjectParameter("ParticipantId", participantId), New ObjectParameter("ParticipantId", GetType(String)))
        Dim participantFirstNameParameter As ObjectParameter = If(participantFirstName IsNot Nothing, New ObjectParameter("ParticipantFirstName", participantFirstName), New ObjectParameter("ParticipantFirstName", GetType(String)))
        Dim isFirstNameExactParameter As ObjectParameter = If(isFirstNameExact.HasValue, New ObjectParameter("IsFirstNameExact", isFirstNameExact), New ObjectParameter("IsFirstNameExact", GetType(Boolean)))
        Dim participantLastNameParameter As ObjectParameter = If(participantLastName IsNot Nothing, New ObjectParameter("ParticipantLastName", participantLastName), New ObjectParameter("ParticipantLastName", GetType(String)))
        Dim isLastNameExactParameter As ObjectParameter = If(isLastNameExact.HasValue, New ObjectParameter("IsLastNameExact", isLastNameExact), New ObjectParameter("IsLastNameExact", GetType(Boolean)))
        Dim staffIDParameter As ObjectParameter = If(staffID.HasValue, New ObjectParameter("StaffID", staffID), New ObjectParameter("StaffID", GetType(Integer)))
        Dim genericStaffIDParameter As ObjectParameter = If(genericStaffID.HasValue, New ObjectParameter("GenericStaffID", genericStaffID), New ObjectParameter("GenericStaffID", GetType(Integer)))
        Dim appointmentSlotTypeIDParameter As ObjectParameter = If(appointmentSlotTypeID.HasValue, New ObjectParameter("AppointmentSlotTypeID", appointmentSlotTypeID), New ObjectParameter("AppointmentSlotTypeID", GetType(Integer)))

        ' mergeOption goes before the parameter list, as the ExecuteFunction overload expects. For
        ' example, passing MergeOption.NoTracking returns Appointment objects that the context
        ' does not track. OverwriteChanges instead refreshes tracked entities with the database
        ' values.
        Return DirectCast(Me, System.Data.Entity.Infrastructure.IObjectContextAdapter).ObjectContext.ExecuteFunction(Of Appointment)("ScheduledAppointmentSearch", mergeOption, clinicIDParameter, startDateParameter, endDateParameter, dateOfBirthParameter, wICParameter, participantIDParameter, participantFirstNameParameter, isFirstNameExactParameter, participantLastNameParameter, isLastNameExactParameter, staffIDParameter, genericStaffIDParameter, appointmentSlotTypeIDParameter)
    End Function

    ''' <summary>
    ''' Runs the parameterless "MasterCalendarCleanup" function import. The non-generic
    ''' ExecuteFunction returns the affected-row count that the command reports, and that count is
    ''' handed back unchanged.
    ''' </summary>
    Public Overridable Function MasterCalendarCleanup() As Integer
        Return DirectCast(Me, System.Data.Entity.Infrastructure.IObjectContextAdapter).ObjectContext.ExecuteFunction("MasterCalendarCleanup")
    End Function

    ''' <summary>
    ''' Same pattern as MasterCalendarCleanup for the "TelehealthPortalDataCleanup" import. Neither
    ''' cleanup call passes parameters or a merge option, and both return only the command's integer
    ''' result.
    ''' </summary>
    Public Overridable Function TelehealthPortalDataCleanup() As Integer
        Return DirectCast(Me, System.Data.Entity.Infrastructure.IObjectContextAdapter).ObjectContext.ExecuteFunction("TelehealthPortalDataCleanup")
    End Function

End Class
