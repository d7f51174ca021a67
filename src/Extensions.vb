''' <summary>
''' Defines serializable classes that carry data for appointment scheduling: search criteria, a
''' result type for marking unavailability, export-type flags, and small list-item and template
''' records. AppointmentSearchCriteriaBase holds the shared date range, time, clinic and weekday
''' filters. Each criteria class inherits it and adds its own filters, and some go through a second
''' level of inheritance. None of the classes contains logic; they only hold values that callers set
''' and read. For classes carrying the data-contract attribute, DataContractSerializer writes and
''' reads the members marked as data members.
''' </summary>
<Runtime.Serialization.DataContractAttribute()>
Public Class AppointmentSearchCriteriaBase

    <Runtime.Serialization.DataMemberAttribute()>
    Public Property StartDate As Date
    <Runtime.Serialization.DataMemberAttribute()>
    Public Property EndDate As Date
    <Runtime.Serialization.DataMemberAttribute()>
    Public Property PreferredTime As TimeSlot
    <Runtime.Serialization.DataMemberAttribute()>
    Public Property ClinicID As Integer
    <Runtime.Serialization.DataMemberAttribute()>
    Public Property SelectedDays As List(Of Integer)
    <Runtime.Serialization.DataMemberAttribute()>
    Public Property IsOnlineOnly As Boolean
End Class

<Runtime.Serialization.DataContractAttribute()>
Public Class AppointmentAvailabilitySearchCriteria

    Inherits AppointmentSearchCriteriaBase

    <Runtime.Serialization.DataMemberAttribute()>
    Public Property IncludeOverbookingSlots As Boolean
    <Runtime.Serialization.DataMemberAttribute()>
    Public Property LanguageSpokenID As Integer
    <Runtime.Serialization.DataMemberAttribute()>
    Public Property AppointmentTypeSearchFilters As List(Of AppointmentTypeSearchFilter)
    <Runtime.Serialization.DataMemberAttribute()>
    Public Property WICStaffID As Integer?
    <Runtime.Serialization.DataMemberAttribute()>
    Public Property GenericStaffID As Integer?
End Class

''' <summary>
''' Adds no members; it inherits every availability filter and base filter unchanged.
''' </summary>
Public Class VendorTrainingAppointmentAvailabilitySearchCriteria
    Inherits AppointmentAvailabilitySearchCriteria

End Class

<Runtime.Serialization.DataContractAttribute()>
Public Class NutritionEducationClassSearchCriteria
    Inherits AppointmentSearchCriteriaBase

    <Runtime.Serialization.DataMemberAttribute()>
    Public Property EducationTopicIDs As List(Of Integer)
    ''' <summary>
    ''' A plain Boolean defaults to False, so an unset value cannot be told apart from an explicit
    ''' False.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Property HighRisk As Boolean
    <Runtime.Serialization.DataMemberAttribute()>
    Public Property IncludeOverbookingSlots As Boolean
    <Runtime.Serialization.DataMemberAttribute()>
    Public Property WICStaffID As Integer?
    <Runtime.Serialization.DataMemberAttribute()>
    Public Property LanguageSpokenID As Integer?
    ''' <summary>
    ''' The initializer gives each instance built with New an empty list. DataContractSerializer
    ''' does not run constructors or initializers when it rehydrates an object, so a payload lacking
    ''' this member leaves it Nothing. The elements are Integer? and may themselves be Nothing.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Property RequiredSpecialNeedIDs As New List(Of Integer?)
    <Runtime.Serialization.DataMemberAttribute()>
    Public Property NotFetchClosedClass As Boolean
End Class

<Runtime.Serialization.DataContractAttribute()>
Public Class ScheduledAppointmentSearchCriteria
    Inherits AppointmentSearchCriteriaBase

    <Runtime.Serialization.DataMember()>
    Public Property WicID As String
    <Runtime.Serialization.DataMember()>
    Public Property ParticipantID As String
    <Runtime.Serialization.DataMember()>
    Public Property FirstName As String
    <Runtime.Serialization.DataMember()>
    Public Property IsFirstNameExact As Boolean
    <Runtime.Serialization.DataMember()>
    Public Property LastName As String
    <Runtime.Serialization.DataMember()>
    Public Property IsLastNameExact As Boolean
    <Runtime.Serialization.DataMember()>
    Public Property DateOfBirth As Date?
    <Runtime.Serialization.DataMember()>
    Public Property WicStaffID As Integer?
    <Runtime.Serialization.DataMember()>
    Public Property GenericWICStaffID As Integer?
    <Runtime.Serialization.DataMember()>
    Public Property AppointmentSlotTypeID As Integer?

End Class

<Runtime.Serialization.DataContractAttribute()>
Public Class ScheduledStaffEventSearchCriteria
    Inherits AppointmentSearchCriteriaBase

    <Runtime.Serialization.DataMember()>
    Public Property LocalAgencyID As Integer?
    <Runtime.Serialization.DataMember()>
    Public Property StateAgencyID As Integer?
    <Runtime.Serialization.DataMember()>
    Public Overloads Property Title As String
    <Runtime.Serialization.DataMember()>
    Public Overloads Property IsTitleExact As Boolean
End Class

<Runtime.Serialization.DataContractAttribute()>
Public Class PastAppointmentSearchCriteria

    Inherits AppointmentSearchCriteriaBase

    <Runtime.Serialization.DataMember()>
    Public Property AppointmentStatusIDs As List(Of Integer)
    <Runtime.Serialization.DataMember()>
    Public Property WicID As String
    <Runtime.Serialization.DataMember()>
    Public Property FamilyID As Integer?

End Class


<Runtime.Serialization.DataContractAttribute()>
Public Class PastNutritionEducationClassSearchCriteria

    Inherits AppointmentSearchCriteriaBase

    <Runtime.Serialization.DataMember()>
    Public Property WicID As String
    <Runtime.Serialization.DataMember()>
    Public Property FamilyID As Integer?

End Class


''' <summary>
''' This is second-level criteria: it inherits the participant, name-matching and staff filters of
''' ScheduledAppointmentSearchCriteria as well as the base date and clinic filters.
''' </summary>
Public Class ScheduledVendorTrainingEventSearchCriteria
    Inherits ScheduledAppointmentSearchCriteria

    <Runtime.Serialization.DataMember()>
    Public Property VendorID As Integer
    ''' <summary>
    ''' Non-nullable here, so an unset agency reads as 0, unlike the Integer? agency IDs on
    ''' ScheduledStaffEventSearchCriteria.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property StateAgencyID As Integer
    <Runtime.Serialization.DataMember()>
    Public Property LocalAgencyID As Integer
    <Runtime.Serialization.DataMember()>
    Public Property TrainingTypeID As Integer
    <Runtime.Serialization.DataMember()>
    Public Property IsDefaultSearch As Boolean

