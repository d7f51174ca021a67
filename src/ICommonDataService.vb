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

    ''' <summary>
    ''' This has the same shape as DeleteFileInternal. A ByRef String is sent in the request too, so
    ''' any text the caller left in errorMessage reaches the service.
    ''' </summary>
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

    ''' <summary>
    ''' This takes no input. Together with GetServerID and GetDatabaseName, it returns one
    ''' identifying value per call, so reading all three takes three round trips.
    ''' </summary>
    <OperationContract()>
    Function GetServerName() As String

    <OperationContract()>
    Function GetServerID() As Integer

    <OperationContract()>
    Function GetDatabaseName() As String

    ''' <summary>
    ''' DataContractSerializer sends ClientTypeEnum by member name. Renaming a member therefore
    ''' changes the wire format, and a value the other side does not know fails to deserialize.
    ''' </summary>
    <OperationContract()>
    Function GetClientType(ByVal machineName As String) As ClientTypeEnum

    ''' <summary>
    ''' The result is a single String, not a list, and the contract does not define how that String
    ''' is laid out.
    ''' </summary>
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

    ''' <summary>
    ''' This is the two-string variant of GetConfigurationLookup and also returns raw bytes. Both
    ''' names are sent exactly as given.
    ''' </summary>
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

    ''' <summary>
    ''' This follows the same pattern as the FIPS pair above: duplicates in the input collapse to
    ''' one dictionary key.
    ''' </summary>
    <OperationContract()>
    Function GetZipCodesByID(ByVal zipCodeIDs As List(Of Integer)) As Dictionary(Of Integer, String)

    ''' <summary>
    ''' This is the reverse of GetZipCodesByID and is keyed by code.
    ''' </summary>
    <OperationContract()>
    Function GetIDsByZipCodes(ByVal zipCodes As List(Of String)) As Dictionary(Of String, Integer)

    ''' <summary>
    ''' This takes a StateID, unlike the LatestUpdate operations that take no input, so the
    ''' timestamp is per state.
    ''' </summary>
    <OperationContract()>
    Function GetStateZipcodesLatestUpdate(ByVal StateID As Integer) As DateTime

    ''' <summary>
    ''' This Sub takes a list of IDs, and an empty list is still a valid message.
    ''' </summary>
    <OperationContract()>
    Sub WriteAudit(NewIndividualID As Integer, PossibleMatchedIndividualIDs As List(Of Integer))

    <OperationContract()>
    Function GetClinicConfigurationTimeStamp(ClinicID As Integer) As DateTime

    ''' <summary>
    ''' Three results come back: the Boolean, fileContents and errorMessage. Both Strings are ByRef,
    ''' so their starting values are also sent to the service.
    ''' </summary>
    <OperationContract()>
    Function ReadAllTextInternal(ByVal relativeFilePath As String, ByRef fileContents As String, ByRef errorMessage As String) As Boolean

    ''' <summary>
    ''' The Upload variant names its parameter filePath rather than relativeFilePath. Parameter
    ''' names are message part names, so the two differ on the wire.
    ''' </summary>
    <OperationContract()>
    Function ReadAllTextUpload(ByVal filePath As String, ByRef fileContents As String, ByRef errorMessage As String) As Boolean

    ''' <summary>
    ''' fileName is ByRef, so the service can return a different name. Callers should read
    ''' fileName after the call, not reuse the value they passed in.
    ''' </summary>
    <OperationContract()>
    Function WriteAllTextInternal(ByRef fileName As String, ByVal fileContents As String, ByRef errorMessage As String) As Boolean

    ''' <summary>
    ''' This is the Upload counterpart of WriteAllTextInternal, with the same ByRef fileName and
    ''' errorMessage.
    ''' </summary>
    <OperationContract()>
    Function WriteAllTextUpload(ByRef fileName As String, ByVal fileContents As String, ByRef errorMessage As String) As Boolean

    ''' <summary>
    ''' The caller supplies ExecutedDate. GetServerTime is the operation that returns the service's
    ''' own time.
    ''' </summary>
    <OperationContract()>
    Sub UpdateAutomatedProcessingTaskLastExecutionDate(ByVal AutomatedProcessingTaskType As AutomatedProcessingType, ByVal ExecutedDate As DateTime)

    ''' <summary>
    ''' Like GetAllCountiesLatestUpdate below, this takes no input, while
    ''' GetClinicConfigurationTimeStamp above narrows the timestamp to one clinic.
    ''' </summary>
    <OperationContract()>
    Function GetConfigurationLatestUpdate() As DateTime

    ''' <summary>
    ''' The DateTime is serialized with its DateTimeKind, so a Local value is converted to the
    ''' caller's local time on arrival.
    ''' </summary>
    <OperationContract()>
    Function GetServerTime() As DateTime

    ''' <summary>
    ''' This is keyed by a String message control ID rather than a family ID.
    ''' </summary>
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


    ''' <summary>
    ''' Both Byte() values, the one Encrypt returns and the one Decrypt takes, travel as base64 text
    ''' in the XML message.
    ''' </summary>
    <OperationContract()>
    Function Decrypt(ByVal EncryptedValue() As Byte) As String

    ''' <summary>
    ''' List(Of Byte) is serialized element by element, with each byte in its own XML element, not
    ''' as the base64 used for the Byte() arrays of Encrypt and Decrypt. The contract does not
    ''' define what the String result means.
    ''' </summary>
    <OperationContract()>
    Function WriteFile(ByVal listOfBytes As List(Of Byte), ByVal filename As String) As String

    ''' <summary>
    ''' A DataTable sent over WCF must have a TableName set, or serialization fails. The same
    ''' rule applies to tables passed into PersistReferenceTableData.
    ''' </summary>
    <OperationContract()>
    Function GetAllRecordsForReferenceTable(ByVal tableName As String, ByVal whereClause As String) As DataTable

    ''' <summary>
    ''' foreignTableNames is sent as a list beside tableName and whereClause. The result is a
    ''' DataSet, so several tables can come back in one reply.
    ''' </summary>
    <OperationContract()>
    Function GetReferenceTableData(ByVal tableName As String, ByVal whereClause As String, ByVal foreignTableNames As List(Of String)) As DataSet

    <OperationContract()>
    Function GetTableSchemaInformation(ByVal TableName As String) As DataTable

    ''' <summary>
    ''' This is a Sub: the caller sends the DataTable and gets nothing back, so rows the service
    ''' changes are not reflected in the caller's table.
    ''' </summary>
    <OperationContract()>
    Sub PersistReferenceTableData(ByVal dt As DataTable)

    ''' <summary>
    ''' SaveSystemConfiguration and GetSystemConfiguration pass the configuration as one String, and
    ''' the contract does not fix its format.
    ''' </summary>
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

    ''' <summary>
    ''' DeleteNewsbyId returns a Boolean, while SaveorUpdateNews returns the News object.
    ''' </summary>
    <OperationContract()>
    Function DeleteNewsbyId(ByVal newsId As Integer) As Boolean

    ''' <summary>
    ''' AddNewLocalAgenciesToLocalAgencyMonitoring and LocalAgencyMonitoringCommunications take no
    ''' input and return only a Boolean, so the caller learns no count of what they did.
    ''' </summary>
    <OperationContract()>
    Function AddNewLocalAgenciesToLocalAgencyMonitoring() As Boolean

    <OperationContract()>
    Function LocalAgencyMonitoringCommunications() As Boolean

    ''' <summary>
    ''' By their parameter names, RemoveClinicMonitoringToStaff and
    ''' RemoveClinicMonitoringContactToStaff both take a ClinicMonitoringID, not the ID of a staff
    ''' link.
    ''' </summary>
    <OperationContract()>
    Function RemoveClinicMonitoringToStaff(ByVal _ClinicMonitoringID As Integer) As Boolean

    <OperationContract()>
    Function RemoveClinicMonitoringContactToStaff(ByVal _ClinicMonitoringID As Integer) As Boolean

    ''' <summary>
    ''' Two Integers with similar names are sent, so their order is what keeps the previous and new
    ''' functional areas apart.
    ''' </summary>
    <OperationContract()>
    Function ChangeScheduledMonitoringFunctionalArea(ByVal _PreviousFunctionalAreaID As Integer, ByVal _NewFunctionalAreaID As Integer) As Boolean

    ''' <summary>
    ''' One Boolean covers the whole task ID list, so there is no outcome per ID.
    ''' </summary>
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

    ''' <summary>
    ''' The Date? result may be Nothing, as with GetLatestCompletedDateForClinicMonitoring below.
    ''' </summary>
    <OperationContract()>
    Function GetLatestFollowupCompletedDateForClinicMonitoringTask(ByVal ClinicMonitoringToMonitoringFunctionalAreaID As Integer,
                                                                   ByVal ClinicMonitoringTaskID As Integer) As Date?

    ''' <summary>
    ''' The result may be Nothing.
    ''' </summary>
    <OperationContract()>
    Function GetLatestCompletedDateForClinicMonitoring(ByVal ClinicMonitoringID As Integer) As Date?

    ''' <summary>
    ''' Nothing requires CreatedFromDate to come before CreatedToDate. SearchID is a String rather
    ''' than an Integer.
    ''' </summary>
    <OperationContract()>
    Function LogResearchSearch(ByVal CreatedFromDate As DateTime, ByVal CreatedToDate As DateTime, ByVal SearchID As String) As List(Of LogSearchResult)

    <OperationContract()>
    Function GetResearchLog(ByVal ID As Integer) As Log

    ''' <summary>
    ''' The message text goes in as a String and a String comes back. The contract defines neither
    ''' format.
    ''' </summary>
    <OperationContract()>
    Function CallSavePhalconData(ByVal messageText As String) As String

    <OperationContract()>
    Function GetLocalizedText(ByVal DefaultText As String, ByVal LanguageID As Integer) As String

    ''' <summary>
    ''' The message goes as a SerializeableMailMessage object, and only a Boolean comes back.
    ''' </summary>
    <OperationContract()>
    Function SendMail(ByVal serializeableMailMessage As SerializeableMailMessage) As Boolean

    ''' <summary>
    ''' The default of 1500 applies only to callers compiled against this interface. Generated
    ''' proxies and other clients do not receive optional defaults from service metadata, so
    ''' they must pass pTimeOut themselves.
    ''' </summary>
    <OperationContract()>
    Function IsServerAvailable(ByVal pServerName As String, ByVal pServerPort As Integer, Optional ByVal pTimeOut As Integer = 1500) As Boolean

    ''' <summary>
    ''' AddMaximumQuantityPerFI takes a Decimal and returns the created lookup object.
    ''' SaveOrUpdateMaximumQuantityPerFI below takes the object and returns an Integer.
    ''' </summary>
    <OperationContract()>
    Function AddMaximumQuantityPerFI(ByVal maximumQuantity As Decimal) As Lookup.MaximumQuantityPerFI

    <OperationContract()>
    Function SaveOrUpdateMaximumQuantityPerFI(ByVal maximumQuantityPerFI As Lookup.MaximumQuantityPerFI) As Integer

    ''' <summary>
    ''' This is keyed by restartableProcID, not by a batch group ID.
    ''' </summary>
    <OperationContract()>
    Function GetBatchGroup(ByVal restartableProcID As Integer) As Lookup.BatchGroup

    <OperationContract()>
    Function AddOrUpdateBatchGroup(ByVal batchGroup As Lookup.BatchGroup) As Integer

    <OperationContract()>
    Function GetPrintLabelTypes() As List(Of Lookup.PrintLabelType)

    <OperationContract()>
    Function GetSurveyDistribtuionSystems() As List(Of Lookup.SurveyDistributionSystem)

    ''' <summary>
    ''' isActiveOnly and the ID list are sent together. The contract does not say how an empty list
    ''' combines with the flag.
    ''' </summary>
    <OperationContract()>
    Function GetTipReportColumns(ByVal isActiveOnly As Boolean, ByVal tipReportColumnIDs As List(Of Integer)) As List(Of Lookup.TipReportColumn)

    <OperationContract()>
    Function GetTipReportColumnCalculations(ByVal isActiveOnly As Boolean, ByVal tipReportColumnCalculationIDs As List(Of Integer)) As List(Of Lookup.TipReportColumnCalculation)

    ''' <summary>
    ''' GetConfiguration takes no input, while GetClinicConfiguration below takes a clinic ID and
    ''' returns a different type, ClinicConfiguration.
    ''' </summary>
    <OperationContract()>
    Function GetConfiguration() As Configuration

    <OperationContract()>
    Function GetClinicConfiguration(ByVal clinicID As Integer) As ClinicConfiguration

    <OperationContract()>
    Function GetFoodListForConfiguration(ByVal typeID As Integer) As List(Of Food)

    ''' <summary>
    ''' This adds an asOfDate to the typeID that GetFoodListForConfiguration takes on its own.
    ''' </summary>
    <OperationContract()>
    Function GetFoodListForMerging(ByVal typeID As Integer, ByVal asOfDate As Date) As List(Of Food)

    <OperationContract()>
    Function GetStateAgencies() As List(Of StateAgency)

    ''' <summary>
    ''' Three unnamed lists come back: Item1 holds StateAgency, Item2 LocalAgency and Item3 Clinic,
    ''' so one call fills all three. Callers must keep to this order.
    ''' </summary>
    <OperationContract()>
    Function GetAllStateAgencyLocalAgencyClinicNamesAndAlternateIds() As Tuple(Of List(Of StateAgency), List(Of LocalAgency), List(Of Clinic))

    <OperationContract()>
    Function GetLocalAgencies() As List(Of LocalAgency)

    <OperationContract()>
    Function GetLocalAgencyByID(ByVal localAgencyID As Integer) As LocalAgency

    ''' <summary>
    ''' This is keyed by a String billing code rather than an Integer ID.
    ''' </summary>
    <OperationContract()>
    Function GetLocalAgencybyFinanceBillingCode(ByVal billingCode As String) As LocalAgency

    <OperationContract()>
    Function GetAllClinics() As List(Of Clinic)

    <OperationContract()>
    Function GetClinicByID(ByVal clinicID As Integer) As Clinic

    <OperationContract()>
    Function GetClinicsForAgency(ByVal localAgencyID As Integer) As List(Of Clinic)

    <OperationContract()>
    Function GetAllCounties() As List(Of County)

    ''' <summary>
    ''' This takes a list of state IDs, so one call can span several states. GetStateZipcodes below
    ''' takes only one state.
    ''' </summary>
    <OperationContract()>
    Function GetAllCountiesFilterByStateID(ByVal stateIDs As List(Of Integer)) As List(Of County)

    <OperationContract()>
    Function GetCountyByFipsCode(ByVal fipsCode As String) As County

    <OperationContract()>
    Function GetAllZipcodes() As List(Of ZipCode)

    <OperationContract()>
    Function GetAllZipCodesByStateIDs(ByVal stateIDs As List(Of Integer)) As List(Of ZipCode)

    <OperationContract()>
    Function GetStateZipcodes(ByVal stateID As Integer) As List(Of ZipCode)

    <OperationContract()>
    Function GetZipcodesByCounty(ByVal countyID As Integer) As List(Of ZipCode)

    ''' <summary>
    ''' GetZipCodeByCode and GetZipCodeData have the same signature, String in and ZipCode out, so
    ''' only the operation name tells them apart.
    ''' </summary>
    <OperationContract()>
    Function GetZipCodeByCode(ByVal zipCode As String) As ZipCode

    <OperationContract()>
    Function GetZipCodeData(ByVal zipCode As String) As ZipCode

    ''' <summary>
    ''' alertStatus is an AlertStatus value, and the vendor alert lookup below uses the same type,
    ''' so one status set serves both.
    ''' </summary>
    <OperationContract()>
    Function GetAlertsforFamily(ByVal familyID As Integer, ByVal alertStatus As AlertStatus) As List(Of AlertFamily)

    ''' <summary>
    ''' Save and Update both return the AlertFamily object, so callers should continue with the
    ''' returned instance.
    ''' </summary>
    <OperationContract()>
    Function SaveAlertFamily(ByVal alertFamily As AlertFamily) As AlertFamily

    <OperationContract()>
    Function UpdateAlertFamily(ByVal alertFamily As AlertFamily) As AlertFamily

    <OperationContract()>
    Function GetAlertsforVendor(ByVal vendorID As Integer, ByVal alertStatus As AlertStatus) As List(Of AlertVendor)

    <OperationContract()>
    Function SaveAlertVendor(ByVal alertVendor As AlertVendor) As AlertVendor

    <OperationContract()>
    Function UpdateAlertVendor(ByVal alertVendor As AlertVendor) As AlertVendor

    ''' <summary>
    ''' This returns the full list. The two lookups below each return one task, by system process ID
    ''' or by batch group ID.
    ''' </summary>
    <OperationContract()>
    Function GetAllAutomatedProcessingTasks() As List(Of AutomatedProcessingTask)

    <OperationContract()>
    Function GetAutomatedTaskBySystemprocessID(ByVal systemProcessID As Integer) As AutomatedProcessingTask

    <OperationContract()>
    Function GetAutomatedTaskByBatchGroupID(ByVal batchGroupID As Integer) As AutomatedProcessingTask

    <OperationContract()>
    Function SaveAutomatedProcessingSchedule(ByVal automatedProcessingTask As AutomatedProcessingTask) As Integer

    ''' <summary>
    ''' This returns an Integer. AddOrUpdateComments below takes a commentThreadID and sends the
    ''' comments separately from the thread object.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateCommentThread(ByVal commentThread As CommentThread) As Integer

    ''' <summary>
    ''' commentIDs and commentTrackingIDs are ByRef: the service sends back the IDs and tracking
    ''' IDs of the saved comments, in the order of comments.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateComments(ByVal commentThreadID As Integer, ByVal comments As List(Of Comment), ByRef commentIDs As List(Of Integer), ByRef commentTrackingIDs As List(Of String)) As Boolean

    <OperationContract()>
    Function GetComments(ByVal commentThreadID As Integer) As List(Of Comment)

    ''' <summary>
    ''' The result is keyed by ParticipantCommentType, the same type as the commentType argument.
    ''' Each key maps to a list of CommentThread objects.
    ''' </summary>
    <OperationContract()>
    Function GetParticipantComments(ByVal familyID As Integer, ByVal individualID As Integer, ByVal isFosterChild As Boolean, ByVal isIndividualChild As Boolean, ByVal commentType As ParticipantCommentType) As Dictionary(Of ParticipantCommentType, List(Of CommentThread))

    ''' <summary>
    ''' This uses the same two String-to-String dictionaries as the income send operation in the
    ''' certification contract.
    ''' </summary>
    <OperationContract()>
    Function SendIndividualDataToPhalcon(ByVal userName As String, ByVal individuals As List(Of Individual), ByVal clinicID As Integer, ByVal individualPhalconIDAssociation As Dictionary(Of String, String), ByVal individualChrNumberAssociation As Dictionary(Of String, String)) As Boolean

    ''' <summary>
    ''' A queue item and a template go in and a String comes back. The contract does not define the
    ''' string's format.
    ''' </summary>
    <OperationContract()>
    Function OperationsCommunicationMailMerge(ByVal communicationQueue As CommunicationQueue, ByVal communicationTemplate As CommunicationTemplate) As String

    <OperationContract()>
    Function GetFtpConfig(ByVal ftpConfigTypeID As Integer) As FtpConfig

    ''' <summary>
    ''' InsertOrUpdateFtpConfig returns an Integer, while GetFtpConfig is keyed by a type ID rather
    ''' than by that Integer.
    ''' </summary>
    <OperationContract()>
    Function InsertOrUpdateFtpConfig(ByVal ftpConfig As FtpConfig) As Integer

    ''' <summary>
    ''' GetImmunizationMessage is keyed by message ID, while GetImmunizationMessages is keyed by
    ''' individual ID.
    ''' </summary>
    <OperationContract()>
    Function GetImmunizationMessage(ByVal id As Integer) As ImmunizationMessage

    <OperationContract()>
    Function GetImmunizationMessages(ByVal individualID As Integer) As List(Of ImmunizationMessage)

    ''' <summary>
    ''' GetAllNews, GetAllUnExpiredNews and GetDashboardNewsList take the same three IDs in the same
    ''' order: state, local agency, clinic.
    ''' </summary>
    <OperationContract()>
    Function GetAllNews(ByVal stateID As Integer, ByVal localAgencyID As Integer, ByVal clinicID As Integer) As List(Of News)

    <OperationContract()>
    Function GetAllUnExpiredNews(ByVal stateID As Integer, ByVal localAgencyID As Integer, ByVal clinicID As Integer) As List(Of News)

    <OperationContract()>
    Function GetDashboardNewsList(ByVal stateID As Integer, ByVal localAgencyID As Integer, ByVal clinicID As Integer) As List(Of News)

    <OperationContract()>
    Function GetNewsbyId(ByVal newsID As Integer) As News

    ''' <summary>
    ''' This returns the News object rather than an ID.
    ''' </summary>
    <OperationContract()>
    Function SaveorUpdateNews(ByVal news As News) As News

    <OperationContract()>
    Function GetAllReports() As List(Of Reports)

    <OperationContract()>
    Function GetAllServerReports() As List(Of Reports)

    <OperationContract()>
    Function GetAllReportTypes() As List(Of ReportType)

    <OperationContract()>
    Function GetReportByReportID(ByVal reportID As Integer) As Reports

    ''' <summary>
    ''' Reports can be read by ID, by an rdd String or by name, and each of these returns one
    ''' Reports object.
    ''' </summary>
    <OperationContract()>
    Function GetReportByRDD(ByVal rdd As String) As Reports

    <OperationContract()>
    Function GetReportByReportName(ByVal reportName As String) As Reports

    ''' <summary>
    ''' One Boolean covers the whole list of reports.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateReports(ByVal reports As List(Of Reports)) As Boolean

    ''' <summary>
    ''' The task is looked up by a criteria object rather than by an ID.
    ''' </summary>
    <OperationContract()>
    Function GetReminderTask(ByVal criteria As ReminderAlertTaskCriteria) As ReminderAlertTask

    <OperationContract()>
    Function AddOrUpdateReminderAlertTask(ByVal reminderTask As ReminderAlertTask) As Integer

    <OperationContract()>
    Function GetTaskType(ByVal taskTypeID As Integer) As WICTaskType

    <OperationContract()>
    Function GetAllTaskType() As List(Of WICTaskType)

    ''' <summary>
    ''' AddOrUpdateWICTask, AddOrUpdateVendorWICTask and CreateNewVendorTask all take and return
    ''' WICTask, so callers should use the returned instance.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateWICTask(ByVal task As WICTask) As WICTask

    <OperationContract()>
    Function AddOrUpdateVendorWICTask(ByVal task As WICTask) As WICTask

    <OperationContract()>
    Function CreateNewVendorTask(ByVal task As WICTask) As WICTask

    ''' <summary>
    ''' This Sub takes a list, so no result per task comes back.
    ''' </summary>
    <OperationContract()>
    Sub UpdateVendorTask(ByVal vendorTasks As List(Of WICTask))

    <OperationContract()>
    Sub ClearTask(ByVal task As WICTask)

    <OperationContract()>
    Function GetTasksVisibleToUserByID(ByVal userID As Integer) As List(Of WICTask)

    ''' <summary>
    ''' The access-level list is sent with each call, so the contract does not tie it to the
    ''' caller's identity.
    ''' </summary>
    <OperationContract()>
    Function GetWICTasksByTaskType(ByVal taskTypeID As Integer, ByVal appPermissionAccessLevels As List(Of AppRoleAppPermissionAccessLevel)) As List(Of WICTask)

    <OperationContract()>
    Function GetWICTasksByStatus(ByVal statusID As Integer, ByVal appPermissionAccessLevels As List(Of AppRoleAppPermissionAccessLevel)) As List(Of WICTask)

    <OperationContract()>
    Function GetAllLocalAgenciesMonitoring() As List(Of LocalAgencyMonitoring)

    ''' <summary>
    ''' ffy is an Integer, not a Date.
    ''' </summary>
    <OperationContract()>
    Function GetLocalAgencyMonitoringByFFY(ByVal ffy As Integer) As List(Of LocalAgencyMonitoring)

    ''' <summary>
    ''' AddOrUpdateLocalAgencyMonitoring and AddOrUpdateLocalAgencyMonitoringSWOT send whole objects
    ''' and return an Integer. Edits the service makes to the objects are not sent back.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateLocalAgencyMonitoring(ByVal localAgencyMonitoring As LocalAgencyMonitoring) As Integer

    <OperationContract()>
    Function GetLocalAgencySWOTByLocalAgencyMonitoringID(ByVal localAgencyMonitoringID As Integer) As LocalAgencyMonitoringSWOT

    <OperationContract()>
    Function AddOrUpdateLocalAgencyMonitoringSWOT(ByVal localAgencyMonitoringSWOT As LocalAgencyMonitoringSWOT) As Integer

    <OperationContract()>
    Function GetAllMonitoringFunctionalAreas() As List(Of MonitoringFunctionalArea)

    ''' <summary>
    ''' The functional area and its tasks travel in one request. Only one Integer comes back, with
    ''' no IDs for the tasks.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateMonitoringFunctionalArea(ByVal functionalArea As MonitoringFunctionalArea, ByVal clinicMonitoringTasks As List(Of ClinicMonitoringTask)) As Integer

    <OperationContract()>
    Function GetAllClinicMonitoringTasks() As List(Of ClinicMonitoringTask)

    <OperationContract()>
    Function GetAllClinicMonitoringTasksByMonitoringFunctionalAreaID(ByVal monitoringFunctionalAreaID As Integer) As List(Of ClinicMonitoringTask)

    <OperationContract()>
    Function GetClinicTaskListByFunctionalArea(ByVal functionalAreaID As Integer) As List(Of ClinicMonitoringTask)

    <OperationContract()>
    Function GetAllClinicMonitoring() As List(Of ClinicMonitoring)

    <OperationContract()>
    Function GetClinicMonitoringByID(ByVal clinicMonitoringID As Integer) As ClinicMonitoring

    <OperationContract()>
    Function GetClinicMonitoringByClinicID(ByVal clinicID As Integer) As List(Of ClinicMonitoring)

    <OperationContract()>
    Function GetClinicMonitoringByLocalAgencyID(ByVal localAgencyID As Integer) As List(Of ClinicMonitoring)

    <OperationContract()>
    Function GetClinicMonitoringByLocalAgencyMonitoringID(ByVal localAgencyMonitoringID As Integer) As List(Of ClinicMonitoring)

    <OperationContract()>
    Function AddOrUpdateClinicMonitoring(ByVal clinicMonitoring As ClinicMonitoring) As Integer

    <OperationContract()>
    Function GetClinicMonitoringToStaff(ByVal clinicMonitoringID As Integer) As List(Of ClinicMonitoringToStaff)

    <OperationContract()>
    Function AddOrUpdateClinicMonitoringToStaff(ByVal clinicMonitoringToStaff As ClinicMonitoringToStaff) As Integer

    <OperationContract()>
    Function GetClinicMonitoringContactToStaff(ByVal clinicMonitoringID As Integer) As List(Of ClinicMonitoringContactToStaff)

    <OperationContract()>
    Function AddOrUpdateClinicMonitoringContactToStaff(ByVal clinicMonitoringContactToStaff As ClinicMonitoringContactToStaff) As Integer

    <OperationContract()>
    Function GetAllMonitoringFunctionalAreasByClinicMonitoringID(ByVal clinicMonitoringID As Integer) As List(Of ClinicMonitoringToMonitoringFunctionalArea)

    <OperationContract()>
    Function GetClinicMonitoringToMonitoringFunctionalAreaByClinicMonitoringID(ByVal clinicMonitoringID As Integer) As List(Of ClinicMonitoringToMonitoringFunctionalArea)

    ''' <summary>
    ''' The ByFunctionalAreaID lookup returns a single object, while the ByClinicMonitoringID
    ''' variants return lists. The next operation narrows the lookup by both IDs.
    ''' </summary>
    <OperationContract()>
    Function GetClinicMonitoringToMonitoringFunctionalAreaByFunctionalAreaID(ByVal monitoringFunctionalAreaID As Integer) As ClinicMonitoringToMonitoringFunctionalArea

    <OperationContract()>
    Function GetClinicMonitoringToMonitoringFunctionalAreaByFunctionalAreaIDAndCLinicMonitoringID(ByVal monitoringFunctionalAreaID As Integer, ByVal clinicMonitoringID As Integer) As ClinicMonitoringToMonitoringFunctionalArea

    <OperationContract()>
    Function AddOrUpdateClinicMonitoringToMonitoringFunctionalArea(ByVal clinicMonitoringToMonitoringFunctionalArea As ClinicMonitoringToMonitoringFunctionalArea) As Integer

    <OperationContract()>
    Function GetAllClinicMonitoringTasksByClinicMonitoringToMonitoringFunctionalAreaID(ByVal clinicMonitoringToMonitoringFunctionalAreaID As Integer) As List(Of ClinicMonitoringToMonitoringFunctionalAreaToClinicMonitoringTask)

    ''' <summary>
    ''' This takes the same two IDs, in the same order, as
    ''' GetCountOfOpenFollowupTasksForMonitoringTask.
    ''' </summary>
    <OperationContract()>
    Function GetAllClinicMonitoringTaskFollowUpsForClinicMonitoringTask(ByVal clinicMonitoringToMonitoringFunctionalAreaID As Integer, ByVal clinicMonitoringTaskID As Integer) As List(Of ClinicMonitoringToMonitoringFunctionalAreaToClinicMonitoringTask)

    <OperationContract()>
    Function GetClinicMonitoringToMonitoringFunctionalAreaToClinicMonitoringTasksByClinicMonitoringToMonitoringFunctionalAreaID(ByVal clinicMonitoringToMonitoringFunctionalAreaID As Integer) As List(Of ClinicMonitoringToMonitoringFunctionalAreaToClinicMonitoringTask)

    ''' <summary>
    ''' This is keyed by its own ID, unlike the list operations above, which are keyed by the parent
    ''' ClinicMonitoringToMonitoringFunctionalAreaID.
    ''' </summary>
    <OperationContract()>
    Function GetClinicMonitoringToMonitoringFunctionalAreaToClinicMonitoringTasksByID(ByVal id As Integer) As ClinicMonitoringToMonitoringFunctionalAreaToClinicMonitoringTask

    <OperationContract()>
    Function AddOrUpdateClinicMonitoringToMonitoringFunctionalAreaToClinicMonitoringTask(ByVal clinicMonitoringTask As ClinicMonitoringToMonitoringFunctionalAreaToClinicMonitoringTask) As Integer

    ''' <summary>
    ''' Whole task objects are sent rather than IDs, and one Boolean covers the whole list.
    ''' </summary>
    <OperationContract()>
    Function RemoveClinicMonitoringFunctionalAreaTasks(ByVal clinicMonitoringTaskList As List(Of ClinicMonitoringToMonitoringFunctionalAreaToClinicMonitoringTask)) As Boolean

    <OperationContract()>
    Function GetClinicMonitoringToScannedDocumentByClinicMonitoringID(ByVal clinicMonitoringID As Integer) As List(Of ClinicMonitoringToScannedDocument)

    <OperationContract()>
    Function SaveClinicMonitoringScannedFileInformation(ByVal scannedDocument As ClinicMonitoringToScannedDocument) As Integer

End Interface
