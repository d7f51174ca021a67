' Declares a service contract that extends the shared IServiceContract. Its operations return
' versions per integer key, SQL scripts per integer key, a release source path, an application
' version string and a string from a connection check.
Imports System.ServiceModel
''' <summary>
'''  Contract for the VersioningDataService
''' </summary>
<ServiceContract(Namespace:="www.fns.usda.gov/WIC/Tormevo")>
Public Interface IVersioningDataService
    Inherits Tormevo.Common.WebServices.IServiceContract
#Region " VersioningDataService "

    <OperationContract()>
    Function GetStateDatabaseVersion() As Dictionary(Of Integer, String)

    <OperationContract()>
    Function OfflineCanConnnect() As String

    <OperationContract()>
    Function GetTormevoReleaseSourcePath() As String


    ''' <summary>
    ''' Unlike GetStateDatabaseVersion, each integer key maps to an array of strings rather than one
    ''' string.
    ''' </summary>
    <OperationContract()>
    Function GetStateDatabaseSqlScripts() As Dictionary(Of Integer, String())

    <OperationContract()>
    Function GetStateApplicationVersion() As String

#End Region

End Interface
