' WCF contract for clinic syncing: callers read a clinic's check-out info, check clinics out or
' back in by machine name and user, test the connection, find a clinic's local agency, ask whether
' a machine was force-checked-in, and fetch a string-keyed map of integer maximum row sizes.
Imports System.ServiceModel
Imports Tormevo.Common.WebServices

<ServiceContract([Namespace]:="www.fns.usda.gov/WIC/Tormevo")>
Public Interface IDataSyncDataService
    Inherits IServiceContract

    <OperationContract>
    Function GetCheckOutInfo(ByVal ClinicID As Integer) As DataSyncCheckOutInfo

    <OperationContract>
    Sub CheckOutClinics(ByVal MachineName As String, ByVal AppUserID As Integer, ByVal ClinicIDs As List(Of Integer))

    <OperationContract>
    Sub CheckInClinic(ByVal n_MachineName As String, ByVal n_AppUserID As Integer, ByVal n_ClinicIDs As List(Of Integer))

    <OperationContract>
    Function CanConnect() As String

    <OperationContract>
    Function GetLocalAgencyIDOfClinic(ByVal ClinicID As Integer) As Integer

    <OperationContract>
    Function CheckIfMachineWasForceCheckedIn(ByVal machineName As String) As Boolean

    <OperationContract>
    Function GetAllTableMaxRowSize() As Dictionary(Of String, Integer)
End Interface
