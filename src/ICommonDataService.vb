Imports System.ServiceModel
Imports Tormevo.Common.WebServices
Imports Tormevo.Framework.Network
Imports Tormevo.Model.Lookup

''' <summary>
''' The namespace must match the other service contracts for existing clients to keep working.
''' </summary>
<ServiceContract([Namespace]:="www.fns.usda.gov/WIC/Tormevo")>
Public Interface ICommonDataService
    Inherits IServiceContract

    ''' <summary>
    ''' errorMessage is ByRef, so WCF sends its final value back in the reply. The caller
    ''' receives whatever string the service set.
    ''' </summary>
    <OperationContract()>
    Function DeleteFileInternal(ByVal relativeFilePath As String, ByRef errorMessage As String) As Boolean

    <OperationContract()>
    Function DeleteFileUpload(ByVal relativeFilePath As String, ByRef errorMessage As String) As Boolean

    <OperationContract()>
    Function GetUploadedDirectory() As String

    ''' <summary>
    ''' The same operation name also appears in IDataSyncDataService. That is allowed because
    ''' the two are separate contracts.
    ''' </summary>
    <OperationContract()>
    Function GetCheckOutInfo(ByVal ClinicID As Integer) As DataSyncCheckOutInfo

    <OperationContract()>
    Function GetServerName() As String

    <OperationContract()>
    Function GetServerID() As Integer

    <OperationContract()>
    Function GetDatabaseName() As String

    <OperationContract()>
    Function GetClientType(ByVal machineName As String) As ClientTypeEnum

    <OperationContract()>
    Function GetAllCheckoutedClinicIDs() As String

    <OperationContract()>
    Function IsDisconnectedHub() As Boolean

    <OperationContract()>
    Sub BadServiceCall()

    <OperationContract()>
    Function GetApplicationVersion() As String

    ''' <summary>
    ''' The lookup comes back as raw bytes. The contract does not define their format.
    ''' </summary>
    <OperationContract()>
    Function GetConfigurationLookup(ByVal Name As String) As Byte()

    <OperationContract()>
    Function GetConfigurationLookup2(ByVal TypeName As String, ByVal EntitySetName As String) As Byte()

    ''' <summary>
    ''' The result is keyed by county ID. Duplicate IDs in the input can yield at most one
    ''' entry, because dictionary keys are unique.
    ''' </summary>
    <OperationContract()>
    Function GetFipsCodesByCountyIDs(ByVal countyIDs As List(Of Integer)) As Dictionary(Of Integer, String)

    ''' <summary>
    ''' This is the reverse mapping, keyed by FIPS code. Duplicate codes in the input likewise
    ''' collapse to one entry.
    ''' </summary>
    <OperationContract()>
    Function GetCountyIDsByFipsCodes(ByVal fipsCodes As List(Of String)) As Dictionary(Of String, Integer)

    <OperationContract()>
    Function GetZipCodesByID(ByVal zipCodeIDs As List(Of Integer)) As Dictionary(Of Integer, String)

    <OperationContract()>
    Function GetIDsByZipCodes(ByVal zipCodes As List(Of String)) As Dictionary(Of String, Integer)

    <OperationContract()>
    Function GetStateZipcodesLatestUpdate(ByVal StateID As Integer) As DateTime

    <OperationContract()>
    Sub WriteAudit(NewIndividualID As Integer, PossibleMatchedIndividualIDs As List(Of Integer))

    <OperationContract()>
    Function GetClinicConfigurationTimeStamp(ClinicID As Integer) As DateTime

    <OperationContract()>
    Function ReadAllTextInternal(ByVal relativeFilePath As String, ByRef fileContents As String, ByRef errorMessage As String) As Boolean

    <OperationContract()>
    Function ReadAllTextUpload(ByVal filePath As String, ByRef fileContents As String, ByRef errorMessage As String) As Boolean

    ''' <summary>
    ''' fileName is ByRef, so the service can return a different name. Callers should read
    ''' fileName after the call, not reuse the value they passed in.
    ''' </summary>
    <OperationContract()>
    Function WriteAllTextInternal(ByRef fileName As String, ByVal fileContents As String, ByRef errorMessage As String) As Boolean

    <OperationContract()>
    Function WriteAllTextUpload(ByRef fileName As String, ByVal fileContents As String, ByRef errorMessage As String) As Boolean

    <OperationContract()>
    Sub UpdateAutomatedProcessingTaskLastExecutionDate(ByVal AutomatedProcessingTaskType As AutomatedProcessingType, ByVal ExecutedDate As DateTime)

    <OperationContract()>
    Function GetConfigurationLatestUpdate() As DateTime

    <OperationContract()>
    Function GetServerTime() As DateTime

    <OperationContract()>
    Function GetFamilyDataByPhalconMessageControlID(ByVal MessageControlID As String) As PhalconFamilyData

    <OperationContract()>
    Function GetAllCountiesLatestUpdate() As DateTime

    ''' <summary>
    ''' Encrypt returns bytes and Decrypt takes bytes and returns a string, so the two have
    ''' inverse shapes.
    ''' </summary>
    <OperationContract()>
    Function Encrypt(ByVal UnencryptedValue As String) As Byte()


    <OperationContract()>
    Function Decrypt(ByVal EncryptedValue() As Byte) As String

    <OperationContract()>
    Function WriteFile(ByVal listOfBytes As List(Of Byte), ByVal filename As String) As String

    ''' <summary>
    ''' A DataTable sent over WCF must have a TableName set, or serialization fails. The same
    ''' rule applies to tables passed into PersistReferenceTableData.
    ''' </summary>
    <OperationContract()>
    Function GetAllRecordsForReferenceTable(ByVal tableName As String, ByVal whereClause As String) As DataTable

    <OperationContract()>
    Function GetReferenceTableData(ByVal tableName As String, ByVal whereClause As String, ByVal foreignTableNames As List(Of String)) As DataSet

    <OperationContract()>
    Function GetTableSchemaInformation(ByVal TableName As String) As DataTable

    <OperationContract()>
    Sub PersistReferenceTableData(ByVal dt As DataTable)

    <OperationContract()>
    Sub SaveSystemConfiguration(SystemConfiguration As String)

    <OperationContract()>
    Function GetSystemConfiguration() As String

    <OperationContract()>
    Function IsForcePaymentsMultipleChecks() As Boolean

    <OperationContract()>
    Sub VendorBatch_UpdateReminderAlertTasks()

    ''' <summary>
    ''' The three counts come back as Item1 to Item3 with no names. Callers must rely on this
    ''' order.
    ''' </summary>
    <OperationContract()>
    Function GetTasksVisibleToUserByIDAndPriorityLevels(ByVal UserID As Integer, ByVal SelectedLocalAgencyID As Integer) As Tuple(Of Integer, Integer, Integer)

    <OperationContract()>
    Function GetBatchProcessLogByBatchFileName(ByVal BatchFileName As String, ByVal BatchProcessID As BatchProcessEnum) As Boolean

    <OperationContract()>
    Function DeleteNewsbyId(ByVal newsId As Integer) As Boolean

    <OperationContract()>
    Function AddNewLocalAgenciesToLocalAgencyMonitoring() As Boolean

    <OperationContract()>
    Function LocalAgencyMonitoringCommunications() As Boolean

    <OperationContract()>
    Function RemoveClinicMonitoringToStaff(ByVal _ClinicMonitoringID As Integer) As Boolean

    <OperationContract()>
    Function RemoveClinicMonitoringContactToStaff(ByVal _ClinicMonitoringID As Integer) As Boolean

    <OperationContract()>
    Function ChangeScheduledMonitoringFunctionalArea(ByVal _PreviousFunctionalAreaID As Integer, ByVal _NewFunctionalAreaID As Integer) As Boolean

    <OperationContract()>
    Function ChangeScheduledClinicMonitoringTasks(ByVal _TaskIDs As List(Of Integer)) As Boolean

    <OperationContract()>
    Function RemoveMonitoringFunctionalArea(ByVal _FunctionalAreaID As Integer) As Boolean

    <OperationContract()>
    Function RemoveClinicTaskList(ByVal _ClinicTaskListID As Integer) As Boolean

    <OperationContract()>
    Function RemoveClinicMonitoringSchedule(ByVal _ClinicMonitoringID As Integer) As Boolean

    ''' <summary>
    ''' The second tuple member is nullable and may come back as Nothing.
    ''' </summary>
    <OperationContract()>
    Function GetCountOfOpenFollowupTasksForMonitoringTask(ByVal ClinicMonitoringToMonitoringFunctionalAreaID As Integer,
                                                          ByVal ClinicMonitoringTaskID As Integer) As Tuple(Of Integer, Integer?)

    <OperationContract()>
    Function GetCountOfOpenTasksForClinicMonitoring(ByVal ClinicMonitoringID As Integer) As Integer

    <OperationContract()>
    Function GetLatestFollowupCompletedDateForClinicMonitoringTask(ByVal ClinicMonitoringToMonitoringFunctionalAreaID As Integer,
                                                                   ByVal ClinicMonitoringTaskID As Integer) As Date?

    ''' <summary>
    ''' The result may be Nothing.
    ''' </summary>
    <OperationContract()>
    Function GetLatestCompletedDateForClinicMonitoring(ByVal ClinicMonitoringID As Integer) As Date?

    <OperationContract()>
    Function LogResearchSearch(ByVal CreatedFromDate As DateTime, ByVal CreatedToDate As DateTime, ByVal SearchID As String) As List(Of LogSearchResult)

    <OperationContract()>
    Function GetResearchLog(ByVal ID As Integer) As Log

    <OperationContract()>
    Function CallSavePhalconData(ByVal messageText As String) As String

    <OperationContract()>
    Function GetLocalizedText(ByVal DefaultText As String, ByVal LanguageID As Integer) As String

    <OperationContract()>
    Function SendMail(ByVal serializeableMailMessage As SerializeableMailMessage) As Boolean

    ''' <summary>
    ''' The default of 1500 applies only to callers compiled against this interface. Generated
    ''' proxies and other clients do not receive optional defaults from service metadata, so
    ''' they must pass pTimeOut themselves.
    ''' </summary>
    <OperationContract()>
    Function IsServerAvailable(ByVal pServerName As String, ByVal pServerPort As Integer, Optional ByVal pTimeOut As Integer = 1500) As Boolean

End Interface
