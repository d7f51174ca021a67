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

    ''' <summary>
    ''' userId is an Integer here, while the directory profile lookups take userId as a String.
    ''' </summary>
    <OperationContract()>
    Function GetAppUserTimeStamp(userId As Integer) As DateTime
    ''' <summary>
    ''' Only the user name is sent.
    ''' </summary>
    <OperationContract()>
    Function VerifyUserByUserName(UserName As String) As Boolean

    ''' <summary>
    ''' Both the numeric ID and the user name are sent for the same user.
    ''' </summary>
    <OperationContract()>
    Function RecordSucessfulLogin(AppUserID As Integer, UserName As String) As Boolean

    ''' <summary>
    ''' Declared with the same signature on ILoginDataService; a class implementing both
    ''' contracts can satisfy both with one method whose Implements clause lists both.
    ''' </summary>
    <OperationContract()>
    Function GetAppUserTypeByUserName(UserName As String, ByRef AppUserTypeID As Integer) As Boolean

    ''' <summary>
    ''' Applies a list of question IDs to a single configuration.
    ''' </summary>
    <OperationContract()>
    Function UpdateSecurityQuestions(SecurityQuestionIDs As List(Of Integer), SecurityConfigurationID As Integer) As Boolean

    ''' <summary>
    ''' Returns a non-nullable DateTime per user.
    ''' </summary>
    <OperationContract()>
    Function GetNavPageLatestUpdate(UserID As Integer) As DateTime
    ''' <summary>
    ''' Same shape as GetNavPageLatestUpdate.
    ''' </summary>
    <OperationContract()>
    Function GetLocalAgenciesLatestUpdate(UserID As Integer) As DateTime
    ''' <summary>
    ''' Same shape as GetNavPageLatestUpdate.
    ''' </summary>
    <OperationContract()>
    Function GetClinicsLatestUpdate(UserID As Integer) As DateTime

    ''' <summary>
    ''' All three location levels are Nullable, so the default can be set at any level or left empty
    ''' at others.
    ''' </summary>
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

    ''' <summary>
    ''' Clinic counterpart of GetLocalAgencyIDsByAppUserAppPermissionCode with identical parameters.
    ''' </summary>
    <OperationContract()>
    Function GetClinicIDsByAppUserAppPermissionCode(UserID As Integer, AppPermissionCode As Integer) As IList(Of Integer)

    ''' <summary>
    ''' Returns the same UserAuthenticationResponse type as AuthenticateUserOnNcid.
    ''' </summary>
    <OperationContract()>
    Function AuthenticateUserOnActiveDirectory(userName As String, password As String) As UserAuthenticationResponse

    ''' <summary>
    ''' Returns the same four-item Tuple as GetUserProfileFromNCID, GetUserProfileFromNCIDByGuid
    ''' and GetExternalUserProfileInformation; items are positional on the wire, so the shapes
    ''' must stay in step.
    ''' </summary>
    <OperationContract()>
    Function GetUserProfileFromActiveDirectory(userId As String, userName As String, password As String) As Tuple(Of UserProfileResponse, Boolean, String, Boolean)

    ''' <summary>
    ''' Takes the same three arguments as GetUserProfileFromActiveDirectory but returns only a
    ''' DateTime.
    ''' </summary>
    <OperationContract()>
    Function GetUserPasswordExpiryDateFromActiveDirectory(userId As String, userName As String, password As String) As DateTime

    ''' <summary>
    ''' Takes the same UserProfileResponse type that the profile lookups return as the first Tuple
    ''' item.
    ''' </summary>
    <OperationContract()>
    Function UpdateActiveDirectoryUserProfile(UserProfileResponse As UserProfileResponse) As Boolean

    ''' <summary>
    ''' BypassGuidCheck is the only input beyond the credentials, and the reply type matches
    ''' AuthenticateUserOnActiveDirectory.
    ''' </summary>
    <OperationContract()>
    Function AuthenticateUserOnNcid(userId As String, password As String, BypassGuidCheck As Boolean) As UserAuthenticationResponse

    ''' <summary>
    ''' The single String argument selects the profile. The reply Tuple shape is shared with three
    ''' other lookups.
    ''' </summary>
    <OperationContract()>
    Function GetUserProfileFromNCID(userid As String) As Tuple(Of UserProfileResponse, Boolean, String, Boolean)

    ''' <summary>
    ''' The Guid is sent as a String here, unlike AuthenticateUserBySecurityGuid, which takes a
    ''' System.Guid.
    ''' </summary>
    <OperationContract()>
    Function GetUserProfileFromNCIDByGuid(Guid As String) As Tuple(Of UserProfileResponse, Boolean, String, Boolean)

    ''' <summary>
    ''' Optional defaults exist only for callers of this interface itself; service metadata
    ''' carries no default values, so a generated proxy must pass all three arguments.
    ''' </summary>
    <OperationContract()>
    Function GetExternalUserProfileInformation(userid As String, Optional Guid As String = Nothing, Optional GetByGuid As Boolean = False) As Tuple(Of UserProfileResponse, Boolean, String, Boolean)

    ''' <summary>
    ''' External counterpart of UpdateActiveDirectoryUserProfile, taking the same argument type.
    ''' </summary>
    <OperationContract()>
    Function UpdateExternalUserProfileInformation(UserProfileResponse As UserProfileResponse) As Boolean

    ''' <summary>
    ''' All four ByRef strings are returned in the reply alongside the Boolean, so the caller
    ''' receives them even though they are parameters.
    ''' </summary>
    <OperationContract>
    Function GetAuthenticationConfigurationValues(ByRef PerformExternalAuthentication As String, ByRef NonStaffAuthenticateExternal As String, ByRef AllowExternalStaffProfileUpdate As String, ByRef ExternalSystemProvidesGUID As String) As Boolean

    ''' <summary>
    ''' Reads one value per String key. GetAuthenticationConfigurationValues fetches four values in
    ''' one call.
    ''' </summary>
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

    ''' <summary>
    ''' Delete by key with a Boolean reply.
    ''' </summary>
    <OperationContract()>
    Function DeleteStaffEducation(StaffEducationID As Integer) As Boolean

