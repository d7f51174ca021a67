' Stores one user's display and unit preferences, keyed by AppUserID. Loading and saving both go
' through the security data service from DataServicesFactory. GetCurrentUsersSettings reads the
' logged-in user's settings. AddSettingsForNewUser builds a default record and hands it to
' SaveAppUserSettings, which passes any list to AddOrUpdateAppUserSettings.
Imports System.Runtime.Serialization

<DataContract()>
Public Class AppUserSetting
    Inherits ModelBase


    <DataMember()>
    Public Property AppUserID() As Integer
        Get
            Return m_AppUserID
        End Get
        Set(ByVal value As Integer)
            m_AppUserID = value
        End Set
    End Property
    Private m_AppUserID As Integer

    <DataMember()>
    Public Property ctColorSchemeID() As Integer
        Get
            Return m_ctColorSchemeID
        End Get
        Set(ByVal value As Integer)
            m_ctColorSchemeID = value
        End Set
    End Property
    Private m_ctColorSchemeID As Integer

    <DataMember()>
    Public Property IsMetricUnits() As Boolean
        Get
            Return m_IsMetricUnits
        End Get
        Set(ByVal value As Boolean)
            m_IsMetricUnits = value
        End Set
    End Property
    Private m_IsMetricUnits As Boolean

    <DataMember()>
    Public Property ShowTooltips() As Boolean
        Get
            Return m_ShowTooltips
        End Get
        Set(ByVal value As Boolean)
            m_ShowTooltips = value
        End Set
    End Property
    Private m_ShowTooltips As Boolean

    ''' <summary>
    ''' EmitDefaultValue False leaves this navigation reference out of serialized output when it is
    ''' Nothing, so the record then carries only ctColorSchemeID.
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property ctColorScheme() As ctColorScheme
        Get
            Return _ctColorScheme
        End Get
        Set(ByVal value As ctColorScheme)
            _ctColorScheme = value
        End Set
    End Property
    Private _ctColorScheme As ctColorScheme


    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property AppUser() As AppUser
        Get
            Return _AppUser
        End Get
        Set(ByVal value As AppUser)
            _AppUser = value
        End Set
    End Property
    Private _AppUser As AppUser

    ''' <summary>
    ''' Has no DataMember attribute, so it is not part of the data contract and does not serialize
    ''' with the other settings.
    ''' </summary>
    Public Property InventoryAuditShowCalcuatedValues() As Boolean
        Get
            Return m_InventoryAuditShowCalcuatedValues
        End Get
        Set(ByVal value As Boolean)
            m_InventoryAuditShowCalcuatedValues = value
        End Set
    End Property
    ''' <summary>
    ''' Starts as True, so every new instance has it on, including the one built in
    ''' AddSettingsForNewUser.
    ''' </summary>
    Private m_InventoryAuditShowCalcuatedValues As Boolean = True


    Public Shared Function GetCurrentUsersSettings() As AppUserSetting

        Return DataServicesFactory.GetSecurityDataservice.GetAppUserSettingsForLoggedInUser

    End Function

    Public Shared Sub AddSettingsForNewUser(AppUserID As Integer)
        Dim Settings As New AppUserSetting
        Settings.AppUserID = AppUserID
        ' Each new user gets scheme ID 1, with metric units and tooltips off.
        Settings.ctColorSchemeID = 1
        Settings.IsMetricUnits = False
        Settings.ShowTooltips = False

        ' Wrapped in a one-element array because SaveAppUserSettings takes an IList, so single and
        ' bulk saves share one path.
        SaveAppUserSettings(New AppUserSetting() {Settings})

    End Sub

    Public Shared Sub SaveAppUserSettings(ByVal Settings As IList(Of AppUserSetting))

        DataServicesFactory.GetSecurityDataservice.AddOrUpdateAppUserSettings(Settings)

    End Sub

End Class
