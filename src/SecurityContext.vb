' A database-first Entity Framework context for the security and clinic data: it exposes each
' mapped table or view as a DbSet, and it wraps four stored-procedure function imports. Both
' constructors hand the base the same named connection. The model is never built from these
' classes; it must come from the mapping metadata that connection names. Because the class is
' Partial, other members may be declared alongside it.
Imports System.Data.Entity
Imports System.Data.Entity.Infrastructure

Partial Public Class SecurityContext
	Inherits ContextBase


	''' <summary>
	''' Builds a context with no data service; all database access goes through the named
	''' connection.
	''' </summary>
	Public Sub New()
		MyBase.New("name=SecurityContext")
	End Sub

	''' <summary>
	''' Uses the same connection name as the parameterless constructor, so the two differ only in
	''' whether DataService is set before the context is used.
	''' </summary>
	Public Sub New(DataService As IDataService)
		MyBase.New("name=SecurityContext")
		Me.DataService = DataService
	End Sub


	''' <summary>
	''' Entity Framework calls this only when it has to infer the model from code. Throwing here
	''' makes that case fail loudly instead of producing a model that doesn't match the mapping. If
	''' the connection string lacks EDMX metadata, the first query raises this exception.
	''' </summary>
	Protected Overrides Sub OnModelCreating(modelBuilder As DbModelBuilder)
		Throw New UnintentionalCodeFirstException
	End Sub

	''' <summary>
	''' Each set is Overridable, so a derived type can replace it. Queries against a set are
	''' translated through the mapping, so renaming an entity class here without updating the model
	''' breaks them at runtime.
	''' </summary>
	Public Overridable Property AppRoles() As DbSet(Of AppRole)
	Public Overridable Property AppUsers() As DbSet(Of AppUser)
	Public Overridable Property AppUserAppRoleClinics() As DbSet(Of AppUserAppRoleClinic)
	Public Overridable Property People() As DbSet(Of Person)
	Public Overridable Property PasswordChanges() As DbSet(Of PasswordChange)
	Public Overridable Property SecurityConfigurations() As DbSet(Of SecurityConfiguration)
	Public Overridable Property LocalAgencies() As DbSet(Of LocalAgency)
	Public Overridable Property StateAgencies() As DbSet(Of StateAgency)
	Public Overridable Property Clinics() As DbSet(Of Clinic)
	Public Overridable Property ClinicRooms() As DbSet(Of ClinicRoom)
	Public Overridable Property ClinicRoomToNavPages() As DbSet(Of ClinicRoomToNavPage)
	Public Overridable Property NavPages() As DbSet(Of NavPage)
	Public Overridable Property NavPageToctWICCategories() As DbSet(Of NavPageToctWICCategory)
	Public Overridable Property Appointments() As DbSet(Of Appointment)
	Public Overridable Property AppointmentTimings() As DbSet(Of AppointmentTiming)
	Public Overridable Property AppointmentTypes() As DbSet(Of AppointmentType)
	Public Overridable Property AppointmentTypeToNavPages() As DbSet(Of AppointmentTypeToNavPage)
	Public Overridable Property WorkflowTimings() As DbSet(Of WorkflowTiming)
	Public Overridable Property WorkFlowReports() As DbSet(Of WorkFlowReport)
	Public Overridable Property AccessLevels() As DbSet(Of AccessLevel)
	Public Overridable Property AppPermissions() As DbSet(Of AppPermission)
	Public Overridable Property AppRoleAppPermissionAccessLevels() As DbSet(Of AppRoleAppPermissionAccessLevel)
	Public Overridable Property LoginHistories() As DbSet(Of LoginHistory)
	Public Overridable Property NavDashboardGroups() As DbSet(Of NavDashboardGroup)
	Public Overridable Property NavDashboardItems() As DbSet(Of NavDashboardItem)
	Public Overridable Property WICTasks() As DbSet(Of WICTask)
	Public Overridable Property WICTaskTypes() As DbSet(Of WICTaskType)
	Public Overridable Property VendorPortalAppUsers() As DbSet(Of VendorPortalAppUser)
	Public Overridable Property RegionalAreas() As DbSet(Of RegionalArea)
	Public Overridable Property RegionalAreaClinics() As DbSet(Of RegionalAreaClinic)
	Public Overridable Property RegionalAreaContactPersons() As DbSet(Of RegionalAreaContactPerson)
	Public Overridable Property RegionalAreaContactPersonToPhones() As DbSet(Of RegionalAreaContactPersonToPhone)
	Public Overridable Property RegionalAreaToAddresses() As DbSet(Of RegionalAreaToAddress)
	Public Overridable Property RegionalAreaToPhones() As DbSet(Of RegionalAreaToPhone)
	Public Overridable Property SecurityConfigurationToSecurityQuestions() As DbSet(Of SecurityConfigurationToSecurityQuestion)
	Public Overridable Property SecurityQuestions() As DbSet(Of SecurityQuestion)
	Public Overridable Property LocalAgencyContactPersons() As DbSet(Of LocalAgencyContactPerson)
	Public Overridable Property LocalAgencyContactPersonToPhones() As DbSet(Of LocalAgencyContactPersonToPhone)
	Public Overridable Property LocalAgencyHoursOfOperations() As DbSet(Of LocalAgencyHoursOfOperation)
	Public Overridable Property LocalAgencyToAddresses() As DbSet(Of LocalAgencyToAddress)
	Public Overridable Property LocalAgencyToPhones() As DbSet(Of LocalAgencyToPhone)
	Public Overridable Property Addresses() As DbSet(Of Address)
	Public Overridable Property Phones() As DbSet(Of Phone)
	Public Overridable Property CertificationReports() As DbSet(Of CertificationReport)
	Public Overridable Property StaffReports() As DbSet(Of StaffReport)
	Public Overridable Property ClinicConfigurations() As DbSet(Of ClinicConfiguration)
	Public Overridable Property ClinicContactPersons() As DbSet(Of ClinicContactPerson)
	Public Overridable Property ClinicContactPersonToPhones() As DbSet(Of ClinicContactPersonToPhone)
	Public Overridable Property ClinicFunctionOrders() As DbSet(Of ClinicFunctionOrder)
	Public Overridable Property ClinicToPhones() As DbSet(Of ClinicToPhone)
	Public Overridable Property ClinicToAddresses() As DbSet(Of ClinicToAddress)
	Public Overridable Property AppUserAppRoleClinicApprovals() As DbSet(Of AppUserAppRoleClinicApproval)
	Public Overridable Property StaffTrainingTypes() As DbSet(Of StaffTrainingType)
	Public Overridable Property AppRoletoStaffTrainingTypes() As DbSet(Of AppRoletoStaffTrainingType)
	Public Overridable Property StaffTrainingHistories() As DbSet(Of StaffTrainingHistory)
	Public Overridable Property StaffEducations() As DbSet(Of StaffEducation)
	Public Overridable Property StaffEducationToScannedDocuments() As DbSet(Of StaffEducationToScannedDocument)
	Public Overridable Property AppUserToFamilies() As DbSet(Of AppUserToFamily)
	Public Overridable Property StaffEventStaffs() As DbSet(Of StaffEventStaff)
	Public Overridable Property StaffEventToRoles() As DbSet(Of StaffEventToRole)
	Public Overridable Property AppUserSettings() As DbSet(Of AppUserSetting)
	Public Overridable Property ctColorSchemes() As DbSet(Of ctColorScheme)
	Public Overridable Property ClinicOperationalPeriods() As DbSet(Of ClinicOperationalPeriod)

	''' <summary>
	''' Runs the GenerateCertificationReport function import. A missing month or year is sent as a
	''' typed database null rather than being left out. For example, month 3 with year Nothing sends
	''' CertificationMonth = 3 and CertificationYear = NULL, so the procedure receives both
	''' parameters every time.
	''' </summary>
	Public Overridable Function GenerateCertificationReport(certificationMonth As Integer?, certificationYear As Integer?) As Core.Objects.ObjectResult(Of Integer?)
		' The GetType overload gives the parameter a CLR type but no value, which is how
		' ExecuteFunction passes NULL for an Integer parameter.
		Dim CertificationMonthParameter As System.Data.Entity.Core.Objects.ObjectParameter = If(certificationMonth.HasValue, New System.Data.Entity.Core.Objects.ObjectParameter("CertificationMonth", certificationMonth), New System.Data.Entity.Core.Objects.ObjectParameter("CertificationMonth", GetType(Integer)))
		Dim CertificationYearParameter As System.Data.Entity.Core.Objects.ObjectParameter = If(certificationYear.HasValue, New System.Data.Entity.Core.Objects.ObjectParameter("CertificationYear", certificationYear), New System.Data.Entity.Core.Objects.ObjectParameter("CertificationYear", GetType(Integer)))
		' The name string and the ObjectParameter names must match the function import and its
		' parameters in the conceptual model exactly, or the call fails at runtime. The
		' ObjectResult can be enumerated only once.
		Return DirectCast(Me, System.Data.Entity.Infrastructure.IObjectContextAdapter).ObjectContext.ExecuteFunction(Of Integer?)("GenerateCertificationReport", CertificationMonthParameter, CertificationYearParameter)
	End Function

	''' <summary>
	''' Calls GenerateStaffReport with one date. Nothing becomes a NULL Date parameter, and the rows
	''' come back typed as Date? as the import declares.
	''' </summary>
	Public Overridable Function GenerateStaffReport([date] As Date?) As Core.Objects.ObjectResult(Of Date?)
		Dim DateParameter As System.Data.Entity.Core.Objects.ObjectParameter = If([date].HasValue, New System.Data.Entity.Core.Objects.ObjectParameter("Date", [date]), New System.Data.Entity.Core.Objects.ObjectParameter("Date", GetType(Date)))
		Return DirectCast(Me, System.Data.Entity.Infrastructure.IObjectContextAdapter).ObjectContext.ExecuteFunction(Of Date?)("GenerateStaffReport", DateParameter)
	End Function

	''' <summary>
	''' Passes both ends of the range as separate parameters and applies no check that startDate
	''' precedes endDate. Either bound may be NULL, following the same typed-null pattern as the
	''' other wrappers.
	''' </summary>
	Public Overridable Function GenerateWorkFlowReport(startDate As Date?, endDate As Date?) As Core.Objects.ObjectResult(Of Date?)
		Dim startDateParameter As System.Data.Entity.Core.Objects.ObjectParameter = If(startDate.HasValue, New System.Data.Entity.Core.Objects.ObjectParameter("StartDate", startDate), New System.Data.Entity.Core.Objects.ObjectParameter("StartDate", GetType(Date)))
		Dim endDateParameter As System.Data.Entity.Core.Objects.ObjectParameter = If(endDate.HasValue, New System.Data.Entity.Core.Objects.ObjectParameter("EndDate", endDate), New System.Data.Entity.Core.Objects.ObjectParameter("EndDate", GetType(Date)))
		Return DirectCast(Me, System.Data.Entity.Infrastructure.IObjectContextAdapter).ObjectContext.ExecuteFunction(Of Date?)("GenerateWorkFlowReport", startDateParameter, endDateParameter)
	End Function

	''' <summary>
	''' Searches clinics through the ClinicSearch import and maps each row to ClinicSearch_Result.
	''' Each filter that is Nothing is sent as NULL, so how an absent filter is treated depends on
	''' the procedure.
	''' </summary>
	Public Overridable Function ClinicSearch(clinicName As String, clinicID As Integer?, alternateID As String) As Core.Objects.ObjectResult(Of ClinicSearch_Result)
		' For strings only Nothing becomes NULL. An empty string is passed through as a real
		' value, so callers that mean "no filter" must send Nothing.
		Dim clinicNameParameter As System.Data.Entity.Core.Objects.ObjectParameter = If(clinicName IsNot Nothing, New System.Data.Entity.Core.Objects.ObjectParameter("ClinicName", clinicName), New System.Data.Entity.Core.Objects.ObjectParameter("ClinicName", GetType(String)))
		Dim clinicIDParameter As System.Data.Entity.Core.Objects.ObjectParameter = If(clinicID.HasValue, New System.Data.Entity.Core.Objects.ObjectParameter("ClinicID", clinicID), New System.Data.Entity.Core.Objects.ObjectParameter("ClinicID", GetType(Integer)))
		Dim alternateIDParameter As System.Data.Entity.Core.Objects.ObjectParameter = If(alternateID IsNot Nothing, New System.Data.Entity.Core.Objects.ObjectParameter("AlternateID", alternateID), New System.Data.Entity.Core.Objects.ObjectParameter("AlternateID", GetType(String)))
		' The three parameters are passed in the order the import defines. Results are read from
		' the database as the ObjectResult is enumerated, so the context must stay undisposed
		' until enumeration ends.
		Return DirectCast(Me, System.Data.Entity.Infrastructure.IObjectContextAdapter).ObjectContext.ExecuteFunction(Of ClinicSearch_Result)("ClinicSearch", clinicNameParameter, clinicIDParameter, alternateIDParameter)
	End Function


End Class
