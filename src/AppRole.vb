' Represents an application role that is serialized as a data contract and hands all persistence
' to the security data service, which it gets from DataServicesFactory on every call. Instance
' methods act on the role's own ID, or on the whole object when saving. Shared methods query
' across roles. The ID inherited from ModelBase must therefore be set before the instance methods
' are used.
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports Tormevo.Web.Model
Imports Tormevo.Web.Common.DataServices
Imports Tormevo.Framework.Data.Dispatcher

<DataContract(), System.Serializable()>
Public Class AppRole
    Inherits ModelBase

    Public Sub New()
    End Sub

    <System.Runtime.Serialization.DataMember()>
    Public Property Name As String

    <System.Runtime.Serialization.DataMember()>
    Public Property IsActive As Boolean

    <System.Runtime.Serialization.DataMember()>
    Public Property IsStateRole As Boolean

    Public Function GetAllAppPermissionsAccessLevelsForAppRole() As List(Of AppRoleAppPermissionAccessLevel)
        Return DataServicesFactory.GetSecurityDataservice.GetAllAppPermissionsAccessLevelsForAppRole(Me.ID)
    End Function

    ''' <summary>
    ''' Sends this role and its permission and access-level list to the service in one call, and
    ''' returns the service's Integer result unchanged.
    ''' </summary>
    Public Function AddOrUpdateRoleDetails(PermissionAndAccessLevelDetails As List(Of AppRoleAppPermissionAccessLevel)) As Integer
        Return DataServicesFactory.GetSecurityDataservice.AddOrUpdateRoleDetails(Me, PermissionAndAccessLevelDetails)
    End Function

    Public Function DeleteAppRole() As Boolean
        Return DataServicesFactory.GetSecurityDataservice.DeleteAppRole(Me.ID)
    End Function

    Public Shared Function GetAllAppRoles() As List(Of AppRole)
        Return DataServicesFactory.GetSecurityDataservice.GetAppRoles
    End Function

    Public Shared Function IsRoleNameDuplicate(RoleID As Integer, RoleName As String) As Boolean
        Return DataServicesFactory.GetSecurityDataservice.IsRoleNameDuplicate(RoleID, RoleName)
    End Function

End Class
