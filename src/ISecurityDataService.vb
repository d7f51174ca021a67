Imports Tormevo.Common.Logging
Imports System.ServiceModel

''' <summary>
''' Default SOAP actions come from this namespace, the interface name and each method name, so
''' renaming any of them breaks existing clients.
''' </summary>
<ServiceContract(Namespace:="www.fns.usda.gov/WIC/Tormevo")> 'Namespace is to identify the service 
Public Interface ISecurityDataService
    Inherits Common.WebServices.IServiceContract

#Region "Active directory authentication"

    <OperationContract()>
    Function GetAppUserTimeStamp(userId As Integer) As DateTime
    <OperationContract()>
    Function VerifyUserByUserName(UserName As String) As Boolean

    <OperationContract()>
    Function RecordSucessfulLogin(AppUserID As Integer, UserName As String) As Boolean

    ''' <summary>
    ''' Declared with the same signature on ILoginDataService; a class implementing both
    ''' contracts can satisfy both with one method whose Implements clause lists both.
    ''' </summary>
    <OperationContract()>
    Function GetAppUserTypeByUserName(UserName As String, ByRef AppUserTypeID As Integer) As Boolean

    <OperationContract()>
    Function UpdateSecurityQuestions(SecurityQuestionIDs As List(Of Integer), SecurityConfigurationID As Integer) As Boolean

    <OperationContract()>
    Function GetNavPageLatestUpdate(UserID As Integer) As DateTime
    <OperationContract()>
    Function GetLocalAgenciesLatestUpdate(UserID As Integer) As DateTime
    <OperationContract()>
    Function GetClinicsLatestUpdate(UserID As Integer) As DateTime

    <OperationContract()>
    Function AddOrUpdateUserDefaultLocation(UserID As Integer, StateAgencyID As Integer?, LocalAgencyID As Integer?, ClinicID As Integer?) As Boolean

    ''' <summary>
    ''' Same signature as GetAssociatedUserLocationStatus on ILoginDataService.
    ''' </summary>
    <OperationContract()>
    Function GetAssociatedUserLocationStatus(UserID As Integer) As AssociatedLocationStatus

    ''' <summary>
    ''' IList crosses the wire as a plain collection; the client sees whatever collection type
    ''' its proxy was generated with.
    ''' </summary>
    <OperationContract()>
    Function GetLocalAgencyIDsByAppUserAppPermissionCode(UserID As Integer, AppPermissionCode As Integer) As IList(Of Integer)

    <OperationContract()>
    Function GetClinicIDsByAppUserAppPermissionCode(UserID As Integer, AppPermissionCode As Integer) As IList(Of Integer)

    <OperationContract()>
    Function AuthenticateUserOnActiveDirectory(userName As String, password As String) As UserAuthenticationResponse

    ''' <summary>
    ''' Returns the same four-item Tuple as GetUserProfileFromNCID, GetUserProfileFromNCIDByGuid
    ''' and GetExternalUserProfileInformation; items are positional on the wire, so the shapes
    ''' must stay in step.
    ''' </summary>
    <OperationContract()>
    Function GetUserProfileFromActiveDirectory(userId As String, userName As String, password As String) As Tuple(Of UserProfileResponse, Boolean, String, Boolean)

    <OperationContract()>
    Function GetUserPasswordExpiryDateFromActiveDirectory(userId As String, userName As String, password As String) As DateTime

    <OperationContract()>
    Function UpdateActiveDirectoryUserProfile(UserProfileResponse As UserProfileResponse) As Boolean

    <OperationContract()>
    Function AuthenticateUserOnNcid(userId As String, password As String, BypassGuidCheck As Boolean) As UserAuthenticationResponse

    <OperationContract()>
    Function GetUserProfileFromNCID(userid As String) As Tuple(Of UserProfileResponse, Boolean, String, Boolean)

    <OperationContract()>
    Function GetUserProfileFromNCIDByGuid(Guid As String) As Tuple(Of UserProfileResponse, Boolean, String, Boolean)

    ''' <summary>
    ''' Optional defaults exist only for callers of this interface itself; service metadata
    ''' carries no default values, so a generated proxy must pass all three arguments.
    ''' </summary>
    <OperationContract()>
    Function GetExternalUserProfileInformation(userid As String, Optional Guid As String = Nothing, Optional GetByGuid As Boolean = False) As Tuple(Of UserProfileResponse, Boolean, String, Boolean)

    <OperationContract()>
    Function UpdateExternalUserProfileInformation(UserProfileResponse As UserProfileResponse) As Boolean

    ''' <summary>
    ''' All four ByRef strings are returned in the reply alongside the Boolean, so the caller
    ''' receives them even though they are parameters.
    ''' </summary>
    <OperationContract>
    Function GetAuthenticationConfigurationValues(ByRef PerformExternalAuthentication As String, ByRef NonStaffAuthenticateExternal As String, ByRef AllowExternalStaffProfileUpdate As String, ByRef ExternalSystemProvidesGUID As String) As Boolean

    <OperationContract()>
    Function GetConfigurationValue(key As String) As String
