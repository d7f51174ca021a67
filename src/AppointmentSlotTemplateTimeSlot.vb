' A scheduling timeslot inside an appointment slot template. It holds a weekday and a time range
' inherited from TimespanModelBase, capacity settings for concurrent, overbooking and open-access
' bookings, an online-booking flag, and child lists of allowed appointment types and languages.
' Only members marked DataMember are serialized, so the parent template reference travels only as
' AppointmentSlotTemplateID. That ID is kept in step whenever a non-Nothing template is assigned.
' The two CopyValuesTo overloads copy the scalars onto an existing instance and rebuild both child
' lists as new objects; one keeps the source's template and the other substitutes a given
' template.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Collections.Generic
Imports System.Runtime.Serialization
Imports System.ServiceModel


<DataContract()> _
Public Class AppointmentSlotTemplateTimeSlot : Inherits TimespanModelBase

    Public Sub New()
    End Sub

#Region "Fields"

    ''' <summary>
    ''' Serialized ID of the owning template. It is overwritten from the template's ID whenever
    ''' AppointmentSlotTemplate is set to a non-Nothing value, and it keeps its old value when that
    ''' property is set to Nothing.
    ''' </summary>
    Private m_AppointmentSlotTemplateID As Integer
    Private m_StartTime As TimeSpan
    Private m_EndTime As TimeSpan
    Private m_DayOfWeek As Nullable(Of Integer)
    Private m_IsOverbookingSlot As Boolean
    Private m_NumberOfOverbookingSlots As Integer
    Private m_NumberOfOpenAccessSlots As Nullable(Of Integer)
    Private m_PercentageOfOpenAccess As Nullable(Of Integer)
    Private m_NumberOfConcurrentSlots As Nullable(Of Integer)
    Private m_CanBeBookedOnline As Boolean
    ''' <summary>
    ''' Both child lists start empty rather than Nothing, so CopyValuesTo can enumerate them on a
    ''' fresh instance; the property setters still accept Nothing.
    ''' </summary>
    Private m_AppointmentTypes As List(Of AppointmentSlotTemplateTimeSlotAppointmentType) = New List(Of AppointmentSlotTemplateTimeSlotAppointmentType)
    Private m_Languages As List(Of AppointmentSlotTemplateTimeSlotLanguage) = New List(Of AppointmentSlotTemplateTimeSlotLanguage)
    ''' <summary>
    ''' Not serialized, because its property has no DataMember; only AppointmentSlotTemplateID
    ''' carries the link across the service.
    ''' </summary>
    Private m_AppointmentSlotTemplate As AppointmentSlotTemplate

#End Region

#Region "Properties"

    <DataMember()> _
    Public Property AppointmentSlotTemplateID() As Integer
        Get
            Return m_AppointmentSlotTemplateID
        End Get
        Set(ByVal value As Integer)
            m_AppointmentSlotTemplateID = value
        End Set
    End Property


    Private m_OneSec As New TimeSpan(0, 0, 1)
    ''' <summary>
    ''' Gives the last second still inside the slot. For example, EndTime 10:00:00 gives 09:59:59,
    ''' so a slot ending at 10:00 and one starting at 10:00 share no second when ranges are compared
    ''' inclusively.
    ''' </summary>
    Public ReadOnly Property CalculationsEndTime() As TimeSpan
        Get
            Return EndTime.Add(-m_OneSec)
        End Get
    End Property

    ''' <summary>
    ''' 0=Sunday, 1=Monday....etc
    ''' </summary>
    <DataMember()> _
    Public Property DayOfWeek() As Nullable(Of Integer)
        Get
            Return m_DayOfWeek
        End Get
        Set(ByVal Value As Nullable(Of Integer))
            m_DayOfWeek = Value
        End Set
    End Property

    ''' <summary>
    ''' Override slot is a special timeslot that allows overbooking timeslot within the same template or on another template if configured so.
    ''' </summary>
    <DataMember()> _
    Public Property IsOverbookingSlot() As Boolean
        Get
            Return m_IsOverbookingSlot
        End Get
        Set(ByVal Value As Boolean)
            m_IsOverbookingSlot = Value
        End Set
    End Property

    ''' <summary>
    ''' Number of available OverbooingSlots.  User can always overriding the number of slots for the appointment.
    ''' </summary>
    <DataMember()> _
    Public Property NumberOfOverbookingSlots() As Integer
        Get
            Return m_NumberOfOverbookingSlots
        End Get
        Set(ByVal Value As Integer)
            m_NumberOfOverbookingSlots = Value
        End Set
    End Property

    ''' <summary>
    ''' Number of total NumberOfOpenAccess slots - auto-split by the cross FCs
    ''' </summary>
    <DataMember()> _
    Public Property NumberOfOpenAccessSlots() As Nullable(Of Integer)
        Get
            Return m_NumberOfOpenAccessSlots
        End Get
        Set(ByVal Value As Nullable(Of Integer))
            m_NumberOfOpenAccessSlots = Value
        End Set
    End Property

    ''' <summary>
    ''' Nullable like the other open-access and concurrency counts, so Nothing stays distinct from
    ''' 0; this class applies no range check to any of them.
    ''' </summary>
    <DataMember()> _
    Public Property PercentageOfOpenAccess() As Nullable(Of Integer)
        Get
            Return m_PercentageOfOpenAccess
        End Get
        Set(ByVal Value As Nullable(Of Integer))
            m_PercentageOfOpenAccess = Value
        End Set
    End Property

    ''' <summary>
    ''' Number of appointment slots that this timeslot will handle.
    ''' By default this equals to 1. If number of concurent slots equals to 0, the timeslot cannot be used for scheduling appointments.
    ''' </summary>
    <DataMember()> _
    Public Property NumberOfConcurrentSlots() As Nullable(Of Integer)
        Get
            Return m_NumberOfConcurrentSlots
        End Get
        Set(ByVal Value As Nullable(Of Integer))
            m_NumberOfConcurrentSlots = Value
        End Set
    End Property

