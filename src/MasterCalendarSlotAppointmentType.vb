' Links a master calendar slot to an appointment type by ID, and both IDs are serialized. Each ID
' has a non-serialized object property whose setter copies the object's ID into the backing field.
' Only the appointment type is loaded on demand.
Imports System.Runtime.Serialization

<DataContract()>
Public Class MasterCalendarSlotAppointmentType

    Inherits ModelBase


#Region " Private property "


    Private m_MasterCalendarSlotID As Integer
    <DataMember()>
    Public Property MasterCalendarSlotID As Integer
        Get
            Return m_MasterCalendarSlotID
        End Get
        Set(value As Integer)
            m_MasterCalendarSlotID = value
        End Set
    End Property

    Private m_AppointmentTypeID As Integer
    <DataMember()>
    Public Property AppointmentTypeID As Integer
        Get
            Return m_AppointmentTypeID
        End Get
        Set(value As Integer)
            m_AppointmentTypeID = value
        End Set
    End Property

#End Region

#Region " Properties - Other properties "

    Private m_MasterCalendarSlot As MasterCalendarSlot
    Public Property MasterCalendarSlot As MasterCalendarSlot
        Get
            Return m_MasterCalendarSlot
        End Get
        Set(value As MasterCalendarSlot)
            m_MasterCalendarSlot = value
            ' Writes the field directly, and assigning Nothing leaves the previous ID. The getter
            ' never loads a slot, so it stays Nothing until it is set.
            If m_MasterCalendarSlot IsNot Nothing Then m_MasterCalendarSlotID = m_MasterCalendarSlot.ID
        End Set
    End Property


    Private m_AppointmentType As AppointmentType
    Public Property AppointmentType As AppointmentType
        Get
            ' Fetched once from AppointmentModule when the ID is positive. It stays cached even if
            ' the ID later changes.
            If m_AppointmentType Is Nothing AndAlso m_AppointmentTypeID > 0 Then
                m_AppointmentType = AppointmentModule.GetAppointmentType(m_AppointmentTypeID)
            End If
            Return m_AppointmentType
        End Get
        Set(value As AppointmentType)
            m_AppointmentType = value
            If m_AppointmentType IsNot Nothing Then
                m_AppointmentTypeID = m_AppointmentType.ID
            End If
        End Set
    End Property

#End Region

End Class