#End Region

    ''' <summary>
    ''' Creates new staff trainings for an app user
    ''' </summary>
    ''' <param name="AppUserID">The app user to assign a new trainings to.</param>
    ''' <param name="AppRoleID">The app user's assigned role that forms the basis of the trainings to create.</param>
    <OperationContract()>
    Function AssignNewStaffTrainingsByAppUserIDAppRoleID(AppUserID As Integer, AppRoleID As Integer) As Boolean

    ''' <summary>
    ''' Get the common worklocation clinicids of a staffmember and the logged in user.
    ''' </summary>
    <OperationContract()>
    Function GetCommonWorkLocationClinicIDsAmidLoggedInUserAndStaff(LoggedInUserID As Integer, StaffID As Integer?, StaffTrainingMasterCalendarAppPermissionID As Integer) As List(Of Integer)

    <OperationContract()>
    Function DeleteStaffEducation(StaffEducationID As Integer) As Boolean

#Region "Login"
    ''' <summary>
    ''' Also declared on ILoginDataService with the same signature, as is GetIPAddress below.
    ''' </summary>
    <OperationContract()>
    Function UpdateAppUserLoginHistory(UserID As Integer, NavPageID As Integer, IsSuccessFul As Boolean) As Boolean

    <OperationContract()>
    Function GetIPAddress() As Net.IPAddress
#End Region

#Region "Statistics"

    ''' <summary>
    ''' Add a record to AppUserToFamily if it doesn't already exist
    ''' </summary>
    ''' <param name="AppUserID">User performing lookup</param>
    ''' <param name="FamilyID">Family to which the User will be assigned</param>
    <OperationContract()>
    Function AddAppUserToFamily(AppUserID As Integer, FamilyID As Integer) As Boolean

    ''' <summary>
    ''' The Count of User for a Family
    ''' </summary>
    ''' <param name="FamilyID">Family to which the User will be assigned</param>
    <OperationContract>
    Function GetAppUserToFamilyIDCounts(FamilyID As Integer) As Integer

    ''' <summary>
    ''' Gets FamilyID value of AppUserToFamily table by AppUserID
    ''' </summary>
    ''' <param name="AppUserID">User performing lookup</param>        
    <OperationContract>
    Function GetAppUserToFamilyByAppUserID(AppUserID As Integer) As Integer

    <OperationContract()>
    Function IsEBTEnabled(StateAgencyID As Integer) As Boolean

#End Region

