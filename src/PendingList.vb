' Records one appointment's place on a clinic's pending list, with a status, lookup IDs for the
' add, removal, override and clear reasons, and when and by whom it was removed or overridden. The
' Appointment setter keeps AppointmentID in step. The save, load and delete methods hand their
' arguments straight to the appointment data service from DataServicesFactory, with no exception
' handling here, so service errors reach the caller.
Imports System.Runtime.Serialization

<DataContract()>
Public Class PendingList
    Inherits ModelBase

    Private m_Appointment As Appointment

    <DataMember>
    Public Property AppointmentID As Integer
    <DataMember>
    Public Property DateAdded As Date
    <DataMember()>
    Public Property ctPendingListStatusID As Integer?
    <DataMember()>
    Public Property Comments As String
    <DataMember()>
    Public Property lkPendingListRemovedReasonID As Integer?
    <DataMember()>
    Public Property RemovedDate As Date?
    <DataMember()>
    Public Property RemovedByID As Integer?
    <DataMember()>
    Public Property lkPendingListOverrideReasonID As Integer?
    <DataMember()>
    Public Property OverrideDate As Date?
    <DataMember()>
    Public Property OverridedByID As Integer?
    <DataMember()>
    Public Property lkPendingListAddedReasonID As Integer?
    <DataMember()>
    Public Property lkPendingListClearReasonID As Integer?
    ''' <summary>
    ''' The appointment object is serialized alongside its ID; setting AppointmentID directly does
    ''' not update or clear this object.
    ''' </summary>
    <DataMember()>
    Public Property Appointment As Appointment
        Get
            Return m_Appointment
        End Get
        Set(value As Appointment)

            m_Appointment = value
            ' Nothing resets AppointmentID to 0 rather than leaving the previous appointment's ID.
            If value IsNot Nothing Then
                AppointmentID = value.ID
            Else
                AppointmentID = 0
            End If

        End Set
    End Property
    ''' <summary>
    ''' Saves the argument, not this instance, and returns the service's integer result.
    ''' </summary>
    Public Function AddOrUpdateToPendingList(PendingList As PendingList) As Integer
        Return DataServicesFactory.GetAppointmentDataService.AddOrUpdateToPendingList(PendingList)
    End Function
    ''' <summary>
    ''' Shared, so no instance is needed; returns whatever list the service gives for the clinic ID.
    ''' </summary>
    Public Shared Function GetPendingList(ClinicID As Integer) As List(Of PendingList)
        Return DataServicesFactory.GetAppointmentDataService.GetPendingList(ClinicID)
    End Function
    Public Function SavePendingListOutofOrderSelection(PendingList As PendingList) As Boolean
        Return DataServicesFactory.GetAppointmentDataService.SavePendingListOutofOrderSelection(PendingList)
    End Function
    ''' <summary>
    ''' Passes the whole list to the service in one call and returns its Boolean result.
    ''' </summary>
    Public Shared Function DeletePendingList(PendingList As List(Of PendingList)) As Boolean
        Return DataServicesFactory.GetAppointmentDataService.DeletePendingList(PendingList)
    End Function
End Class
