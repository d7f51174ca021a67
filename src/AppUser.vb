Imports System.Security.Cryptography
Imports System.Runtime.Serialization
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.Configuration

<Serializable()> <DataContract()> _
Partial Public Class AppUser
    Inherits ModelBase

#Region "Properties"

    ''' <summary>
    ''' Has no DataMember attribute, so the data contract serializer leaves it out, unlike
    ''' AppUserTypeID on the next line.
    ''' </summary>
    Public Overridable Property ctAppUserTypeID As Integer
    ''' <summary>
    ''' EmitDefaultValue:=False makes the serializer skip a member while it holds its type's
    ''' default. So 0, False and Nothing never appear in the payload, and a reader rebuilds them as
    ''' defaults. An AppUserTypeID of 0 therefore looks the same as an absent value.
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)> Public Overridable Property AppUserTypeID As Integer
    ''' <summary>
    ''' The nullable Default...ID values are the keys that DefaultStateAgency, DefaultLocalAgency
    ''' and DefaultClinic load from. Those navigation objects always follow whatever IDs are stored
    ''' here.
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)> Public Overridable Property PersonID As Integer?
    <DataMember(EmitDefaultValue:=False)> Public Overridable Property DefaultStateAgencyID As Integer?
    <DataMember(EmitDefaultValue:=False)> Public Overridable Property DefaultLocalAgencyID As Integer?
    ''' <summary>
    ''' FixupClinic also writes this value when the Clinic navigation property is assigned or
    ''' cleared, so that property and DefaultClinic stay tied to the same ID.
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)> Public Overridable Property DefaultClinicID As Integer?

    <DataMember(EmitDefaultValue:=False)>
    Public Property AppUserType As Lookup.AppUserType
    <DataMember(EmitDefaultValue:=False)>
    Public Property Person As Person
    <DataMember(EmitDefaultValue:=False)>
    Public Property UserName As String
    <DataMember(EmitDefaultValue:=False)>
    Public Property GUID As String
    ''' <summary>
    ''' After EncryptAndSavePassword or PasswordResetRandomPassword, this holds the Base64 form of a
    ''' 16-byte MD5 digest. That is 24 characters, not the password itself.
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property Password As String
    <DataMember(EmitDefaultValue:=False)>
    Public Property LastLoginDate As Date?
    <DataMember(EmitDefaultValue:=False)>
    Public Property FailedAttempts As Integer
    <DataMember(EmitDefaultValue:=False)>
    Public Property PasswordExpiryDate As Date?
    <DataMember(EmitDefaultValue:=False)>
    Public Property IsAccountLocked As Boolean
    <DataMember(EmitDefaultValue:=False)>
    Public Property IsPasswordReset As Boolean
    <DataMember(EmitDefaultValue:=False)>
    Public Property IsActive As Boolean
    <DataMember(EmitDefaultValue:=False)>
    Public Property IsArchived As Boolean
    <DataMember(EmitDefaultValue:=False)>
    Public Property ResetPasswordExpiryDate As Date?
    <DataMember(EmitDefaultValue:=False)>
    Public Property ResetPasswordID As String
    <DataMember(EmitDefaultValue:=False)>
    Public Property SecurityQuestionID As Integer?
    <DataMember(EmitDefaultValue:=False)>
    Public Property SecurityQuestionAnswer As String
    <DataMember(EmitDefaultValue:=False)>
    Public Property LockedDate As Date?
    <DataMember(EmitDefaultValue:=False)>
    Public Property InactiveDate As Date?
    <DataMember(EmitDefaultValue:=False)>
    Public Property StartDate As Date
    <DataMember(EmitDefaultValue:=False)>
    Public Property EndDate As Date?
    <DataMember(EmitDefaultValue:=False)>
    Public Property InternalAuthentication As Boolean?
    <DataMember(EmitDefaultValue:=False)>
    Public Property EmailAddress As String
    ''' <summary>
    ''' Kept in step with the AppUser4 navigation property by FixupAppUser4. Clearing AppUser4 also
    ''' clears this ID unless _settingFK is set.
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property InactivatedByAppUserID As Integer?
    <DataMember(EmitDefaultValue:=False)>
    Public Property InactivationReason As String
    <DataMember(EmitDefaultValue:=False)>
    Public Property ForceInternalAuthentication As Boolean

    ''' <summary>
    ''' Starts as an empty list rather than Nothing, so SpecialAccessStateAgencyIDs can be read
    ''' before any location load. GetLoggedInUserLocations and AssignSpecialAccessStateAgencyIDsList
    ''' replace the instance.
    ''' </summary>
    Private m_SpecialAccessStateAgencyIDs As List(Of Integer) = New List(Of Integer)
    ''' <summary>
    ''' The Shared fields hold per-process session state. Every AppUser instance sees the same
    ''' token, login name and logged-in user, so one session at a time is tracked.
    ''' </summary>
    Private Shared m_SessionToken As String
    Private Shared m_LoginUserName As String
    Private Shared m_LoggedInUser As AppUser
    ''' <summary>
    ''' When True, FixupClinic and FixupAppUser4 keep the foreign-key value instead of clearing it
    ''' when their navigation property is set to Nothing.
    ''' </summary>
    Private _settingFK As Boolean = False

    Public Shared ReadOnly Property SessionToken() As String
        Get
            Return m_SessionToken
        End Get
    End Property

    Public Shared ReadOnly Property LoginUserName() As String
        Get
            Return m_LoginUserName
        End Get
    End Property

    ''' <summary>
    ''' Called by each successful authentication path with the SessionToken from the returned
    ''' SecurityConfiguration. LogOut calls it with Nothing for both values to end the session.
    ''' </summary>
    Public Shared Sub SetCredential(ByVal userName As String, ByVal token As String)
        m_LoginUserName = userName
        m_SessionToken = token
    End Sub

    ''' <summary>
    ''' Joins the two names with one space: FirstName "Ann" and LastName "Lee" give "Ann Lee".
    ''' String + treats Nothing as empty, so a missing first name leaves a leading space.
    ''' </summary>
    Public ReadOnly Property FullName As String
        Get
            Return FirstName + " " + LastName
        End Get
    End Property

    Private m_DefaultStateAgency As StateAgency
    Public Property DefaultStateAgency As StateAgency
        Get
            ' The cached object is reused only while its ID matches DefaultStateAgencyID. A
            ' Nothing ID clears the cache, and a changed ID triggers one reload. Example: the
            ' cache holds agency 3, the ID becomes 7, and the next read loads agency 7.
            If DefaultStateAgencyID Is Nothing Then
                m_DefaultStateAgency = Nothing
            Else
                If m_DefaultStateAgency Is Nothing OrElse m_DefaultStateAgency.ID <> DefaultStateAgencyID.Value Then
                    m_DefaultStateAgency = StateAgency.GetStateAgencyByID(DefaultStateAgencyID.Value)
                End If
            End If

            Return m_DefaultStateAgency
        End Get
        Set(value As StateAgency)
            ' Only replaces the cached object. If value.ID differs from DefaultStateAgencyID, or
            ' that ID is Nothing, the next read discards it, so set the ID as well to keep the
            ' object.
            m_DefaultStateAgency = value
        End Set
    End Property

    Private m_DefaultLocalAgency As LocalAgency
    Public Property DefaultLocalAgency As LocalAgency
        Get
            ' Same rule as DefaultStateAgency: a Nothing DefaultLocalAgencyID empties the cache,
            ' and a mismatch reloads through LocalAgency.GetLocalAgency.
            If DefaultLocalAgencyID Is Nothing Then
                m_DefaultLocalAgency = Nothing
            Else
                If m_DefaultLocalAgency Is Nothing OrElse m_DefaultLocalAgency.ID <> DefaultLocalAgencyID.Value Then
                    m_DefaultLocalAgency = LocalAgency.GetLocalAgency(DefaultLocalAgencyID.Value)
                End If
            End If

            Return m_DefaultLocalAgency
        End Get
        Set(value As LocalAgency)
            ' The assigned object survives the next read only if its ID equals
            ' DefaultLocalAgencyID.
            m_DefaultLocalAgency = value
        End Set
    End Property

    Private m_DefaultClinic As Clinic
    Public Property DefaultClinic As Clinic
        Get
            ' Same rule again, keyed on DefaultClinicID. Because FixupClinic rewrites that ID,
            ' assigning the Clinic navigation property changes what this getter returns.
            If DefaultClinicID Is Nothing Then
                m_DefaultClinic = Nothing
            Else
                If m_DefaultClinic Is Nothing OrElse m_DefaultClinic.ID <> DefaultClinicID.Value Then
                    ' Reloads through Clinic.GetClinicDetailsByID. GetLocalAgencyID reads this in
                    ' state-agency context, so that call can hit the data source too.
                    m_DefaultClinic = Clinic.GetClinicDetailsByID(DefaultClinicID.Value)
                End If
            End If

            Return m_DefaultClinic
        End Get
        Set(value As Clinic)
            m_DefaultClinic = value
        End Set
    End Property

    Private m_LoginHistory As LoginHistory
    <DataMember(EmitDefaultValue:=False)>
    Public Property LoginHistory As LoginHistory
        Get
            Return m_LoginHistory
        End Get
        Set(value As LoginHistory)
            m_LoginHistory = value
        End Set
    End Property

    <DataMember(EmitDefaultValue:=False)>
    Public Property LastActiveInterface As String

    Private m_PasswordChanges As IList(Of PasswordChange)
    Public ReadOnly Property PasswordChanges() As ReadOnlyCollection(Of PasswordChange)
        Get
            ' Not cached: every read goes back to the security data service for a saved user, and
            ' an unsaved user (ID 0) gets an empty list. The ReadOnlyCollection wrapper stops
            ' callers from adding or removing entries.
            If ID = 0 Then
                m_PasswordChanges = New List(Of PasswordChange)
            Else
                m_PasswordChanges = GetPasswordChanges(ID).ToList
            End If

            Return New ReadOnlyCollection(Of PasswordChange)(m_PasswordChanges)
        End Get
    End Property

    Private m_AppUserAppRoleClinics As IList(Of AppUserAppRoleClinic)
    Public Property AppUserAppRoleClinics() As IList(Of AppUserAppRoleClinic)
        Get
            ' Loaded once on first read and then kept. UpdateAppUserRolesClinic or the setter are
            ' the ways to refresh it. An unsaved user (ID 0) gets an empty, modifiable list.
            If m_AppUserAppRoleClinics Is Nothing Then
                If ID = 0 Then
                    m_AppUserAppRoleClinics = New List(Of AppUserAppRoleClinic)
                Else
                    m_AppUserAppRoleClinics = GetUserRolesClinic(ID).ToList
                End If
            End If

            Return m_AppUserAppRoleClinics
        End Get
        Set(value As IList(Of AppUserAppRoleClinic))
            m_AppUserAppRoleClinics = value
        End Set
    End Property

    Private m_Clinics As IList(Of Clinic)
    Public ReadOnly Property Clinics As IList(Of Clinic)
        Get
            ' A read of any of Clinics, LocalAgencies or StateAgencies reloads all three through
            ' GetUserLocations. If a saved user's load returns an empty list, the empty result
            ' meets this condition again, so every read goes back to the data service.
            If m_Clinics Is Nothing OrElse (m_Clinics.Count = 0 AndAlso ID > 0) Then
                GetUserLocations()
            End If

            Return m_Clinics
        End Get
    End Property

    Private m_LocalAgencies As IList(Of LocalAgency)
    Public ReadOnly Property LocalAgencies As IList(Of LocalAgency)
        Get
            ' Same reload rule as Clinics; the call also replaces the clinic and state agency
            ' lists.
            If m_LocalAgencies Is Nothing OrElse (m_LocalAgencies.Count = 0 AndAlso ID > 0) Then
                GetUserLocations()
            End If

            Return m_LocalAgencies
        End Get
    End Property

    Private m_StateAgencies As IList(Of StateAgency)
    Public ReadOnly Property StateAgencies As IList(Of StateAgency)
        Get
            ' Same reload rule as Clinics; the call also replaces the clinic and local agency
            ' lists.
            If m_StateAgencies Is Nothing OrElse (m_StateAgencies.Count = 0 AndAlso ID > 0) Then
                GetUserLocations()
            End If

            Return m_StateAgencies
        End Get
    End Property

    Private m_ClinicNames As List(Of Clinic)
    Public ReadOnly Property ClinicNames As IList(Of Clinic)
        Get
            ' The Names lists load only while Nothing and only for a saved user. An empty result
            ' is kept, and an unsaved user gets Nothing. GetLoggedInUserLocations fills all three
            ' and SpecialAccessStateAgencyIDs together.
            If m_ClinicNames Is Nothing AndAlso ID > 0 Then
                GetLoggedInUserLocations()
            End If

            Return m_ClinicNames
        End Get
    End Property

    Private m_LocalAgencyNames As List(Of LocalAgency)
    Public ReadOnly Property LocalAgencyNames As IList(Of LocalAgency)
        Get
            ' Shares the load with ClinicNames, so reading this also refreshes the clinic and
            ' state agency names.
            If m_LocalAgencyNames Is Nothing AndAlso ID > 0 Then
                GetLoggedInUserLocations()
            End If

            Return m_LocalAgencyNames
        End Get
    End Property

    Private m_StateAgencyNames As List(Of StateAgency)
    Public ReadOnly Property StateAgencyNames As IList(Of StateAgency)
        Get
            ' Shares the load with ClinicNames, so reading this also refreshes the clinic and
            ' local agency names.
            If m_StateAgencyNames Is Nothing AndAlso ID > 0 Then
                GetLoggedInUserLocations()
            End If

            Return m_StateAgencyNames
        End Get
    End Property

    ''' <summary>
    ''' Returns the stored list itself, so a caller's changes are seen by every later reader until
    ''' the list is replaced.
    ''' </summary>
    Public ReadOnly Property SpecialAccessStateAgencyIDs As List(Of Integer)
        Get
            Return m_SpecialAccessStateAgencyIDs
        End Get
    End Property

    Private Shared m_SelectedClinicLocation As Clinic
    Public Shared Property SelectedClinicLocation() As Clinic
        Get
            If m_SelectedClinicLocation Is Nothing Then
                Return Nothing
            Else
                Return m_SelectedClinicLocation
            End If
        End Get
        Set(ByVal value As Clinic)
            ' The configuration and clinic-hour work runs only when nothing was selected or the
            ' new value differs by Equals. Reassigning an equal clinic does no reload, and
            ' GetWorkLocation writes m_SelectedClinicLocation directly, which also skips it.
            If (m_SelectedClinicLocation Is Nothing OrElse Not m_SelectedClinicLocation.Equals(value)) Then
                m_SelectedClinicLocation = value
                If Not m_SelectedClinicLocation Is Nothing Then
                    ' Put configuration load here to load configuration everytime selected clinic is changed
                    ClinicConfiguration.LoadConfigurationForCurrentClinic()
                    ' These run on the newly stored clinic, after the configuration for it has
                    ' been loaded. GetIsWorkingHoursOperation later reads clinic hours through
                    ' Clinic.Current.
                    m_SelectedClinicLocation.UpdateMasterCalendarDayClinicHours()
                    m_SelectedClinicLocation.UpdateNewClinicDefaultWorkingDay()
                End If
            End If
        End Set
    End Property

    Private Shared m_SelectedStateAgency As StateAgency
    Public Shared Property SelectedStateAgency() As StateAgency
        Get
            If m_SelectedStateAgency Is Nothing Then
                Return Nothing
            Else
                Return m_SelectedStateAgency
            End If
        End Get
        Set(ByVal value As StateAgency)
            ' A plain assignment with no side effects, unlike the clinic setter. LocationContext
            ' and the permission caches do not follow it.
            m_SelectedStateAgency = value
        End Set
    End Property

    Private Shared m_SelectedLocalAgency As LocalAgency
    Public Shared Property SelectedLocalAgency() As LocalAgency
        Get
            If m_SelectedLocalAgency Is Nothing Then
                Return Nothing
            Else
                Return m_SelectedLocalAgency
            End If
        End Get
        Set(ByVal value As LocalAgency)
            m_SelectedLocalAgency = value
        End Set
    End Property

    ''' <summary>
    ''' Chooses which of the three selections is active. GetStateAgencyID, GetLocalAgencyID,
    ''' EBTEnabledClinic, GetIsWorkingHoursOperation and the permission queries all branch on it.
    ''' </summary>
    Private Shared m_LocationContext As LocationContext
    Public Shared Property LocationContext() As LocationContext
        Get
            Return m_LocationContext
        End Get
        Set(ByVal value As LocationContext)
            m_LocationContext = value
        End Set
    End Property

    Public Shared ReadOnly Property LoggedInUser As AppUser
        Get
            Return m_LoggedInUser
        End Get
    End Property

    ''' <summary>
    ''' Set by AuthenticateUser and the other sign-in methods before they check the status, so a
    ''' failed attempt still replaces it. LookupUser leaves it unchanged.
    ''' </summary>
    Private Shared m_SecurityConfiguration As SecurityConfiguration
    Public Shared ReadOnly Property SecurityConfiguration As SecurityConfiguration
        Get
            Return m_SecurityConfiguration
        End Get
    End Property

    Private Shared m_AppUserPermissions As List(Of AppPermission)
    ''' <summary>
    ''' Starts as Nothing, which is DateTime.MinValue, so the first read after a login finds the
    ''' cache expired and fetches.
    ''' </summary>
    Private Shared m_AppUserPermissionsLastRetrievedDateStamp As DateTime = Nothing
    Public Shared Property AppUserPermissions As List(Of AppPermission)
        Get
            ' Cached for the number of minutes in the ConfigurationRefreshWaitTimeInMinutes app
            ' setting, read and converted to Integer on every access. With 5, a read 6 minutes
            ' after the last fetch reloads and restamps, while a read after 4 minutes returns the
            ' cached list. With no logged-in user the cached value, possibly Nothing, is returned.
            Dim configurationRefreshWaitTimeInMinutes As Integer = ConfigurationManager.AppSettings("ConfigurationRefreshWaitTimeInMinutes")
            If TormevoDateTime.Now - m_AppUserPermissionsLastRetrievedDateStamp _
                > New TimeSpan(0, configurationRefreshWaitTimeInMinutes, 0) _
                AndAlso LoggedInUser IsNot Nothing Then
                ' The query uses the current LocationContext and selections. A location change
                ' made without SetAppUserLocationType leaves this list describing the old location
                ' until the wait runs out.
                m_AppUserPermissions = LoggedInUser.GetAppPermissionsByUserLocation()
                m_AppUserPermissionsLastRetrievedDateStamp = TormevoDateTime.Now
            End If
            Return m_AppUserPermissions
        End Get
        Set(ByVal value As List(Of AppPermission))
            ' Assigning does not touch the timestamp, so the assigned list can be replaced at the
            ' next expired read.
            m_AppUserPermissions = value
        End Set
    End Property

    Private Shared m_WorkingHoursAppPermissionAccessLevels As List(Of AppRoleAppPermissionAccessLevel)
    Private Shared m_WorkingHoursAppPermissionAccessLevelsLastRetrievedDateStamp As DateTime = Nothing
    Public Shared Property WorkingHoursAppPermissionAccessLevels As List(Of AppRoleAppPermissionAccessLevel)
        Get
            ' Same timing rule as AppUserPermissions but with its own timestamp, so the two caches
            ' can expire on different reads.
            Dim configurationRefreshWaitTimeInMinutes As Integer = ConfigurationManager.AppSettings("ConfigurationRefreshWaitTimeInMinutes")
            If TormevoDateTime.Now - m_WorkingHoursAppPermissionAccessLevelsLastRetrievedDateStamp > New TimeSpan(0, configurationRefreshWaitTimeInMinutes, 0) _
              AndAlso LoggedInUser IsNot Nothing Then
                ' Each entry gets its AppPermission by matching AppPermissionID to an ID in
                ' m_AppUserPermissions, or Nothing when nothing matches. This reads the field, not
                ' the property, so it links to whatever permission list is cached and needs that
                ' list loaded.
                m_WorkingHoursAppPermissionAccessLevels = LoggedInUser.GetAppRoleAppPermissionAccessLevels.ToList
                m_WorkingHoursAppPermissionAccessLevels.ForEach(
                    Sub(x)
                        x.AppPermission = m_AppUserPermissions.Where(Function(y) y.ID = x.AppPermissionID).FirstOrDefault
                    End Sub)
                m_WorkingHoursAppPermissionAccessLevelsLastRetrievedDateStamp = TormevoDateTime.Now
            End If
            Return m_WorkingHoursAppPermissionAccessLevels
        End Get
        Set(ByVal value As List(Of AppRoleAppPermissionAccessLevel))
            m_WorkingHoursAppPermissionAccessLevels = value
        End Set
    End Property

    Private Shared m_AfterHoursAppPermissionAccessLevels As List(Of AppRoleAppPermissionAccessLevel)
    Private Shared m_AfterHoursAppPermissionAccessLevelsLastRetrievedDateStamp As DateTime = Nothing
    Public Shared Property AfterHoursAppPermissionAccessLevels As List(Of AppRoleAppPermissionAccessLevel)
        Get
            Dim configurationRefreshWaitTimeInMinutes As Integer = ConfigurationManager.AppSettings("ConfigurationRefreshWaitTimeInMinutes")
            If TormevoDateTime.Now - m_AfterHoursAppPermissionAccessLevelsLastRetrievedDateStamp > New TimeSpan(0, configurationRefreshWaitTimeInMinutes, 0) _
                AndAlso LoggedInUser IsNot Nothing Then
                ' After-hours counterpart, fetched by
                ' GetAppRoleAppPermissionAfterHoursAccessLevels and linked to permissions the same
                ' way.
                m_AfterHoursAppPermissionAccessLevels = LoggedInUser.GetAppRoleAppPermissionAfterHoursAccessLevels.ToList
                m_AfterHoursAppPermissionAccessLevels.ForEach(
                    Sub(x)
                        x.AppPermission = m_AppUserPermissions.Where(Function(y) y.ID = x.AppPermissionID).FirstOrDefault
                    End Sub)
                m_AfterHoursAppPermissionAccessLevelsLastRetrievedDateStamp = TormevoDateTime.Now
            End If
            Return m_AfterHoursAppPermissionAccessLevels
        End Get
        Set(ByVal value As List(Of AppRoleAppPermissionAccessLevel))
            ' Like the other setters here, leaves the timestamp alone, so the assigned list lasts
            ' only until the next expired read.
            m_AfterHoursAppPermissionAccessLevels = value
        End Set
    End Property

    ''' <summary>
    ''' These three name fields carry DataMember without EmitDefaultValue, so they are written even
    ''' when Nothing. FullName is built from FirstName and LastName.
    ''' </summary>
    <DataMember()> Public Property FirstName As String

    <DataMember()> Public Property LastName As String

    <DataMember()> Public Property MiddleName As String

    Private Shared m_IgnoreExternalConnection As Boolean

    Public Shared Property IgnoreExternalConnection As Boolean
        Get
            Return m_IgnoreExternalConnection
        End Get
        Set(value As Boolean)
            m_IgnoreExternalConnection = value
        End Set
    End Property

    ''' <summary>
    ''' Plain shared values with no logic in this class; like the other Shared members, they live
    ''' for the whole process.
    ''' </summary>
    Public Shared Property IsIgnoreExternalConnectionPropertySetByUser As Boolean

    Public Shared Property CurrentLoginUserName As String

    Public Shared Property CurrentLoginDate As DateTime?

    Public Shared Property PreviousLoginDate As DateTime?

    Public Shared Property PreviousLoginUserName As String

    Public Shared Property LoginAttemptsCount As Integer

    Public ReadOnly Property IsStaffUser As Boolean
        Get
            ' True only when AppUserTypeID equals 2. Every other value, including 0 for an unset
            ' type, gives False.
            If (AppUserTypeID = 2) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public Shared ReadOnly Property EBTEnabledClinic As Clinic
        Get
            ' In LocalAgency or StateAgency context the matching selection must be set, or the
            ' member access throws. In Clinic context the selected clinic is returned without
            ' checking its EBT flag, and None gives Nothing.
            Select Case LocationContext
                Case LocationContext.Clinic
                    Return SelectedClinicLocation
                Case LocationContext.LocalAgency
                    Return SelectedLocalAgency.EBTEnabledClinic
                Case LocationContext.StateAgency
                    Return SelectedStateAgency.EBTEnabledClinic
                Case Else
                    Return Nothing
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Checks the selections in the order clinic, local agency, state agency, regardless of
    ''' LocationContext. A selected clinic therefore decides the answer even in state-agency
    ''' context. GetWorkLocation with a default clinic sets all three, and then the clinic's flag
    ''' decides.
    ''' </summary>
    Public Shared Function IsCurrentLocationEbtEnabled() As Boolean

        If SelectedClinicLocation IsNot Nothing Then

            ' An IsEBTEnabled with no value counts as False.
            If SelectedClinicLocation.IsEBTEnabled.HasValue Then
                Return SelectedClinicLocation.IsEBTEnabled.Value
            Else
                Return False
            End If

        ElseIf SelectedLocalAgency IsNot Nothing Then

            ' A local agency counts as enabled whenever it reports an EBTEnabledClinic at all.
            If SelectedLocalAgency.EBTEnabledClinic IsNot Nothing Then
                Return True
            Else
                Return False
            End If

        ElseIf SelectedStateAgency IsNot Nothing Then

            ' The state agency case is decided by StateAgency.IsEbt for the selected agency's ID.
            Return StateAgency.IsEbt(SelectedStateAgency.ID)
        Else
            Return False
        End If

    End Function
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Forces the role-clinic list to reload, bypassing the load-once rule in
    ''' AppUserAppRoleClinics.
    ''' </summary>
    Public Sub UpdateAppUserRolesClinic()
        m_AppUserAppRoleClinics = GetUserRolesClinic(ID).ToList
    End Sub

    ''' <summary>
    ''' Walks up from the active selection: the state agency's own ID, a local agency's
    ''' StateAgencyID, or the clinic's LocalAgency.StateAgencyID, which needs that navigation
    ''' loaded. With LocationContext.None no branch runs and the result is 0.
    ''' </summary>
    Public Shared Function GetStateAgencyID() As Integer
        Dim stateAgencyID As Integer
        Select Case LocationContext
            Case LocationContext.StateAgency
                stateAgencyID = SelectedStateAgency.ID
            Case LocationContext.LocalAgency
                stateAgencyID = SelectedLocalAgency.StateAgencyID
            Case LocationContext.Clinic
                stateAgencyID = SelectedClinicLocation.LocalAgency.StateAgencyID
        End Select

        Return stateAgencyID
    End Function

    Public Shared Function GetLocalAgencyID() As Integer
        Dim LocalAgncy As Integer
        Select Case LocationContext
            ' In state-agency context no local agency is selected, so it uses the user's
            ' DefaultLocalAgencyID. If that is missing it uses the local agency of DefaultClinic,
            ' which may load the clinic, and otherwise 0. Without a logged-in user the result is
            ' 0.
            Case LocationContext.StateAgency
                ' use default local agency 
                If LoggedInUser IsNot Nothing Then
                    If LoggedInUser.DefaultLocalAgencyID.HasValue Then
                        LocalAgncy = LoggedInUser.DefaultLocalAgencyID.GetValueOrDefault(0)
                    ElseIf LoggedInUser.DefaultClinic IsNot Nothing Then
                        LocalAgncy = LoggedInUser.DefaultClinic.LocalAgencyID
                    Else
                        LocalAgncy = 0
                    End If
                Else
                    LocalAgncy = 0
                End If
            Case LocationContext.LocalAgency
                LocalAgncy = SelectedLocalAgency.ID
            Case LocationContext.Clinic
                ' Requires the selected clinic's LocalAgency navigation to be loaded; the local
                ' agency comes from there, not from SelectedLocalAgency.
                LocalAgncy = SelectedClinicLocation.LocalAgency.ID
        End Select

        Return LocalAgncy
    End Function

    Public Function GetPasswordChanges(ByVal UserID As Integer) As IList(Of PasswordChange)

        Return DataServicesFactory.GetSecurityDataservice.GetPasswordChanges(UserID)

    End Function

    Public Function SavePasswordChange(ByVal UserID As Integer, ByVal Password As String, ByVal SelectedSecurityQuestionID As Integer?, ByVal SecurityQuestionAnswer As String, ByRef Status As ReturnCode) As IList(Of PasswordChange)
        Dim success As IList(Of PasswordChange)

        ' A Nothing security question ID is sent as 0 through GetValueOrDefault. Status is filled
        ' by the data service through ByRef, and only ReturnCode.PasswordChanged triggers the
        ' refresh below.
        success = DataServicesFactory.GetSecurityDataservice.SavePassordChange(UserID, Password, SelectedSecurityQuestionID.GetValueOrDefault(), SecurityQuestionAnswer, Status)

        If (Status = ReturnCode.PasswordChanged) Then
            ' The lists are read from this instance's fields before m_LoggedInUser is replaced.
            ' They are then copied onto the user reloaded by GetUser, so the reload keeps the
            ' location names and special-access IDs.
            Dim clinicList As List(Of Clinic) = m_ClinicNames
            Dim localAgencyList As List(Of LocalAgency) = m_LocalAgencyNames
            Dim stateAgencyList As List(Of StateAgency) = m_StateAgencyNames
            Dim SpecialAccessStateAgencyIDs As List(Of Integer) = m_SpecialAccessStateAgencyIDs
            m_LoggedInUser = GetUser(UserID)
            LoggedInUser.AssignLocationNamesList(clinicList, localAgencyList, stateAgencyList)
            LoggedInUser.AssignSpecialAccessStateAgencyIDsList(SpecialAccessStateAgencyIDs)
            ' Reading PasswordChanges refetches the history, so this stores the list as it is
            ' after the change. The answer is written onto this instance.
            m_PasswordChanges = PasswordChanges
            Me.SecurityQuestionAnswer = SecurityQuestionAnswer
        End If

        Return success

    End Function

    Public Function SaveResetPasswordChange(ByVal UserID As Integer, ByVal Password As String, ByVal SecurityQuestionID As Integer, ByVal SecurityQuestionAnswer As String, ByRef Status As ReturnCode) As IList(Of PasswordChange)
        Dim success As IList(Of PasswordChange)

        success = DataServicesFactory.GetSecurityDataservice.SavePassordChange(UserID, Password, SecurityQuestionID, SecurityQuestionAnswer, Status)

        ' On success the user is loaded by ID, given the new question and answer, and saved
        ' through SaveResetPasswordRequest. The loaded user is what gets written; this instance
        ' and LoggedInUser are not changed.
        If (Status = ReturnCode.PasswordChanged) Then
            Dim Reset As New AppUser
            Reset = GetUser(UserID)
            Reset.ResetPasswordExpiryDate = Nothing                          'Added these 3 lines so that the ResetPwordExpirtyDate is set to Nothing which in return does not allow frther reset password requests to be folded with the same ResetPasswordID because on password chnage resrt flags get cleared
            Reset.ResetPasswordID = Nothing
            Reset.SecurityQuestionAnswer = SecurityQuestionAnswer
            Reset.SecurityQuestionID = SecurityQuestionID
            DataServicesFactory.GetSecurityDataservice.SaveResetPasswordRequest(Reset)
        End If

        Return success

    End Function

    Public Shared Function PasswordResetRequest(ByVal UserName As String, ByVal EmailAddress As String) As AppUser
        Dim strResetPasswordID As String = String.Empty
        Dim ApplicationUser As New AppUser

        ' Throws ArgumentException when the user name matches no user, so callers must catch it to
        ' tell an unknown name from other failures.
        ApplicationUser = DataServicesFactory.GetSecurityDataservice.GetUserByUserName(UserName)

        If (ApplicationUser Is Nothing) Then
            Throw New ArgumentException("No such user exists.")
        End If

        ' The reset ID's character rules come from the security configuration of this user's type.
        Dim Security As SecurityConfiguration = GetSecurityConfiguration(ApplicationUser.AppUserTypeID)

        ' The reset ID is 20 characters from RandomPassword.Generate. It uses the type's minimum
        ' numeric and uppercase counts, a lowercase count of 1, and zero special characters,
        ' because GenerateResetPasswordID passes 0 for that count.
        strResetPasswordID = GenerateResetPasswordID(20, Security.PasswordMinimumSpecial, Security.PasswordMinimumNumeric, Security.PasswordMinimumUppercase, 1)

        ' The request expires three days from the local clock. SaveResetPasswordChange clears both
        ' values once the password changes, and GetUserByResetPasswordID finds the user by this
        ' ID.
        ApplicationUser.ResetPasswordExpiryDate = Now.AddDays(3)
        ApplicationUser.ResetPasswordID = strResetPasswordID
        DataServicesFactory.GetSecurityDataservice.SaveResetPasswordRequest(ApplicationUser)

        Return ApplicationUser

    End Function

    Public Function PasswordResetRandomPassword(ByVal Username As String) As String

        Dim strPassword As String
        Dim Security As New SecurityConfiguration
        ' An unset user type (0) falls back to the security rules of type 4.
        ' EncryptAndSavePassword and GenerateRandomPassword do the same.
        If Me.AppUserTypeID = 0 Then
            Security = GetSecurityConfiguration(4)
        Else
            Security = GetSecurityConfiguration(Me.AppUserTypeID)
        End If
        Try
            ' The length is the type's minimum character count, with the type's minimum special,
            ' numeric and uppercase counts and one lowercase.
            strPassword = RandomPassword.Generate(Security.PasswordMinimumCharacters, Security.PasswordMinimumSpecial, Security.PasswordMinimumNumeric, Security.PasswordMinimumUppercase, 1)

            'set password reset flag 
            Me.IsPasswordReset = True

            'Encrypt and save the password
            Dim byt As Byte() = New [Byte](-1) {}
            Using enc As New System.Security.Cryptography.MD5CryptoServiceProvider
                ' The stored value is MD5 over the UTF-8 bytes of the lower-cased Username
                ' argument followed by the plain password, then Base64, which gives 24 characters.
                ' HashPassword yields the same string for the same inputs.
                byt = enc.ComputeHash(Encoding.UTF8.GetBytes(Username.ToLower() & strPassword))
            End Using
            Password = Convert.ToBase64String(byt)
            ' Clearing the failed-attempt count and the lock goes with the new password, so the
            ' reset also unlocks the account.
            FailedAttempts = 0
            IsAccountLocked = False
            ' An unsaved user (ID 0) is changed only in memory. The plain password exists only in
            ' the return value, because just its hash is kept on the object.
            If (ID > 0) Then
                DataServicesFactory.GetSecurityDataservice.SaveResetPasswordRequest(Me)
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return strPassword
    End Function

    ''' <summary>
    ''' Treats the current Password as plain text and replaces it with its hash, so calling it twice
    ''' hashes the hash. It returns the hash and writes back only saved users.
    ''' </summary>
    Public Function EncryptAndSavePassword() As String
        Dim Security As New SecurityConfiguration
        If Me.AppUserTypeID = 0 Then
            Security = GetSecurityConfiguration(4)
        Else
            Security = GetSecurityConfiguration(Me.AppUserTypeID)
        End If
        Try
            'Encrypt and save the password
            Dim byt As Byte() = New [Byte](-1) {}
            Using enc As New System.Security.Cryptography.MD5CryptoServiceProvider
                ' Same hash scheme as PasswordResetRandomPassword and HashPassword, but keyed on
                ' the UserName property. A Nothing UserName throws on ToLower, where HashPassword
                ' would use an empty string.
                byt = enc.ComputeHash(Encoding.UTF8.GetBytes(UserName.ToLower() & Me.Password))
            End Using
            Password = Convert.ToBase64String(byt)

            If (ID > 0) Then
                DataServicesFactory.GetSecurityDataservice.SaveResetPasswordRequest(Me)
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return Password
    End Function

    Public Function GenerateRandomPassword() As String

        Dim strPassword As String
        Dim Security As New SecurityConfiguration
        If AppUserTypeID = 0 Then
            Security = GetSecurityConfiguration(4)
        Else
            Security = GetSecurityConfiguration(AppUserTypeID)
        End If

        Try

            'Password Length - Min+Max(CharTypes Sum)+Min Allowable Characters with Min Limits
            Dim minCharLen As Integer = Security.PasswordMinimumCharacters - Security.PasswordMinimumNumeric -
                                        Security.PasswordMinimumSpecial - Security.PasswordMinimumUppercase

            'if MinCharLen is < 0 , explicitly set it to zero
            If minCharLen < 0 Then
                ' A negative count arises when the numeric, special and uppercase minimums add up
                ' to more than the overall minimum length.
                minCharLen = 0
            End If

            ' The last argument is the count left after the other minimums. A minimum of 8 with 2
            ' numeric, 1 special and 1 uppercase leaves 4. A minimum of 3 with the same counts
            ' gives -1, which is clamped to 0. Unlike PasswordResetRandomPassword, nothing is
            ' hashed or saved.
            strPassword = RandomPassword.Generate(Security.PasswordMinimumCharacters, Security.PasswordMinimumSpecial, Security.PasswordMinimumNumeric, Security.PasswordMinimumUppercase, minCharLen)
        Catch ex As Exception
            Throw ex
        End Try
        Return strPassword
    End Function

    Public Function UpdateAppUserLoginHistory(NavPageID As Integer, IsSuccessful As Boolean) As Boolean
        ' Records the attempt under this user's ID; the page ID and success flag go straight to
        ' the data service.
        Return DataServicesFactory.GetSecurityDataservice().UpdateAppUserLoginHistory(ID, NavPageID, IsSuccessful)
    End Function

    Public Shared Function ResetPasswordVerification(ByVal ResetPasswordID As String, ByVal UserName As String, ByVal SecurityQuestionID As Integer, ByVal SecurityQuestionAnswer As String) As Boolean
        Dim Reset As Boolean = False
        Dim ApplicationUser As New AppUser
        ApplicationUser = DataServicesFactory.GetSecurityDataservice.GetUserByResetPasswordID(ResetPasswordID)

        If Not ApplicationUser Is Nothing Then

            ' Passes only when the user found by the reset ID has a security question, that
            ' question equals the given one, and the stored answer equals the given text under VB
            ' string equality. An unknown reset ID gives False.
            If (ApplicationUser.SecurityQuestionID.HasValue AndAlso ApplicationUser.SecurityQuestionID.Value = SecurityQuestionID And ApplicationUser.SecurityQuestionAnswer = SecurityQuestionAnswer) Then

                Reset = True

            End If
        End If
        ' When the reset belongs to the user already logged in, the user just loaded replaces
        ' LoggedInUser, whether or not verification passed.
        If (LoggedInUser IsNot Nothing) Then
            If ApplicationUser IsNot Nothing AndAlso ApplicationUser.ID = LoggedInUser.ID Then
                m_LoggedInUser = ApplicationUser
            End If
        End If

        Return Reset
    End Function

    Public Shared Function GetUserRolesClinic(ByVal UserID As Integer) As IList(Of AppUserAppRoleClinic)

        ' Queries the data service on every call. The AppUserAppRoleClinics property caches this
        ' result on the instance.
        Return DataServicesFactory.GetSecurityDataservice.GetAppUserRolesClinic(UserID)

    End Function

    Public Shared Function GetSecurityConfiguration(ByVal UserTypeID As Integer) As SecurityConfiguration

        ' Chosen over the instance overload when the argument is an Integer type ID; this is the
        ' form the password methods use.
        Return DataServicesFactory.GetSecurityDataservice.GetSecurityConfiguration(UserTypeID)

    End Function

    Public Function GetSecurityConfiguration(ByVal UserType As String) As SecurityConfiguration

        Dim SecurityByType As SecurityConfiguration
        ' This overload looks the configuration up by type name rather than by type ID.
        SecurityByType = DataServicesFactory.GetSecurityDataservice.GetSecurityConfigurationByTypeName(UserType)

        Return DataServicesFactory.GetSecurityDataservice.GetSecurityConfigurationByTypeName(UserType)

    End Function

    Public Shared Function GetUser(ByVal UserID As Integer) As AppUser

        ' Reads through Cache by ID. The String overload and GetUserByUserName query the security
        ' data service every time.
        Return Cache.Retrieve(Of AppUser)(UserID)

    End Function

    Public Shared Function GetUser(ByVal UserName As String) As AppUser

        Return DataServicesFactory.GetSecurityDataservice.GetUserByUserName(UserName)

    End Function

    Public Shared Function VerifyUser(ByVal UserName As String) As Boolean

        ' Returns the data service's answer for the name without loading or signing in the user.
        Return DataServicesFactory.GetSecurityDataservice.VerifyUserByUserName(UserName)

    End Function

    Public Shared Function GetWICStaff() As List(Of AppUser)
        ' Served by the family data service rather than the security one used by the other lookups
        ' here.
        Return DataServicesFactory.GetFamilyDataservice.GetWICStaff()
    End Function

#End Region

#Region "Load Resource Data"

    Public Sub AddAccessToClinics(ClinicsList As IList(Of Clinic))
        ' Appends to the existing lists, and when m_Clinics is Nothing all three start empty.
        ' Clinics are added without a duplicate check, and local and state agencies once per ID.
        ' Example: clinics with LocalAgencyID 5, 5 and 9 add three clinics and local agencies 5
        ' and 9.
        If m_Clinics Is Nothing Then
            m_Clinics = New List(Of Clinic)
            m_LocalAgencies = New List(Of LocalAgency)
            m_StateAgencies = New List(Of StateAgency)
        End If

        For Each currentClinic As Clinic In ClinicsList
            m_Clinics.Add(currentClinic)
            If Not m_LocalAgencies.Any(Function(_LA) _LA.ID = currentClinic.LocalAgencyID) Then
                ' currentClinic.LocalAgency must already be loaded; GetWorkLocationListsForUser
                ' and GetWorkLocationsForUser do that wiring.
                m_LocalAgencies.Add(currentClinic.LocalAgency)
            End If
        Next

        ' Scans every local agency now held, including ones from earlier calls, so the state
        ' agency list covers them all once per ID.
        For Each currentLocalAgency As LocalAgency In m_LocalAgencies
            If Not m_StateAgencies.Any(Function(_SA) _SA.ID = currentLocalAgency.StateAgencyID) Then
                m_StateAgencies.Add(currentLocalAgency.StateAgency)
            End If
        Next
    End Sub

    Public Sub AssignClinicsList(ClinicsList As IList(Of Clinic))
        ' The Assign methods replace the lists outright, bypassing the lazy loads. An empty list
        ' on a saved user is still reloaded by the next read of the property.
        m_Clinics = ClinicsList
    End Sub

    Public Sub AssignLocaAgencyList(LocalAgencyList As IList(Of LocalAgency))
        m_LocalAgencies = LocalAgencyList
    End Sub

    Public Sub AssignStateAgencyList(StateAgencyList As IList(Of StateAgency))
        m_StateAgencies = StateAgencyList
    End Sub

    Public Sub AssignLocationNamesList(ClinicsList As List(Of Clinic), LocalAgencyList As List(Of LocalAgency), StateAgencyList As List(Of StateAgency))
        ' Sets what ClinicNames, LocalAgencyNames and StateAgencyNames return. A Nothing argument
        ' makes the next read of that property reload it for a saved user.
        m_ClinicNames = ClinicsList
        m_LocalAgencyNames = LocalAgencyList
        m_StateAgencyNames = StateAgencyList
    End Sub

    Public Sub AssignSpecialAccessStateAgencyIDsList(SpecialAccessStateAgencyIDsList As List(Of Integer))
        ' Replaces the list instance that SpecialAccessStateAgencyIDs returns; the caller's list
        ' is stored as is.
        m_SpecialAccessStateAgencyIDs = SpecialAccessStateAgencyIDsList
    End Sub

    Public Function GetRolesInCurrentClinicLocation() As IList(Of AppRole)

        ' Needs SelectedClinicLocation to be set. It returns roles from AppUserAppRoleClinics
        ' whose ClinicID matches, loading that list on first use, with one entry per matching row.
        Dim selectedClinicID As Integer = SelectedClinicLocation.ID
        Return (From _AppRoleClinic In AppUserAppRoleClinics Where _AppRoleClinic.ClinicID = selectedClinicID Select _AppRoleClinic.AppRole).ToList

    End Function

#End Region

#Region "User Role Permissions"

    Public Shared Function GetAppUserTypeByUserName(ByVal UserName As String, ByRef AppUserTypeID As Integer) As Boolean

        ' AppUserTypeID is ByRef and filled by the login data service; the Boolean result also
        ' comes from that service.
        Return DataServicesFactory.GetLoginDataservice.GetAppUserTypeByUserName(UserName, AppUserTypeID)

    End Function

    Public Shared Function AuthenticateUser(ByVal UserName As String, ByVal Password As String, ByRef ReturnStatus As ReturnCode, ByRef ClinicStatus As AssociatedLocationStatus, ByRef IsExternallyAutheticated As Boolean, ByRef ExternalAutheticationResponseMessage As String) As AppUser
        Dim Security As New SecurityConfiguration
        Dim ApplicationUser As AppUser = DataServicesFactory.GetLoginDataservice.AuthenticateUser(UserName, Password, ReturnStatus, ClinicStatus, Security, IsExternallyAutheticated, ExternalAutheticationResponseMessage)
        ' Stored before the status is checked, so a failed attempt still replaces
        ' SecurityConfiguration.
        m_SecurityConfiguration = Security

        ' Five codes count as signed in: success, first login, password reset, expiry notice, and
        ' expired or expiring today. Only these set the credential and LoggedInUser. Any other
        ' code returns the data service's result and leaves the previous session in place.
        If ((ReturnStatus = ReturnCode.LoginSuccess) _
            OrElse (ReturnStatus = ReturnCode.FirstTimeLogin) _
            OrElse (ReturnStatus = ReturnCode.PasswordReset) _
            OrElse (ReturnStatus = ReturnCode.PasswordExpiryNotification) _
            OrElse (ReturnStatus = ReturnCode.PasswordAlreadyExpiredOrExpiringToday)) Then

            SetCredential(ApplicationUser.UserName, Security.SessionToken)
            m_LoggedInUser = ApplicationUser
        End If


        Return ApplicationUser
    End Function

    Public Shared Function LookupUser(ByVal GUID As String, ByVal EmailAddress As String, ByVal FirstName As String, ByVal LastName As String, ByRef ReturnStatus As ReturnCode) As AppUser
        Dim Security As New SecurityConfiguration
        Dim ApplicationUser As AppUser = DataServicesFactory.GetLoginDataservice.LookupUser(GUID, EmailAddress, FirstName, LastName, ReturnStatus, Security)

        ' Only LoginSuccess signs in here, and SecurityConfiguration keeps its old value.
        If (ReturnStatus = ReturnCode.LoginSuccess) Then

            SetCredential(ApplicationUser.UserName, Security.SessionToken)
            m_LoggedInUser = ApplicationUser
        End If

        Return ApplicationUser
    End Function

    Public Shared Function AuthenticateUserBySecurityQuestion(ByVal UserName As String, ByVal SecurityQuestion As String, ByRef ReturnStatus As ReturnCode, ByRef ClinicStatus As AssociatedLocationStatus) As AppUser
        Dim Security As New SecurityConfiguration
        Dim ApplicationUser As AppUser = DataServicesFactory.GetSecurityDataservice.AuthenticateUserBySecurityQuestion(UserName, SecurityQuestion, ReturnStatus, ClinicStatus, Security)
        m_SecurityConfiguration = Security
        ' Same five sign-in codes as AuthenticateUser. Or and OrElse give the same result because
        ' each operand is a plain comparison.
        If ((ReturnStatus = ReturnCode.LoginSuccess) _
            Or (ReturnStatus = ReturnCode.FirstTimeLogin) _
            Or (ReturnStatus = ReturnCode.PasswordReset) _
            Or (ReturnStatus = ReturnCode.PasswordExpiryNotification) _
            Or (ReturnStatus = ReturnCode.PasswordAlreadyExpiredOrExpiringToday)) Then

            SetCredential(ApplicationUser.UserName, Security.SessionToken)
            m_LoggedInUser = ApplicationUser
        End If

        Return ApplicationUser
    End Function


    Public Shared Function AuthenticateUserBySecurityGuid(ByVal UserName As String, ByVal SecurityGuid As Guid, ByVal Key As String, ByRef ReturnStatus As ReturnCode, ByRef ClinicStatus As AssociatedLocationStatus) As AppUser
        Dim Security As New SecurityConfiguration
        Dim ApplicationUser As AppUser = DataServicesFactory.GetSecurityDataservice.AuthenticateUserBySecurityGuid(UserName, SecurityGuid, Key, ReturnStatus, ClinicStatus, Security)
        m_SecurityConfiguration = Security
        ' Same sign-in rule as AuthenticateUser, after a check by security GUID and key done in
        ' the data service.
        If ((ReturnStatus = ReturnCode.LoginSuccess) Or (ReturnStatus = ReturnCode.FirstTimeLogin) Or (ReturnStatus = ReturnCode.PasswordReset) Or (ReturnStatus = ReturnCode.PasswordExpiryNotification) Or (ReturnStatus = ReturnCode.PasswordAlreadyExpiredOrExpiringToday)) Then
            SetCredential(ApplicationUser.UserName, Security.SessionToken)
            m_LoggedInUser = ApplicationUser
        End If

        Return ApplicationUser
    End Function


    Public Shared Function AuthenticateUserBySecurityValue(ByVal UserName As String, ByVal SecurityValue As String, ByVal Key As String, ByRef ReturnStatus As ReturnCode, ByRef ClinicStatus As AssociatedLocationStatus) As AppUser
        Dim Security As New SecurityConfiguration
        Dim ApplicationUser As AppUser = DataServicesFactory.GetSecurityDataservice.AuthenticateUserBySecurityValue(UserName, SecurityValue, Key, ReturnStatus, ClinicStatus, Security)
        m_SecurityConfiguration = Security
        ' Same sign-in rule, after a check by security value and key done in the data service.
        If ((ReturnStatus = ReturnCode.LoginSuccess) Or (ReturnStatus = ReturnCode.FirstTimeLogin) Or (ReturnStatus = ReturnCode.PasswordReset) Or (ReturnStatus = ReturnCode.PasswordExpiryNotification) Or (ReturnStatus = ReturnCode.PasswordAlreadyExpiredOrExpiringToday)) Then
            SetCredential(ApplicationUser.UserName, Security.SessionToken)
            m_LoggedInUser = ApplicationUser
        End If

        Return ApplicationUser
    End Function

    Public Shared Function AuthenticateNonExistentUserExternally(ByVal userName As String, ByVal password As String, ByVal AppUserType As Lookup.AppUserType, ByRef Status As ReturnCode, ByRef ExternalAutheticationResponseMessage As String) As Boolean
        ' Returns the data service's result without touching session state, even on success.
        Return DataServicesFactory.GetSecurityDataservice.AuthenticateNonExistentUserExternally(userName, password, AppUserType, Status, ExternalAutheticationResponseMessage)
    End Function


    Public Shared Function PhalconUrlAuthentication(ByVal UserName As String, ByRef ReturnStatus As ReturnCode, ByRef ClinicStatus As AssociatedLocationStatus) As AppUser
        Dim Security As New SecurityConfiguration
        Dim ApplicationUser As AppUser = DataServicesFactory.GetSecurityDataservice.PhalconURLAuthentication(UserName, ReturnStatus, ClinicStatus, Security)
        m_SecurityConfiguration = Security
        ' Same sign-in rule as AuthenticateUser. The check is done by user name alone in the data
        ' service's URL authentication call.
        If ((ReturnStatus = ReturnCode.LoginSuccess) _
            Or (ReturnStatus = ReturnCode.FirstTimeLogin) _
            Or (ReturnStatus = ReturnCode.PasswordReset) _
            Or (ReturnStatus = ReturnCode.PasswordExpiryNotification) _
            Or (ReturnStatus = ReturnCode.PasswordAlreadyExpiredOrExpiringToday)) Then

            SetCredential(ApplicationUser.UserName, Security.SessionToken)
            m_LoggedInUser = ApplicationUser
        End If

        Return ApplicationUser

    End Function

    Public Shared Function ReAuthenticateUser(ByVal UserName As String, ByVal Password As String, ByRef ReturnStatus As ReturnCode, ByRef ClinicStatus As AssociatedLocationStatus, ByRef IsExternallyAutheticated As Boolean, ByRef ExternalAutheticationResponseMessage As String) As AppUser
        ' A plain pass-through, so it replaces SecurityConfiguration, the credential and
        ' LoggedInUser on the same codes as AuthenticateUser.
        Dim ApplicationUser As AppUser = AppUser.AuthenticateUser(UserName, Password, ReturnStatus, ClinicStatus, IsExternallyAutheticated, ExternalAutheticationResponseMessage)

        Return ApplicationUser
    End Function

    Public Shared Function GetExternalUserProfileInformation(ByVal UserName As String, Optional ByVal Guid As String = Nothing, Optional ByVal GetByGuid As Boolean = False) As Tuple(Of UserProfileResponse, Boolean, String, Boolean)
        Try
            ' Any exception is swallowed and becomes Nothing, so callers must check for Nothing
            ' before reading the tuple.
            Return DataServicesFactory.GetSecurityDataservice.GetExternalUserProfileInformation(UserName, Guid, GetByGuid)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Shared Function UpdateExternalUserProfileInformation(ByVal UserProfileResponse As UserProfileResponse) As Boolean
        Return DataServicesFactory.GetSecurityDataservice.UpdateExternalUserProfileInformation(UserProfileResponse)
    End Function

    Public Shared Function GetAppUserRolesForUser(ByVal UserID As Integer) As IList(Of AppRole)
        Return DataServicesFactory.GetSecurityDataservice.GetAppUserRoles(UserID)
    End Function

    Public Shared Function GetClinicsForUser(ByVal UserID As Integer) As IList(Of Clinic)

        ' Clinics and local agencies come through Cache keyed by user ID, while state agencies
        ' always come from the data service.
        Return Cache.RetrieveList(Of Clinic)(UserID)

    End Function

    Public Shared Function GetLocalAgenciesForUser(ByVal UserID As Integer) As IList(Of LocalAgency)

        Return Cache.RetrieveList(Of LocalAgency)(UserID)

    End Function

    Public Shared Function GetStateAgenciesForUser(ByVal UserID As Integer) As IList(Of StateAgency)

        Return DataServicesFactory.GetSecurityDataservice.GetStateAgenciesForUser(UserID)

    End Function

    Public Function GetAppUserRoles() As IList(Of AppRole)

        Return DataServicesFactory.GetSecurityDataservice.GetAppUserRoles(Me.ID)

    End Function

    Public Shared Function GetWorkLocation() As Boolean

        ' Needs a logged-in user, because user.ID throws otherwise. Afterwards the selections,
        ' LocationContext and all three permission caches reflect the user's defaults.
        Dim user As AppUser = AppUser.LoggedInUser
        Dim Clinics As New List(Of Clinic)
        Dim LocalAgencies As New List(Of LocalAgency)
        Dim StateAgencies As New List(Of StateAgency)

        Dim ClinicIDs As New List(Of Integer)
        Dim LocalAgencyIDs As New List(Of Integer)
        Dim StateAgencyIDs As New List(Of Integer)


        ' Item1 to Item3 are the location lists and become the logged-in user's Names lists. Item4
        ' to Item6 are ID lists that decide which defaults may be selected, and Item6 also becomes
        ' the special-access state agency IDs.
        With GetLoggedInUserLocations(user.ID, True)
            Clinics = .Item1
            LocalAgencies = .Item2
            StateAgencies = .Item3
            AppUser.LoggedInUser.AssignLocationNamesList(.Item1, .Item2, .Item3)

            ClinicIDs = .Item4
            LocalAgencyIDs = .Item5
            StateAgencyIDs = .Item6
            AppUser.LoggedInUser.AssignSpecialAccessStateAgencyIDsList(.Item6)
        End With

        'Defaulting Selected location based on user's settings and security

        If (Not AppUser.LoggedInUser.DefaultStateAgency Is Nothing AndAlso StateAgencyIDs.Contains(AppUser.LoggedInUser.DefaultStateAgency.ID)) Then


            ' Defaults are tried in the order state, local, clinic. The first whose ID appears in
            ' its ID list wins and the rest are skipped, while a default missing from its list is
            ' ignored.
            AppUser.LocationContext = LocationContext.StateAgency
            ' The private fields are written directly, so the SelectedClinicLocation setter's
            ' configuration load and hour updates do not run during this defaulting.
            AppUser.m_SelectedStateAgency = AppUser.LoggedInUser.DefaultStateAgency

        ElseIf (Not AppUser.LoggedInUser.DefaultLocalAgency Is Nothing AndAlso LocalAgencyIDs.Contains(AppUser.LoggedInUser.DefaultLocalAgency.ID)) Then

            AppUser.LocationContext = LocationContext.LocalAgency
            ' Parent selections are loaded by ID, so choosing a local agency or clinic also sets
            ' every level above it.
            AppUser.m_SelectedStateAgency = StateAgency.GetStateAgencyByID(AppUser.LoggedInUser.DefaultLocalAgency.StateAgencyID)
            AppUser.m_SelectedLocalAgency = AppUser.LoggedInUser.DefaultLocalAgency

        ElseIf (Not AppUser.LoggedInUser.DefaultClinic Is Nothing AndAlso ClinicIDs.Contains(AppUser.LoggedInUser.DefaultClinic.ID)) Then

            AppUser.LocationContext = LocationContext.Clinic
            AppUser.m_SelectedLocalAgency = LocalAgency.GetLocalAgency(AppUser.LoggedInUser.DefaultClinic.LocalAgencyID)
            AppUser.m_SelectedStateAgency = StateAgency.GetStateAgencyByID(AppUser.m_SelectedLocalAgency.StateAgencyID)
            AppUser.m_SelectedClinicLocation = AppUser.LoggedInUser.DefaultClinic

        End If

        ' Auto-selection runs only when the user has no default at all. A user whose defaults were
        ' all rejected above keeps whatever selections the shared fields already held.
        If (((AppUser.LoggedInUser.DefaultStateAgencyID Is Nothing) AndAlso (AppUser.LoggedInUser.DefaultLocalAgencyID Is Nothing) AndAlso (AppUser.LoggedInUser.DefaultClinicID Is Nothing))) Then

            ' Each level with exactly one location is selected, but the context changes only if
            ' that ID is in its list. The checks run state, local, clinic, so the last passing one
            ' wins. One listed state agency and one listed clinic end in Clinic context with both
            ' selected.
            If (StateAgencies.Count = 1) Then

                AppUser.m_SelectedStateAgency = StateAgency.GetStateAgencyByID(StateAgencies.FirstOrDefault.ID)
                If (StateAgencyIDs.Contains(AppUser.SelectedStateAgency.ID)) Then AppUser.LocationContext = LocationContext.StateAgency

            End If

            If (LocalAgencies.Count = 1) Then

                AppUser.m_SelectedLocalAgency = LocalAgency.GetLocalAgency(LocalAgencies.FirstOrDefault.ID)
                If (LocalAgencyIDs.Contains(AppUser.SelectedLocalAgency.ID)) Then AppUser.LocationContext = LocationContext.LocalAgency

            End If

            If (Clinics.Count = 1) Then

                AppUser.m_SelectedClinicLocation = Clinic.GetClinicDetailsByID(Clinics.FirstOrDefault.ID)
                If (ClinicIDs.Contains(AppUser.SelectedClinicLocation.ID)) Then AppUser.LocationContext = LocationContext.Clinic

            End If

        End If

        ' Reload the user permissions cache.
        m_AppUserPermissions = AppUser.LoggedInUser.GetAppPermissionsByUserLocation()
        ' Stamping now restarts the ConfigurationRefreshWaitTimeInMinutes interval for this cache.
        m_AppUserPermissionsLastRetrievedDateStamp = TormevoDateTime.Now
        ' Loaded after the permission list because the linking step looks up AppPermission objects
        ' in m_AppUserPermissions. The queries use the LocationContext chosen above.
        m_WorkingHoursAppPermissionAccessLevels = AppUser.LoggedInUser.GetAppRoleAppPermissionAccessLevels.ToList
        m_WorkingHoursAppPermissionAccessLevels.ForEach(
            Sub(x)
                x.AppPermission = m_AppUserPermissions.Where(Function(y) y.ID = x.AppPermissionID).FirstOrDefault
            End Sub)
        m_WorkingHoursAppPermissionAccessLevelsLastRetrievedDateStamp = TormevoDateTime.Now
        m_AfterHoursAppPermissionAccessLevels = AppUser.LoggedInUser.GetAppRoleAppPermissionAfterHoursAccessLevels.ToList
        m_AfterHoursAppPermissionAccessLevels.ForEach(
            Sub(x)
                x.AppPermission = m_AppUserPermissions.Where(Function(y) y.ID = x.AppPermissionID).FirstOrDefault
            End Sub)
        ' The value returned next is True when any of the three selections is set. That includes
        ' one left from earlier if LogOut did not clear the shared fields.
        m_AfterHoursAppPermissionAccessLevelsLastRetrievedDateStamp = TormevoDateTime.Now

        ' End Location Defaulting

        Return AppUser.m_SelectedClinicLocation IsNot Nothing OrElse AppUser.m_SelectedLocalAgency IsNot Nothing OrElse AppUser.m_SelectedStateAgency IsNot Nothing

    End Function


    Public Function AddOrUpdateUserDefaultLocation(ByVal StateAgencyID As Integer?, ByVal LocalAgencyID As Integer?, ByVal ClinicID As Integer?) As Boolean

        ' Persists the defaults for this user's ID. The in-memory Default...ID properties are not
        ' changed here, so DefaultClinic and the others keep their old targets until those IDs
        ' change.
        Return DataServicesFactory.GetSecurityDataservice.AddOrUpdateUserDefaultLocation(ID, StateAgencyID, LocalAgencyID, ClinicID)

    End Function

    Public Shared Function AddOrUpdateDefaultLocationForUser(ByVal UserID As Integer, ByVal StateAgencyID As Integer?, ByVal LocalAgencyID As Integer?, ByVal ClinicID As Integer?) As Boolean

        ' Shared form of the same call, taking the user ID explicitly instead of this instance's
        ' ID.
        Return DataServicesFactory.GetSecurityDataservice.AddOrUpdateUserDefaultLocation(UserID, StateAgencyID, LocalAgencyID, ClinicID)

    End Function

    Public Function SetSelectedWorkLocation(ByVal SelectedClinic As Clinic, ByVal LocalAgency As LocalAgency, ByVal StateAgency As StateAgency) As Boolean

        Dim Success As Boolean
        If SelectedClinic IsNot Nothing Then
            ' Each selection is reloaded by ID, so the stored objects are what the lookups return
            ' rather than the arguments. This public setter runs the clinic configuration load
            ' when the clinic changes.
            SelectedClinicLocation = Clinic.GetClinicDetailsByID(SelectedClinic.ID)
        Else
            SelectedClinicLocation = Nothing
        End If
        If LocalAgency IsNot Nothing Then
            SelectedLocalAgency = Tormevo.Model.LocalAgency.GetLocalAgency(LocalAgency.ID)
        ElseIf SelectedClinicLocation IsNot Nothing Then
            SelectedLocalAgency = Tormevo.Model.LocalAgency.GetLocalAgency(SelectedClinicLocation.LocalAgencyID)
        Else
            SelectedLocalAgency = Nothing
        End If

        If StateAgency IsNot Nothing Then
            SelectedStateAgency = Tormevo.Model.StateAgency.GetStateAgencyByID(StateAgency.ID)
        ElseIf SelectedLocalAgency IsNot Nothing Then
            SelectedStateAgency = Tormevo.Model.StateAgency.GetStateAgencyByID(SelectedLocalAgency.StateAgencyID)
        Else
            SelectedStateAgency = Nothing
        End If

        ' Always True. LocationContext and the permission caches are untouched, so call
        ' SetAppUserLocationType afterwards for them to follow the new selection.
        Success = True
        Return Success

    End Function

    Public Sub SetAppUserLocationType(Context As LocationContext)

        ' Set before the queries, because GetAppPermissionsByUserLocation and the access-level
        ' queries read it to decide which selection ID to send.
        AppUser.LocationContext = Context

        m_AppUserPermissions = GetAppPermissionsByUserLocation()
        m_AppUserPermissionsLastRetrievedDateStamp = TormevoDateTime.Now
        ' Loaded after the permissions so each entry can be linked to its AppPermission. Both
        ' timestamps are renewed, restarting the timed refresh.
        m_WorkingHoursAppPermissionAccessLevels = GetAppRoleAppPermissionAccessLevels.ToList
        m_WorkingHoursAppPermissionAccessLevels.ForEach(
            Sub(x)
                x.AppPermission = m_AppUserPermissions.Where(Function(y) y.ID = x.AppPermissionID).FirstOrDefault
            End Sub)
        m_WorkingHoursAppPermissionAccessLevelsLastRetrievedDateStamp = TormevoDateTime.Now
        m_AfterHoursAppPermissionAccessLevels = GetAppRoleAppPermissionAfterHoursAccessLevels.ToList
        m_AfterHoursAppPermissionAccessLevels.ForEach(
            Sub(x)
                x.AppPermission = m_AppUserPermissions.Where(Function(y) y.ID = x.AppPermissionID).FirstOrDefault
            End Sub)
        m_AfterHoursAppPermissionAccessLevelsLastRetrievedDateStamp = TormevoDateTime.Now

    End Sub


    Public Shared Function GetWorkLocationListsForUser(ByVal UserID As Integer, ByRef Clinics As List(Of Clinic), ByRef LocalAgencies As List(Of LocalAgency), ByRef StateAgencies As List(Of StateAgency), ByVal GetSpecialAccessLocation As Boolean, ByRef SpecialAccessClinicIDs As List(Of Integer), ByRef SpecialLocalAgencyAccessIDs As List(Of Integer), ByRef SpecialAccessStateAgencyIDs As List(Of Integer)) As Boolean

        Dim bolSuccess As Boolean = DataServicesFactory.GetSecurityDataservice.GetWorkLocationListsForUser(UserID, Clinics, LocalAgencies, StateAgencies, GetSpecialAccessLocation, SpecialAccessClinicIDs, SpecialLocalAgencyAccessIDs, SpecialAccessStateAgencyIDs)

        ' The data service fills the ByRef lists, and they must be non-Nothing afterwards for
        ' these loops. Each local agency then points to the state agency with its StateAgencyID,
        ' and each clinic to its local agency, or to Nothing when the parent is not in the lists.
        For Each LocalAgency As LocalAgency In LocalAgencies
            LocalAgency.StateAgency = (From _State In StateAgencies Where _State.ID = LocalAgency.StateAgencyID).FirstOrDefault
        Next

        For Each Clinic As Clinic In Clinics
            Clinic.LocalAgency = (From _Agency In LocalAgencies Where _Agency.ID = Clinic.LocalAgencyID).FirstOrDefault
        Next

        Return bolSuccess

    End Function

    Public Shared Function GetWorkLocationsForUser(ByVal UserID As Integer, ByRef Clinics As List(Of Clinic), ByRef LocalAgencies As List(Of LocalAgency), ByRef StateAgencies As List(Of StateAgency)) As Boolean
        Dim bolSuccess As Boolean = DataServicesFactory.GetSecurityDataservice.GetWorkLocationsForUser(UserID, Clinics, LocalAgencies, StateAgencies)
        ' Same wiring as GetWorkLocationListsForUser, without the special-access ID lists.
        For Each LocalAgency As LocalAgency In LocalAgencies
            LocalAgency.StateAgency = (From _State In StateAgencies Where _State.ID = LocalAgency.StateAgencyID).FirstOrDefault
        Next

        For Each Clinic As Clinic In Clinics
            Clinic.LocalAgency = (From _Agency In LocalAgencies Where _Agency.ID = Clinic.LocalAgencyID).FirstOrDefault
        Next

        Return bolSuccess

    End Function

    Public Function GetAppRoleAppPermissionAccessLevels() As IList(Of AppRoleAppPermissionAccessLevel)
        ' Only the ID for the active LocationContext is real. The If expression is typed Integer,
        ' so the other two levels are sent as 0, not as a null value. The active selection must be
        ' set, or .ID throws.
        Return DataServicesFactory.GetSecurityDataservice.GetAppRoleAppPermissionAccessLevels(ID, If(m_LocationContext = LocationContext.StateAgency, m_SelectedStateAgency.ID, Nothing), If(m_LocationContext = LocationContext.LocalAgency, m_SelectedLocalAgency.ID, Nothing), If(m_LocationContext = LocationContext.Clinic, m_SelectedClinicLocation.ID, Nothing))
    End Function

    Public Shared Function GetLoggedInUserLocations(ByVal UserID As Integer, GetSpecialAccessLocation As Boolean) As Tuple(Of List(Of Clinic), List(Of LocalAgency), List(Of StateAgency), List(Of Integer), List(Of Integer), List(Of Integer))
        ' Returns six lists: clinics, local agencies and state agencies, then three ID lists.
        ' GetWorkLocation and the instance GetLoggedInUserLocations consume them.
        Return DataServicesFactory.GetSecurityDataservice.GetLoggedInUserLocations(UserID, GetSpecialAccessLocation)
    End Function

    Public Function GetAppRoleAppPermissionAfterHoursAccessLevels() As IList(Of AppRoleAppPermissionAccessLevel)
        ' Same argument rule as GetAppRoleAppPermissionAccessLevels: inactive levels go out as 0.
        Return DataServicesFactory.GetSecurityDataservice.GetAppRoleAppPermissionAfterHoursAccessLevels(ID, If(m_LocationContext = LocationContext.StateAgency, m_SelectedStateAgency.ID, Nothing), If(m_LocationContext = LocationContext.LocalAgency, m_SelectedLocalAgency.ID, Nothing), If(m_LocationContext = LocationContext.Clinic, m_SelectedClinicLocation.ID, Nothing))
    End Function

    Public Shared Function GetLocalAgenciesByAppUserAppPermissionCode(ByVal UserID As Integer, ByVal AppPermissionCode As Integer) As IList(Of LocalAgency)
        ' These permission-code lookups pass straight through to the security data service with no
        ' caching.
        Return DataServicesFactory.GetSecurityDataservice.GetLocalAgenciesByAppUserAppPermissionCode(UserID, AppPermissionCode)
    End Function

    Public Shared Function GetStateAgenciesByAppUserAppPermissionCode(ByVal UserID As Integer, ByVal AppPermissionCode As Integer) As IList(Of StateAgency)
        Return DataServicesFactory.GetSecurityDataservice.GetStateAgenciesByAppUserAppPermissionCode(UserID, AppPermissionCode)
    End Function

    Public Shared Function GetLocalAgencyIDsByAppUserAppPermissionCode(ByVal UserID As Integer, ByVal AppPermissionCode As Integer) As IList(Of Integer)
        Return DataServicesFactory.GetSecurityDataservice.GetLocalAgencyIDsByAppUserAppPermissionCode(UserID, AppPermissionCode)
    End Function

    Public Shared Function GetClinicIDsByAppUserAppPermissionCode(ByVal UserID As Integer, ByVal AppPermissionCode As Integer) As IList(Of Integer)
        Return DataServicesFactory.GetSecurityDataservice.GetClinicIDsByAppUserAppPermissionCode(UserID, AppPermissionCode)
    End Function

    Public Shared Function GetClinicsByAppUserAppPermissionCode(ByVal UserID As Integer, ByVal AppPermissionCode As Integer) As IList(Of Clinic)
        Return DataServicesFactory.GetSecurityDataservice.GetClinicsByAppUserAppPermissionCode(UserID, AppPermissionCode)
    End Function

    Public Function GetAppPermissionsByUserLocation() As List(Of AppPermission)
        ' Same argument rule: the active selection's ID, and 0 for the other levels.
        Return DataServicesFactory.GetSecurityDataservice.GetAppPermissionsByUserLocation(ID, If(m_LocationContext = LocationContext.StateAgency, m_SelectedStateAgency.ID, Nothing), If(m_LocationContext = LocationContext.LocalAgency, m_SelectedLocalAgency.ID, Nothing), If(m_LocationContext = LocationContext.Clinic, m_SelectedClinicLocation.ID, Nothing)).ToList
    End Function

    Public Shared Function GetAccessLevelByAppPermissionCode(ByVal AppPermissionCode As Integer) As Integer
        Dim AccessLevel As Integer = 0
        Dim result As Boolean = True
        ' Reading AppUserPermissions here can trigger its timed refresh. The result is 0 when
        ' there are no permissions, the code is 0 or negative, the code matches no permission, or
        ' no role entry exists for it.
        If AppUserPermissions IsNot Nothing AndAlso AppUserPermissions.Count > 0 AndAlso AppPermissionCode > 0 Then
            ' The code is first mapped to a permission ID. Example: code 500 maps to ID 12, and
            ' during working hours the first entry with AppPermissionID 12 supplies AccessLevelID,
            ' say 3. After hours the same lookup reads AfterHoursAccessLevelID instead.
            Dim AppPermission = AppUserPermissions.Where(Function(_AppPerm) _AppPerm.AppPermissionCode = AppPermissionCode).FirstOrDefault
            If AppPermission IsNot Nothing Then
                If GetIsWorkingHoursOperation() Then
                    If WorkingHoursAppPermissionAccessLevels IsNot Nothing AndAlso WorkingHoursAppPermissionAccessLevels.Count > 0 Then

                        Dim AppRoleAppPerm = WorkingHoursAppPermissionAccessLevels.Where(Function(_AppRoleAppPermission) _AppRoleAppPermission.AppPermissionID = AppPermission.ID).FirstOrDefault()
                        If AppRoleAppPerm IsNot Nothing Then AccessLevel = AppRoleAppPerm.AccessLevelID

                    End If
                Else
                    If AfterHoursAppPermissionAccessLevels IsNot Nothing AndAlso AfterHoursAppPermissionAccessLevels.Count > 0 Then

                        Dim AppRoleAppPerm = AfterHoursAppPermissionAccessLevels.Where(Function(_AppRoleAppPermission) _AppRoleAppPermission.AppPermissionID = AppPermission.ID).FirstOrDefault()
                        If AppRoleAppPerm IsNot Nothing Then AccessLevel = AppRoleAppPerm.AfterHoursAccessLevelID

                    End If
                End If
            End If
        End If

        Return AccessLevel

    End Function

    Public Shared Function GetAllowLockedFieldOverrideByAppPermissionCode(ByVal AppPermissionCode As Integer) As Boolean
        Dim AllowLockedFieldRecordlevelOverride As Boolean
        If AppUserPermissions IsNot Nothing AndAlso AppUserPermissions.Count > 0 AndAlso AppPermissionCode > 0 Then
            Dim AppPermission = AppUserPermissions.Where(Function(_AppPerm) _AppPerm.AppPermissionCode = AppPermissionCode).FirstOrDefault
            If AppPermission IsNot Nothing Then
                If GetIsWorkingHoursOperation() Then
                    If WorkingHoursAppPermissionAccessLevels IsNot Nothing AndAlso WorkingHoursAppPermissionAccessLevels.Count > 0 Then

                        Dim AppRoleAppPerm = WorkingHoursAppPermissionAccessLevels.Where(Function(_AppRoleAppPermission) _AppRoleAppPermission.AppPermissionID = AppPermission.ID).FirstOrDefault()
                        ' Both branches read AllowLockedFieldOverride and differ only in which
                        ' list is searched. Any missing step leaves the default, False.
                        If AppRoleAppPerm IsNot Nothing Then AllowLockedFieldRecordlevelOverride = AppRoleAppPerm.AllowLockedFieldOverride
                    End If
                Else
                    If AfterHoursAppPermissionAccessLevels IsNot Nothing AndAlso AfterHoursAppPermissionAccessLevels.Count > 0 Then

                        Dim AppRoleAppPerm = AfterHoursAppPermissionAccessLevels.Where(Function(_AppRoleAppPermission) _AppRoleAppPermission.AppPermissionID = AppPermission.ID).FirstOrDefault()
                        If AppRoleAppPerm IsNot Nothing Then AllowLockedFieldRecordlevelOverride = AppRoleAppPerm.AllowLockedFieldOverride

                    End If
                End If
            End If
        End If

        Return AllowLockedFieldRecordlevelOverride

    End Function

    Private Shared Function GetIsWorkingHoursOperation() As Boolean
        Dim HoursOfOperationStartTime As TimeSpan
        Dim HoursOfOperationEndTime As TimeSpan
        Dim IsWorkingHoursOperation = True

        ' Only Clinic context is checked; every other context counts as working hours.
        Select Case LocationContext
            Case LocationContext.Clinic
                Dim MasterHours As Tuple(Of DateTime, List(Of MasterCalendarDayClinicHour)) = Tormevo.Model.Clinic.Current.MasterCalendarDayClinicHours
                ' Calendar hours for the day take priority. The window runs from the earliest
                ' start to the latest end plus the grace minutes, with no grace before the start.
                ' Example: 08:00–12:00 and 13:00–17:00 with 30 grace minutes give 08:00–17:30, so
                ' 12:30 is inside and 17:45 is not.
                If MasterHours IsNot Nothing AndAlso MasterHours.Item2 IsNot Nothing AndAlso MasterHours.Item2.Count > 0 Then
                    Dim Hours = MasterHours.Item2
                    ' Get the min and max of the hours of operations for the given day
                    HoursOfOperationStartTime = Hours.OrderBy(Function(_MasterCalendarClinicHour) _MasterCalendarClinicHour.StartTime).FirstOrDefault().StartTime
                    HoursOfOperationEndTime = Hours.OrderByDescending(Function(_MasterCalendarClinicHour) _MasterCalendarClinicHour.EndTime).FirstOrDefault().EndTime

                    ' Add grace period.
                    HoursOfOperationEndTime = HoursOfOperationEndTime + New TimeSpan(0, SystemConfiguration.Current.SecurityPermissionsGracePeriodMinutes, 0)

                    ' Do we live in Kansas?
                    If TormevoDateTime.TimeOfDay >= HoursOfOperationStartTime _
                                  AndAlso TormevoDateTime.TimeOfDay <= HoursOfOperationEndTime Then
                        ' We are in Kansas, Toto.
                    Else
                        ' We are not in Kansas anymore.
                        IsWorkingHoursOperation = False
                    End If
                Else
                    ' Without calendar hours it falls back to the clinic's working days. A day not
                    ' listed is after hours, and a listed day uses the default hours with the same
                    ' window rule. No working days, or no default hours, leave the result True.
                    If Tormevo.Model.Clinic.Current.WorkingDays IsNot Nothing AndAlso Tormevo.Model.Clinic.Current.WorkingDays.Count > 0 Then
                        If Tormevo.Model.Clinic.Current.WorkingDays.Contains(TormevoDate.DayOfWeek) Then
                            Dim Hours = Tormevo.Model.Clinic.Current.DefaultHoursOfOperation
                            If Hours IsNot Nothing AndAlso Hours.Count > 0 Then

                                ' Get the min and max of the hours of operations for the given day
                                HoursOfOperationStartTime = Hours.OrderBy(Function(_ClinicHour) _ClinicHour.StartTime).FirstOrDefault().StartTime
                                HoursOfOperationEndTime = Hours.OrderByDescending(Function(_ClinicHour) _ClinicHour.EndTime).FirstOrDefault().EndTime

                                ' Add grace period.
                                HoursOfOperationEndTime = HoursOfOperationEndTime + New TimeSpan(0, SystemConfiguration.Current.SecurityPermissionsGracePeriodMinutes, 0)

                                ' Do we live in Kansas?
                                If TormevoDateTime.TimeOfDay >= HoursOfOperationStartTime _
                                  AndAlso TormevoDateTime.TimeOfDay <= HoursOfOperationEndTime Then
                                    ' We are in Kansas, Toto.
                                Else
                                    ' We are not in Kansas anymore.
                                    IsWorkingHoursOperation = False
                                End If
                            End If
                        Else
                            IsWorkingHoursOperation = False
                        End If
                    End If
                End If
        End Select

        Return IsWorkingHoursOperation
    End Function


    Public Sub GetUserLocations()
        ' The lists start empty so the data service has non-Nothing ByRef targets. All three
        ' fields are replaced together, which is what the Clinics, LocalAgencies and StateAgencies
        ' getters rely on.
        Dim Clinics As New List(Of Clinic)
        Dim LocalAgencies As New List(Of LocalAgency)
        Dim StateAgencies As New List(Of StateAgency)

        GetWorkLocationsForUser(ID, Clinics, LocalAgencies, StateAgencies)

        m_Clinics = Clinics
        m_LocalAgencies = LocalAgencies
        m_StateAgencies = StateAgencies
    End Sub

    Public Sub GetLoggedInUserLocations()
        ' Loads with special-access locations included. Only Item1 to Item3 and Item6 are kept on
        ' the instance; Item4 and Item5 are dropped.
        Dim result = GetLoggedInUserLocations(ID, True)
        m_ClinicNames = result.Item1
        m_LocalAgencyNames = result.Item2
        m_StateAgencyNames = result.Item3
        m_SpecialAccessStateAgencyIDs = result.Item6
    End Sub

#End Region

#Region "Private Methods"
    Private Shared Function GenerateResetPasswordID(ByVal Length As Integer, ByVal IncludeSpecialCharacters As Integer, ByVal IncludeNumbers As Integer, ByVal IncludeUpperCase As Integer, ByVal IncludeLowerCase As Integer, Optional ByVal Reset As Boolean = False) As String
        Dim rdNumeric As Random = New Random(100)
        Dim rdSpecial As Random = New Random(500)
        Dim rdUpperCase As Random = New Random(50)
        Dim ResetID As String = String.Empty
        Dim rdLowerCase As Random = New Random(50)
        ' The ID comes from RandomPassword.Generate with the given length, numeric, uppercase and
        ' lowercase counts and zero special characters.
        ResetID = RandomPassword.Generate(Length, 0, IncludeNumbers, IncludeUpperCase, IncludeLowerCase)
        Return ResetID
    End Function

    Public Shared Function GetUserByResetPasswordID(ByVal resetPasswordID As String) As AppUser
        Dim Reset As New AppUser

        ' Any exception from the lookup gives Nothing, so Nothing means either no match or a
        ' failed call.
        Try
            Reset = DataServicesFactory.GetSecurityDataservice.GetUserByResetPasswordID(resetPasswordID)
        Catch
            Reset = Nothing
        End Try
        Return Reset
    End Function

    Public Shared Sub CheckExistingUserName(ByVal userName As String, ByRef returnCode As AppUser.ReturnCode)
        Dim appUserServiceClient As ISecurityDataService = DataServicesFactory.GetSecurityDataservice
        Dim existingUser As AppUser = appUserServiceClient.GetUserByUserName(userName)
        ' Sets returnCode to UserDoesNotExists or UserAlreadyExists from a by-name lookup; no
        ' other value is produced.
        If existingUser Is Nothing Then
            returnCode = AppUser.ReturnCode.UserDoesNotExists
        Else
            returnCode = AppUser.ReturnCode.UserAlreadyExists
        End If
    End Sub

    Public Shared Function GetUserNameSuggestions(ByVal userName As String) As String()
        ' rule for generating AppUserName - change it if no longer applicable
        Dim upperBound As Integer = 3
        Dim ctr As Integer = 0
        Dim index As Integer = 1
        Dim userNameSuggestions As String() = New String(upperBound - 1) {}
        ' Appends 1, 2, 3 and so on to the name and keeps the first three that GetUser finds no
        ' user for. Example: if jdoe1 exists and jdoe2 to jdoe4 are free, the result is jdoe2,
        ' jdoe3, jdoe4. Each try queries the data service.
        While ctr < upperBound
            Dim suggestedUserName As String = userName & index
            Dim user As AppUser = AppUser.GetUser(suggestedUserName)
            If user Is Nothing Then
                userNameSuggestions(ctr) = suggestedUserName
                ctr += 1
            End If
            index += 1
        End While

        Return userNameSuggestions
    End Function

    Public Function AddOrUpdateUser() As Integer
        ' Sends this whole instance to the data service and returns the Integer it gives back.
        Return DataServicesFactory.GetSecurityDataservice.SaveOrUpdateUserProfile(Me)
    End Function

    Public Function AddAppUserToFamily(ByVal FamilyID As Integer) As Boolean
        Return DataServicesFactory.GetSecurityDataservice.AddAppUserToFamily(Me.ID, FamilyID)
    End Function

    ''' <summary>
    ''' Parameterless constructor used by the New AppUser expressions in this class.
    ''' </summary>
    Sub New()
    End Sub

    Public Shared Function ValidatePassword(ByVal Password As String, ByVal MinimumLength As Integer, ByVal MaximumLength As Integer, ByVal MinimumNumbers As Integer, ByVal MinimumUpperCase As Integer, ByVal MinimumSpecial As Integer) As Boolean

        ' Nothing or empty fails before the pattern is built.
        If String.IsNullOrEmpty(Password) Then
            Return False
        End If

        ' Three lookaheads require MinimumNumbers digits, MinimumUpperCase A–Z letters and
        ' MinimumSpecial characters from @#$%^&+=, within MinimumLength to MaximumLength
        ' characters. With 2, 1, 1 and 8 to 20, "Abc1d2#x" passes and "Abc1d2!x" fails. A maximum
        ' below the minimum makes Regex throw.
        Dim str As String = "^(?=(.*\d.*){" & MinimumNumbers.ToString() & ",})(?=(.*[A-Z].*){" & MinimumUpperCase.ToString() & ",})(?=(.*[@#$%^&+=].*){" & MinimumSpecial.ToString() & ",}).{" & MinimumLength.ToString() & "," & MaximumLength.ToString() & "}$"

        Return Regex.IsMatch(Password, str)
    End Function

    ''' <summary>
    ''' Returns a list of Local Agency IDs the user has access to for the "Select the Location on which You Would like to Work" page for Vendors.
    ''' </summary>
    ''' <param name="bCanViewAllLocalAgencies">Boolean that determines whether or not a use can see All local agencies or just the agencies assigned to them.</param>
    ''' <returns>List of local agency IDs.</returns>
    ''' <remarks></remarks>
    Public Function GetVendorAvailableLocalAgencyIDs(bCanViewAllLocalAgencies As Boolean) As List(Of Integer)
        ' When all agencies may be viewed the list is empty. Otherwise it holds the user's agency
        ' IDs for the permission code shown, or only -1 when there are none, so it is never empty
        ' on that path.
        If bCanViewAllLocalAgencies Then
            Dim listOfLocalAgencyIDs As New List(Of Integer)
            Return listOfLocalAgencyIDs
        Else
            'this will get all of the users assigned local agencies
            Dim localAgencyIDs = AppUser.GetLocalAgencyIDsByAppUserAppPermissionCode(Me.ID, 200042).ToList
            If localAgencyIDs.Count = 0 Then
                localAgencyIDs.Add(-1)
            End If
            Return localAgencyIDs
        End If

    End Function


    ''' <summary>
    ''' Returns a list of local Agencies for the user based on their permission level
    ''' </summary>
    ''' <param name="bCanViewAllLocalAgencies">Bool provided by the requesting presenter representing if the user can see all local agencies</param>
    ''' <returns>List of local agencies as Vendor.GetLocalAgencies</returns>
    ''' <remarks></remarks>
    Public Function GetVendorAvailableLocalAgencies(bCanViewAllLocalAgencies As Boolean, Optional HideUnassignedLocalAgencies As Boolean? = Nothing) As List(Of LocalAgency)
        Dim result = Vendor.GetLocalAgencies.ToList
        ' Filters only when the user cannot view all and HideUnassignedLocalAgencies is True; a
        ' Nothing flag counts as False. The filter keeps agencies whose IDs are assigned, or only
        ' ID -1 when none are.
        If Not bCanViewAllLocalAgencies AndAlso HideUnassignedLocalAgencies.GetValueOrDefault(False) Then
            Dim listOfLocalAgencyIDs As List(Of Integer) = GetVendorAvailableLocalAgencyIDs(bCanViewAllLocalAgencies)
            Return result.Where(Function(m) listOfLocalAgencyIDs.Contains(m.ID)).ToList
        Else
            Return result
        End If
    End Function

    ''' <summary>
    ''' Returns a list of clinics that the user has access to based on their permission level and assigned local agencies and clinics.
    ''' </summary>
    ''' <param name="bCanViewAllLocalAgencies">Bool provided by the requesting presenter representing if the user can see all local agencies</param>
    ''' <returns>List of clinic as Vendor.GetAllClinics</returns>
    ''' <remarks></remarks>
    Public Function GetVendorAvailableLocalClinics(bCanViewAllLocalAgencies As Boolean, Optional HideUnassignedLocalAgencies As Boolean? = Nothing) As List(Of Clinic)
        Dim result = Clinic.GetAllClinics(False).ToList
        ' Same rule as GetVendorAvailableLocalAgencies, but it matches each clinic's LocalAgencyID
        ' against the assigned agency IDs.
        If Not bCanViewAllLocalAgencies AndAlso HideUnassignedLocalAgencies.GetValueOrDefault(False) Then
            Dim listOfLocalAgencyIDs As List(Of Integer) = GetVendorAvailableLocalAgencyIDs(bCanViewAllLocalAgencies)
            Return result.Where(Function(m) listOfLocalAgencyIDs.Contains(m.LocalAgencyID)).ToList
        Else
            Return result
        End If
    End Function

    ''' <summary>
    ''' Returns a list of clinic IDs' that the user has access to based on their permission level and assigned local agencies and clinics.
    ''' </summary>
    ''' <param name="bCanViewAllLocalAgencies">Bool provided by the requesting presenter representing if the user can see all local agencies.</param>
    ''' <returns>List of clinic IDs.</returns>
    ''' <remarks></remarks>
    Public Function GetVendorAvailableLocalClinicIDs(bCanViewAllLocalAgencies As Boolean, Optional HideUnassignedLocalAgencies As Boolean? = Nothing) As List(Of Integer)
        Dim listOfClinics As List(Of Clinic) = GetVendorAvailableLocalClinics(bCanViewAllLocalAgencies, HideUnassignedLocalAgencies)
        If listOfClinics Is Nothing Then
            Return New List(Of Integer)
        End If
        ' Distinct removes repeated clinic IDs, so each ID appears once even if the clinic list
        ' repeats it.
        Return listOfClinics.Select(Function(c) c.ID).Distinct().ToList()
    End Function

    Public Shared Function GetUsersByCriteria(filter As AppUserSearchFilter) As List(Of AppUser)
        ' A filter without manageable user types returns an empty list and skips the data service.
        ' The filter itself must not be Nothing.
        If Not (filter.ManageableAppUserTypeIDs IsNot Nothing AndAlso filter.ManageableAppUserTypeIDs.Count > 0) Then
            Return New List(Of AppUser)
        End If
        Return DataServicesFactory.GetSecurityDataservice.GetUsersByCriteria(filter).ToList()
    End Function

    Public Shared Function GetUserCountByCriteria(filter As AppUserSearchFilter) As Integer
        ' Same guard as GetUsersByCriteria, answering 0 without a query.
        If Not (filter.ManageableAppUserTypeIDs IsNot Nothing AndAlso filter.ManageableAppUserTypeIDs.Count > 0) Then
            Return 0
        End If

        Return DataServicesFactory.GetSecurityDataservice.GetUserCountByCriteria(filter)
    End Function

    Public Shared Function GetUserByUserName(ByVal UserName As String) As AppUser
        Return DataServicesFactory.GetSecurityDataservice.GetUserByUserName(UserName)
    End Function

    ''' <summary>
    ''' Backing fields for the navigation properties below. The collection fields stay Nothing until
    ''' first read or assignment.
    ''' </summary>
    Private _WICTasks As WICTask
    Private _checkouts As ICollection(Of Checkout)
    Private _checkouts1 As ICollection(Of Checkout)
    Private _checkouts2 As ICollection(Of Checkout)
    Private _checkouts3 As ICollection(Of Checkout)
    Private _clinicCheckouts As ICollection(Of ClinicCheckout)
    Private _clinicCheckouts1 As ICollection(Of ClinicCheckout)
    Private _clinicCheckouts2 As ICollection(Of ClinicCheckout)
    Private _clinicSynchronizationStatistics As ICollection(Of ClinicSynchronizationStatistic)
    Private _clinicSynchronizationStatistics1 As ICollection(Of ClinicSynchronizationStatistic)
    Private _clinicSynchronizationStatistics2 As ICollection(Of ClinicSynchronizationStatistic)
    Private _clinicSynchronizationStatistics3 As ICollection(Of ClinicSynchronizationStatistic)
    Private _Communications As ICollection(Of Communication)
    Private _LoginExceptionMessage As String
    Private _appUser1 As ICollection(Of AppUser)
    Private _appUser2 As AppUser
    Private _appUser11 As ICollection(Of AppUser)
    Private _appUser3 As AppUser
    Private _clinic As Clinic
    Private _appUser12 As ICollection(Of AppUser)
    Private _appUser4 As AppUser
    Private _clinics1 As ICollection(Of Clinic)

    <DataMember(EmitDefaultValue:=False)>
    Public Property WICTasks() As WICTask
        Get
            Return _WICTasks
        End Get
        Set(value As WICTask)
            _WICTasks = value
        End Set
    End Property

    Public Overridable Property Checkouts As ICollection(Of Checkout)
        Get
            ' The getter creates a FixupCollection on first read and hooks CollectionChanged to
            ' FixupCheckouts. Adding a Checkout sets its AppUser to this user, and removing it
            ' clears that link. The other collection properties follow this pattern.
            If _checkouts Is Nothing Then
                Dim newCollection = New FixupCollection(Of Checkout)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupCheckouts
                _checkouts = newCollection
            End If
            Return _checkouts
        End Get
        Set(value As ICollection(Of Checkout))
            ' Assigning the same instance does nothing. Otherwise the handler moves from the old
            ' collection to the new one, and a collection that is not a FixupCollection is stored
            ' without link syncing.
            If Not ReferenceEquals(_checkouts, value) Then
                Dim previousValue = TryCast(_checkouts, FixupCollection(Of Checkout))
                If Not previousValue Is Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupCheckouts
                End If

                _checkouts = value
                Dim newValue = TryCast(value, FixupCollection(Of Checkout))
                If Not newValue Is Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupCheckouts
                End If
            End If
        End Set
    End Property

    Public Overridable Property Checkouts2() As ICollection(Of Checkout)
        Get
            ' Same pattern as Checkouts, but FixupCheckouts2 sets each Checkout's AppUser2.
            If _checkouts2 Is Nothing Then
                Dim newCollection = New FixupCollection(Of Checkout)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupCheckouts2
                _checkouts2 = newCollection
            End If
            Return _checkouts2
        End Get
        Set(value As ICollection(Of Checkout))
            If Not ReferenceEquals(_checkouts2, value) Then
                Dim previousValue = TryCast(_checkouts2, FixupCollection(Of Checkout))
                If Not previousValue Is Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupCheckouts2
                End If

                _checkouts2 = value
                Dim newValue = TryCast(value, FixupCollection(Of Checkout))
                If Not newValue Is Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupCheckouts2
                End If
            End If
        End Set
    End Property

    Public Overridable Property Checkouts3() As ICollection(Of Checkout)
        Get
            ' Same pattern, syncing each Checkout's AppUser3 through FixupCheckouts3.
            If _checkouts3 Is Nothing Then
                Dim newCollection = New FixupCollection(Of Checkout)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupCheckouts3
                _checkouts3 = newCollection
            End If
            Return _checkouts3
        End Get
        Set(value As ICollection(Of Checkout))
            If Not ReferenceEquals(_checkouts3, value) Then
                Dim previousValue = TryCast(_checkouts3, FixupCollection(Of Checkout))
                If Not previousValue Is Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupCheckouts3
                End If

                _checkouts3 = value
                Dim newValue = TryCast(value, FixupCollection(Of Checkout))
                If Not newValue Is Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupCheckouts3
                End If
            End If
        End Set
    End Property

    Public Overridable Property ClinicCheckouts() As ICollection(Of ClinicCheckout)
        Get
            ' Same pattern for ClinicCheckout items, syncing their AppUser through
            ' FixupClinicCheckouts.
            If _clinicCheckouts Is Nothing Then
                Dim newCollection = New FixupCollection(Of ClinicCheckout)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupClinicCheckouts
                _clinicCheckouts = newCollection
            End If
            Return _clinicCheckouts
        End Get
        Set(value As ICollection(Of ClinicCheckout))
            If Not ReferenceEquals(_clinicCheckouts, value) Then
                Dim previousValue = TryCast(_clinicCheckouts, FixupCollection(Of ClinicCheckout))
                If Not previousValue Is Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupClinicCheckouts
                End If

                _clinicCheckouts = value
                Dim newValue = TryCast(value, FixupCollection(Of ClinicCheckout))
                If Not newValue Is Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupClinicCheckouts
                End If
            End If
        End Set
    End Property

    Public Overridable Property ClinicCheckouts1() As ICollection(Of ClinicCheckout)
        Get
            ' Same pattern, syncing each ClinicCheckout's AppUser1.
            If _clinicCheckouts1 Is Nothing Then
                Dim newCollection = New FixupCollection(Of ClinicCheckout)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupClinicCheckouts1
                _clinicCheckouts1 = newCollection
            End If
            Return _clinicCheckouts1
        End Get
        Set(value As ICollection(Of ClinicCheckout))
            If Not ReferenceEquals(_clinicCheckouts1, value) Then
                Dim previousValue = TryCast(_clinicCheckouts1, FixupCollection(Of ClinicCheckout))
                If Not previousValue Is Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupClinicCheckouts1
                End If

                _clinicCheckouts1 = value
                Dim newValue = TryCast(value, FixupCollection(Of ClinicCheckout))
                If Not newValue Is Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupClinicCheckouts1
                End If
            End If
        End Set
    End Property

    Public Overridable Property ClinicCheckouts2() As ICollection(Of ClinicCheckout)
        Get
            ' Same pattern, syncing each ClinicCheckout's AppUser2.
            If _clinicCheckouts2 Is Nothing Then
                Dim newCollection = New FixupCollection(Of ClinicCheckout)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupClinicCheckouts2
                _clinicCheckouts2 = newCollection
            End If
            Return _clinicCheckouts2
        End Get
        Set(value As ICollection(Of ClinicCheckout))
            If Not ReferenceEquals(_clinicCheckouts2, value) Then
                Dim previousValue = TryCast(_clinicCheckouts2, FixupCollection(Of ClinicCheckout))
                If Not previousValue Is Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupClinicCheckouts2
                End If

                _clinicCheckouts2 = value
                Dim newValue = TryCast(value, FixupCollection(Of ClinicCheckout))
                If Not newValue Is Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupClinicCheckouts2
                End If
            End If
        End Set
    End Property

    Public Overridable Property Checkouts1() As ICollection(Of Checkout)
        Get
            ' Same pattern, syncing each Checkout's AppUser1 through FixupCheckouts1.
            If _checkouts1 Is Nothing Then
                Dim newCollection = New FixupCollection(Of Checkout)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupCheckouts1
                _checkouts1 = newCollection
            End If
            Return _checkouts1
        End Get
        Set(value As ICollection(Of Checkout))
            If Not ReferenceEquals(_checkouts1, value) Then
                Dim previousValue = TryCast(_checkouts1, FixupCollection(Of Checkout))
                If Not previousValue Is Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupCheckouts1
                End If

                _checkouts1 = value
                Dim newValue = TryCast(value, FixupCollection(Of Checkout))
                If Not newValue Is Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupCheckouts1
                End If
            End If
        End Set
    End Property

    Public Overridable Property ClinicSynchronizationStatistics As ICollection(Of ClinicSynchronizationStatistic)
        Get
            ' Same pattern for ClinicSynchronizationStatistic items, syncing their AppUser.
            If _clinicSynchronizationStatistics Is Nothing Then
                Dim newCollection = New FixupCollection(Of ClinicSynchronizationStatistic)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupClinicSynchronizationStatistics
                _clinicSynchronizationStatistics = newCollection
            End If
            Return _clinicSynchronizationStatistics
        End Get
        Set(value As ICollection(Of ClinicSynchronizationStatistic))
            If Not ReferenceEquals(_clinicSynchronizationStatistics, value) Then
                Dim previousValue = TryCast(_clinicSynchronizationStatistics, FixupCollection(Of ClinicSynchronizationStatistic))
                If Not previousValue Is Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupClinicSynchronizationStatistics
                End If

                _clinicSynchronizationStatistics = value
                Dim newValue = TryCast(value, FixupCollection(Of ClinicSynchronizationStatistic))
                If Not newValue Is Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupClinicSynchronizationStatistics
                End If
            End If
        End Set
    End Property

    Public Overridable Property ClinicSynchronizationStatistics1 As ICollection(Of ClinicSynchronizationStatistic)
        Get
            ' Same pattern, syncing each statistic's AppUser1.
            If _clinicSynchronizationStatistics1 Is Nothing Then
                Dim newCollection = New FixupCollection(Of ClinicSynchronizationStatistic)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupClinicSynchronizationStatistics1
                _clinicSynchronizationStatistics1 = newCollection
            End If
            Return _clinicSynchronizationStatistics1
        End Get
        Set(value As ICollection(Of ClinicSynchronizationStatistic))
            If Not ReferenceEquals(_clinicSynchronizationStatistics1, value) Then
                Dim previousValue = TryCast(_clinicSynchronizationStatistics1, FixupCollection(Of ClinicSynchronizationStatistic))
                If Not previousValue Is Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupClinicSynchronizationStatistics1
                End If

                _clinicSynchronizationStatistics1 = value
                Dim newValue = TryCast(value, FixupCollection(Of ClinicSynchronizationStatistic))
                If Not newValue Is Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupClinicSynchronizationStatistics1
                End If
            End If
        End Set
    End Property

    Public Overridable Property ClinicSynchronizationStatistics2() As ICollection(Of ClinicSynchronizationStatistic)
        Get
            ' Same pattern, syncing each statistic's AppUser2.
            If _clinicSynchronizationStatistics2 Is Nothing Then
                Dim newCollection = New FixupCollection(Of ClinicSynchronizationStatistic)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupClinicSynchronizationStatistics2
                _clinicSynchronizationStatistics2 = newCollection
            End If
            Return _clinicSynchronizationStatistics2
        End Get
        Set(value As ICollection(Of ClinicSynchronizationStatistic))
            If Not ReferenceEquals(_clinicSynchronizationStatistics2, value) Then
                Dim previousValue = TryCast(_clinicSynchronizationStatistics2, FixupCollection(Of ClinicSynchronizationStatistic))
                If Not previousValue Is Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupClinicSynchronizationStatistics2
                End If

                _clinicSynchronizationStatistics2 = value
                Dim newValue = TryCast(value, FixupCollection(Of ClinicSynchronizationStatistic))
                If Not newValue Is Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupClinicSynchronizationStatistics2
                End If
            End If
        End Set
    End Property

    Public Overridable Property ClinicSynchronizationStatistics3() As ICollection(Of ClinicSynchronizationStatistic)
        Get
            ' Same pattern, syncing each statistic's AppUser3.
            If _clinicSynchronizationStatistics3 Is Nothing Then
                Dim newCollection = New FixupCollection(Of ClinicSynchronizationStatistic)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupClinicSynchronizationStatistics3
                _clinicSynchronizationStatistics3 = newCollection
            End If
            Return _clinicSynchronizationStatistics3
        End Get
        Set(value As ICollection(Of ClinicSynchronizationStatistic))
            If Not ReferenceEquals(_clinicSynchronizationStatistics3, value) Then
                Dim previousValue = TryCast(_clinicSynchronizationStatistics3, FixupCollection(Of ClinicSynchronizationStatistic))
                If Not previousValue Is Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupClinicSynchronizationStatistics3
                End If

                _clinicSynchronizationStatistics3 = value
                Dim newValue = TryCast(value, FixupCollection(Of ClinicSynchronizationStatistic))
                If Not newValue Is Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupClinicSynchronizationStatistics3
                End If
            End If
        End Set
    End Property

    Private Sub FixupClinicSynchronizationStatistics(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        ' New items point to this user. Removed items are cleared only if they still point here,
        ' so an item already moved to another user keeps its new link. Every Fixup collection
        ' handler below follows this rule for its own property.
        If e.NewItems IsNot Nothing Then
            For Each item As ClinicSynchronizationStatistic In e.NewItems
                item.AppUser = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As ClinicSynchronizationStatistic In e.OldItems
                If ReferenceEquals(item.AppUser, Me) Then
                    item.AppUser = Nothing
                End If
            Next
        End If
    End Sub
    Private Sub FixupClinicSynchronizationStatistics1(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As ClinicSynchronizationStatistic In e.NewItems
                ' Links through AppUser1 rather than AppUser, matching the
                ' ClinicSynchronizationStatistics1 collection.
                item.AppUser1 = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As ClinicSynchronizationStatistic In e.OldItems
                If ReferenceEquals(item.AppUser1, Me) Then
                    item.AppUser1 = Nothing
                End If
            Next
        End If
    End Sub
    Private Sub FixupClinicSynchronizationStatistics2(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As ClinicSynchronizationStatistic In e.NewItems
                ' Links through AppUser2, matching ClinicSynchronizationStatistics2.
                item.AppUser2 = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As ClinicSynchronizationStatistic In e.OldItems
                If ReferenceEquals(item.AppUser2, Me) Then
                    item.AppUser2 = Nothing
                End If
            Next
        End If
    End Sub
    Private Sub FixupClinicSynchronizationStatistics3(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As ClinicSynchronizationStatistic In e.NewItems
                ' Links through AppUser3, matching ClinicSynchronizationStatistics3.
                item.AppUser3 = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As ClinicSynchronizationStatistic In e.OldItems
                If ReferenceEquals(item.AppUser3, Me) Then
                    item.AppUser3 = Nothing
                End If
            Next
        End If
    End Sub
    Private Sub FixupCheckouts(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As Checkout In e.NewItems
                ' Links each Checkout's AppUser for the Checkouts collection.
                item.AppUser = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As Checkout In e.OldItems
                If ReferenceEquals(item.AppUser, Me) Then
                    item.AppUser = Nothing
                End If
            Next
        End If
    End Sub
    Private Sub FixupCheckouts1(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As Checkout In e.NewItems
                ' Links each Checkout's AppUser1 for the Checkouts1 collection.
                item.AppUser1 = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As Checkout In e.OldItems
                If ReferenceEquals(item.AppUser1, Me) Then
                    item.AppUser1 = Nothing
                End If
            Next
        End If
    End Sub
    Private Sub FixupCheckouts2(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As Checkout In e.NewItems
                ' Links each Checkout's AppUser2 for the Checkouts2 collection.
                item.AppUser2 = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As Checkout In e.OldItems
                If ReferenceEquals(item.AppUser2, Me) Then
                    item.AppUser2 = Nothing
                End If
            Next
        End If
    End Sub
    Private Sub FixupCheckouts3(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As Checkout In e.NewItems
                ' Links each Checkout's AppUser3 for the Checkouts3 collection.
                item.AppUser3 = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As Checkout In e.OldItems
                If ReferenceEquals(item.AppUser3, Me) Then
                    item.AppUser3 = Nothing
                End If
            Next
        End If
    End Sub
    Private Sub FixupClinicCheckouts(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As ClinicCheckout In e.NewItems
                ' Links each ClinicCheckout's AppUser for the ClinicCheckouts collection.
                item.AppUser = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As ClinicCheckout In e.OldItems
                If ReferenceEquals(item.AppUser, Me) Then
                    item.AppUser = Nothing
                End If
            Next
        End If
    End Sub
    Private Sub FixupClinicCheckouts1(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As ClinicCheckout In e.NewItems
                ' Links each ClinicCheckout's AppUser1 for ClinicCheckouts1.
                item.AppUser1 = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As ClinicCheckout In e.OldItems
                If ReferenceEquals(item.AppUser1, Me) Then
                    item.AppUser1 = Nothing
                End If
            Next
        End If
    End Sub
    Private Sub FixupClinicCheckouts2(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As ClinicCheckout In e.NewItems
                ' Links each ClinicCheckout's AppUser2 for ClinicCheckouts2.
                item.AppUser2 = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As ClinicCheckout In e.OldItems
                If ReferenceEquals(item.AppUser2, Me) Then
                    item.AppUser2 = Nothing
                End If
            Next
        End If
    End Sub

    Public Overridable Property Communications As ICollection(Of Communication)
        Get
            ' Same collection pattern for Communication items, syncing their AppUser through
            ' FixupCommunications.
            If _Communications Is Nothing Then
                Dim newCollection = New FixupCollection(Of Communication)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupCommunications
                _Communications = newCollection
            End If
            Return _Communications
        End Get
        Set(value As ICollection(Of Communication))
            If Not ReferenceEquals(_Communications, value) Then
                Dim previousValue = TryCast(_Communications, FixupCollection(Of Communication))
                If Not previousValue Is Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupCommunications
                End If

                _Communications = value
                Dim newValue = TryCast(value, FixupCollection(Of Communication))
                If Not newValue Is Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupCommunications
                End If
            End If
        End Set
    End Property

    Private Sub FixupCommunications(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As Communication In e.NewItems
                ' Points each added Communication at this user, and clears removed ones only while
                ' they still point here.
                item.AppUser = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As Communication In e.OldItems
                If ReferenceEquals(item.AppUser, Me) Then
                    item.AppUser = Nothing
                End If
            Next
        End If
    End Sub

    Public Property LoginExceptionMessage() As String
        Get
            Return _LoginExceptionMessage
        End Get
        Set(value As String)
            _LoginExceptionMessage = value
        End Set
    End Property

    Public Sub LogOut()

        ' Clears the shared session state even though this is an instance method: the user,
        ' credential, permission caches, stamps, selections and context. Selections are cleared
        ' through the fields, so the clinic setter's configuration load does not run.
        m_LoggedInUser = Nothing
        SetCredential(Nothing, Nothing)
        m_AppUserPermissions = Nothing
        m_AppUserPermissionsLastRetrievedDateStamp = Nothing
        m_WorkingHoursAppPermissionAccessLevels = Nothing
        m_WorkingHoursAppPermissionAccessLevelsLastRetrievedDateStamp = Nothing
        m_AfterHoursAppPermissionAccessLevels = Nothing
        m_AfterHoursAppPermissionAccessLevelsLastRetrievedDateStamp = Nothing
        m_SelectedClinicLocation = Nothing
        m_SelectedLocalAgency = Nothing
        m_SelectedStateAgency = Nothing
        LocationContext = LocationContext.None
    End Sub

    Public Overridable Property AppUser1() As ICollection(Of AppUser)
        Get
            ' Holds the users whose AppUser2 is this user; FixupAppUser1 sets that reference on
            ' add and clears it on remove.
            If _appUser1 Is Nothing Then
                Dim newCollection = New FixupCollection(Of AppUser)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupAppUser1
                _appUser1 = newCollection
            End If
            Return _appUser1
        End Get
        Set(value As ICollection(Of AppUser))
            If Not ReferenceEquals(_appUser1, value) Then
                Dim previousValue = TryCast(_appUser1, FixupCollection(Of AppUser))
                If Not previousValue Is Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupAppUser1
                End If

                _appUser1 = value
                Dim newValue = TryCast(value, FixupCollection(Of AppUser))
                If Not newValue Is Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupAppUser1
                End If
            End If
        End Set
    End Property

    Public Overridable Property AppUser2() As AppUser
        Get
            Return _appUser2
        End Get
        Set(value As AppUser)
            ' Reference side of the AppUser1 relationship. FixupAppUser2 runs only when a
            ' different instance is assigned.
            If Not ReferenceEquals(_appUser2, value) Then
                Dim previousValue = _appUser2
                _appUser2 = value
                FixupAppUser2(previousValue)
            End If
        End Set
    End Property

    Public Overridable Property AppUser11() As ICollection(Of AppUser)
        Get
            ' Holds the users whose AppUser3 is this user, kept in step by FixupAppUser11.
            If _appUser11 Is Nothing Then
                Dim newCollection = New FixupCollection(Of AppUser)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupAppUser11
                _appUser11 = newCollection
            End If
            Return _appUser11
        End Get
        Set(value As ICollection(Of AppUser))
            If Not ReferenceEquals(_appUser11, value) Then
                Dim previousValue = TryCast(_appUser11, FixupCollection(Of AppUser))
                If Not previousValue Is Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupAppUser11
                End If

                _appUser11 = value
                Dim newValue = TryCast(value, FixupCollection(Of AppUser))
                If Not newValue Is Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupAppUser11
                End If
            End If
        End Set
    End Property

    Public Overridable Property AppUser3() As AppUser
        Get
            Return _appUser3
        End Get
        Set(value As AppUser)
            ' Reference side of the AppUser11 relationship, kept in step by FixupAppUser3.
            If Not ReferenceEquals(_appUser3, value) Then
                Dim previousValue = _appUser3
                _appUser3 = value
                FixupAppUser3(previousValue)
            End If
        End Set
    End Property

    Public Overridable Property Clinic() As Clinic
        Get
            Return _clinic
        End Get
        Set(value As Clinic)
            ' Reference side of the clinic's AppUsers list. FixupClinic also rewrites
            ' DefaultClinicID, which moves what DefaultClinic loads.
            If Not ReferenceEquals(_clinic, value) Then
                Dim previousValue = _clinic
                _clinic = value
                FixupClinic(previousValue)
            End If
        End Set
    End Property

    Public Overridable Property AppUser12() As ICollection(Of AppUser)
        Get
            ' Holds the users whose AppUser4 is this user, kept in step by FixupAppUser12.
            If _appUser12 Is Nothing Then
                Dim newCollection = New FixupCollection(Of AppUser)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupAppUser12
                _appUser12 = newCollection
            End If
            Return _appUser12
        End Get
        Set(value As ICollection(Of AppUser))
            If Not ReferenceEquals(_appUser12, value) Then
                Dim previousValue = TryCast(_appUser12, FixupCollection(Of AppUser))
                If Not previousValue Is Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupAppUser12
                End If

                _appUser12 = value
                Dim newValue = TryCast(value, FixupCollection(Of AppUser))
                If Not newValue Is Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupAppUser12
                End If
            End If
        End Set
    End Property

    Public Overridable Property AppUser4() As AppUser
        Get
            Return _appUser4
        End Get
        Set(value As AppUser)
            ' Reference side of the AppUser12 relationship; FixupAppUser4 also rewrites
            ' InactivatedByAppUserID.
            If Not ReferenceEquals(_appUser4, value) Then
                Dim previousValue = _appUser4
                _appUser4 = value
                FixupAppUser4(previousValue)
            End If
        End Set
    End Property

    Private Sub FixupAppUser2(ByVal previousValue As AppUser)
        ' Moves this user between owners' AppUser1 collections and copies the owner's ID into
        ' CreatedByAppUserID. Adding to the new owner fires FixupAppUser1 there, which sets
        ' AppUser2 again, and the ReferenceEquals check ends that round trip. Setting Nothing
        ' keeps CreatedByAppUserID.
        If previousValue IsNot Nothing AndAlso previousValue.AppUser1.Contains(Me) Then
            previousValue.AppUser1.Remove(Me)
        End If

        If AppUser2 IsNot Nothing Then
            If Not AppUser2.AppUser1.Contains(Me) Then
                AppUser2.AppUser1.Add(Me)
            End If

            If Not Object.Equals(CreatedByAppUserID, AppUser2.ID) Then
                CreatedByAppUserID = AppUser2.ID
            End If
        End If
    End Sub

    Private Sub FixupAppUser3(ByVal previousValue As AppUser)
        ' Same pattern with AppUser11, copying the owner's ID into LastModifiedByAppUserID.
        ' Setting Nothing keeps that ID.
        If previousValue IsNot Nothing AndAlso previousValue.AppUser11.Contains(Me) Then
            previousValue.AppUser11.Remove(Me)
        End If

        If AppUser3 IsNot Nothing Then
            If Not AppUser3.AppUser11.Contains(Me) Then
                AppUser3.AppUser11.Add(Me)
            End If

            If Not Object.Equals(LastModifiedByAppUserID, AppUser3.ID) Then
                LastModifiedByAppUserID = AppUser3.ID
            End If
        End If
    End Sub


    Private Sub FixupClinic(ByVal previousValue As Clinic)
        ' Same pattern with the clinic's AppUsers list and DefaultClinicID. Clearing the clinic
        ' also clears DefaultClinicID unless _settingFK is set, and then DefaultClinic returns
        ' Nothing.
        If previousValue IsNot Nothing AndAlso previousValue.AppUsers.Contains(Me) Then
            previousValue.AppUsers.Remove(Me)
        End If

        If Clinic IsNot Nothing Then
            If Not Clinic.AppUsers.Contains(Me) Then
                Clinic.AppUsers.Add(Me)
            End If

            If Not Object.Equals(DefaultClinicID, Clinic.ID) Then
                DefaultClinicID = Clinic.ID
            End If
        ElseIf Not _settingFK Then
            DefaultClinicID = Nothing
        End If
    End Sub

    Private Sub FixupAppUser4(ByVal previousValue As AppUser)
        ' Same pattern with AppUser12 and InactivatedByAppUserID. Clearing AppUser4 also clears
        ' that ID unless _settingFK is set.
        If previousValue IsNot Nothing AndAlso previousValue.AppUser12.Contains(Me) Then
            previousValue.AppUser12.Remove(Me)
        End If

        If AppUser4 IsNot Nothing Then
            If Not AppUser4.AppUser12.Contains(Me) Then
                AppUser4.AppUser12.Add(Me)
            End If

            If Not Object.Equals(InactivatedByAppUserID, AppUser4.ID) Then
                InactivatedByAppUserID = AppUser4.ID
            End If
        ElseIf Not _settingFK Then
            InactivatedByAppUserID = Nothing
        End If
    End Sub
    Private Sub FixupAppUser1(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        ' Each user added is linked back through AppUser2, which runs FixupAppUser2 on that user.
        ' Its Contains check stops the user from being added to this collection twice.
        If e.NewItems IsNot Nothing Then
            For Each item As AppUser In e.NewItems
                item.AppUser2 = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As AppUser In e.OldItems
                If ReferenceEquals(item.AppUser2, Me) Then
                    item.AppUser2 = Nothing
                End If
            Next
        End If
    End Sub
    Private Sub FixupAppUser11(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        ' Collection side for AppUser3: added users get this user as AppUser3, and removed ones
        ' are cleared only while they still point here.
        If e.NewItems IsNot Nothing Then
            For Each item As AppUser In e.NewItems
                item.AppUser3 = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As AppUser In e.OldItems
                If ReferenceEquals(item.AppUser3, Me) Then
                    item.AppUser3 = Nothing
                End If
            Next
        End If
    End Sub

    Private Sub FixupAppUser12(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        ' Collection side for AppUser4: added users get this user as AppUser4, which also sets
        ' their InactivatedByAppUserID.
        If e.NewItems IsNot Nothing Then
            For Each item As AppUser In e.NewItems
                item.AppUser4 = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As AppUser In e.OldItems
                If ReferenceEquals(item.AppUser4, Me) Then
                    item.AppUser4 = Nothing
                End If
            Next
        End If
    End Sub

    Public Overridable Property Clinics1() As ICollection(Of Clinic)
        Get
            ' Same collection pattern for Clinic items, syncing each clinic's AppUser1 through
            ' FixupClinics1.
            If _clinics1 Is Nothing Then
                Dim newCollection = New FixupCollection(Of Clinic)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupClinics1
                _clinics1 = newCollection
            End If
            Return _clinics1
        End Get
        Set(value As ICollection(Of Clinic))
            If Not ReferenceEquals(_clinics1, value) Then
                Dim previousValue = TryCast(_clinics1, FixupCollection(Of Clinic))
                If Not previousValue Is Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupClinics1
                End If

                _clinics1 = value
                Dim newValue = TryCast(value, FixupCollection(Of Clinic))
                If Not newValue Is Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupClinics1
                End If
            End If
        End Set
    End Property

    Private Sub FixupClinics(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        ' Points each added Clinic's AppUser here, and clears removed ones only while they still
        ' point here.
        If e.NewItems IsNot Nothing Then
            For Each item As Clinic In e.NewItems
                item.AppUser = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As Clinic In e.OldItems
                If ReferenceEquals(item.AppUser, Me) Then
                    item.AppUser = Nothing
                End If
            Next
        End If
    End Sub

    Private Sub FixupClinics1(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As Clinic In e.NewItems
                item.AppUser1 = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As Clinic In e.OldItems
                If ReferenceEquals(item.AppUser1, Me) Then
                    item.AppUser1 = Nothing
                End If
            Next
        End If
    End Sub

    Public Shared Function GetFullName(ByVal UserID As Integer) As String
        Try
            ' Uses the Person's FullName, not this class's FullName built from FirstName and
            ' LastName. Any failure, a missing user or a missing Person gives an empty string.
            Dim user = GetUser(UserID)
            Dim userPerson = If(user Is Nothing, Nothing, user.Person)
            If userPerson IsNot Nothing Then
                Return userPerson.FullName
            End If
        Catch
        End Try

        Return String.Empty
    End Function

    Public Shared Function HashPassword(ByVal UserName As String, ByVal Password As String) As String

        Using enc As MD5CryptoServiceProvider = New MD5CryptoServiceProvider
            ' Same hash as PasswordResetRandomPassword and EncryptAndSavePassword, but a Nothing
            ' user name or password counts as an empty string instead of throwing. Output is
            ' always 24 Base64 characters.
            Dim hash As Byte() = enc.ComputeHash(Encoding.UTF8.GetBytes((If(UserName, String.Empty)).ToLower & (If(Password, String.Empty))))
            Return Convert.ToBase64String(hash)
        End Using

    End Function

    Public Shared ReadOnly Property StateAgencyName As String
        Get
            ' Tries the selected state agency, then the local agency's state agency, then the
            ' clinic's chain. A Nothing on a path throws and is swallowed, moving to the next. A
            ' path whose name is Nothing returns Nothing without trying the rest.
            Try
                Return SelectedStateAgency.StateAgencyName
            Catch
            End Try

            Try
                Return SelectedLocalAgency.StateAgency.StateAgencyName
            Catch
            End Try

            Try
                Return SelectedClinicLocation.LocalAgency.StateAgency.StateAgencyName
            Catch
            End Try

            Return String.Empty
        End Get
    End Property

    Public Shared ReadOnly Property LoggedInUserID As Integer
        Get
            ' In an interactive process the shared LoggedInUser supplies the ID and must be set.
            ' Otherwise a new DataServiceBase is asked for it.
            If (Environment.UserInteractive) Then
                Return LoggedInUser.ID
            Else
                Dim ModelBase As DataServiceBase = New DataServiceBase
                Return ModelBase.LoggedInUserID
            End If
        End Get
    End Property

#End Region

End Class