#Region "Regional Area Maintenance"
    ''' <summary>
    ''' EffectiveEndDate is Nullable while EffectiveStartDate is not, so a record can be sent
    ''' without an end date.
    ''' </summary>
    <OperationContract()>
    Function UpdateRegionalAreaBasicInfo(RegionalAreaID As Integer, StateAgencyID As Integer, AlternateId As String, RegionalAreaName As String, EmailAddress As String, EffectiveStartDate As DateTime, EffectiveEndDate As DateTime?) As Integer

    <OperationContract()>
    Function GetRegionalAreaAssociations(StateAgencyID As Integer, EffectiveDate As Date) As List(Of RegionalAreaTransport)

    <OperationContract()>
    Function DeleteRegionalAreaClinic(TimeframeDefinitionID As Integer) As Boolean

    <OperationContract()>
    Function IsRegionalAreaNameDuplicate(RegionalAreaID As Integer, RegionalAreaName As String) As Boolean

    <OperationContract()>
    Function RegionalAreaDeleteMailingAddress(RegionalAreaToAddressID As Integer) As Boolean

    <OperationContract>
    Function DeleteRegionalAreaToPhone(RegionalAreaToPhoneID As Integer) As Boolean

    <OperationContract>
    Function UpdateBasicInfo(LocalAgencyID As Integer, StateAgencyID As Integer, AlternateId As String, LocalAgencyName As String, EmailAddress As String, OrganizationTypeID As Integer?, RegionID As Integer?, FinanceBillingCode As String, StartFiscalYearID As Integer?, EndFiscalYearID As Integer?, DefaultHoursNote As String) As Integer

    <OperationContract>
    Function DeleteMailingAddress(LocalAgencyToAddressID As Integer) As Boolean
    <OperationContract>
    Function DeleteLocalAgencyToPhone(LocalAgencyToPhoneID As Integer) As Boolean

    <OperationContract>
    Function GetClinicIDsByState(stateAgencyID As Integer) As List(Of Integer)

    <OperationContract>
    Function GetClinicIDByAlternateId(AlternateId As String) As Integer

    <OperationContract()>
    Function IsStateFoodInstrument(stateAgencyID As Integer) As Boolean

    <OperationContract()>
    Function IsStateFullyEBT(stateAgencyID As Integer, AsOfDate As Date) As Boolean

    <OperationContract()>
    Function IsLocalAgencyNameDuplicate(LocalAgencyID As Integer, LocalAgencyName As String) As Boolean

    <OperationContract()>
    Function IsLocalAgencyFinanceCodeDuplicate(LocalAgencyID As Integer, FinanceCode As String) As Boolean

    <OperationContract()>
    Function IsLocalAgencyAlternateIdDuplicate(LocalAgencyID As Integer, AlternateId As String) As Boolean

    <OperationContract()>
    Function IsLocalAgencyPhysicalAddressDuplicate(LocalAgencyID As Integer, PhysicalAddress As String) As Boolean

    <OperationContract()>
    Function GetClinicBasicInfoByCriteria(ClinicName As String, ClinicID As Integer?, AltId As String) As List(Of ClinicSearch_Result)

    <OperationContract()>
    Function IsClinicNameDuplicate(ClinicID As Integer, ClinicName As String) As Boolean

    <OperationContract()>
    Function IsClinicAlternateIdDuplicate(ClinicID As Integer, AlternateId As String) As Boolean

    <OperationContract()>
    Function IsClinicPhysicalAddressDuplicate(ClinicID As Integer, PhysicalAddress As String) As Boolean

    <OperationContract()>
    Function DeleteClinicToPhone(ClinicToPhoneID As Integer) As Boolean

    <OperationContract()>
    Function DeleteClinicToAddress(ClinicToAddressID As Integer) As Boolean
    ''' <summary>
    ''' Returns the count of AppUsers as par filter criteria
    ''' </summary>
    ''' <param name="filter">Filter Criteria</param>
    <OperationContract()>
    Function GetUserCountByCriteria(filter As AppUserSearchFilter) As Integer

#End Region

#Region "Admin Reports"
    <OperationContract()>
    Function GetNavPageIDsByViews(ViewNames As List(Of String)) As List(Of Integer)

    ''' <summary>
    ''' The three dates are independent Nullable values; the contract does not require
    ''' SelectedDate or a StartDate and EndDate pair, so any combination of them may arrive as
    ''' Nothing.
    ''' </summary>
    <OperationContract()>
    Function GetAggregateRecordsForAllFunctions(SelectedDate As Date?, StartDate As Date?, EndDate As Date?, AgencyId As Integer?, Clinicid As Integer?) As List(Of FunctionalStatistics)

#End Region

#Region "Employee Workflow Statistics"

    ''' <summary>
    ''' Same optional date arguments as GetAggregateRecordsForAllFunctions; any of them may
    ''' arrive as Nothing.
    ''' </summary>
    <OperationContract()>
    Function GetWorkFlowSummaryByLocalAgency(SelectedDate As Date?, StartDate As Date?, EndDate As Date?, AgencyList As List(Of Integer)) As List(Of WorkflowStatistics)

    <OperationContract()>
    Function GetWorkFlowSummaryByClinic(SelectedDate As Date?, StartDate As Date?, EndDate As Date?, LocalagencyID As Integer, ClinicList As List(Of Integer)) As List(Of WorkflowStatistics)

    <OperationContract()>
    Function GetWorkFlowSummaryByAppointmentTypeAndClinic(SelectedDate As Date?, StartDate As Date?, EndDate As Date?, selectedclinicid As Integer) As List(Of WorkflowStatistics)


#End Region

#Region "NavigationDashboard"

    <OperationContract()>
    Function DeleteNavDashboardGroup(NavDashboardGroupID As Integer) As Boolean

    <OperationContract()>
    Function DeleteNavDashboardItems(NavDashboardGroupID As Integer) As Boolean

    <OperationContract()>
    Function DeleteNavDashboardItem(DashboardItemID As Integer) As Boolean

    <OperationContract()>
    Function GetNavPageByAppPermissionID(AppPermissionID As Integer) As String


#End Region

#Region "Vendor Portal"

    ''' <summary>
    ''' VendorID and VendorParentID are both Nullable, so either may be sent as Nothing.
    ''' </summary>
    <OperationContract()>
    Function AddVendorPortalUser(VendorID As Integer?, VendorParentID As Integer?, PersonID As Integer, UserName As String, Password As String, GUID As String, NCIDGuid As String) As Boolean

    <OperationContract()>
    Function EditVendorPortalUserAccountInfo(AppUserID As Integer, SecurityQuestionId As Integer, SecurityQuestionAnswer As String) As Boolean

    <OperationContract()>
    Function UpdateVendorPortalAppUserInfo(OldUserName As String, NewUserName As String, Password As String) As Boolean

    <OperationContract()>
    Function UpdateAppUserName(OldUserName As String, NewUserName As String, NewGUID As String) As Boolean

    <OperationContract()>
    Function SetVendorPortalUserActiveFlag(IsActive As Boolean, AppUserID As Integer) As Boolean

    <OperationContract()>
    Function SetVendorPortalUserArchiveFlag(Archive As Boolean, AppUserID As Integer) As Boolean