End Class


Public Class ScheduledStaffTrainingEventSearchCriteria
    Inherits ScheduledAppointmentSearchCriteria

    <Runtime.Serialization.DataMember()>
    Public Property StaffTrainingTypeID As Integer?
    ''' <summary>
    ''' No initializer, so this list is Nothing until assigned, unlike the single ClinicID inherited
    ''' from the base, which defaults to 0.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property ClinicIDs As List(Of Integer)
End Class

''' <summary>
''' Adds nothing to TimespanBase; it serves as the type of PreferredTime in the base criteria.
''' </summary>
<Runtime.Serialization.DataContractAttribute()>
Public Class TimeSlot
    Inherits TimespanBase
End Class

<Runtime.Serialization.DataContractAttribute()>
Public Class MarkUnAvailabilityResponse
    <Runtime.Serialization.DataMember()>
    Public Property IsSuccess As Boolean
    <Runtime.Serialization.DataMember()>
    Public Property IsConflictsFound As Boolean
    <Runtime.Serialization.DataMember()>
    Public Property IsNoRecordsUpdated As Boolean

    ''' <summary>
    ''' Starts as an empty list for instances built with New. The deserialization behaviour
    ''' described for RequiredSpecialNeedIDs applies equally to all three lists here.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property Appointments As New List(Of Appointment)

    <Runtime.Serialization.DataMember()>
    Public Property NutritionEducationClasses As New List(Of NutritionEducationClass)

    <Runtime.Serialization.DataMember()>
    Public Property StaffEvents As New List(Of StaffEvent)
End Class

''' <summary>
''' These constants work as bit flags. The single values are 1, 2 and 4, and every other constant is
''' the Or of some of them, e.g. AppointmentsAndNutritionEducation = 1 Or 4 = 5 and All = 1 Or 2 Or
''' 4 = 7. Membership can be tested with And: (5 And StaffEvents) = 0, so 5 excludes staff events,
''' while (5 And NutritionEducation) = 4 shows it is included.
''' </summary>
Public Class AppointmentExportTypes
    Public Const Appointment = 1
    Public Const StaffEvents = 2
    Public Const NutritionEducation = 4
    ''' <summary>
    ''' Listed after the single flags but equal to Appointment Or StaffEvents, i.e. 1 Or 2 = 3.
    ''' </summary>
    Public Const AppointmentsAndStaffEvents = 3
    Public Const AppointmentsAndNutritionEducation = 5
    Public Const StaffEventsAndNutritionEducation = 6
    Public Const All = 7

End Class

Public Class AppointmentSlotTemplateApplied
    ''' <summary>
    ''' Overridable lets a derived class replace this property's accessors; the same holds for the
    ''' other two template-applied classes.
    ''' </summary>
    Public Overridable Property AppointmentSlotTemplateID As Integer
End Class

Public Class ClinicHoursTemplateApplied
    Public Overridable Property ClinicHoursTemplateID As Integer
End Class

<Runtime.Serialization.DataContractAttribute()>
Public Class AppointmentTemplateListItem
    <Runtime.Serialization.DataMemberAttribute()>
    Public Property ID As Integer
    <Runtime.Serialization.DataMemberAttribute()>
    Public Property Name As String
    <Runtime.Serialization.DataMemberAttribute()>
    Public Property IsEnabled As Boolean
    <Runtime.Serialization.DataMemberAttribute()>
    Public Property AppointmentTemplateDurationTypeID As Integer
End Class

<Runtime.Serialization.DataContractAttribute()>
Public Class CalendarResourceClassFamilyQuickInfo
    ''' <summary>
    ''' FamilyID is a plain Integer here, whereas the past-search criteria use Integer? for it, so 0
    ''' is this type's unset value.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute()>
    Public Property FamilyID As Integer
    <Runtime.Serialization.DataMemberAttribute()>
    Public Property WICID As String
    <Runtime.Serialization.DataMemberAttribute()>
    Public Property ParentGuardianFirstName As String
    <Runtime.Serialization.DataMemberAttribute()>
    Public Property ParentGuardianLastName As String
    <Runtime.Serialization.DataMemberAttribute()>
    Public Property ParentGuardianMiddleName As String
End Class

Public Class NutritionEducationClassTemplateApplied
    Public Overridable Property NutritionEducationClassTemplateID As Integer
End Class
