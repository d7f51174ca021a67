' Model for a request to cancel an appointment, with the family, the individual, the request time
' and a completion flag. The Individual, AppointmentType, AppointmentMadeType and ClinicID
' properties all read through Appointment. Appointment loads the record from AppointmentModule by
' AppointmentID on first access and keeps it in m_Appointment.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.ComponentModel
Imports Tormevo.Framework.Utility
Imports Tormevo.Framework.Logging


Public Class TelehealthApptCancel
    Inherits ModelBase

    Public Property FamilyID As Integer
    Public Property IndividualID As Integer
    Public Property AppointmentID As Integer
    Public Property CancelReqDateTime As DateTime
    Public Property IsCompleted As Boolean
    ''' <summary>
    ''' Cache behind Appointment. It is filled only by a lookup that returns a value, so a lookup
    ''' that returns Nothing runs again on the next access.
    ''' </summary>
    Private m_Appointment As Appointment
    Public ReadOnly Property Individual As Individual
        Get
            Return Me.Appointment.Individual
        End Get
    End Property
    Public ReadOnly Property Appointment As Appointment
        Get
            If (m_Appointment Is Nothing) Then
                ' An ID of zero or less skips the lookup and leaves Appointment as Nothing.
                If AppointmentID > 0 Then
                    m_Appointment = AppointmentModule.GetAppointmentByID(AppointmentID)
                End If
            End If

            Return m_Appointment

        End Get
    End Property

    Public ReadOnly Property AppointmentType As AppointmentType
        Get
            Return Me.Appointment.AppointmentType
        End Get
    End Property
    Public ReadOnly Property AppointmentMadeType As AppointmentMadeType
        Get
            Return Me.Appointment.AppointmentMadeType
        End Get
    End Property

    Public ReadOnly Property ClinicID As Integer
        Get
            Return Me.Appointment.ClinicID
        End Get
    End Property

End Class