#Region "Login"
    ''' <summary>
    ''' Also declared on ILoginDataService with the same signature, as is GetIPAddress below.
    ''' </summary>
    <OperationContract()>
    Function UpdateAppUserLoginHistory(UserID As Integer, NavPageID As Integer, IsSuccessFul As Boolean) As Boolean

    ''' <summary>
    ''' Returns a framework IPAddress object rather than a String.
    ''' </summary>
    <OperationContract()>
    Function GetIPAddress() As System.Net.IPAddress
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

    ''' <summary>
    ''' Answers per state agency.
    ''' </summary>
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

    ''' <summary>
    ''' Date here is the same System.DateTime type as DateTime in the neighboring operations.
    ''' </summary>
    <OperationContract()>
    Function GetRegionalAreaAssociations(StateAgencyID As Integer, EffectiveDate As Date) As List(Of RegionalAreaTransport)

    ''' <summary>
    ''' Keyed by a TimeframeDefinitionID rather than by a clinic or area ID.
    ''' </summary>
    <OperationContract()>
    Function DeleteRegionalAreaClinic(TimeframeDefinitionID As Integer) As Boolean

    ''' <summary>
    ''' The ID travels with the name, in the same ID-then-name order as the local agency, clinic and
    ''' role duplicate checks.
    ''' </summary>
    <OperationContract()>
    Function IsRegionalAreaNameDuplicate(RegionalAreaID As Integer, RegionalAreaName As String) As Boolean

    ''' <summary>
    ''' Deletes the address link row by its own key.
    ''' </summary>
    <OperationContract()>
    Function RegionalAreaDeleteMailingAddress(RegionalAreaToAddressID As Integer) As Boolean

    ''' <summary>
    ''' Deletes the phone link row by its own key.
    ''' </summary>
    <OperationContract>
    Function DeleteRegionalAreaToPhone(RegionalAreaToPhoneID As Integer) As Boolean

    ''' <summary>
    ''' Local agency counterpart of UpdateRegionalAreaBasicInfo with eleven parameters. Organization
    ''' type, region and both fiscal years are Nullable, while the remaining fields are required.
    ''' </summary>
    <OperationContract>
    Function UpdateBasicInfo(LocalAgencyID As Integer, StateAgencyID As Integer, AlternateId As String, LocalAgencyName As String, EmailAddress As String, OrganizationTypeID As Integer?, RegionID As Integer?, FinanceBillingCode As String, StartFiscalYearID As Integer?, EndFiscalYearID As Integer?, DefaultHoursNote As String) As Integer

    ''' <summary>
    ''' Local agency address link delete, keyed by the link row.
    ''' </summary>
    <OperationContract>
    Function DeleteMailingAddress(LocalAgencyToAddressID As Integer) As Boolean
    ''' <summary>
    ''' Local agency phone link delete, keyed by the link row.
    ''' </summary>
    <OperationContract>
    Function DeleteLocalAgencyToPhone(LocalAgencyToPhoneID As Integer) As Boolean

    ''' <summary>
    ''' Returns the clinic keys of one state.
    ''' </summary>
    <OperationContract>
    Function GetClinicIDsByState(stateAgencyID As Integer) As List(Of Integer)

    ''' <summary>
    ''' Converts a String alternate ID into the Integer clinic key.
    ''' </summary>
    <OperationContract>
    Function GetClinicIDByAlternateId(AlternateId As String) As Integer

    ''' <summary>
    ''' Answers per state agency.
    ''' </summary>
    <OperationContract()>
    Function IsStateFoodInstrument(stateAgencyID As Integer) As Boolean

    ''' <summary>
    ''' Unlike IsStateFoodInstrument, this check also takes an AsOfDate, so the answer is tied to a
    ''' date.
    ''' </summary>
    <OperationContract()>
    Function IsStateFullyEBT(stateAgencyID As Integer, AsOfDate As Date) As Boolean

    ''' <summary>
    ''' Record ID first, then the value to test, as in the other duplicate checks.
    ''' </summary>
    <OperationContract()>
    Function IsLocalAgencyNameDuplicate(LocalAgencyID As Integer, LocalAgencyName As String) As Boolean

    ''' <summary>
    ''' Same ID-then-value form, testing the finance code.
    ''' </summary>
    <OperationContract()>
    Function IsLocalAgencyFinanceCodeDuplicate(LocalAgencyID As Integer, FinanceCode As String) As Boolean

    ''' <summary>
    ''' Same ID-then-value form, testing the alternate ID.
    ''' </summary>
    <OperationContract()>
    Function IsLocalAgencyAlternateIdDuplicate(LocalAgencyID As Integer, AlternateId As String) As Boolean

    ''' <summary>
    ''' The physical address is compared as a single String, not as an Address object.
    ''' </summary>
    <OperationContract()>
    Function IsLocalAgencyPhysicalAddressDuplicate(LocalAgencyID As Integer, PhysicalAddress As String) As Boolean

    ''' <summary>
    ''' ClinicID is Nullable. The alternate ID parameter is named AltId here but AlternateId in
    ''' GetClinicsByCriteria, and parameter names are message element names.
    ''' </summary>
    <OperationContract()>
    Function GetClinicBasicInfoByCriteria(ClinicName As String, ClinicID As Integer?, AltId As String) As List(Of ClinicSearch_Result)

    ''' <summary>
    ''' Clinic form of the ID-then-value duplicate check.
    ''' </summary>
    <OperationContract()>
    Function IsClinicNameDuplicate(ClinicID As Integer, ClinicName As String) As Boolean

    ''' <summary>
    ''' Clinic form of the ID-then-value duplicate check, testing the alternate ID.
    ''' </summary>
    <OperationContract()>
    Function IsClinicAlternateIdDuplicate(ClinicID As Integer, AlternateId As String) As Boolean

    ''' <summary>
    ''' The address is compared as a String, as in IsLocalAgencyPhysicalAddressDuplicate.
    ''' </summary>
    <OperationContract()>
    Function IsClinicPhysicalAddressDuplicate(ClinicID As Integer, PhysicalAddress As String) As Boolean

    ''' <summary>
    ''' Deletes the clinic phone link row by its own key.
    ''' </summary>
    <OperationContract()>
    Function DeleteClinicToPhone(ClinicToPhoneID As Integer) As Boolean

    ''' <summary>
    ''' Deletes the clinic address link row by its own key.
    ''' </summary>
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
    ''' <summary>
    ''' Returns only IDs, so the reply does not record which view name produced which ID.
    ''' </summary>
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

    ''' <summary>
    ''' Adds a required LocalagencyID and a clinic list to the optional dates of
    ''' GetWorkFlowSummaryByLocalAgency.
    ''' </summary>
    <OperationContract()>
    Function GetWorkFlowSummaryByClinic(SelectedDate As Date?, StartDate As Date?, EndDate As Date?, LocalagencyID As Integer, ClinicList As List(Of Integer)) As List(Of WorkflowStatistics)

    ''' <summary>
    ''' Narrows the same optional dates to a single clinic.
    ''' </summary>
    <OperationContract()>
    Function GetWorkFlowSummaryByAppointmentTypeAndClinic(SelectedDate As Date?, StartDate As Date?, EndDate As Date?, selectedclinicid As Integer) As List(Of WorkflowStatistics)


#End Region

#Region "NavigationDashboard"

    ''' <summary>
    ''' Deletes a group by its key.
    ''' </summary>
    <OperationContract()>
    Function DeleteNavDashboardGroup(NavDashboardGroupID As Integer) As Boolean

    ''' <summary>
    ''' Takes a group ID but removes items, unlike DeleteNavDashboardItem, which takes a single
    ''' item's ID.
    ''' </summary>
    <OperationContract()>
    Function DeleteNavDashboardItems(NavDashboardGroupID As Integer) As Boolean

    ''' <summary>
    ''' Deletes one item by its own key.
    ''' </summary>
    <OperationContract()>
    Function DeleteNavDashboardItem(DashboardItemID As Integer) As Boolean

    ''' <summary>
    ''' Returns a String for a permission ID rather than a NavPage object.
    ''' </summary>
    <OperationContract()>
    Function GetNavPageByAppPermissionID(AppPermissionID As Integer) As String


#End Region

#Region "Vendor Portal"

    ''' <summary>
    ''' VendorID and VendorParentID are both Nullable, so either may be sent as Nothing.
    ''' </summary>
    <OperationContract()>
    Function AddVendorPortalUser(VendorID As Integer?, VendorParentID As Integer?, PersonID As Integer, UserName As String, Password As String, GUID As String, NCIDGuid As String) As Boolean

    ''' <summary>
    ''' A question ID and its answer are sent together for one user.
    ''' </summary>
    <OperationContract()>
    Function EditVendorPortalUserAccountInfo(AppUserID As Integer, SecurityQuestionId As Integer, SecurityQuestionAnswer As String) As Boolean

    ''' <summary>
    ''' Identifies the user by the old name and supplies the new name together with a password.
    ''' </summary>
    <OperationContract()>
    Function UpdateVendorPortalAppUserInfo(OldUserName As String, NewUserName As String, Password As String) As Boolean

    ''' <summary>
    ''' Identifies the user by the old name; the new GUID travels as a String.
    ''' </summary>
    <OperationContract()>
    Function UpdateAppUserName(OldUserName As String, NewUserName As String, NewGUID As String) As Boolean

    ''' <summary>
    ''' The flag comes first and the user ID second, the reverse of most operations here.
    ''' </summary>
    <OperationContract()>
    Function SetVendorPortalUserActiveFlag(IsActive As Boolean, AppUserID As Integer) As Boolean

    ''' <summary>
    ''' Same flag-then-ID order as SetVendorPortalUserActiveFlag.
    ''' </summary>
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

    ''' <summary>
    ''' Single-clinic form of GetAppointmentsCountByCustomDateRange, with the same positional Tuple
    ''' reply.
    ''' </summary>
    <OperationContract()>
    Function GetClinicAppointmentsCountByCustomDateRange(StartDate As Date, EndDate As Date, ClinicIDNum As Integer) As List(Of Tuple(Of Integer, Integer, Integer?))

#End Region

#Region "Job Schedulers"
    ''' <summary>
    ''' Takes no arguments and reports a single Boolean.
    ''' </summary>
    <OperationContract()>
    Function ExecuteLocalAgnecyStatisticsEndofDayProcessing() As Boolean
    ''' <summary>
    ''' Same empty signature as the other scheduled jobs.
    ''' </summary>
    <OperationContract()>
    Function ExecuteFamilyWorkFlowEndofDayProcessing() As Boolean
    ''' <summary>
    ''' Same empty signature as the other scheduled jobs.
    ''' </summary>
    <OperationContract()>
    Function UpdateExpiredAppuserAccounts() As Boolean
    ''' <summary>
    ''' Same empty signature as the other scheduled jobs.
    ''' </summary>
    <OperationContract()>
    Function UpdateStaffTrainingRecords() As Boolean
#End Region

