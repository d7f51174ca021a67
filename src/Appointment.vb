' Appointment holds a scheduled appointment as a data-contract model over EventBase, keeping the
' IDs of its individual, clinic, staff, status and lookup values as serialized members. Navigation
' properties turn those IDs into objects on first read, from Configuration.Current lookup lists,
' AppointmentModule or the services from DataServicesFactory, and cache them in private fields.
' Most of their setters write the object's ID back so the two stay in step. Looked-up objects
' carry no DataMember, so only IDs cross serialization and the receiving side rebuilds the objects
' lazily. AppointmentAsset ties an appointment to an asset in the same ID-plus-lazy-object way.
Imports System.Runtime.Serialization
Imports Tormevo.Framework


<DataContract> Partial Public Class Appointment : Inherits EventBase

    Private m_MasterCalendarSlotID As Nullable(Of Integer)
    Private m_AppointmentTypeID As Integer
    Private m_IsRescheduledByOrRequestedByParticipant As Boolean

    <DataMember> Public Property MasterCalendarSlotID As Nullable(Of Integer)
        Get
            Return m_MasterCalendarSlotID
        End Get
        Set(value As Nullable(Of Integer))
            m_MasterCalendarSlotID = value
        End Set
    End Property

    <DataMember> Public Property RescheduledToAppointmentID As Nullable(Of Integer)

    <DataMember> Public Property IndividualID As Integer

    <DataMember> Public Property FamilyID As Integer


    <DataMember> Public Property ClinicID As Integer

    <DataMember> Public Property AppointmentStatusID As Integer

    <DataMember> Public Property IsHighRisk As Boolean

    <DataMember> Public Property LanguageSpokenID As Integer

    <DataMember> Public Property AppointmentMadeTypeID As Integer

    <DataMember> Public Property AppointmentCancelReasonID As Nullable(Of Integer)

    <DataMember> Public Property AppointmentRescheduleReasonID As Nullable(Of Integer)

    <DataMember> Public Property IsWalkIn As Boolean

    <DataMember> Public Property WICStaffID As Nullable(Of Integer)

    <DataMember> Public Property GenericStaffRoleID As Nullable(Of Integer)

    Private m_LanguageSpoken As Lookup.LanguageSpoken
    Public Property LanguageSpoken() As Lookup.LanguageSpoken
        Get
            ' Looks up only when nothing is cached and the ID is positive. SingleOrDefault gives
            ' Nothing when no configured language matches, so the next read searches again, and a
            ' duplicate ID throws. Once cached, the object is kept even if LanguageSpokenID
            ' changes later.
            If m_LanguageSpoken Is Nothing AndAlso LanguageSpokenID > 0 Then
                m_LanguageSpoken = (From _LS In Configuration.Current.LanguagesSpoken Where _LS.ID = LanguageSpokenID).SingleOrDefault
            End If
            Return m_LanguageSpoken
        End Get
        Set(value As Lookup.LanguageSpoken)
            ' Unlike most setters here, LanguageSpokenID is left unchanged, so the assigned object
            ' and the ID can differ.
            m_LanguageSpoken = value
        End Set
    End Property


    Private m_Individual As Individual
    Public Property Individual() As Individual
        Get
            ' Loads through the family data service only when nothing is cached and IndividualID
            ' is nonzero. A cached individual is kept even after IndividualID changes, unlike
            ' WICStaff below, which reloads on a mismatch.
            If m_Individual Is Nothing AndAlso IndividualID <> 0 Then
                m_Individual = DataServicesFactory.GetFamilyDataservice().GetIndividual(IndividualID)
            End If
            Return m_Individual
        End Get
        Set(value As Individual)
            m_Individual = value
            ' Assigning Nothing clears the cache but leaves IndividualID, so the next read fetches
            ' the individual for the old ID again.
            If m_Individual IsNot Nothing Then
                IndividualID = m_Individual.ID
            End If
        End Set
    End Property

    <DataMember()> Public Property AppointmentTypeID As Integer
        Get
            Return m_AppointmentTypeID
        End Get
        Set(value As Integer)
            m_AppointmentTypeID = value
        End Set
    End Property

    Public ReadOnly Property ScheduledTime() As Integer
        Get
            Dim _MinutesDiff As TimeSpan
            ' Only the Hours and Minutes parts of the difference are summed. A start of 09:30 and
            ' an end of 10:45 give 1 h 15 min, so 60 + 15 = 75. Any days or seconds are dropped,
            ' and an end before the start gives a negative count.
            _MinutesDiff = ScheduledEndTime.Add(-ScheduledStartTime)
            Return (_MinutesDiff.Hours * 60) + _MinutesDiff.Minutes
        End Get
    End Property

    Public ReadOnly Property ScheduledTimeframe() As String
        Get
            Return ScheduledStartTime.StringValue & " to " & ScheduledEndTime.StringValue
        End Get
    End Property

    Public ReadOnly Property IsGenricStaffRole As Boolean
        Get

            ' A role ID of Nothing or of 0 or below counts as no generic role.
            Return (GenericStaffRoleID.HasValue AndAlso GenericStaffRoleID.Value > 0)
        End Get
    End Property

    Private m_WICStaff As WICStaff
    Public Property WICStaff As WICStaff
        Get
            ' Reloads when nothing is cached and also when the cached staff's ID differs from
            ' WICStaffID, so changing the ID alone yields the matching staff on the next read. An
            ' absent or non-positive ID returns whatever is cached.
            If WICStaffID.HasValue AndAlso WICStaffID.Value > 0 AndAlso (m_WICStaff Is Nothing OrElse m_WICStaff.ID <> WICStaffID.Value) Then
                m_WICStaff = AppointmentModule.GetWICStaff(WICStaffID.Value)
            End If

            Return m_WICStaff
        End Get
        Set(ByVal value As WICStaff)
            m_WICStaff = value
            ' Assigning Nothing clears the cache without clearing WICStaffID, so with WICStaffID =
            ' 5 the next read fetches staff 5 again.
            If value IsNot Nothing Then
                WICStaffID = value.ID
            End If
        End Set
    End Property

    Private m_GenericStaffRole As GenericStaffRole
    Public Property GenericStaffRole As GenericStaffRole
        Get
            ' Same reload-on-mismatch rule as WICStaff, applied to GenericStaffRoleID.
            If GenericStaffRoleID.HasValue AndAlso GenericStaffRoleID.Value > 0 AndAlso (m_GenericStaffRole Is Nothing OrElse m_GenericStaffRole.ID <> GenericStaffRoleID.Value) Then
                m_GenericStaffRole = AppointmentModule.GetGenericStaffRole(GenericStaffRoleID.Value)
            End If

            Return m_GenericStaffRole
        End Get
        Set(ByVal value As GenericStaffRole)
            m_GenericStaffRole = value
            If value IsNot Nothing Then
                GenericStaffRoleID = value.ID
            End If
        End Set
    End Property

    Private m_AppointmentMadeType As AppointmentMadeType
    Public Property AppointmentMadeType() As AppointmentMadeType
        Get
            If m_AppointmentMadeType Is Nothing AndAlso AppointmentMadeTypeID <> 0 Then
                ' Single throws when no configured made-type has this ID or when more than one
                ' does, so a nonzero AppointmentMadeTypeID must exist exactly once in
                ' Configuration.Current.AppointmentMadeTypes.
                m_AppointmentMadeType = (From _Item In Configuration.Current.AppointmentMadeTypes Where _Item.ID = AppointmentMadeTypeID).Single
            End If
            Return m_AppointmentMadeType
        End Get
        Set(value As AppointmentMadeType)
            m_AppointmentMadeType = value
            If m_AppointmentMadeType IsNot Nothing Then
                AppointmentMadeTypeID = m_AppointmentMadeType.ID
            End If
        End Set
    End Property

    Private m_AppointmentRescheduleReason As Lookup.AppointmentRescheduleReason
    Public Property AppointmentRescheduleReason() As Lookup.AppointmentRescheduleReason
        Get
            ' When the ID is Nothing, comparing it with 0 yields Nothing, which If treats as
            ' false, so no lookup runs. A present ID must match exactly one configured reason, or
            ' Single throws.
            If m_AppointmentRescheduleReason Is Nothing AndAlso AppointmentRescheduleReasonID <> 0 Then
                m_AppointmentRescheduleReason = (From _Item In Configuration.Current.AppointmentRescheduleReasons Where _Item.ID = AppointmentRescheduleReasonID).Single
            End If
            Return m_AppointmentRescheduleReason
        End Get
        Set(value As Lookup.AppointmentRescheduleReason)
            m_AppointmentRescheduleReason = value
            If m_AppointmentRescheduleReason IsNot Nothing Then
                AppointmentRescheduleReasonID = m_AppointmentRescheduleReason.ID
            End If
        End Set
    End Property

    Private m_AppointmentStatus As AppointmentStatus
    Public Property AppointmentStatus() As AppointmentStatus
        Get
            If m_AppointmentStatus Is Nothing AndAlso AppointmentStatusID <> 0 Then
                ' As with the made type, a nonzero AppointmentStatusID must match exactly one
                ' configured status, or the read throws.
                m_AppointmentStatus = (From _Item In Configuration.Current.AppointmentStatuses Where _Item.ID = AppointmentStatusID).Single
            End If
            Return m_AppointmentStatus
        End Get
        Set(value As AppointmentStatus)
            m_AppointmentStatus = value
            If m_AppointmentStatus IsNot Nothing Then
                AppointmentStatusID = m_AppointmentStatus.ID
            End If
        End Set
    End Property

    Private m_Assets As List(Of AppointmentAsset)
    <DataMember> Public Property Assets() As List(Of AppointmentAsset)
        Get
            ' Created on demand, also after deserialization or after the setter stores Nothing, so
            ' callers can add assets without a null check. The getter never returns Nothing.
            If m_Assets Is Nothing Then
                m_Assets = New List(Of AppointmentAsset)
            End If
            Return m_Assets
        End Get
        Set(value As List(Of AppointmentAsset))
            m_Assets = value
        End Set
    End Property

    'This is exclusively being used by family management

    Private m_AppointmentTiming As AppointmentTiming

    Public Property AppointmentTiming As AppointmentTiming
        Get
            ' Loads only for a saved appointment (ID nonzero). Neither an unsaved appointment nor
            ' a Nothing result from the service leaves anything cached, so the service is asked
            ' again on the next read.
            If m_AppointmentTiming Is Nothing Then
                If ID <> 0 Then
                    m_AppointmentTiming = DataServicesFactory.GetAppointmentDataService().GetAppointmentTiming(ID)
                    Return m_AppointmentTiming
                Else
                    Return Nothing
                End If
            Else
                Return m_AppointmentTiming
            End If
        End Get
        Set(ByVal value As AppointmentTiming)
            ' Nothing is ignored, so a cached timing cannot be cleared through this setter.
            If value IsNot Nothing Then
                m_AppointmentTiming = value
            End If
        End Set
    End Property

    'This is exclusively being used by family management
    <DataMember()>
    Public Property IsRescheduledByOrRequestedByParticipant() As Boolean
        Get
            Return m_IsRescheduledByOrRequestedByParticipant
        End Get
        Set(value As Boolean)
            m_IsRescheduledByOrRequestedByParticipant = value
        End Set
    End Property

    <DataMember> Public Property CalendarResourceFamilyDetails As CalendarResourceClassFamilyQuickInfo

    <DataMember> Public Property CalendarResourceIndividualDetails As CalendarResourceIndividualQuickInfo

    Private m_AppointmentType As AppointmentType
    Public Property AppointmentType() As AppointmentType
        Get
            ' Reads the backing field directly and loads only for a positive ID. Because the
            ' setter ignores Nothing, the type and its ID can be replaced but not cleared here.
            If m_AppointmentType Is Nothing AndAlso m_AppointmentTypeID > 0 Then
                m_AppointmentType = AppointmentModule.GetAppointmentType(m_AppointmentTypeID)
            End If
            Return m_AppointmentType
        End Get
        Set(value As AppointmentType)
            If value IsNot Nothing Then
                m_AppointmentType = value
                m_AppointmentTypeID = value.ID
            End If
        End Set

    End Property

    ''' <summary>
    ''' Records the link between this appointment's ID and the thread in the data service and
    ''' returns the service's result. The local CommentThreadID property is not changed.
    ''' </summary>
    Public Function AddOrUpdateCommentID(ByVal CommentThreadID As Integer) As Boolean
        Return DataServicesFactory.GetAppointmentDataService _
            .AddOrUpdateCommentThreadIDOnAppointment(Me.ID, CommentThreadID)
    End Function

    Public Shared Sub CheckInWalkInAppointments(ByVal appointments As List(Of Appointment))
        DataServicesFactory.GetAppointmentDataService.CheckInWalkInAppointments(appointments)

    End Sub

    Sub New()
        ' Constructor for Appointment.
    End Sub
    ''' <summary>
    ''' Copies only the IDs and flags below. ID, times, slot, staff, walk-in flag, assets and cached
    ''' objects are not copied, so the new instance loads related objects lazily from the copied
    ''' IDs. The source must not be Nothing.
    ''' </summary>
    Public Sub New(ByVal Appointment As Appointment)
        Me.AppointmentMadeTypeID = Appointment.AppointmentMadeTypeID
        Me.AppointmentStatusID = Appointment.AppointmentStatusID
        Me.AppointmentTypeID = Appointment.AppointmentTypeID
        Me.ClinicID = Appointment.ClinicID
        Me.CommentThreadID = Appointment.CommentThreadID
        Me.FamilyID = Appointment.FamilyID
        Me.IndividualID = Appointment.IndividualID
        Me.IsHighRisk = Appointment.IsHighRisk
        Me.LanguageSpokenID = Appointment.LanguageSpokenID
        Me.AppointmentCancelReasonID = Appointment.AppointmentCancelReasonID
        Me.AppointmentRescheduleReasonID = Appointment.AppointmentRescheduleReasonID
    End Sub
End Class

''' <summary>
''' Links one asset to one appointment by ID, loading either object lazily through the appointment
''' data service.
''' </summary>
<DataContract> Public Class AppointmentAsset : Inherits ModelBase
    <DataMember> Public Property AppointmentID As Integer

    <DataMember> Public Property AssetID As Integer

    <DataMember> Public Property MasterCalendarDayAssetID As Integer

    Private m_Appointment As Appointment
    Public Property Appointment() As Appointment
        Get
            ' Loads only for a positive AppointmentID. The setter does not write AppointmentID
            ' back, so assigning an appointment leaves the ID as it was.
            If m_Appointment Is Nothing AndAlso AppointmentID > 0 Then
                m_Appointment = DataServicesFactory.GetAppointmentDataService().GetAppointmentByID(AppointmentID)
            End If
            Return m_Appointment
        End Get
        Set(value As Appointment)
            m_Appointment = value
        End Set
    End Property

    Private m_Asset As Asset
    Public Property Asset() As Asset
        Get
            ' Loads for any nonzero AssetID when nothing is cached. The setter keeps AssetID in
            ' step with an assigned asset.
            If AssetID <> 0 AndAlso m_Asset Is Nothing Then
                m_Asset = DataServicesFactory.GetAppointmentDataService().GetAssetByID(AssetID)
            End If
            Return m_Asset
        End Get
        Set(value As Asset)
            m_Asset = value
            If m_Asset IsNot Nothing Then
                AssetID = m_Asset.ID
            End If
        End Set
    End Property

End Class
