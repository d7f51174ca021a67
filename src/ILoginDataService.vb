' Declares the WCF operations a client calls to sign in: authenticating or looking up a user,
' resolving user type, logging login history, and reading server identity, time and configuration
' flags. Several operations also return results through ByRef parameters, which WCF carries back
' in the reply.
Imports Tormevo.Common.Logging
Imports System.ServiceModel
''' <summary>
''' Clients built against this namespace stop matching the contract if it changes.
''' </summary>
<ServiceContract(Namespace:="www.fns.usda.gov/WIC/Tormevo")> 'Namespace is to identify the service 
Public Interface ILoginDataService
    Inherits Common.WebServices.IServiceContract
 
#Region "Login"
    ''' <summary>
    ''' The Boolean reports success; the user type itself comes back through AppUserTypeID.
    ''' </summary>
    <OperationContract()>
    Function GetAppUserTypeByUserName(UserName As String, ByRef AppUserTypeID As Integer) As Boolean

    <OperationContract()>
    Function GetAssociatedUserLocationStatus(UserID As Integer) As AssociatedLocationStatus
    <OperationContract()>
    Function UpdateAppUserLoginHistory(UserID As Integer, NavPageID As Integer, IsSuccessFul As Boolean) As Boolean

    <OperationContract()>
    Function GetIPAddress() As System.Net.IPAddress
    <OperationContract()>
    Function IsDisconnectedHub() As Boolean
    <OperationContract()>
    Function GetSystemConfiguration() As String
    <OperationContract()>
    Function IsForcePaymentsMultipleChecks() As Boolean
#End Region
    <OperationContract()>
    Function GetServerName() As String
    <OperationContract()>
    Function GetClientType(machineName As String) As ClientTypeEnum
    <OperationContract()>
    Function GetServerTime() As Date
    <OperationContract()>
    Function GetServerID() As Integer
    ''' <summary>
    ''' Besides the returned user, the outcome code, clinic status, security settings and
    ''' external-authentication result come back through ByRef parameters.
    ''' </summary>
    <OperationContract()>
    Function AuthenticateUser(UserName As String, Password As String, ByRef ReturnStatus As AppUser.ReturnCode, ByRef ClinicStatus As AssociatedLocationStatus, ByRef Security As SecurityConfiguration, ByRef IsExternallyAutheticated As Boolean, ByRef ExternalAutheticationResponseMessage As String) As AppUser
    <OperationContract()>
    Function LookupUser(GUID As String, EmailAddress As String, FirstName As String, LastName As String, ByRef ReturnStatus As AppUser.ReturnCode, ByRef Security As SecurityConfiguration) As AppUser
End Interface
