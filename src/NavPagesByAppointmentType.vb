' Serializable row saying whether a navigation page is selected for an appointment type. It has
' shared helpers that load and save these rows through the security data service.
Imports Tormevo.Web.Common.Security
Imports System.Runtime.Serialization

<DataContract()>
Public Class NavPagesByAppointmentType

    <DataMember()>
    Public Property NavPageID As Integer

    <DataMember()>
    Public Property NavPageName As String

    <DataMember()>
    Public Property Selected As Boolean

    ''' <summary>
    ''' Loading and saving both pass through to the security data service, the save sending the
    ''' whole list with the appointment type ID.
    ''' </summary>
    Public Shared Function GetNavPages(appointmentTypeID As Integer) As List(Of NavPagesByAppointmentType)
        Return DataServicesFactory.GetSecurityDataservice().GetNavPagesByAppointmentType(appointmentTypeID)
    End Function

    Public Shared Sub SaveNavPages(appointmentTypeID As Integer, pages As List(Of NavPagesByAppointmentType))
        DataServicesFactory.GetSecurityDataservice().SaveAppointmentTypesByClinicRoom(appointmentTypeID, pages)
    End Sub
End Class
