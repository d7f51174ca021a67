' Serializable row saying whether a navigation page is selected for a clinic room and whether it
' is in use. It has shared helpers that load and save these rows through the security data
' service.
Imports Tormevo.Web.Common.Security
Imports System.Runtime.Serialization

<DataContract()>
Public Class NavPagesByClinicRoom

    <DataMember()>
    Public Property NavPageID As Integer

    <DataMember()>
    Public Property NavPageName As String

    <DataMember()>
    Public Property Selected As Boolean

    <DataMember()>
    Public Property InUse As Boolean

    ''' <summary>
    ''' Both helpers pass straight through to the security data service, keyed by clinic room ID,
    ''' the save sending the whole list.
    ''' </summary>
    Public Shared Function GetNavPages(clinicRoomID As Integer) As List(Of NavPagesByClinicRoom)
        Return DataServicesFactory.GetSecurityDataservice().GetNavPagesByClinicRoom(clinicRoomID)
    End Function

    Public Shared Sub SaveNavPages(clinicRoomID As Integer, pages As List(Of NavPagesByClinicRoom))
        DataServicesFactory.GetSecurityDataservice().SaveNavPagesByClinicRoom(clinicRoomID, pages)
    End Sub
End Class