#Region "Role Admin"
    ''' <summary>
    ''' Deletes a role by key with a Boolean reply.
    ''' </summary>
    <OperationContract()>
    Function DeleteAppRole(RoleID As Integer) As Boolean

    ''' <summary>
    ''' Same ID-then-name order as the other duplicate checks.
    ''' </summary>
    <OperationContract()>
    Function IsRoleNameDuplicate(RoleID As Integer, RoleName As String) As Boolean

#End Region

#Region "Clinic Appointment Review"

    ''' <summary>
    ''' Date here is the same type as DateTime elsewhere. The result is a list per state.
    ''' </summary>
    <OperationContract>
    Function GetLocalAgencyFamilyWorkflowsByStateID(stateAgencyID As Integer, appointmentDate As Date) As List(Of LocalAgencyFamilyWorkflow)

    ''' <summary>
    ''' Returns a single summary for one clinic and date.
    ''' </summary>
    <OperationContract>
    Function GetClinicAppointmentSummaryByClinicID(clinicID As Integer, appointmentDate As Date) As ClinicAppointmentSummary


#End Region

#Region "Clinic Room Page Requirements"

    ''' <summary>
    ''' Return list of appointment types (month based) by nav page ID
    ''' </summary>
    <OperationContract()>
    Function GetAppointmentTypeToNavPageByClinicID(clinicID As Integer) As Dictionary(Of Integer, List(Of Integer))

    ''' <summary>
    ''' Returns only room IDs.
    ''' </summary>
    <OperationContract()>
    Function GetClinicRoomsWithNavigationLinksByClinicID(ClinicID As Integer) As List(Of Integer)

    ''' <summary>
    ''' Read counterpart of SaveNavPagesByClinicRoom, using the same NavPagesByClinicRoom type.
    ''' </summary>
    <OperationContract()>
    Function GetNavPagesByClinicRoom(clinicRoomID As Integer) As List(Of NavPagesByClinicRoom)
    ''' <summary>
    ''' Request-reply despite returning nothing, so the caller waits for the save and receives
    ''' any fault.
    ''' </summary>
    <OperationContract()>
    Sub SaveNavPagesByClinicRoom(clinicRoomID As Integer, pages As List(Of NavPagesByClinicRoom))

    ''' <summary>
    ''' Read counterpart of SaveAppointmentTypesByClinicRoom, using the same
    ''' NavPagesByAppointmentType type.
    ''' </summary>
    <OperationContract()>
    Function GetNavPagesByAppointmentType(appointmentTypeID As Integer) As List(Of NavPagesByAppointmentType)
    ''' <summary>
    ''' Despite its name, it is keyed by appointmentTypeID and takes the NavPagesByAppointmentType
    ''' list that GetNavPagesByAppointmentType returns. It is a Sub, so no data comes back.
    ''' </summary>
    <OperationContract()>
    Sub SaveAppointmentTypesByClinicRoom(appointmentTypeID As Integer, pages As List(Of NavPagesByAppointmentType))

#End Region

#Region "Database connection script"
    <OperationContract()>
    Function GetDatabaseConnectionInfo() As String
#End Region

    ''' <summary>
    ''' Takes a whole AppUser object, where AddVendorPortalUser takes individual fields. The same
    ''' two Nullable vendor keys appear in both.
    ''' </summary>
    <OperationContract()>
    Function AddNCIDVendorPortalUser(VendorID As Integer?, VendorParentID As Integer?, AppUser As AppUser) As Boolean

    ''' <summary>
    ''' Returns an Integer key.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateAppRoletoStaffTrainingType(AppRoletoStaffTrainingType As AppRoletoStaffTrainingType) As Integer

    ''' <summary>
    ''' A Sub taking an IList of settings. GetAppUserSettingsForLoggedInUser reads back a single
    ''' setting and takes no user ID.
    ''' </summary>
    <OperationContract()>
    Sub AddOrUpdateAppUserSettings(Settings As IList(Of AppUserSetting))

    ''' <summary>
    ''' A phone list travels with two separate Nullable values, an index and an ID. Either may be
    ''' Nothing, and the saved Clinic is returned.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateClinic(Clinic As Clinic, ClinicContactPersonToPhones As List(Of ClinicContactPersonToPhone), PrimaryPhoneIndex As Integer?, PrimaryTelephoneID As Integer?, Configuration As ClinicConfiguration) As Clinic

    ''' <summary>
    ''' The contact is saved under the given agency and returned.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateContactPerson(LocalAgencyID As Integer, ContactPerson As LocalAgencyContactPerson) As LocalAgencyContactPerson

    ''' <summary>
    ''' Returns only a Boolean.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateFamilyWorkFlow(WorkflowTiming As WorkflowTiming) As Boolean

    ''' <summary>
    ''' Same signature as AddOrUpdateLocalAgencyTelephone, but for a fax number.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateLocalAgencyFaxNumber(LocalAgencyID As Integer, FaxNumber As Phone) As LocalAgencyToPhone

    ''' <summary>
    ''' HolidayIDs is ByRef, so the caller receives the list back in the reply as well as sending
    ''' it.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateLocalAgencyHolidays(LocalAgencyID As Integer, Holidays As List(Of Holiday), ByRef HolidayIDs As List(Of Integer)) As Boolean

    ''' <summary>
    ''' Same shape as AddOrUpdateLocalAgencyFaxNumber.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateLocalAgencyTelephone(LocalAgencyID As Integer, Telephone As Phone) As LocalAgencyToPhone

    ''' <summary>
    ''' Returns the stored group.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateNavDashboardGroup(NavDashboardGroup As NavDashboardGroup) As NavDashboardGroup

    ''' <summary>
    ''' Returns the stored item.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateNavDashboardItem(NavDashboardItem As NavDashboardItem) As NavDashboardItem

    ''' <summary>
    ''' Regional area counterpart of AddOrUpdateLocalAgencyTelephone.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateRegionalAreaTelephone(RegionalAreaID As Integer, Phone As Phone) As RegionalAreaToPhone

    ''' <summary>
    ''' The role and its permission rows are sent together, and an Integer is returned.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateRoleDetails(AppRole As AppRole, PermissionAndAccessLevelDetails As List(Of AppRoleAppPermissionAccessLevel)) As Integer

    ''' <summary>
    ''' The Boolean is sent alongside the education record.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateStaffEducation(StaffEducation As StaffEducation, EducationInformationRequestComplete As Boolean) As StaffEducation

    ''' <summary>
    ''' Returns an Integer key.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateStaffTrainingHistory(StaffTrainingHistory As StaffTrainingHistory) As Integer

    ''' <summary>
    ''' Returns an Integer key.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateStaffTrainingType(StaffTrainingType As StaffTrainingType) As Integer

    ''' <summary>
    ''' Takes a Year and returns only a Boolean. The local agency form takes no Year and returns the
    ''' holiday IDs through a ByRef list.
    ''' </summary>
    <OperationContract()>
    Function AddorUpdateStateHolidays(StateAgencyID As Integer, Holidays As List(Of Holiday), Year As Integer) As Boolean

    ''' <summary>
    ''' Status and the response message are ByRef, so both come back in the reply together with the
    ''' Boolean.
    ''' </summary>
    <OperationContract()>
    Function AuthenticateNonExistentUserExternally(UserName As String, Password As String, AppUserType As Lookup.AppUserType, ByRef Status As AppUser.ReturnCode, ByRef ExternalAutheticationResponseMessage As String) As Boolean

    ''' <summary>
    ''' SecurityGuid is a System.Guid here. The three ByRef outputs are shared with the two other
    ''' AuthenticateUserBy operations and PhalconURLAuthentication.
    ''' </summary>
    <OperationContract()>
    Function AuthenticateUserBySecurityGuid(UserName As String, SecurityGuid As Guid, Key As String, ByRef ReturnStatus As AppUser.ReturnCode, ByRef ClinicStatus As AssociatedLocationStatus, ByRef Security As SecurityConfiguration) As AppUser

    ''' <summary>
    ''' Same three ByRef outputs as AuthenticateUserBySecurityGuid, without a Key argument.
    ''' </summary>
    <OperationContract()>
    Function AuthenticateUserBySecurityQuestion(UserName As String, SecurityQuestion As String, ByRef ReturnStatus As AppUser.ReturnCode, ByRef ClinicStatus As AssociatedLocationStatus, ByRef Security As SecurityConfiguration) As AppUser

    ''' <summary>
    ''' Same parameters as AuthenticateUserBySecurityGuid, except that the value is a String.
    ''' </summary>
    <OperationContract()>
    Function AuthenticateUserBySecurityValue(UserName As String, SecurityValue As String, Key As String, ByRef ReturnStatus As AppUser.ReturnCode, ByRef ClinicStatus As AssociatedLocationStatus, ByRef Security As SecurityConfiguration) As AppUser

    ''' <summary>
    ''' Takes the whole link object rather than an ID.
    ''' </summary>
    <OperationContract()>
    Function DeleteAppRoletoStaffTrainingType(AppRoletoStaffTrainingType As AppRoletoStaffTrainingType) As Boolean

    ''' <summary>
    ''' Takes a list, so several approvals go in one call with a single Boolean result.
    ''' </summary>
    <OperationContract()>
    Function DeleteAppUserAppRoleClinicApprovals(AppUserAppRoleClinicApprovals As List(Of AppUserAppRoleClinicApproval)) As Boolean

    ''' <summary>
    ''' Takes a list of link rows with a single Boolean result.
    ''' </summary>
    <OperationContract()>
    Function DeleteAppUserAppRoleClinics(AppUserAppRoleClinics As List(Of AppUserAppRoleClinic)) As Boolean

    ''' <summary>
    ''' Same argument type as DeleteAppUserAppRoleClinics under a separate operation name.
    ''' </summary>
    <OperationContract()>
    Function DeleteAppUserAppRoleClinicsForRoleManagement(AppUserAppRoleClinics As List(Of AppUserAppRoleClinic)) As Boolean

    ''' <summary>
    ''' Takes the whole history object rather than an ID.
    ''' </summary>
    <OperationContract()>
    Function DeleteStaffTrainingHistory(StaffTrainingHistory As StaffTrainingHistory) As Boolean

    ''' <summary>
    ''' Takes the whole type object rather than an ID.
    ''' </summary>
    <OperationContract()>
    Function DeleteStaffTrainingType(StaffTrainingType As StaffTrainingType) As Boolean

    ''' <summary>
    ''' Takes no filter arguments.
    ''' </summary>
    <OperationContract()>
    Function GetAllAppointmentTypes() As List(Of AppointmentType)

    ''' <summary>
    ''' Takes no filter arguments.
    ''' </summary>
    <OperationContract()>
    Function GetAllAppPermissions() As List(Of AppPermission)

    ''' <summary>
    ''' Access levels for a single role.
    ''' </summary>
    <OperationContract()>
    Function GetAllAppPermissionsAccessLevelsForAppRole(AppRoleID As Integer) As List(Of AppRoleAppPermissionAccessLevel)

    ''' <summary>
    ''' Returns the same AppPermission type as GetAllAppPermissions.
    ''' </summary>
    <OperationContract()>
    Function GetAllAppPermissionsAndSystemTasks() As List(Of AppPermission)

    ''' <summary>
    ''' Filtered by a parent permission code.
    ''' </summary>
    <OperationContract()>
    Function GetAllAppPermissionsByParentCode(AppPermissionCode As Integer) As List(Of AppPermission)

    ''' <summary>
    ''' Takes no filter arguments.
    ''' </summary>
    <OperationContract()>
    Function GetAllAppRoletoStaffTrainingTypes() As List(Of AppRoletoStaffTrainingType)

    ''' <summary>
    ''' Filtered by role.
    ''' </summary>
    <OperationContract()>
    Function GetAllAppRoletoStaffTrainingTypesByAppRoleID(AppRoleID As Integer) As List(Of AppRoletoStaffTrainingType)

    ''' <summary>
    ''' Filtered by training type.
    ''' </summary>
    <OperationContract()>
    Function GetAllAppRoletoStaffTrainingTypesByStaffTrainingTypeID(StaffTrainingTypeID As Integer) As List(Of AppRoletoStaffTrainingType)

    ''' <summary>
    ''' Every role-clinic link for one user.
    ''' </summary>
    <OperationContract()>
    Function GetAllAppUserAppRoleClinicByAppUserID(AppUserID As Integer) As List(Of AppUserAppRoleClinic)

    ''' <summary>
    ''' Every agency of one state.
    ''' </summary>
    <OperationContract()>
    Function GetAllLocalAgenciesbyState(StateAgencyID As Integer) As List(Of LocalAgency)

    ''' <summary>
    ''' Takes no filter arguments.
    ''' </summary>
    <OperationContract()>
    Function GetAllNavDashboardGroups() As List(Of NavDashboardGroup)

    ''' <summary>
    ''' Takes no filter arguments. GetSecurityQuestions filters by user type.
    ''' </summary>
    <OperationContract()>
    Function GetAllSecurityQuestions() As List(Of SecurityQuestion)

    ''' <summary>
    ''' Takes no filter arguments.
    ''' </summary>
    <OperationContract()>
    Function GetAllStaffTrainingHistorys() As List(Of StaffTrainingHistory)

    ''' <summary>
    ''' Filtered by role.
    ''' </summary>
    <OperationContract()>
    Function GetAllStaffTrainingHistorysByAppRoleID(AppRoleID As Integer) As List(Of StaffTrainingHistory)

    ''' <summary>
    ''' Filtered by a single user.
    ''' </summary>
    <OperationContract()>
    Function GetAllStaffTrainingHistorysByAppUserID(AppUserID As Integer) As List(Of StaffTrainingHistory)

    ''' <summary>
    ''' List form of GetAllStaffTrainingHistorysByAppUserID.
    ''' </summary>
    <OperationContract()>
    Function GetAllStaffTrainingHistorysByAppUserIDs(AppUserIDs As List(Of Integer)) As List(Of StaffTrainingHistory)

    ''' <summary>
    ''' Filtered by an event staff key.
    ''' </summary>
    <OperationContract()>
    Function GetAllStaffTrainingHistorysByStaffEventStaffID(StaffEventStaffID As Integer) As List(Of StaffTrainingHistory)

    ''' <summary>
    ''' Filtered by training type.
    ''' </summary>
    <OperationContract()>
    Function GetAllStaffTrainingHistorysByStaffTrainingTypeID(StaffTrainingTypeID As Integer) As List(Of StaffTrainingHistory)

    ''' <summary>
    ''' Filtered by training status.
    ''' </summary>
    <OperationContract()>
    Function GetAllStaffTrainingHistorysByTrainingStatusID(TrainingStatusID As Integer) As List(Of StaffTrainingHistory)

    ''' <summary>
    ''' Takes no filter arguments.
    ''' </summary>
    <OperationContract()>
    Function GetAllStaffTrainingTypes() As List(Of StaffTrainingType)

    ''' <summary>
    ''' The dates are Nullable as in the workflow summaries, but AgencyID and ClinicID are required
    ''' here.
    ''' </summary>
    <OperationContract()>
    Function GetAppointmentsByClinicAgencyDate(SelectedDate As Date?, StartDate As Date?, EndDate As Date?, AgencyID As Integer, ClinicID As Integer) As List(Of WorkFlowReport)

    ''' <summary>
    ''' Each row is a six-item positional Tuple with a String first and Nullable numbers after it.
    ''' GetAppointmentsCountByLocalAgencyReportingPeriod shares this shape.
    ''' </summary>
    <OperationContract()>
    Function GetAppointmentsCountByClinicReportingPeriod(CurrentMonthToDate As Boolean, Year As FiscalYear, Month As Integer, ShowForAllMonths As Boolean, ModelClinicID As Integer) As List(Of Tuple(Of String, Integer?, Integer?, Decimal?, Integer?, Integer?))

    ''' <summary>
    ''' The Year and CurrentMonthToDate order is the reverse of the reporting-period operations
    ''' above.
    ''' </summary>
    <OperationContract()>
    Function GetAppointmentsCountByClinicsReportingPeriod(Year As FiscalYear, CurrentMonthToDate As Boolean, LocalAgencyID As Integer) As List(Of Tuple(Of Integer, Integer, Integer?))

    ''' <summary>
    ''' Rows are a String, an Integer and a Nullable Integer.
    ''' </summary>
    <OperationContract()>
    Function GetAppointmentsCountByFamilies(Year As FiscalYear, CurrentMonthToDate As Boolean, LocalAgencyID As Integer) As List(Of Tuple(Of String, Integer, Integer?))

    ''' <summary>
    ''' Same shape as GetAppointmentsCountByFamilies.
    ''' </summary>
    <OperationContract()>
    Function GetAppointmentsCountByIndividuals(Year As FiscalYear, CurrentMonthToDate As Boolean, LocalAgencyID As Integer) As List(Of Tuple(Of String, Integer, Integer?))

    ''' <summary>
    ''' Same arguments and six-item reply as GetAppointmentsCountByClinicReportingPeriod.
    ''' </summary>
    <OperationContract()>
    Function GetAppointmentsCountByLocalAgencyReportingPeriod(CurrentMonthToDate As Boolean, Year As FiscalYear, Month As Integer, ShowForAllMonths As Boolean, ModelClinicID As Integer) As List(Of Tuple(Of String, Integer?, Integer?, Decimal?, Integer?, Integer?))

    ''' <summary>
    ''' The user and all three location levels are required Integers.
    ''' </summary>
    <OperationContract()>
    Function GetAppPermissionsByUserLocation(UserID As Integer, StateAgencyID As Integer, LocalAgencyID As Integer, ClinicID As Integer) As List(Of AppPermission)

    ''' <summary>
    ''' Same four arguments as GetAppPermissionsByUserLocation.
    ''' </summary>
    <OperationContract()>
    Function GetAppRoleAppPermissionAccessLevels(UserID As Integer, StateAgencyID As Integer, LocalAgencyID As Integer, ClinicID As Integer) As List(Of AppRoleAppPermissionAccessLevel)

    ''' <summary>
    ''' Same arguments and reply type as GetAppRoleAppPermissionAccessLevels.
    ''' </summary>
    <OperationContract()>
    Function GetAppRoleAppPermissionAfterHoursAccessLevels(UserID As Integer, StateAgencyID As Integer, LocalAgencyID As Integer, ClinicID As Integer) As List(Of AppRoleAppPermissionAccessLevel)

    ''' <summary>
    ''' Takes no filter arguments.
    ''' </summary>
    <OperationContract()>
    Function GetAppRoles() As List(Of AppRole)

    ''' <summary>
    ''' Filtered by clinic.
    ''' </summary>
    <OperationContract()>
    Function GetAppRolesByClinicID(ClinicID As Integer) As List(Of AppRole)

    ''' <summary>
    ''' Filtered by local agency.
    ''' </summary>
    <OperationContract()>
    Function GetAppRolesByLocalAgencyID(LocalAgencyID As Integer) As List(Of AppRole)

    ''' <summary>
    ''' Filtered by state.
    ''' </summary>
    <OperationContract()>
    Function GetAppRolesByStateID(StateID As Integer) As List(Of AppRole)

    ''' <summary>
    ''' Filtered by clinic.
    ''' </summary>
    <OperationContract()>
    Function GetAppUserAppRoleClinicApprovalsByClinic(ClinicID As Integer) As List(Of AppUserAppRoleClinicApproval)

    ''' <summary>
    ''' Filtered by local agency.
    ''' </summary>
    <OperationContract()>
    Function GetAppUserAppRoleClinicApprovalsByLocalAgency(LocalAgencyID As Integer) As List(Of AppUserAppRoleClinicApproval)

    ''' <summary>
    ''' Each text filter is paired with an Exact flag. Roles, locations and clinics arrive as IList
    ''' collections, and IncludeState is a separate flag.
    ''' </summary>
    <OperationContract()>
    Function GetAppUserAppRoleClinicApprovalsByQuery(UserID As String, ExactUserID As Boolean, FirstName As String, ExactFirstName As Boolean, LastName As String, ExactLastName As Boolean, SelectedRoles As IList(Of Integer), SelectedLocations As IList(Of Integer), SelectedClinics As IList(Of Integer), IncludeState As Boolean) As List(Of AppUserAppRoleClinicApproval)

    ''' <summary>
    ''' Filtered by user system ID.
    ''' </summary>
    <OperationContract()>
    Function GetAppUserAppRoleClinicApprovalsByUserSystemID(UserSystemID As Integer) As List(Of AppUserAppRoleClinicApproval)

    ''' <summary>
    ''' Filtered by clinic.
    ''' </summary>
    <OperationContract()>
    Function GetAppUserAppRoleClinicsByClinic(ClinicID As Integer) As List(Of AppUserAppRoleClinic)

    ''' <summary>
    ''' Filtered by local agency.
    ''' </summary>
    <OperationContract()>
    Function GetAppUserAppRoleClinicsByLocalAgency(LocalAgencyID As Integer) As List(Of AppUserAppRoleClinic)

    ''' <summary>
    ''' Filtered by user system ID.
    ''' </summary>
    <OperationContract()>
    Function GetAppUserAppRoleClinicsByUserSystemID(UserSystemID As Integer) As List(Of AppUserAppRoleClinic)

    ''' <summary>
    ''' Single approval by key.
    ''' </summary>
    <OperationContract()>
    Function GetAppUserRoleClinicApprovalByID(ID As Integer) As AppUserAppRoleClinicApproval

    ''' <summary>
    ''' Returns roles; GetAppUserRolesClinic returns the role-clinic links for the same user.
    ''' </summary>
    <OperationContract()>
    Function GetAppUserRoles(UserID As Integer) As List(Of AppRole)

    ''' <summary>
    ''' Link-level form of GetAppUserRoles.
    ''' </summary>
    <OperationContract()>
    Function GetAppUserRolesClinic(UserID As Integer) As List(Of AppUserAppRoleClinic)

    ''' <summary>
    ''' Filtered by a permission code.
    ''' </summary>
    <OperationContract()>
    Function GetAppUsersByAppPermissionCode(AppPermissionCode As Integer) As List(Of AppUser)

    ''' <summary>
    ''' Filtered by role.
    ''' </summary>
    <OperationContract()>
    Function GetAppUsersByRole(RoleID As Integer) As List(Of AppUser)

    ''' <summary>
    ''' Takes no user ID and returns a single setting.
    ''' </summary>
    <OperationContract()>
    Function GetAppUserSettingsForLoggedInUser() As AppUserSetting

    ''' <summary>
    ''' Filtered by clinic.
    ''' </summary>
    <OperationContract()>
    Function GetAppUsersHasAccessToClinic(ClinicID As Integer) As List(Of AppUser)

    ''' <summary>
    ''' Local agency counterpart of GetAppUsersHasAccessToClinic.
    ''' </summary>
    <OperationContract()>
    Function GetAppUsersHasToAccessLocalAgency(LocalAgencyID As Integer) As List(Of AppUser)

    ''' <summary>
    ''' Rows pair a String with a Nullable Decimal.
    ''' </summary>
    <OperationContract()>
    Function GetAverageStaffByLocalAgencyReportingPeriod(CurrentMonthToDate As Boolean, Year As FiscalYear, Month As Integer, ShowForAllMonths As Boolean, LocalAgencyID As Integer) As List(Of Tuple(Of String, Decimal?))

    ''' <summary>
    ''' Returns one Integer, three Decimals and a nested list of String and Decimal pairs, all
    ''' positional. The local agency form uses Nullable types in the same slots.
    ''' </summary>
    <OperationContract()>
    Function GetCaseloadToStaffRatioByReportingPeriod(CurrentMonthToDate As Boolean, Year As FiscalYear, Month As Integer, ShowForAllMonths As Boolean, ModelClinicID As Integer) As Tuple(Of Integer, Decimal, Decimal, Decimal, List(Of Tuple(Of String, Decimal)))

    ''' <summary>
    ''' Each outer item is an Integer key with its own list of Integer and Nullable Decimal pairs.
    ''' </summary>
    <OperationContract()>
    Function GetCaseloadToStaffRatioByReportingPeriodRoleClinics(CurrentMonthToDate As Boolean, Year As FiscalYear, Month As Integer, ShowForAllMonths As Boolean, ClinicIDs As List(Of Integer)) As List(Of Tuple(Of Integer, List(Of Tuple(Of Integer, Decimal?))))

    ''' <summary>
    ''' Rows are an Integer and a Nullable Decimal.
    ''' </summary>
    <OperationContract()>
    Function GetCaseloadToTotalStaffRatioByReportingPeriodClinics(CurrentMonthToDate As Boolean, Year As FiscalYear, Month As Integer, ShowForAllMonths As Boolean, ClinicIDs As List(Of Integer)) As List(Of Tuple(Of Integer, Decimal?))

    ''' <summary>
    ''' Month and Year are plain Integers here, not a FiscalYear.
    ''' </summary>
    <OperationContract()>
    Function GetCertificationReportsByClinicIDList(Month As Integer, Year As Integer, ClinicIDs As List(Of Integer)) As List(Of CertificationReport)

    ''' <summary>
    ''' Filtered by clinic and state.
    ''' </summary>
    <OperationContract()>
    Function GetClinicCertificationFunctionOrders(ClinicID As Integer, StateAgencyID As Integer) As List(Of ClinicFunctionOrder)

    ''' <summary>
    ''' Returns a single contact person.
    ''' </summary>
    <OperationContract()>
    Function GetClinicContactPersonByClinicID(ClinicID As Integer) As ClinicContactPerson

    ''' <summary>
    ''' Returns a single report; the local agency form returns a list of them.
    ''' </summary>
    <OperationContract()>
    Function GetClinicFoodCostByReportingPeriod(CurrentMonthToDate As Boolean, Year As FiscalYear, Month As Integer, ShowForAllMonths As Boolean, ModelClinicID As Integer) As FoodCostReport

    ''' <summary>
    ''' Single room by key.
    ''' </summary>
    <OperationContract()>
    Function GetClinicRoombyID(ClinicRoomID As Integer) As ClinicRoom

    ''' <summary>
    ''' Every room of one clinic.
    ''' </summary>
    <OperationContract()>
    Function GetClinicRoomsByClinicID(ClinicID As Integer) As List(Of ClinicRoom)

    ''' <summary>
    ''' The two Date bounds accompany the clinic key.
    ''' </summary>
    <OperationContract()>
    Function GetClinicRoomsByClinicIDWithDetails(ClinicID As Integer, AppointmentStart As Date, AppointmentCutoff As Date) As List(Of ClinicRoom)

    ''' <summary>
    ''' Clinic form of GetAppointmentsCountByFamilies, taking the reporting-period arguments.
    ''' </summary>
    <OperationContract()>
    Function GetClinicsAppointmentsCountByFamilies(CurrentMonthToDate As Boolean, Year As FiscalYear, Month As Integer, ShowForAllMonths As Boolean, ModelClinicID As Integer) As List(Of Tuple(Of String, Integer, Integer?))

    ''' <summary>
    ''' Same shape as GetClinicsAppointmentsCountByFamilies.
    ''' </summary>
    <OperationContract()>
    Function GetClinicsAppointmentsCountByIndividuals(CurrentMonthToDate As Boolean, Year As FiscalYear, Month As Integer, ShowForAllMonths As Boolean, ModelClinicID As Integer) As List(Of Tuple(Of String, Integer, Integer?))

    ''' <summary>
    ''' Rows are two Integers and a Nullable Integer.
    ''' </summary>
    <OperationContract()>
    Function GetClinicsAppointmentsCountByReportingPeriod(CurrentMonthToDate As Boolean, Year As FiscalYear, Month As Integer, ShowForAllMonths As Boolean, ModelClinicID As Integer) As List(Of Tuple(Of Integer, Integer, Integer?))

    ''' <summary>
    ''' Returns Clinic objects, where GetClinicIDsByAppUserAppPermissionCode returns only IDs for
    ''' the same arguments.
    ''' </summary>
    <OperationContract()>
    Function GetClinicsByAppUserAppPermissionCode(UserID As Integer, AppPermissionCode As Integer) As List(Of Clinic)

    ''' <summary>
    ''' ClinicID is Nullable; the other two filters are Strings.
    ''' </summary>
    <OperationContract()>
    Function GetClinicsByCriteria(ClinicName As String, ClinicID As Integer?, AlternateId As String) As List(Of Clinic)

    ''' <summary>
    ''' Clinics for a list of agencies.
    ''' </summary>
    <OperationContract()>
    Function GetClinicsByLocalAgencyIDs(LocalAgencyIDs As List(Of Integer)) As List(Of Clinic)

    ''' <summary>
    ''' A String zip code and an Integer distance are the only inputs.
    ''' </summary>
    <OperationContract()>
    Function GetClinicsByMiles(ZipCode As String, Miles As Integer) As List(Of ClinicSearch)

    ''' <summary>
    ''' Rows are three non-nullable Integers.
    ''' </summary>
    <OperationContract()>
    Function GetClinicsCertificationsByReportingPeriod(CurrentMonthToDate As Boolean, Year As FiscalYear, Month As Integer, ShowForAllMonths As Boolean, ModelClinicID As Integer) As List(Of Tuple(Of Integer, Integer, Integer))

    ''' <summary>
    ''' Address links for one clinic.
    ''' </summary>
    <OperationContract()>
    Function GetClinicToAddresses(ClinicID As Integer) As List(Of ClinicToAddress)

    ''' <summary>
    ''' Phone links for one clinic.
    ''' </summary>
    <OperationContract()>
    Function GetClinicToPhones(ClinicID As Integer) As List(Of ClinicToPhone)

    ''' <summary>
    ''' Returns a list of Integer pairs followed by two Doubles, all positional.
    ''' </summary>
    <OperationContract()>
    Function GetClinicTotalCertificationsAverageLocalAgencyStateAgencyCertificationsByReportingPeriod(CurrentMonthToDate As Boolean, Year As FiscalYear, Month As Integer, ShowForAllMonths As Boolean, ModelClinicID As Integer) As Tuple(Of List(Of Tuple(Of Integer, Integer)), Double, Double)

    ''' <summary>
    ''' Rows are Integer pairs.
    ''' </summary>
    <OperationContract()>
    Function GetClinicWalkInsCountByReportingPeriod(CurrentMonthToDate As Boolean, Year As FiscalYear, Month As Integer, ShowForAllMonths As Boolean, ModelClinicID As Integer) As List(Of Tuple(Of Integer, Integer))

    ''' <summary>
    ''' Takes no arguments.
    ''' </summary>
    <OperationContract()>
    Function GetColorSchemes() As List(Of ctColorScheme)

    ''' <summary>
    ''' Returns a list, not a single timing, for one appointment.
    ''' </summary>
    <OperationContract()>
    Function GetFamilyWorkFlowByAppointmentID(AppointmentID As Integer) As List(Of WorkflowTiming)

    ''' <summary>
    ''' Object form of GetLocalAgencyIDsByAppUserAppPermissionCode.
    ''' </summary>
    <OperationContract()>
    Function GetLocalAgenciesByAppUserAppPermissionCode(UserID As Integer, AppPermissionCode As Integer) As List(Of LocalAgency)

    ''' <summary>
    ''' LocalAgencyID, RegionID and OrganizationID are Nullable.
    ''' </summary>
    <OperationContract()>
    Function GetLocalAgenciesByCriteria(LocalAgencyName As String, LocalAgencyID As Integer?, AlternateId As String, RegionID As Integer?, OrganizationID As Integer?) As List(Of LocalAgency)

    ''' <summary>
    ''' Same key and reply type as GetAllLocalAgenciesbyState.
    ''' </summary>
    <OperationContract()>
    Function GetLocalAgenciesByStateAgencyID(StateAgencyID As Integer) As List(Of LocalAgency)

    ''' <summary>
    ''' All agencies for one user.
    ''' </summary>
    <OperationContract()>
    Function GetLocalAgenciesForUser(UserID As Integer) As List(Of LocalAgency)

    ''' <summary>
    ''' List form of GetClinicFoodCostByReportingPeriod.
    ''' </summary>
    <OperationContract()>
    Function GetLocalAgencyAllClinicsFoodCostByReportingPeriod(CurrentMonthToDate As Boolean, Year As FiscalYear, Month As Integer, ShowForAllMonths As Boolean, ModelClinicID As Integer) As List(Of FoodCostReport)

    ''' <summary>
    ''' Looks up a single agency by name.
    ''' </summary>
    <OperationContract()>
    Function GetLocalAgencyByName(LocalAgencyName As String) As LocalAgency

    ''' <summary>
    ''' Takes both agency and state keys with the year.
    ''' </summary>
    <OperationContract()>
    Function GetLocalAgencyHolidaysByYear(LocalAgencyID As Integer, StateAgencyID As Integer, Year As Integer) As List(Of Holiday)

    ''' <summary>
    ''' Agency-level form of GetCaseloadToStaffRatioByReportingPeriod. Its numeric slots are
    ''' Nullable and it has one fewer Decimal.
    ''' </summary>
    <OperationContract()>
    Function GetLocalAgenyCaseloadToStaffRatioByReportingPeriod(CurrentMonthToDate As Boolean, Year As FiscalYear, Month As Integer, ShowForAllMonths As Boolean, LocalAgencyID As Integer) As Tuple(Of Integer?, Decimal?, Decimal?, List(Of Tuple(Of String, Decimal?)))

    ''' <summary>
    ''' Returns in one six-item Tuple the same six lists that GetWorkLocationListsForUser passes
    ''' back through ByRef parameters.
    ''' </summary>
    <OperationContract()>
    Function GetLoggedInUserLocations(UserID As Integer, GetSpecialAccessLocation As Boolean) As Tuple(Of List(Of Clinic), List(Of LocalAgency), List(Of StateAgency), List(Of Integer), List(Of Integer), List(Of Integer))

    ''' <summary>
    ''' Single group by key.
    ''' </summary>
    <OperationContract()>
    Function GetNavDashboardGroup(DashboardGroupID As Integer) As NavDashboardGroup

    ''' <summary>
    ''' The user is required; the three location levels are Nullable.
    ''' </summary>
    <OperationContract()>
    Function GetNavDashboardGroupsForUser(UserID As Integer, StateAgencyID As Integer?, LocalAgencyID As Integer?, ClinicID As Integer?) As List(Of NavDashboardGroup)

    ''' <summary>
    ''' Single item by key.
    ''' </summary>
    <OperationContract()>
    Function GetNavDashboardItem(DashboardItemID As Integer) As NavDashboardItem

    ''' <summary>
    ''' The user and all three location levels are required.
    ''' </summary>
    <OperationContract()>
    Function GetNavPages(UserID As Integer, StateAgencyID As Integer, LocalAgencyID As Integer, ClinicID As Integer) As List(Of NavPage)

    ''' <summary>
    ''' Returns three positional Decimals.
    ''' </summary>
    <OperationContract()>
    Function GetNSACostByLocalAgencyReportingPeriod(CurrentMonthToDate As Boolean, Year As FiscalYear, Month As Integer, ShowForAllMonths As Boolean, LocalAgencyID As Integer) As Tuple(Of Decimal, Decimal, Decimal)

    ''' <summary>
    ''' Rows are two Integers and a Decimal.
    ''' </summary>
    <OperationContract()>
    Function GetNSACostForLocalAgencies(CurrentMonthToDate As Boolean, Year As FiscalYear, Month As Integer, ShowForAllMonths As Boolean, LocalAgencyID As Integer) As List(Of Tuple(Of Integer, Integer, Decimal))

    ''' <summary>
    ''' Every change record for one user.
    ''' </summary>
    <OperationContract()>
    Function GetPasswordChanges(UserID As Integer) As List(Of PasswordChange)

    ''' <summary>
    ''' Single person by key.
    ''' </summary>
    <OperationContract()>
    Function GetPersonByID(PersonID As Integer) As Person

    ''' <summary>
    ''' Single phone by key.
    ''' </summary>
    <OperationContract()>
    Function GetPhone(PhoneID As Integer) As Phone

    ''' <summary>
    ''' Single area by key.
    ''' </summary>
    <OperationContract()>
    Function GetRegionalArea(RegionalAreaID As Integer) As RegionalArea

    ''' <summary>
    ''' Areas for one clinic.
    ''' </summary>
    <OperationContract()>
    Function GetRegionalAreaClinicsForClinic(ClinicID As Integer) As List(Of RegionalAreaClinic)

    ''' <summary>
    ''' Keyed by an Integer user type.
    ''' </summary>
    <OperationContract()>
    Function GetSecurityConfiguration(AppUserTypeID As Integer) As SecurityConfiguration

    ''' <summary>
    ''' String form of GetSecurityConfiguration.
    ''' </summary>
    <OperationContract()>
    Function GetSecurityConfigurationByTypeName(UserType As String) As SecurityConfiguration

    ''' <summary>
    ''' Filtered by user type, unlike GetAllSecurityQuestions.
    ''' </summary>
    <OperationContract()>
    Function GetSecurityQuestions(UserTypeID As Integer) As List(Of SecurityQuestion)

    ''' <summary>
    ''' Rows are an Integer and a Nullable Decimal.
    ''' </summary>
    <OperationContract()>
    Function GetSpaceToCaseloadRatioByReportingPeriod(CurrentMonthToDate As Boolean, Year As FiscalYear, Month As Integer, ShowForAllMonths As Boolean, ModelClinicID As Integer) As List(Of Tuple(Of Integer, Decimal?))

    ''' <summary>
    ''' Returns StaffReport rows for one agency.
    ''' </summary>
    <OperationContract()>
    Function GetStaffByClinicsReportingPeriod(CurrentMonthToDate As Boolean, Year As FiscalYear, Month As Integer, ShowForAllMonths As Boolean, LocalAgencyID As Integer) As List(Of StaffReport)

    ''' <summary>
    ''' Education records for one user.
    ''' </summary>
    <OperationContract()>
    Function GetStaffEducationByAppUserID(AppUserID As Integer) As List(Of StaffEducation)

    ''' <summary>
    ''' Roles for one event.
    ''' </summary>
    <OperationContract()>
    Function GetStaffEventToRolesByStaffEventID(StaffEventID As Integer) As List(Of StaffEventToRole)

    ''' <summary>
    ''' An eight-item Tuple must carry its eighth value in a nested Tuple. The last Nullable Decimal
    ''' is therefore reached through Rest.Item1, not Item8.
    ''' </summary>
    <OperationContract()>
    Function GetStaffToParticipantRatioByClinicsJobCategory(Year As FiscalYear, CurrentMonthToDate As Boolean, LocalAgencyID As Integer) As List(Of Tuple(Of Integer, Decimal?, Decimal?, Decimal?, Decimal?, Decimal?, Decimal?, Tuple(Of Decimal?)))

    ''' <summary>
    ''' Adds a leading list of Integer-to-Integer-list pairs to the three-part shape returned by
    ''' GetStaffTrainingHistoriesByLocalAgency.
    ''' </summary>
    <OperationContract()>
    Function GetStaffTrainingHistoriesByClinics(ClinicIDs As List(Of Integer)) As Tuple(Of List(Of Tuple(Of Integer, List(Of Integer))), List(Of Tuple(Of Integer, String, String, String, String, List(Of Integer))), List(Of Tuple(Of Integer, String, String, String, String, List(Of Integer))), List(Of StaffTrainingHistory))

    ''' <summary>
    ''' Two lists of six-item Tuples and a list of histories, the same shape as
    ''' GetUserStatusActiveRolesAndStaffTrainingHistories.
    ''' </summary>
    <OperationContract()>
    Function GetStaffTrainingHistoriesByLocalAgency(LocalAgencyID As Integer) As Tuple(Of List(Of Tuple(Of Integer, String, String, String, String, List(Of Integer))), List(Of Tuple(Of Integer, String, String, String, String, List(Of Integer))), List(Of StaffTrainingHistory))

    ''' <summary>
    ''' Single history by key.
    ''' </summary>
    <OperationContract()>
    Function GetStaffTrainingHistoryByID(StaffTrainingHistoryID As Integer) As StaffTrainingHistory

    ''' <summary>
    ''' Single type by key.
    ''' </summary>
    <OperationContract()>
    Function GetStaffTrainingTypeByID(StaffTrainingTypeID As Integer) As StaffTrainingType

    ''' <summary>
    ''' State counterpart of GetLocalAgenciesByAppUserAppPermissionCode.
    ''' </summary>
    <OperationContract()>
    Function GetStateAgenciesByAppUserAppPermissionCode(UserID As Integer, AppPermissionCode As Integer) As List(Of StateAgency)

    ''' <summary>
    ''' All states for one user.
    ''' </summary>
    <OperationContract()>
    Function GetStateAgenciesForUser(UserID As Integer) As List(Of StateAgency)

    ''' <summary>
    ''' Returns a list even though one ID is given.
    ''' </summary>
    <OperationContract()>
    Function GetStateAgencyByID(StateAgencyID As Integer) As List(Of StateAgency)

    ''' <summary>
    ''' A String level name and a location key select the list.
    ''' </summary>
    <OperationContract()>
    Function GetSurveyDistributionList(SampleLevelName As String, SampleLevelLocationID As Integer) As List(Of SurveyDistributionList)

    ''' <summary>
    ''' Returns two positional Nullable Doubles.
    ''' </summary>
    <OperationContract()>
    Function GetTotalLocalAgencyCertificationsAndAverageStateAgencyCertifications(CurrentMonthToDate As Boolean, Year As FiscalYear, Month As Integer, ShowForAllMonths As Boolean, ModelClinicID As Integer) As Tuple(Of Double?, Double?)

    ''' <summary>
    ''' Single user by key.
    ''' </summary>
    <OperationContract()>
    Function GetUser(AppUserID As Integer) As AppUser

    ''' <summary>
    ''' The reset ID is a String, not a Guid.
    ''' </summary>
    <OperationContract()>
    Function GetUserByResetPasswordID(ResetPasswordID As String) As AppUser

    ''' <summary>
    ''' Single user by name.
    ''' </summary>
    <OperationContract()>
    Function GetUserByUserName(UserName As String) As AppUser

    ''' <summary>
    ''' Same filter type as GetUserCountByCriteria, which returns only the count.
    ''' </summary>
    <OperationContract()>
    Function GetUsersByCriteria(Filter As AppUserSearchFilter) As List(Of AppUser)

    ''' <summary>
    ''' Same Tuple shape as GetStaffTrainingHistoriesByLocalAgency, keyed by user.
    ''' </summary>
    <OperationContract()>
    Function GetUserStatusActiveRolesAndStaffTrainingHistories(UserID As Integer) As Tuple(Of List(Of Tuple(Of Integer, String, String, String, String, List(Of Integer))), List(Of Tuple(Of Integer, String, String, String, String, List(Of Integer))), List(Of StaffTrainingHistory))

    ''' <summary>
    ''' Both vendor keys are Nullable.
    ''' </summary>
    <OperationContract()>
    Function GetVendorPortalAppUsers(VendorID As Integer?, VendorParentID As Integer?) As List(Of VendorPortalAppUser)

    ''' <summary>
    ''' Returns a single history object for the vendor keys.
    ''' </summary>
    <OperationContract()>
    Function GetVendorPortalLoginHistoryByVendor(VendorID As Integer?, VendorParentID As Integer?) As LoginHistory

    ''' <summary>
    ''' The six lists come back through ByRef parameters. GetSpecialAccessLocation sits between them
    ''' as a plain input.
    ''' </summary>
    <OperationContract()>
    Function GetWorkLocationListsForUser(UserID As Integer, ByRef Clinics As List(Of Clinic), ByRef LocalAgencies As List(Of LocalAgency), ByRef StateAgencies As List(Of StateAgency), GetSpecialAccessLocation As Boolean, ByRef SpecialAccessClinicIDs As List(Of Integer), ByRef SpecialLocalAgencyAccessIDs As List(Of Integer), ByRef SpecialAccessStateAgencyIDs As List(Of Integer)) As Boolean

    ''' <summary>
    ''' The three-list form of GetWorkLocationListsForUser, without the special access lists.
    ''' </summary>
    <OperationContract()>
    Function GetWorkLocationsForUser(UserID As Integer, ByRef Clinics As List(Of Clinic), ByRef LocalAgencies As List(Of LocalAgency), ByRef StateAgencies As List(Of StateAgency)) As Boolean

    ''' <summary>
    ''' Each saved row comes back as an Integer paired with a Short.
    ''' </summary>
    <OperationContract()>
    Function InsertOrUpdateLocalAgencyHoursOfOperation(LocalAgencyID As Integer, HoursOfOperations As List(Of LocalAgencyHoursOfOperation)) As List(Of Tuple(Of Integer, Short))

    ''' <summary>
    ''' Only the user name is sent. The three ByRef outputs match the AuthenticateUserBy operations.
    ''' </summary>
    <OperationContract()>
    Function PhalconURLAuthentication(UserName As String, ByRef ReturnStatus As AppUser.ReturnCode, ByRef ClinicStatus As AssociatedLocationStatus, ByRef Security As SecurityConfiguration) As AppUser

    ''' <summary>
    ''' Regional area counterpart of AddOrUpdateContactPerson.
    ''' </summary>
    <OperationContract()>
    Function RegionalAreaAddOrUpdateContactPerson(RegionalAreaID As Integer, ContactPerson As RegionalAreaContactPerson) As RegionalAreaContactPerson

    ''' <summary>
    ''' Regional area counterpart of UpdateAddress. The IsMailingAddress flag selects which address
    ''' is updated.
    ''' </summary>
    <OperationContract()>
    Function RegionalAreaUpdateAddress(RegionalAreaID As Integer, IsMailingAddress As Boolean, Address As RegionalAreaToAddress) As RegionalAreaToAddress

    ''' <summary>
    ''' Rooms to save and IDs to delete travel in one call, and the saved room IDs come back.
    ''' </summary>
    <OperationContract()>
    Function SaveClinicRooms(Rooms As List(Of ClinicRoom), DeletedIDs As List(Of Integer)) As List(Of Integer)

    ''' <summary>
    ''' Replies with status messages rather than IDs.
    ''' </summary>
    <OperationContract()>
    Function SaveOrUpdateAppUserAppRoleClinicApprovals(AppUserAppRoleClinicApprovals As List(Of AppUserAppRoleClinicApproval)) As List(Of UpdateRecordStatusMessage)

    ''' <summary>
    ''' Replies with a list of Integers.
    ''' </summary>
    <OperationContract()>
    Function SaveOrUpdateAppUserAppRoleClinics(AppUserAppRoleClinics As List(Of AppUserAppRoleClinic)) As List(Of Integer)

    ''' <summary>
    ''' A Sub; the clinic and its contact details are sent as separate arguments.
    ''' </summary>
    <OperationContract()>
    Sub SaveorUpdateClinicInEBT(Clinic As Clinic, LocalAgencyID As Integer, PhoneNumber As String, Person As Person, Address As Address, StateAgencyID As Integer, IsDisconnected As Boolean)

    ''' <summary>
    ''' Local agency counterpart of SaveorUpdateClinicInEBT, with no separate agency ID.
    ''' </summary>
    <OperationContract()>
    Sub SaveOrUpdateLAInEBT(LocalAgency As LocalAgency, PhoneNumber As String, Person As Person, Address As Address, StateAgencyID As Integer, IsDisconnected As Boolean)

    ''' <summary>
    ''' Returns an Integer key.
    ''' </summary>
    <OperationContract()>
    Function SaveOrUpdatePerson(Person As Person) As Integer

    ''' <summary>
    ''' Returns an Integer key.
    ''' </summary>
    <OperationContract()>
    Function SaveOrUpdateUserProfile(AppUser As AppUser) As Integer

    ''' <summary>
    ''' Status is ByRef, so it comes back in the reply along with the list of changes.
    ''' </summary>
    <OperationContract()>
    Function SavePassordChange(UserID As Integer, Password As String, SecurityQuestionID As Integer, SecurityQuestionAnswer As String, ByRef Status As AppUser.ReturnCode) As List(Of PasswordChange)

    <OperationContract()>
    Function SaveRegionalAreaClinic(RegionalAreaClinic As RegionalAreaClinic) As Integer

    ''' <summary>
    ''' A Sub taking the whole AppUser.
    ''' </summary>
    <OperationContract()>
    Sub SaveResetPasswordRequest(AppUser As AppUser)

    ''' <summary>
    ''' Local agency form of RegionalAreaUpdateAddress.
    ''' </summary>
    <OperationContract()>
    Function UpdateAddress(LocalAgencyID As Integer, IsMailingAddress As Boolean, Address As LocalAgencyToAddress) As LocalAgencyToAddress

    ''' <summary>
    ''' PrimaryTelephoneIndex is a required Integer here, and TelephoneIDs returns in the reply
    ''' because it is ByRef.
    ''' </summary>
    <OperationContract()>
    Function UpdateLocalAgencyContactTelephones(LocalAgencyContactPersonID As Integer, Telephones As List(Of Phone), PrimaryTelephoneIndex As Integer, ByRef TelephoneIDs As List(Of Integer)) As Boolean

    ''' <summary>
    ''' Regional area counterpart of UpdateLocalAgencyContactTelephones.
    ''' </summary>
    <OperationContract()>
    Function UpdateRegionalAreaContactTelephones(RegionalAreaContactPersonID As Integer, Telephones As List(Of Phone), PrimaryTelephoneIndex As Integer, ByRef TelephoneIDs As List(Of Integer)) As Boolean

    ''' <summary>
    ''' Returns an Integer key.
    ''' </summary>
    <OperationContract()>
    Function UpdateSecurityConfiguration(SecurityConfiguration As SecurityConfiguration) As Integer

    ''' <summary>
    ''' Sends the whole list of function orders at once.
    ''' </summary>
    <OperationContract()>
    Function UpdateStateCertificationFunctionOrder(NavPages As List(Of ClinicFunctionOrder)) As Boolean

    ''' <summary>
    ''' Both the previous and the current history are sent together.
    ''' </summary>
    <OperationContract()>
    Function UpdateUserTrainingStatusAcrossAllRoles(PreviousStaffTrainingHistory As StaffTrainingHistory, CurrentStaffTrainingHistory As StaffTrainingHistory) As Boolean

    ''' <summary>
    ''' Clinic counterpart of GetLocalAgenciesForUser and GetStateAgenciesForUser.
    ''' </summary>
    <OperationContract()>
    Function GetClinicsForUser(UserID As Integer) As List(Of Clinic)
End Interface
