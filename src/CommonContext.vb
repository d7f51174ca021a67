' Gives Entity Framework access to shared data, such as clinics, agencies, monitoring, reports,
' messages, tasks and configuration, and wraps four database function imports that generate
' numbers or encrypt and decrypt values. Like the certification context, it uses a named
' connection string, takes an optional data service, and takes its model from metadata rather than
' code. Each wrapper builds one ObjectParameter per argument and turns a missing argument into a
' typed null. It then reaches the underlying ObjectContext through IObjectContextAdapter and calls
' ExecuteFunction with the function-import name. Callers get back an ObjectResult that they must
' enumerate to read the value.
Imports System.Data.Entity
Imports System.Data.Entity.Core.Objects
Imports System.Data.Entity.Infrastructure

Partial Public Class CommonContext
	Inherits ContextBase

	'''<remarks>By passing through the parameterless constructor, the context is 
	'''created using the connection string named 
	'''"name=CommonContext" in the App.config.
	'''</remarks>
	Public Sub New()
		' The name= prefix requires an entry named CommonContext in the configuration file, so
		' this context and the certification context can be pointed at different databases.
		MyBase.New("name=CommonContext")
	End Sub

	Public Sub New(DataService As IDataService)
		MyBase.New("name=CommonContext")
		' This is set after the base constructor returns; the parameterless constructor never sets
		' it.
		Me.DataService = DataService
	End Sub

	Protected Overrides Sub OnModelCreating(modelBuilder As System.Data.Entity.DbModelBuilder)
		' This throws if Entity Framework ever tries to derive the model from these classes, which
		' signals a connection string without model metadata.
		Throw New System.Data.Entity.Infrastructure.UnintentionalCodeFirstException()
	End Sub

	''' <summary>
	''' Entity Framework sets these at construction, as with the certification sets. Several
	''' property names are singular, such as ClinicMonitoring and ReportType, but each still returns
	''' the whole set of that entity.
	''' </summary>
	Public Overridable Property SystemConfigurationPOCOs() As System.Data.Entity.DbSet(Of SystemConfigurationPOCO)
	Public Overridable Property BatchProcessLogs() As System.Data.Entity.DbSet(Of BatchProcessLog)
	Public Overridable Property BatchProcessFileCounts() As System.Data.Entity.DbSet(Of BatchProcessFileCount)
	Public Overridable Property Clinics() As System.Data.Entity.DbSet(Of Clinic)
	Public Overridable Property ClinicMonitoring() As System.Data.Entity.DbSet(Of ClinicMonitoring)
	Public Overridable Property ClinicMonitoringToStaff() As System.Data.Entity.DbSet(Of ClinicMonitoringToStaff)
	Public Overridable Property ClinicMonitoringContactToStaff() As System.Data.Entity.DbSet(Of ClinicMonitoringContactToStaff)
	Public Overridable Property ClinicMonitoringToMonitoringFunctionalArea() As System.Data.Entity.DbSet(Of ClinicMonitoringToMonitoringFunctionalArea)
	Public Overridable Property MonitoringFunctionalArea() As System.Data.Entity.DbSet(Of MonitoringFunctionalArea)
	Public Overridable Property ClinicMonitoringTask() As System.Data.Entity.DbSet(Of ClinicMonitoringTask)
	Public Overridable Property ClinicMonitoringToMonitoringFunctionalAreaToClinicMonitoringTask() As System.Data.Entity.DbSet(Of ClinicMonitoringToMonitoringFunctionalAreaToClinicMonitoringTask)
	Public Overridable Property ClinicToPhone() As System.Data.Entity.DbSet(Of ClinicToPhone)
	Public Overridable Property Counties() As System.Data.Entity.DbSet(Of County)
	Public Overridable Property ZipCodes() As System.Data.Entity.DbSet(Of ZipCode)
	Public Overridable Property PhalconMessages() As System.Data.Entity.DbSet(Of PhalconMessage)
	Public Overridable Property ImmunizationMessages() As System.Data.Entity.DbSet(Of ImmunizationMessage)
	Public Overridable Property DuplicateAudits() As System.Data.Entity.DbSet(Of DuplicateAudit)
	Public Overridable Property DuplicateAuditDetails() As System.Data.Entity.DbSet(Of DuplicateAuditDetail)
	Public Overridable Property GrowthStatistics() As System.Data.Entity.DbSet(Of GrowthStatistic)
	Public Overridable Property StateAgencies() As System.Data.Entity.DbSet(Of StateAgency)
	Public Overridable Property LocalAgencies() As System.Data.Entity.DbSet(Of LocalAgency)
	Public Overridable Property LocalAgencyMonitoring() As System.Data.Entity.DbSet(Of LocalAgencyMonitoring)
	Public Overridable Property LocalAgencyMonitoringSWOT() As System.Data.Entity.DbSet(Of LocalAgencyMonitoringSWOT)
	Public Overridable Property Reports() As System.Data.Entity.DbSet(Of Reports)
	Public Overridable Property ReportType() As System.Data.Entity.DbSet(Of ReportType)
	Public Overridable Property ReportsToAppPermission() As System.Data.Entity.DbSet(Of ReportsToAppPermission)
	Public Overridable Property ReportsToctNavModule() As System.Data.Entity.DbSet(Of ReportsToctNavModule)
	Public Overridable Property HL7Lookups() As System.Data.Entity.DbSet(Of HL7Lookup)
	Public Overridable Property X12MessageSegments() As System.Data.Entity.DbSet(Of X12MessageSegment)
	Public Overridable Property TransferLogClinics() As System.Data.Entity.DbSet(Of TransferLogClinic)
	Public Overridable Property TransferLogFamilies() As System.Data.Entity.DbSet(Of TransferLogFamily)
	Public Overridable Property AlertFamilies() As System.Data.Entity.DbSet(Of AlertFamily)
	Public Overridable Property Signatures() As System.Data.Entity.DbSet(Of Signature)
	Public Overridable Property AlertVendors() As System.Data.Entity.DbSet(Of AlertVendor)
	Public Overridable Property WICTasks() As System.Data.Entity.DbSet(Of WICTask)
	Public Overridable Property WICTaskTypes() As System.Data.Entity.DbSet(Of WICTaskType)
	Public Overridable Property ClinicConfigurations() As System.Data.Entity.DbSet(Of ClinicConfiguration)
	Public Overridable Property Comments() As System.Data.Entity.DbSet(Of Comment)
	Public Overridable Property CommentThreads() As System.Data.Entity.DbSet(Of CommentThread)
	Public Overridable Property FtpConfigs() As System.Data.Entity.DbSet(Of FtpConfig)
	Public Overridable Property AutomatedProcessingTasks() As System.Data.Entity.DbSet(Of AutomatedProcessingTask)
	Public Overridable Property ReminderAlertTasks() As System.Data.Entity.DbSet(Of ReminderAlertTask)
	Public Overridable Property News() As System.Data.Entity.DbSet(Of News)
	Public Overridable Property ClinicOperationalPeriods() As System.Data.Entity.DbSet(Of ClinicOperationalPeriod)
	Public Overridable Property ReportText() As System.Data.Entity.DbSet(Of ReportText)
	Public Overridable Property ReportTextLocalized() As System.Data.Entity.DbSet(Of ReportTextLocalized)

	''' <summary>
	''' Runs the model's GetNextFoodInstrumentNumber function import with ServerID and Range, so the
	''' function name and both parameter names must match the import in the model. The value comes
	''' back as a nullable Decimal inside an ObjectResult, which can be enumerated only once, so a
	''' caller should read it once, for example with FirstOrDefault, and keep the value.
	''' </summary>
	Public Overridable Function GetNextFoodInstrumentNumber(ByVal serverID As Nullable(Of Integer), range As Nullable(Of Integer)) As ObjectResult(Of Nullable(Of Decimal))
		' A Nothing argument cannot carry its type, so the parameter is built from
		' GetType(Integer) and goes to the database as a null Integer. For example, serverID 3
		' with range Nothing sends ServerID = 3 and Range = null.
		Dim serverIDParameter As ObjectParameter = If(serverID.HasValue,
				New ObjectParameter("ServerID", serverID),
				New ObjectParameter("ServerID", GetType(Integer)))

		Dim rangeParameter As ObjectParameter = If(range.HasValue,
				New ObjectParameter("Range", range),
				New ObjectParameter("Range", GetType(Integer)))

		' The cast exposes the ObjectContext behind this DbContext, which is where function
		' imports are run.
		Return DirectCast(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of Nullable(Of Decimal))("GetNextFoodInstrumentNumber", serverIDParameter, rangeParameter)
	End Function

	''' <summary>
	''' Asks the GetNextUniqueID function import for the next identifier for a clinic and a type.
	''' How the number is produced is decided in the database, not in this method.
	''' </summary>
	Public Overridable Function GetNextUniqueID(ByVal clinicID As Nullable(Of Integer), ByVal typeID As Nullable(Of Integer)) As ObjectResult(Of Nullable(Of Integer))
		Dim clinicIDParameter As ObjectParameter
		' This follows the same null rule as above, written as an If block. For example, clinicID
		' Nothing with typeID 2 sends ClinicID = null and TypeID = 2.
		If clinicID.HasValue Then
			clinicIDParameter = New ObjectParameter("ClinicID", clinicID)
		Else
			clinicIDParameter = New ObjectParameter("ClinicID", GetType(Integer))
		End If

		Dim typeIDParameter As ObjectParameter
		If typeID.HasValue Then
			typeIDParameter = New ObjectParameter("TypeID", typeID)
		Else
			typeIDParameter = New ObjectParameter("TypeID", GetType(Integer))
		End If

		Return DirectCast(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of Nullable(Of Integer))("GetNextUniqueID", clinicIDParameter, typeIDParameter)
	End Function

	''' <summary>
	''' Sends the bytes to the Decrypt function import and returns its text result, so the
	''' decryption is done by the database and no key is handled in this method.
	''' </summary>
	Public Overridable Function Decrypt(ByVal encryptedValue As Byte()) As ObjectResult(Of String)
		Dim encryptedValueParameter As ObjectParameter
		' A Nothing array becomes a null parameter typed Byte(), so the call still reaches the
		' database, and what it returns for null is decided there.
		If encryptedValue IsNot Nothing Then
			encryptedValueParameter = New ObjectParameter("EncryptedValue", encryptedValue)
		Else
			encryptedValueParameter = New ObjectParameter("EncryptedValue", GetType(Byte()))
		End If
		Return DirectCast(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of String)("Decrypt", encryptedValueParameter)
	End Function

	''' <summary>
	''' Sends the plain text to the Encrypt function import as a parameter and receives the
	''' encrypted bytes, and the ObjectResult must be enumerated, once, to get the array.
	''' </summary>
	Public Overridable Function Encrypt(ByVal unencryptedValue As String) As ObjectResult(Of Byte())
		Dim unencryptedValueParameter As ObjectParameter
		' Nothing becomes a null String parameter, in the same way that Decrypt handles a null
		' array.
		If unencryptedValue IsNot Nothing Then
			unencryptedValueParameter = New ObjectParameter("UnencryptedValue", unencryptedValue)
		Else
			unencryptedValueParameter = New ObjectParameter("UnencryptedValue", GetType(String))
		End If
		Return DirectCast(Me, IObjectContextAdapter).ObjectContext.ExecuteFunction(Of Byte())("Encrypt", unencryptedValueParameter)
	End Function

End Class
