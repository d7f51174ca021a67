' Two data-contract models for clinic opening rules. ClinicDefaultWorkingDay holds a working flag
' for each weekday plus WeekStartsOn for one clinic, and saves itself through the appointment data
' service. ClinicHoursTemplate extends the template base with a list of time slots, which are
' edited in memory and saved with the template in one AddOrUpdate call.
Imports System.Runtime.Serialization

<Serializable()>
<DataContract()>
Public Class ClinicDefaultWorkingDay
    Inherits ModelBase

#Region " Persisted Properties "

    <DataMember()>
    Public Property ClinicID As Integer

    <DataMember()>
    Public Property IsWorkingMonday As Boolean

    <DataMember()>
    Public Property IsWorkingTuesday As Boolean

    <DataMember()>
    Public Property IsWorkingWednesday As Boolean

    <DataMember()>
    Public Property IsWorkingThursday As Boolean

    <DataMember()>
    Public Property IsWorkingFriday As Boolean

    <DataMember()>
    Public Property IsWorkingSaturday As Boolean

    <DataMember()>
    Public Property IsWorkingSunday As Boolean

    <DataMember()>
    Public Property WeekStartsOn As Integer


#End Region

#Region " Methods - Public Update Delete "

    Public Function AddOrUpdateClinicDefaultWorkingDay() As Integer

        ' Passes the whole object to the data service and returns that service's integer result
        ' unchanged.
        Return DataServicesFactory.GetAppointmentDataService.AddOrUpdateClinicDefaultWorkingDay(Me)

    End Function

#End Region


End Class

<DataContract()>
Public Class ClinicHoursTemplate
    Inherits AppointmentTemplateBase

#Region " Persisted Properties "

    Private m_ClinicHoursTemplateTimeSlots As List(Of ClinicHoursTemplateTimeSlot)
    <DataMember()>
    Public Property ClinicHoursTemplateTimeSlots As List(Of ClinicHoursTemplateTimeSlot)
        Get
            ' Created on first read, so callers can add slots without a null check.
            If m_ClinicHoursTemplateTimeSlots Is Nothing Then m_ClinicHoursTemplateTimeSlots = New List(Of ClinicHoursTemplateTimeSlot)()
            Return m_ClinicHoursTemplateTimeSlots
        End Get
        Set(value As List(Of ClinicHoursTemplateTimeSlot))
            m_ClinicHoursTemplateTimeSlots = value
        End Set
    End Property

#End Region

#Region " Methods - Public Update Delete "

    Public Sub AddClinicHoursTemplateTimeSlots(ByVal timeslots As List(Of ClinicHoursTemplateTimeSlot))

        ' Goes through the property so the list exists before appending. Slots are added as given,
        ' duplicates included.
        ClinicHoursTemplateTimeSlots.AddRange(timeslots)

    End Sub

    Private Sub DeleteClinicHoursTemplateTimeSlots(ByVal timeslots As List(Of ClinicHoursTemplateTimeSlot))

        ' Removes every held slot whose ID equals any ID in the given list. Slots are matched by
        ' ID, not by reference.
        m_ClinicHoursTemplateTimeSlots.RemoveAll(Function(slot) timeslots.Any(Function(item) item.ID = slot.ID))

    End Sub

    Public Function LoadCurrentClinicHoursTemplateTimeSlots() As List(Of ClinicHoursTemplateTimeSlot)

        ' Reads the slots stored for this template's ID without replacing the in-memory list.
        Return DataServicesFactory.GetAppointmentDataService.GetClinicHoursTemplateTimeSlotsByTemplateID(ID)

    End Function

    Public Function AddOrUpdateClinicHoursTemplate(ByRef timeslotIDs As List(Of Integer)) As Integer

        ' ByRef lets the data service replace the caller's list reference as well as its contents.
        Return DataServicesFactory.GetAppointmentDataService.AddOrUpdateClinicHoursTemplate(Me, timeslotIDs)

    End Function

#End Region

End Class
