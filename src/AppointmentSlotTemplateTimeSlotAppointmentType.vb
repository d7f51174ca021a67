' Links a slot-template timeslot to one appointment type and is serialized as the two IDs only;
' the object references are set or resolved locally. Assigning either reference copies its ID into
' the matching ID field, and assigning Nothing leaves that ID untouched.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Runtime.Serialization


<DataContract()> _
Public Class AppointmentSlotTemplateTimeSlotAppointmentType : Inherits ModelBase


#Region "Fields"
	Private m_AppointmentSlotTemplateTimeSlotID As Integer
	Private m_AppointmentTypeID As Integer
	Private m_TimeSlot As AppointmentSlotTemplateTimeSlot
	Private m_AppointmentType As AppointmentType

#End Region

#Region "Properties"
	<DataMember()> _
	Public Property AppointmentSlotTemplateTimeSlotID() As Integer
		Get
			Return m_AppointmentSlotTemplateTimeSlotID
		End Get
		Set(ByVal value As Integer)
			m_AppointmentSlotTemplateTimeSlotID = value
		End Set
	End Property

	<DataMember()> _
	Public Property AppointmentTypeID() As Integer
		Get
			Return m_AppointmentTypeID
		End Get
		Set(ByVal value As Integer)
			m_AppointmentTypeID = value
		End Set
	End Property

	Public Property TimeSlot() As AppointmentSlotTemplateTimeSlot
		Get
			Return m_TimeSlot
		End Get
		Set(ByVal Value As AppointmentSlotTemplateTimeSlot)
			m_TimeSlot = Value
               If m_TimeSlot IsNot Nothing Then _
				m_AppointmentSlotTemplateTimeSlotID = m_TimeSlot.ID
		End Set
	End Property

	Public Property AppointmentType() As AppointmentType
		Get
               ' Loaded lazily once through AppointmentModule.GetAppointmentType and then cached.
               ' An ID of 0 or below yields Nothing, and changing AppointmentTypeID afterwards
               ' does not refresh the cached object.
               If m_AppointmentType Is Nothing AndAlso m_AppointmentTypeID > 0 Then _
				m_AppointmentType = AppointmentModule.GetAppointmentType(m_AppointmentTypeID)

               Return m_AppointmentType
           End Get
           Set(ByVal value As AppointmentType)
               m_AppointmentType = value
               If m_AppointmentType IsNot Nothing Then m_AppointmentTypeID = m_AppointmentType.ID
           End Set
       End Property

#End Region


   End Class