#Region "Appointment types, Staffs and Languages"

    ''' <summary>
    ''' Appointment types that are allowed in this timeslot
    ''' </summary>
    <DataMember()> _
    Public Property AppointmentTypes() As List(Of AppointmentSlotTemplateTimeSlotAppointmentType)
        Get
            Return m_AppointmentTypes
        End Get
        Set(ByVal Value As List(Of AppointmentSlotTemplateTimeSlotAppointmentType))
            ' Unlike the Languages setter, this stores the list as given and does not point its
            ' items back at this slot, so each item's TimeSlot and
            ' AppointmentSlotTemplateTimeSlotID keep whatever values they had.
            m_AppointmentTypes = Value
        End Set
    End Property

    ''' <summary>
    ''' The template object is local only, because this property has no DataMember. Setting a
    ''' template also copies its ID into AppointmentSlotTemplateID; setting Nothing clears the
    ''' reference but keeps the old ID.
    ''' </summary>
    Public Property AppointmentSlotTemplate() As AppointmentSlotTemplate
        Get
            Return m_AppointmentSlotTemplate
        End Get
        Set(ByVal Value As AppointmentSlotTemplate)
            m_AppointmentSlotTemplate = Value
            If Not m_AppointmentSlotTemplate Is Nothing Then
                m_AppointmentSlotTemplateID = m_AppointmentSlotTemplate.ID
            End If
        End Set
    End Property


    ''' <summary>
    ''' Appointment is visible online if this property set to true. Default value is true. 
    ''' </summary>
    <DataMember()> _
    Public Property CanBeBookedOnline() As Boolean
        Get
            Return m_CanBeBookedOnline
        End Get
        Set(ByVal Value As Boolean)
            m_CanBeBookedOnline = Value
        End Set
    End Property

    ''' <summary>
    ''' Languages that are allowed in this timeslot
    ''' </summary>
    <DataMember()> _
    Public Property Languages() As List(Of AppointmentSlotTemplateTimeSlotLanguage)
        Get
            Return m_Languages
        End Get
        Set(ByVal Value As List(Of AppointmentSlotTemplateTimeSlotLanguage))
            ' Assigning a list makes this slot the TimeSlot of every language in it. Items added
            ' later through the getter's list are not re-pointed, and a Nothing list is stored as
            ' it is.
            m_Languages = Value
            If m_Languages IsNot Nothing Then
                For Each Language As AppointmentSlotTemplateTimeSlotLanguage In m_Languages
                    Language.TimeSlot = Me
                Next
            End If
        End Set
    End Property

#End Region

#End Region

#Region "CRUD Related Methods"

    ''' <summary>
    ''' Shared lookup through the appointment data service. It returns the AppointmentType objects
    ''' themselves, not the link items held in AppointmentTypes.
    ''' </summary>
    Public Shared Function GetAppointmentSlotTemplateTimeSlotAppointmentTypes(ByVal AppointmentSlotTemplateTimeSlotID As Integer) As List(Of AppointmentType)
        Return DataServicesFactory.GetAppointmentDataService.GetAppointmentSlotTemplateTimeSlotAppointmentTypes(AppointmentSlotTemplateTimeSlotID)
    End Function

