' Holds a slot template's flags, its optional staff member and generic staff role, and its list of
' time slots, all as serialized data members except the staff object. Each staff link is kept both
' as an object and as an ID: the object setters keep the ID in step, and WICStaff loads itself
' from its ID on first read through AppointmentModule. Setting TimeSlots points every slot back at
' this template, so slots always belong to the template whose list holds them.
' AddOrUpdateAppointmentSlotTemplate saves through the appointment data service and takes the
' returned ID. CopyValuesTo fills another template and gives it freshly built time slots owned by
' that template.
Imports System.Runtime.Serialization

<DataContract>
Public Class AppointmentSlotTemplate
    Inherits AppointmentTemplateBase

    ''' <summary>
    ''' Backing values are private auto-properties with no DataMember, so they are serialized only
    ''' through the public wrappers below.
    ''' </summary>
    Private Property m_IsNumberTemplate As Boolean
    Private Property m_CanHandleHighRisk As Boolean
    Private Property m_CanBeBookedOnline As Boolean
    Private Property m_WICStaffID As Integer?
    Private Property m_GenericStaffRoleID As Integer?

    Private m_TimeSlots As List(Of AppointmentSlotTemplateTimeSlot)
    Private m_WICStaff As WICStaff
    Private m_GenericStaffRole As GenericStaffRole

    <DataMember>
    Public Property IsNumberTemplate As Boolean
        Get
            Return m_IsNumberTemplate
        End Get
        Set(ByVal value As Boolean)
            m_IsNumberTemplate = value
        End Set
    End Property

    <DataMember>
    Public Property CanHandleHighRisk As Boolean
        Get
            Return m_CanHandleHighRisk
        End Get
        Set(ByVal value As Boolean)
            m_CanHandleHighRisk = value
        End Set
    End Property

    <DataMember>
    Public Property CanBeBookedOnline As Boolean
        Get
            Return m_CanBeBookedOnline
        End Get
        Set(ByVal value As Boolean)
            m_CanBeBookedOnline = value
        End Set
    End Property

    <DataMember>
    Public Property WICStaffID As Integer?
        Get
            Return m_WICStaffID
        End Get
        Set(ByVal value As Integer?)
            m_WICStaffID = value
        End Set
    End Property

    <DataMember>
    Public Property GenericStaffRoleID As Integer?
        Get
            Return m_GenericStaffRoleID
        End Get
        Set(ByVal value As Integer?)
            m_GenericStaffRoleID = value
        End Set
    End Property

    Public Sub New()
        ' A new template starts with an empty list rather than Nothing, so the loop in
        ' CopyValuesTo has a list to walk.
        m_TimeSlots = New List(Of AppointmentSlotTemplateTimeSlot)
    End Sub

    <DataMember>
    Public Property TimeSlots As List(Of AppointmentSlotTemplateTimeSlot)
        Get
            Return m_TimeSlots
        End Get
        Set(ByVal value As List(Of AppointmentSlotTemplateTimeSlot))
            m_TimeSlots = value
            ' Nothing is stored as given; otherwise each slot's AppointmentSlotTemplate is pointed
            ' at this instance, overwriting any earlier owner.
            If m_TimeSlots IsNot Nothing Then
                For Each templateTimeSlot As AppointmentSlotTemplateTimeSlot In m_TimeSlots
                    templateTimeSlot.AppointmentSlotTemplate = Me
                Next
            End If
        End Set
    End Property
    ''' <summary>
    ''' Not a data member, so only WICStaffID crosses serialization and the object is rebuilt from
    ''' it on demand.
    ''' </summary>
    Public Property WICStaff As WICStaff
        Get
            ' Loads only when nothing is cached and the ID is above zero; a null, zero or negative
            ' ID returns Nothing. Once cached, a later change to WICStaffID does not reload the
            ' object.
            If m_WICStaff Is Nothing AndAlso m_WICStaffID.HasValue AndAlso m_WICStaffID.Value > 0 Then
                m_WICStaff = AppointmentModule.GetWICStaffByID(m_WICStaffID.Value)
            End If
            Return m_WICStaff
        End Get
        Set(value As WICStaff)
            m_WICStaff = value
            ' Assigning Nothing also clears the ID, so the lazy getter will not bring the old
            ' staff member back.
            If value IsNot Nothing Then
                m_WICStaffID = value.ID
            Else
                m_WICStaffID = Nothing
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unlike WICStaff, the role object itself is serialized and has no lazy lookup; only the
    ''' setter ties it to GenericStaffRoleID.
    ''' </summary>
    <DataMember()>
    Public Property GenericStaffRole As GenericStaffRole
        Get
            Return m_GenericStaffRole
        End Get
        Set(value As GenericStaffRole)
            m_GenericStaffRole = value
            If value IsNot Nothing Then
                m_GenericStaffRoleID = value.ID
            Else
                m_GenericStaffRoleID = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns True after a save and False if any exception is thrown, which is swallowed here; on
    ''' failure ID and the role registration are left unchanged.
    ''' </summary>
    Public Function AddOrUpdateAppointmentSlotTemplate() As Boolean
        Try
            Dim appointmentSlotTemplate = Me
            ' The data service's return value becomes this template's ID, so a new template gets
            ' the ID assigned on save.
            Me.ID = DataServicesFactory.GetAppointmentDataService().AddOrUpdateAppointmentSlotTemplate(appointmentSlotTemplate)
            m_TimeSlots = appointmentSlotTemplate.TimeSlots
            If m_GenericStaffRole IsNot Nothing Then
                ' A role whose SequenceNumber is 0 is also registered with the current clinic
                ' after the save.
                If m_GenericStaffRole.SequenceNumber = 0 Then Clinic.Current.AddGenericStaffRole(appointmentSlotTemplate.GenericStaffRole)
                m_GenericStaffRole = appointmentSlotTemplate.GenericStaffRole
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The target reference is not replaced, so ByRef has no visible effect; the copy gets the same
    ''' ID, so it stands for the same stored template.
    ''' </summary>
    Public Sub CopyValuesTo(ByRef Template As AppointmentSlotTemplate)
        With Template
            .ID = Me.ID
            .IsEnabled = Me.IsEnabled
            .Clinic = Me.Clinic
            .ClinicID = Me.ClinicID
            .Name = Me.Name
            .Description = Me.Description
            .IsNumberTemplate = Me.IsNumberTemplate
            .CanBeBookedOnline = Me.CanBeBookedOnline
            .CanHandleHighRisk = Me.CanHandleHighRisk
            .AppointmentTemplateDurationType = Me.AppointmentTemplateDurationType
            .AppointmentTemplateDurationTypeID = Me.AppointmentTemplateDurationTypeID
            ' Reading Me.WICStaff may trigger the lazy load, and the target's setter then takes
            ' that object's ID; with no staff both ID and object end up Nothing.
            .WICStaff = Me.WICStaff
            .GenericStaffRole = Me.GenericStaffRole
            'Deep clone of time slot list
            Dim TimeSlotList As New List(Of AppointmentSlotTemplateTimeSlot)
            For Each sourceTimeSlot In Me.TimeSlots
                Dim newTimeSlot As New AppointmentSlotTemplateTimeSlot
                ' Each slot copy is given the target as its parent, and assigning the list below
                ' sets that back-reference again, so no copied slot points at the source.
                sourceTimeSlot.CopyValuesTo(newTimeSlot, Template)
                TimeSlotList.Add(newTimeSlot)
            Next
            .TimeSlots = TimeSlotList
        End With
    End Sub

End Class
