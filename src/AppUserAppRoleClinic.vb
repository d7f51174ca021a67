' Links an application user to a role at a clinic, with optional state-agency, local-agency and
' clinic IDs. Shared helpers read, save and delete these links through the security data service.
' The object properties (AppUser, AppRole, Clinic) and the ID properties are separate members, and
' nothing here keeps them in sync, so callers fill whichever the service expects. The listing
' helpers filter by clinic, local agency, user system ID or app user ID.
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports Tormevo.Web.Common.DataServices

<DataContract>
Public Class AppUserAppRoleClinic
    Inherits ModelBase
    Public Sub New()
    End Sub

    <DataMember()>
    Public Property AppUser As AppUser
    <DataMember()>
    Public Property AppRole As AppRole
    <DataMember()>
    Public Property Clinic As Clinic
    <DataMember()>
    Public Property StateAgencyID As Integer?
    <DataMember()>
    Public Property LocalAgencyID As Integer?
    <DataMember()>
    Public Property ClinicID As Integer?
    <DataMember()>
    Public Property AppRoleID As Integer
    <DataMember()>
    Public Property AppUserID As Integer

    Private m_FTE As Decimal?

    <DataMember()>
    Public Property FTE As Decimal?
        Get
            ' Each read sends the stored value through Double and writes the result back into the
            ' field. Its precision is therefore limited to Double, and trailing zeros drop, so
            ' 1.50 comes back as 1.5.
            If m_FTE.HasValue Then
                m_FTE = CDec(Convert.ToDouble(m_FTE.Value))
            End If
            Return Me.m_FTE
        End Get
        Set(value As Decimal?)
            Me.m_FTE = value
        End Set
    End Property

    Public Shared Function GetAppUserAppRoleClinicsByClinic(ClinicID As Integer) As List(Of AppUserAppRoleClinic)
        ' ToList copies the service result into a List to match the declared return type. The
        ' user-system-ID lookup below instead returns the service's IList as is.
        Return DataServicesFactory.GetSecurityDataservice.GetAppUserAppRoleClinicsByClinic(ClinicID).ToList
    End Function

    Public Shared Function GetAppUserAppRoleClinicsByLocalAgency(LocalAgencyID As Integer) As List(Of AppUserAppRoleClinic)
        Return DataServicesFactory.GetSecurityDataservice.GetAppUserAppRoleClinicsByLocalAgency(LocalAgencyID).ToList
    End Function

    Public Shared Function GetAppUserAppRoleClinicsByUserSystemID(ByVal UserSystemID As Integer) As IList(Of AppUserAppRoleClinic)
        Return DataServicesFactory.GetSecurityDataservice.GetAppUserAppRoleClinicsByUserSystemID(UserSystemID)
    End Function

    Public Shared Function DeleteAppUserAppRoleClinics(ByVal AppUserAppRoleClinics As List(Of AppUserAppRoleClinic)) As Boolean
        Return DataServicesFactory.GetSecurityDataservice.DeleteAppUserAppRoleClinics(AppUserAppRoleClinics)
    End Function

    Public Shared Function SaveOrUpdateAppUserAppRoleClinics(ByVal AppUserAppRoleClinics As List(Of AppUserAppRoleClinic)) As List(Of Integer)
        Return DataServicesFactory.GetSecurityDataservice.SaveOrUpdateAppUserAppRoleClinics(AppUserAppRoleClinics)
    End Function

    Public Shared Function GetAllAppUserAppRoleClinicByAppUserID(ByVal AppUserID As Integer) As List(Of AppUserAppRoleClinic)
        Return DataServicesFactory.GetSecurityDataservice.GetAllAppUserAppRoleClinicByAppUserID(AppUserID)
    End Function

    Public Shared Function DeleteAppUserAppRoleClinicsForRoleManagement(ByVal AppUserAppRoleClinics As List(Of AppUserAppRoleClinic)) As Boolean
        Return DataServicesFactory.GetSecurityDataservice.DeleteAppUserAppRoleClinicsForRoleManagement(AppUserAppRoleClinics)
    End Function

End Class
