' AppointmentICSExport carries one appointment prepared for calendar export: dates, location,
' subject, reminder settings, attendees and organizer, with start and end times held on a lazily
' created NullableTimespanBase. GetAppointmentsForExport fetches these records from the
' appointment data service by export type, clinic, optional staff and date range. GetCalanderEvent
' then maps each one to an ICSCalendar holding a single ICSEvent with an alarm and attendee list.
' Properties without DataMember stay out of data-contract serialization.
Imports System.Runtime.Serialization
Imports Tormevo.Framework
Imports Tormevo.Framework.AppointmentExport
Imports System.Collections.Generic
<DataContract()> Public Class AppointmentICSExport
    Inherits EventBase


    ''' <summary>
    ''' returns the appointments to export
    ''' </summary>
    Public Shared Function GetAppointmentsForExport(aptExportType As Integer, clinicId As Integer, staffId As Integer?, dateStart As Date, dateEnd As Date) As List(Of AppointmentICSExport)
        Return DataServicesFactory.GetAppointmentDataService().GetAppointmentsForExport(aptExportType, clinicId, staffId, dateStart, dateEnd)
    End Function

    ''' <summary>
    ''' Builds one event. The alarm takes the subject and ReminderBeforeTime (15 minutes unless
    ''' changed). The stamp is the start date, or the current time when none is set. IsReminderOn,
    ''' ReminderDate, AllDayEvent and EndDate are not consulted.
    ''' </summary>
    Public Shared Function GetCalanderEvent(appointment As AppointmentICSExport) As ICSCalendar
        Dim ICSCalEvent As New ICSCalendar

        ICSCalEvent.CalEvent = New ICSEvent

        '' Alarm
        ICSCalEvent.CalEvent.Alarm = New ICSAlarm With {
            .Description = appointment.Subject,
            .TriggerBeforeInMinutes = appointment.ReminderBeforeTime
        }
        '' date stamp
        If Not appointment.StartDate.HasValue Then

            ICSCalEvent.CalEvent.DateTimeStamp = TormevoDateTime.Now
        Else
            ICSCalEvent.CalEvent.DateTimeStamp = appointment.StartDate.Value
        End If
        '' location
        ICSCalEvent.CalEvent.Location = appointment.Location

        ' Value throws InvalidOperationException when a time is missing, so every exported
        ' appointment needs both StartTime and EndTime.
        ICSCalEvent.CalEvent.EndTime = appointment.EndTime.Value
        ICSCalEvent.CalEvent.StartTime = appointment.StartTime.Value
        '' subject
        ICSCalEvent.CalEvent.Summary = appointment.Subject
        ' Created before filling, so the event always has a non-null, possibly empty, attendee
        ' list.
        ICSCalEvent.CalEvent.Attendees = New List(Of ICSAttendee)
        If Not appointment.Attendees Is Nothing Then
            For Each att In appointment.Attendees
                ICSCalEvent.CalEvent.Attendees.Add(GetIcsAttendee(att))
            Next
        End If
        '' adding organizer also as attendee
        If Not appointment.Organizer Is Nothing Then
            ' The organizer goes after the other attendees with no duplicate check, so an
            ' organizer who is also in Attendees appears twice.
            ICSCalEvent.CalEvent.Attendees.Add(GetIcsAttendee(appointment.Organizer))
        End If

        Return ICSCalEvent
    End Function

    ''' <summary>
    ''' Only mail address, name and role are carried into the ICS form.
    ''' </summary>
    Private Shared Function GetIcsAttendee(att As AppointmentAttendee) As ICSAttendee
        Return New ICSAttendee With
        {
            .MailId = att.MailId,
            .Name = att.Name,
            .Role = att.Role
        }

    End Function
    <DataMember> Public Property StartDate As Nullable(Of Date)
    <DataMember> Public Property EndDate As Nullable(Of Date)
    <DataMember> Public Property Location As String
    <DataMember> Public Property Subject As String
    <DataMember> Public Property ReminderDate As Nullable(Of Date)
    ''' <summary>
    ''' These defaults (15-minute reminder, on, not all-day) apply to every new instance, including
    ''' copies.
    ''' </summary>
    <DataMember> Public Property ReminderBeforeTime As Integer = 15
    <DataMember> Public Property AllDayEvent As Boolean = False

    <DataMember> Public Property IsReminderOn As Boolean = True

    <DataMember> Public Property Attendees As List(Of AppointmentAttendee)
    <DataMember> Public Property Organizer As AppointmentAttendee

    Public Property AppType As Integer
    Public Property IndividualId As Integer?
    Public Property StaffId As Integer?
    Public Property GenericStaffRoleId As Integer?
    Public Property ClinicId As Integer

    Public Property NutritionEducationClassId As Integer?
    Public Property QNutritionEducationAttendeeIds As List(Of Integer)
    Public Property LNutritionEducationAttendeeIds As List(Of Integer)


    ''' <summary>
    ''' Both time properties read and write through NullableTimespanBaseObject, whose getter creates
    ''' the holder on first use, so neither meets a null holder.
    ''' </summary>
    Public Property StartTime As TimeSpan?
        Get
            Return NullableTimespanBaseObject.StartTime

        End Get
        Set(value As TimeSpan?)
            NullableTimespanBaseObject.StartTime = value
        End Set
    End Property
    Public Property EndTime As TimeSpan?
        Get
            Return NullableTimespanBaseObject.EndTime
        End Get
        Set(value As TimeSpan?)
            NullableTimespanBaseObject.EndTime = value
        End Set
    End Property

    Private m_NullableTimespanBaseObject As NullableTimespanBase

    ''' <summary>
    ''' This holder, not StartTime or EndTime, is the serialized member for the times. The lazy
    ''' getter also covers deserialization, which does not run constructors.
    ''' </summary>
    <DataMember> Public Property NullableTimespanBaseObject As NullableTimespanBase
        Get
            If m_NullableTimespanBaseObject Is Nothing Then
                m_NullableTimespanBaseObject = New NullableTimespanBase
            End If
            Return m_NullableTimespanBaseObject
        End Get
        Set(value As NullableTimespanBase)
            m_NullableTimespanBaseObject = value
        End Set
    End Property

    Sub New()
        ' Constructor for AppointmentICSExport.
    End Sub
    ''' <summary>
    ''' Copies dates, times, location and subject only. Attendees, organizer and IDs stay unset, and
    ''' reminder settings keep their defaults. Times pass through the StartTime and EndTime setters,
    ''' so the copy gets its own holder.
    ''' </summary>
    Public Sub New(ByVal Appointment As AppointmentICSExport)
        Me.StartDate = Appointment.StartDate
        Me.EndDate = Appointment.EndDate
        Me.StartTime = Appointment.StartTime
        Me.EndTime = Appointment.EndTime
        Me.Location = Appointment.Location
        Me.Subject = Appointment.Subject
    End Sub

End Class