#End Region

    ''' <summary>
    ''' Overwrites the given instance's scalar settings and template with this slot's values. It
    ''' replaces the target's appointment types with new link objects holding the same IDs, so later
    ''' edits to either slot's lists do not reach the other. The copied links keep the source's
    ''' AppointmentSlotTemplateTimeSlotID. Languages are replaced only when this slot has any;
    ''' otherwise the target keeps its current languages. Me.AppointmentTypes and Me.Languages must
    ''' not be Nothing.
    ''' </summary>
    Public Sub CopyValuesTo(ByRef TimeSlot As AppointmentSlotTemplateTimeSlot)
        With TimeSlot
            .ID = Me.ID
            ' Goes through the property setter, so the target's AppointmentSlotTemplateID follows
            ' whenever the template is not Nothing.
            .AppointmentSlotTemplate = Me.AppointmentSlotTemplate
            .StartTime = Me.StartTime
            .EndTime = Me.EndTime
            .DayOfWeek = Me.DayOfWeek
            .IsOverbookingSlot = Me.IsOverbookingSlot
            .NumberOfOverbookingSlots = Me.NumberOfOverbookingSlots
            .NumberOfOpenAccessSlots = Me.NumberOfOpenAccessSlots
            .PercentageOfOpenAccess = Me.PercentageOfOpenAccess
            .NumberOfConcurrentSlots = Me.NumberOfConcurrentSlots
            .CanBeBookedOnline = CanBeBookedOnline

            Dim _AppointmentTypes As List(Of AppointmentSlotTemplateTimeSlotAppointmentType) = New List(Of AppointmentSlotTemplateTimeSlotAppointmentType)
            For Each timeslotAppointmentType As AppointmentSlotTemplateTimeSlotAppointmentType In Me.AppointmentTypes
                Dim appointmentType As New AppointmentSlotTemplateTimeSlotAppointmentType _
                    With {.ID = timeslotAppointmentType.ID,
                          .AppointmentTypeID = timeslotAppointmentType.AppointmentTypeID,
                          .AppointmentSlotTemplateTimeSlotID = timeslotAppointmentType.AppointmentSlotTemplateTimeSlotID}
                _AppointmentTypes.Add(appointmentType)
            Next
            .AppointmentTypes = _AppointmentTypes

            If Me.Languages.Any Then
                Dim _Languages As List(Of AppointmentSlotTemplateTimeSlotLanguage) = New List(Of AppointmentSlotTemplateTimeSlotLanguage)
                For Each timeslotLanguage As AppointmentSlotTemplateTimeSlotLanguage In Languages
                    Dim language As New AppointmentSlotTemplateTimeSlotLanguage _
                        With {.ID = timeslotLanguage.ID,
                              .AppointmentSlotTemplateTimeSlotID = timeslotLanguage.AppointmentSlotTemplateTimeSlotID,
                              .lkLanguageSpokenID = timeslotLanguage.lkLanguageSpokenID}
                    _Languages.Add(language)
                Next
                ' The Languages setter points each new language's TimeSlot at the target, not at
                ' this slot.
                .Languages = _Languages
            End If
        End With
    End Sub

    ''' <summary>
    ''' Performs the same copy as the single-argument overload, but attaches the target to Template
    ''' instead of this slot's template. The target's AppointmentSlotTemplateID therefore becomes
    ''' Template.ID when Template is not Nothing. The slot ID and the child links' slot IDs are
    ''' still taken unchanged from this slot.
    ''' </summary>
    Public Sub CopyValuesTo(ByRef TimeSlot As AppointmentSlotTemplateTimeSlot, ByRef Template As AppointmentSlotTemplate)
        With TimeSlot
            .ID = Me.ID
            .AppointmentSlotTemplate = Template
            .StartTime = Me.StartTime
            .EndTime = Me.EndTime
            .DayOfWeek = Me.DayOfWeek
            .IsOverbookingSlot = Me.IsOverbookingSlot
            .NumberOfOverbookingSlots = Me.NumberOfOverbookingSlots
            .NumberOfOpenAccessSlots = Me.NumberOfOpenAccessSlots
            .NumberOfConcurrentSlots = Me.NumberOfConcurrentSlots
            .PercentageOfOpenAccess = Me.PercentageOfOpenAccess
            .CanBeBookedOnline = Me.CanBeBookedOnline

            Dim _AppointmentTypes As List(Of AppointmentSlotTemplateTimeSlotAppointmentType) = New List(Of AppointmentSlotTemplateTimeSlotAppointmentType)
            For Each timeslotAppointmentType As AppointmentSlotTemplateTimeSlotAppointmentType In Me.AppointmentTypes
                Dim appointmentType As New AppointmentSlotTemplateTimeSlotAppointmentType _
                    With {.ID = timeslotAppointmentType.ID,
                          .AppointmentTypeID = timeslotAppointmentType.AppointmentTypeID,
                          .AppointmentSlotTemplateTimeSlotID = timeslotAppointmentType.AppointmentSlotTemplateTimeSlotID}
                _AppointmentTypes.Add(appointmentType)
            Next
            .AppointmentTypes = _AppointmentTypes

            ' As in the other overload, an empty Languages list leaves the target's own languages
            ' in place rather than clearing them.
            If Me.Languages.Any Then
                Dim _Languages As List(Of AppointmentSlotTemplateTimeSlotLanguage) = New List(Of AppointmentSlotTemplateTimeSlotLanguage)
                For Each timeslotLanguage As AppointmentSlotTemplateTimeSlotLanguage In Languages
                    Dim language As New AppointmentSlotTemplateTimeSlotLanguage _
                        With {.ID = timeslotLanguage.ID,
                              .AppointmentSlotTemplateTimeSlotID = timeslotLanguage.AppointmentSlotTemplateTimeSlotID,
                              .lkLanguageSpokenID = timeslotLanguage.lkLanguageSpokenID}
                    _Languages.Add(language)
                Next
                .Languages = _Languages
            End If
        End With
    End Sub

End Class
