' Loads four authentication settings as strings from the security data service the first time any
' of them is read, and exposes each as a Boolean. The four module fields are shared state, and
' InitializeAuthentication fills all of them in one call through ByRef arguments. The remaining
' functions pass straight through to a security data service taken fresh from DataServicesFactory
' on every call.
Option Strict On
Option Explicit On

Imports System.Collections.Generic
Imports Tormevo.Utilities.Services.Factories

Public Module SecurityModule

    ''' <summary>
    ''' Each field holds the raw setting string. Nothing or empty makes the matching property reload
    ''' all four settings on its next read.
    ''' </summary>
    Private m_AllowExternalStaffProfileUpdate As String = Nothing
    Private m_ExternalSystemProvidesGUID As String = Nothing
    Private m_NonStaffAuthenticateExternal As String = Nothing
    Private m_PerformExternalAuthentication As String = Nothing

    Public ReadOnly Property AllowExternalStaffProfileUpdate As Boolean
        Get
            ' The reload check also fires on an empty string. A setting stored as empty is fetched
            ' again on every read, and each reload overwrites all four fields.
            If String.IsNullOrEmpty(m_AllowExternalStaffProfileUpdate) Then InitializeAuthentication()
            ' Only "y", in either case, counts as true, so "yes", "1" or "Y " all give False.
            Return Not String.IsNullOrEmpty(m_AllowExternalStaffProfileUpdate) AndAlso m_AllowExternalStaffProfileUpdate.ToLower() = "y"
        End Get
    End Property

    Public ReadOnly Property ExternalSystemProvidesGUID As Boolean
        Get
            If String.IsNullOrEmpty(m_ExternalSystemProvidesGUID) Then InitializeAuthentication()
            Return Not String.IsNullOrEmpty(m_ExternalSystemProvidesGUID) AndAlso m_ExternalSystemProvidesGUID.ToLower() = "y"
        End Get
    End Property

    Public ReadOnly Property NonStaffAuthenticateExternal As Boolean
        Get
            If String.IsNullOrEmpty(m_NonStaffAuthenticateExternal) Then InitializeAuthentication()
            Return Not String.IsNullOrEmpty(m_NonStaffAuthenticateExternal) AndAlso m_NonStaffAuthenticateExternal.ToLower() = "y"
        End Get
    End Property

    Public ReadOnly Property PerformExternalAuthentication As Boolean
        Get
            If String.IsNullOrEmpty(m_PerformExternalAuthentication) Then InitializeAuthentication()
            Return Not String.IsNullOrEmpty(m_PerformExternalAuthentication) AndAlso m_PerformExternalAuthentication.ToLower() = "y"
        End Get
    End Property

    Public Function GetAppRoles() As IList(Of AppRole)
        ' No service instance is kept between calls; each function asks the factory again.
        Dim SecurityDataService As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
        Return SecurityDataService.GetAppRoles()
    End Function

    Public Function GetAppRolesByClinicID(ByVal ClinicID As Int32) As IList(Of AppRole)
        Dim SecurityDataService As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
        Return SecurityDataService.GetAppRolesByClinicID(ClinicID)
    End Function

    Public Function GetAppRolesByLocalAgencyID(ByVal LocalAgencyID As Int32) As IList(Of AppRole)
        Dim SecurityDataService As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
        Return SecurityDataService.GetAppRolesByLocalAgencyID(LocalAgencyID)
    End Function

    Public Function GetAppRolesByStateID(ByVal StateID As Int32) As IList(Of AppRole)
        Dim SecurityDataService As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
        Return SecurityDataService.GetAppRolesByStateID(StateID)
    End Function

    ''' <summary>
    ''' The four settings come back through the ByRef arguments. The Boolean result is the data
    ''' service's own result, passed through unchanged.
    ''' </summary>
    Public Function GetAuthenticationConfigurationValues(ByRef PerformExternalAuthentication As String, ByRef NonStaffAuthenticateExternal As String, ByRef AllowExternalStaffProfileUpdate As String, ByRef ExternalSystemProvidesGUID As String) As Boolean
        Return DataServicesFactory.GetSecurityDataservice().GetAuthenticationConfigurationValues(PerformExternalAuthentication, NonStaffAuthenticateExternal, AllowExternalStaffProfileUpdate, ExternalSystemProvidesGUID)
    End Function

    Public Function GetAllAppPermissionsByParentCode(ByVal AppPermissionCode As Integer) As IList(Of AppPermission)
        Dim SecurityDataService As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
        Return SecurityDataService.GetAllAppPermissionsByParentCode(AppPermissionCode)
    End Function

    Private Sub InitializeAuthentication()
        ' Passing the module fields ByRef lets the data service write into them directly. The
        ' Boolean result is discarded, so any setting left empty is read as False.
        GetAuthenticationConfigurationValues(m_PerformExternalAuthentication, _
                                                         m_NonStaffAuthenticateExternal, _
                                                         m_AllowExternalStaffProfileUpdate, _
                                                         m_ExternalSystemProvidesGUID)
    End Sub

End Module