#End Region

#Region "Data Summary Report"
    ''' <summary>
    ''' The third Tuple item is Nullable, so callers must allow Nothing there; items are
    ''' positional, not named.
    ''' </summary>
    <OperationContract()>
    Function GetAppointmentsCountByCustomDateRange(StartDate As Date, EndDate As Date, ClinicIDs As List(Of Integer)) As List(Of Tuple(Of Integer, Integer, Integer?))

    <OperationContract()>
    Function GetClinicAppointmentsCountByCustomDateRange(StartDate As Date, EndDate As Date, ClinicIDNum As Integer) As List(Of Tuple(Of Integer, Integer, Integer?))

#End Region

#Region "Job Schedulers"
    <OperationContract()>
    Function ExecuteLocalAgnecyStatisticsEndofDayProcessing() As Boolean
    <OperationContract()>
    Function ExecuteFamilyWorkFlowEndofDayProcessing() As Boolean
    <OperationContract()>
    Function UpdateExpiredAppuserAccounts() As Boolean
    <OperationContract()>
    Function UpdateStaffTrainingRecords() As Boolean
#End Region

#Region "Role Admin"
    <OperationContract()>
    Function DeleteAppRole(RoleID As Integer) As Boolean

    <OperationContract()>
    Function IsRoleNameDuplicate(RoleID As Integer, RoleName As String) As Boolean

#End Region

#Region "Clinic Appointment Review"

    <OperationContract>
    Function GetLocalAgencyFamilyWorkflowsByStateID(stateAgencyID As Integer, appointmentDate As Date) As List(Of LocalAgencyFamilyWorkflow)

    <OperationContract>
    Function GetClinicAppointmentSummaryByClinicID(clinicID As Integer, appointmentDate As Date) As ClinicAppointmentSummary


#End Region

#Region "Clinic Room Page Requirements"

    ''' <summary>
    ''' Return list of appointment types (month based) by nav page ID
    ''' </summary>
    <OperationContract()>
    Function GetAppointmentTypeToNavPageByClinicID(clinicID As Integer) As Dictionary(Of Integer, List(Of Integer))

    <OperationContract()>
    Function GetClinicRoomsWithNavigationLinksByClinicID(ClinicID As Integer) As List(Of Integer)

    <OperationContract()>
    Function GetNavPagesByClinicRoom(clinicRoomID As Integer) As List(Of NavPagesByClinicRoom)
    ''' <summary>
    ''' Request-reply despite returning nothing, so the caller waits for the save and receives
    ''' any fault.
    ''' </summary>
    <OperationContract()>
    Sub SaveNavPagesByClinicRoom(clinicRoomID As Integer, pages As List(Of NavPagesByClinicRoom))

    <OperationContract()>
    Function GetNavPagesByAppointmentType(appointmentTypeID As Integer) As List(Of NavPagesByAppointmentType)
    <OperationContract()>
    Sub SaveAppointmentTypesByClinicRoom(appointmentTypeID As Integer, pages As List(Of NavPagesByAppointmentType))

#End Region

#Region "Database connection script"
    <OperationContract()>
    Function GetDatabaseConnectionInfo() As String
#End Region
End Interface
