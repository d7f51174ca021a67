Imports Tormevo.Common.Logging
Imports System.ServiceModel
Imports System.Security
''' <summary>
''' Same namespace as the other contracts; renaming the interface or a method changes its
''' default SOAP actions and breaks existing clients.
''' </summary>
<ServiceContract(Namespace:="www.fns.usda.gov/WIC/Tormevo")> 'Namespace is to identify the service 
Public Interface IRedemptionDataService
    Inherits Common.WebServices.IServiceContract

#Region "Process Issuance Files"
    ''' <summary>
    ''' Takes no arguments, so which issuance file is read is decided entirely on the server
    ''' side.
    ''' </summary>
    <OperationContract>
    Function ProcessIssuanceFile() As Boolean

    ''' <summary>
    ''' Farmers market counterpart of ProcessIssuanceFile. It also takes no arguments, so file
    ''' selection happens on the server.
    ''' </summary>
    <OperationContract>
    Function ProcessFarmersMarketIssuanceFile() As Boolean

#End Region

#Region "Upload Redemption Files"
    ''' <summary>
    ''' Takes no arguments, so the file and its destination are chosen by the implementation.
    ''' </summary>
    <OperationContract()>
    Function UploadRedemptionFile() As Boolean
    ''' <summary>
    ''' State-specific variant with the same empty signature as UploadRedemptionFile.
    ''' </summary>
    <OperationContract()>
    Function UploadRedemptionFileforAlabama() As Boolean
    ''' <summary>
    ''' Second state-specific variant of UploadRedemptionFile with the same empty signature.
    ''' </summary>
    <OperationContract()>
    Function UploadRedemptionFileforNorthCarolina() As Boolean
#End Region

#Region "Processing FTP Data Files"
    ''' <summary>
    ''' No arguments; the Boolean reply is the only success result short of a fault.
    ''' </summary>
    <OperationContract()>
    Function ProcessRedemptionFile() As Boolean
    ''' <summary>
    ''' Farmers market counterpart of ProcessRedemptionFile.
    ''' </summary>
    <OperationContract()>
    Function ProcessFarmersMarketRedemptionFile() As Boolean
    ''' <summary>
    ''' Farmers market counterpart of ProcessVendorFile.
    ''' </summary>
    <OperationContract()>
    Function ProcessFarmersMarketVendorFile() As Boolean

    ''' <summary>
    ''' Base form of the price file operations. The state variants further down share its empty
    ''' signature.
    ''' </summary>
    <OperationContract()>
    Function ProcessPriceFile() As Boolean
    ''' <summary>
    ''' Base form of the vendor file operations, followed by two state-specific variants.
    ''' </summary>
    <OperationContract()>
    Function ProcessVendorFile() As Boolean
    ''' <summary>
    ''' State variant of ProcessVendorFile.
    ''' </summary>
    <OperationContract()>
    Function ProcessVendorFileforAlabama() As Boolean
    ''' <summary>
    ''' Second state variant of ProcessVendorFile.
    ''' </summary>
    <OperationContract()>
    Function ProcessVendorFileforNorthCarolina() As Boolean
    ''' <summary>
    ''' Answers for a single food instrument. GetFIOverrideCount handles many at once.
    ''' </summary>
    <OperationContract()>
    Function ISFIOverridden(foodInstrumentID As Integer) As Boolean
    ''' <summary>
    ''' Batch form: one call covers a list of instruments. Each result is a positional pair of
    ''' Integers.
    ''' </summary>
    <OperationContract()>
    Function GetFIOverrideCount(FoodInstrumentIDs As List(Of Integer)) As List(Of Tuple(Of Integer, Integer))
    ''' <summary>
    ''' Returns nothing but is still request-reply, so faults from saving reach the caller.
    ''' </summary>
    <OperationContract()>
    Sub SaveFoodInstrumentUpdatedSerialNumber(FIExceptionID As Integer, UpdatedSerialNr As String, Comments As String)
    ''' <summary>
    ''' Same FIExceptionID and Comments pattern as SaveFoodInstrumentUpdatedSerialNumber, plus an
    ''' IsDismissed flag. The vendor ID travels as a String.
    ''' </summary>
    <OperationContract>
    Sub SaveFoodInstrumentUpdatedvendorID(FIExceptionID As Integer, UpdatedvendorID As String, Comments As String, IsDismissed As Boolean)
    ''' <summary>
    ''' The updated type ID is sent as a String even though it is an ID.
    ''' </summary>
    <OperationContract>
    Sub SaveFoodInstrumentUpdatedFITypeID(FIExceptionID As Integer, UpdatedFITypeID As String, Comments As String)
    ''' <summary>
    ''' Takes no arguments.
    ''' </summary>
    <OperationContract>
    Function ProcessFITypeCalculation() As Boolean
    ''' <summary>
    ''' Takes no arguments.
    ''' </summary>
    <OperationContract>
    Function ReprocessFIReconciliationExceptions() As Boolean
    ''' <summary>
    ''' Returns a non-nullable Date, so the contract has no way to say that no update exists other
    ''' than a value of its own choosing or a fault.
    ''' </summary>
    <OperationContract()>
    Function GetBatchProcessLatestUpdate() As Date
    ''' <summary>
    ''' Takes no arguments and reports a single Boolean.
    ''' </summary>
    <OperationContract()>
    Function IsBatchProcessSuccessful() As Boolean
    ''' <summary>
    ''' Price file variant of the same state split seen in ProcessVendorFileforAlabama.
    ''' </summary>
    <OperationContract()>
    Function ProcessPriceFileforAlabama() As Boolean
    ''' <summary>
    ''' Price file variant matching ProcessVendorFileforNorthCarolina.
    ''' </summary>
    <OperationContract()>
    Function ProcessPriceFileforNorthCarolina() As Boolean

#End Region

#Region "Reporting"
    ''' <summary>
    ''' ByRef batchProcessLogId comes back in the reply, so this Sub is still request-reply and
    ''' the caller must wait for it.
    ''' </summary>
    <OperationContract()>
    Sub LogBatchProcess(ByRef batchProcessLogId As Integer, ctBatchProcessId As Integer, ctBatchProcessErrorId As Integer, fileName As String, innerException As String, recordsCount As Integer, isSucessful As Boolean?)
    ''' <summary>
    ''' A count over an inclusive or exclusive range as the implementation decides. Both bounds are
    ''' required DateTime values.
    ''' </summary>
    <OperationContract()>
    Function GetFIReconciliationExceptionCountByExceptionDate(ByVal startDate As DateTime, ByVal endDate As DateTime) As Integer
#End Region

#Region "EBT"
    ''' <summary>
    ''' Returns three positional items: a Boolean, a list of Strings and a String. Both arguments
    ''' are plain Integers.
    ''' </summary>
    <OperationContract()> _
    Function DownloadXMLResponseMessage(BatchProcessType As Integer, EBTState As Integer) As Tuple(Of Boolean, List(Of String), String)
    ''' <summary>
    ''' Returns a Boolean then a String, the order shared with ArchiveFile and
    ''' ArchiveFileByProcessType.
    ''' </summary>
    <OperationContract()> _
    Function SendXMLResponseFile(ErrorFileName As String) As Tuple(Of Boolean, String)
    ''' <summary>
    ''' Same Tuple(Of Boolean, String) reply as SendXMLResponseFile.
    ''' </summary>
    <OperationContract()> _
   Function ArchiveFile(FilePath As String) As Tuple(Of Boolean, String)
    ''' <summary>
    ''' Adds an FtpConfigTypes enum and a directory name to ArchiveFile. Enum values travel by
    ''' member name.
    ''' </summary>
    <OperationContract()> _
  Function ArchiveFileByProcessType(FilePath As String, ProcessType As Lookup.FtpConfigTypes, InputOrOutputDirectoryName As String) As Tuple(Of Boolean, String)
    ''' <summary>
    ''' Takes a file name and a batch object and returns a plain Boolean rather than a Tuple.
    ''' </summary>
    <OperationContract()> _
  Function SaveXMLResponseFile(ErrorFileName As String, BatchData As MIStoEBTBatchFile) As Boolean
    ''' <summary>
    ''' Only the file name is sent, and a Boolean is returned.
    ''' </summary>
    <OperationContract()> _
  Function CompressFile(FileName As String) As Boolean
    ''' <summary>
    ''' Not one-way, so the caller blocks until the batch finishes and the binding's send
    ''' timeout must cover the longest run.
    ''' </summary>
    <OperationContract()> _
     Sub EBTBatchProcess(BatchProcess As Integer)
    ''' <summary>
    ''' The directory is a String and the file type is a BatchGroups enum value.
    ''' </summary>
    <OperationContract()> _
      Function GetAllFileNamesFromFTPsite(fileDirecroty As String, filestype As Lookup.BatchGroups) As List(Of String)
    ''' <summary>
    ''' Both keys are Integers; the reply is a single count.
    ''' </summary>
    <OperationContract()> _
  Function GetBatchProcessFileCount(BatchGroupID As Integer, WICEBTSystemID As Integer) As Integer
    ''' <summary>
    ''' Item order here is message then flag, the reverse of the Tuple(Of Boolean, String)
    ''' returned by the send and archive operations.
    ''' </summary>
    <OperationContract()> _
    Function DeleteFileFromFTP(FileName As String) As Tuple(Of String, Boolean)
    ''' <summary>
    ''' Same reply shape as DeleteFileFromFTP, with an added FtpConfigTypes enum.
    ''' </summary>
    <OperationContract()> _
    Function DeleteFileFromFTPByProcessType(FileName As String, ProcessType As Lookup.FtpConfigTypes) As Tuple(Of String, Boolean)
    ''' <summary>
    ''' A Sub with no arguments.
    ''' </summary>
    <OperationContract()> _
     Sub ProcessEBTExceptions()
#End Region
    ''' <summary>
    ''' Returns an Integer rather than the saved override.
    ''' </summary>
    <OperationContract()>
    Function AddOrUpdateFoodInstrumentOverride(foodInstrumentOverride As FoodInstrumentOverride) As Integer
    ''' <summary>
    ''' Returns an Integer rather than the saved exception.
    ''' </summary>
    <OperationContract()>
    Function AddorUpdateFarmersMarketFoodInstrumentReconciliationException(exception As FarmersMarketFoodInstrumentReconciliationException) As Integer
    ''' <summary>
    ''' The serial number is a Decimal here, while
    ''' GetFarmersMarketFoodInstrumentReconciliationExceptionsbySerialNumberandFIReconciliationExceptionId
    ''' takes it as a String.
    ''' </summary>
    <OperationContract()>
    Function FarmersMarketFoodInstrumentRejectionBySerialNumber(serialNumber As Decimal) As FarmersMarketFoodInstrumentRejection
    ''' <summary>
    ''' Same signature as GetBatchProcessLogsByGroup.
    ''' </summary>
    <OperationContract()>
    Function GetAllBatchProcessLogsByGroup(batchGroupID As Integer) As List(Of BatchProcessLog)
    ''' <summary>
    ''' Takes no filter arguments.
    ''' </summary>
    <OperationContract()>
    Function GetAllFIReconciliationExceptions() As List(Of FoodInstrumentReconciliationException)
    ''' <summary>
    ''' Filtered by a single IsCompleted flag.
    ''' </summary>
    <OperationContract()>
    Function GetAllFIReconciliationExceptionsbyIsCompletedStatus(IsCompleted As Boolean) As List(Of FoodInstrumentReconciliationException)
    ''' <summary>
    ''' Takes no filter arguments.
    ''' </summary>
    <OperationContract()>
    Function GetBatchProcessLogs() As List(Of BatchProcessLog)
    ''' <summary>
    ''' Same Integer group key as GetAllBatchProcessLogsByGroup.
    ''' </summary>
    <OperationContract()>
    Function GetBatchProcessLogsByGroup(batchGroupID As Integer) As List(Of BatchProcessLog)
    ''' <summary>
    ''' Returns a list even though one food instrument ID is given.
    ''' </summary>
    <OperationContract()>
    Function GetFIReconciliationExceptionByFoodInstrumentID(FoodInstrumentID As Integer) As List(Of FoodInstrumentReconciliationException)
    ''' <summary>
    ''' Keyed by exception type, returning a list.
    ''' </summary>
    <OperationContract()>
    Function GetFIReconciliationExceptionByctFIReconciliationExceptionID(ctFIReconciliationExceptionID As Integer) As List(Of FoodInstrumentReconciliationException)
    ''' <summary>
    ''' Decimal serial number, as in the other serial-number lookups here.
    ''' </summary>
    <OperationContract()>
    Function GetFIReconciliationExceptionsBySerialNumber(SerialNumber As Decimal) As List(Of FoodInstrumentReconciliationException)
    ''' <summary>
    ''' Single exception by key.
    ''' </summary>
    <OperationContract()>
    Function GetFarmersMarketFoodInstrumentReconciliationExceptionbyId(id As Integer) As FarmersMarketFoodInstrumentReconciliationException
    ''' <summary>
    ''' Decimal serial number, returning a list.
    ''' </summary>
    <OperationContract()>
    Function GetFarmersMarketFoodInstrumentReconciliationExceptionsBySerialNumber(serialNumber As Decimal) As List(Of FarmersMarketFoodInstrumentReconciliationException)
    ''' <summary>
    ''' The presented serial number is a String here, unlike the Decimal used by the neighboring
    ''' lookups.
    ''' </summary>
    <OperationContract()>
    Function GetFarmersMarketFoodInstrumentReconciliationExceptionsbySerialNumberandFIReconciliationExceptionId(presentedSerialNumber As String, FIReconciliationExceptionID As Integer) As List(Of FarmersMarketFoodInstrumentReconciliationException)
    ''' <summary>
    ''' Decimal serial number; returns every rejection.
    ''' </summary>
    <OperationContract()>
    Function GetFarmersMarketFoodInstrumentRejectionListBySerialNumber(SerialNumber As Decimal) As List(Of FarmersMarketFoodInstrumentRejection)
    ''' <summary>
    ''' Looks up by food instrument. GetFoodInstrumentOverrideByID looks up by the override's own
    ''' key.
    ''' </summary>
    <OperationContract()>
    Function GetFoodInstrumentOverride(foodInstrumentID As Integer) As FoodInstrumentOverride
    ''' <summary>
    ''' Looks up by the override's own key.
    ''' </summary>
    <OperationContract()>
    Function GetFoodInstrumentOverrideByID(ID As Integer) As FoodInstrumentOverride
    ''' <summary>
    ''' Single exception by key.
    ''' </summary>
    <OperationContract()>
    Function GetFoodInstrumentReconciliationExceptionbyId(id As Integer) As FoodInstrumentReconciliationException
    ''' <summary>
    ''' Singular form; GetFoodInstrumentRejectionsByFoodInstrumentID returns the list for the same
    ''' key.
    ''' </summary>
    <OperationContract()>
    Function GetFoodInstrumentRejectionByFoodInstrumentID(FoodInstrumentID As Integer) As FoodInstrumentRejection
    ''' <summary>
    ''' List form of GetFoodInstrumentRejectionByFoodInstrumentID.
    ''' </summary>
    <OperationContract()>
    Function GetFoodInstrumentRejectionsByFoodInstrumentID(FoodInstrumentID As Integer) As List(Of FoodInstrumentRejection)
    ''' <summary>
    ''' Returns override rows with vendor data attached.
    ''' </summary>
    <OperationContract()>
    Function GetOverrideHistory(foodInstrumentID As Integer) As List(Of FoodInstrumentOverrideWithVendor)
    ''' <summary>
    ''' The whole EBTFile object is sent to identify the file.
    ''' </summary>
    <OperationContract()>
    Function IsEBTFileAlreadySuccessfullyProcessed(ebtFile As EBTFile) As Boolean
    ''' <summary>
    ''' Same EBTFile argument as IsEBTFileAlreadySuccessfullyProcessed.
    ''' </summary>
    <OperationContract()>
    Function IsEBTFileCurrentlyExecuting(ebtFile As EBTFile) As Boolean
    ''' <summary>
    ''' Returns an Integer key for the saved file.
    ''' </summary>
    <OperationContract()>
    Function SaveEBTFile(ebtFile As EBTFile) As Integer
    ''' <summary>
    ''' A Sub taking a single counter object.
    ''' </summary>
    <OperationContract()>
    Sub SaveOrUpdateBatchProcessCounter(BatchProcessCounter As BatchProcessFileCount)
    ''' <summary>
    ''' A Sub taking the whole exception object.
    ''' </summary>
    <OperationContract()>
    Sub UpdateFoodInstrumentReconciliationException(foodInstrumentReconciliationException As FoodInstrumentReconciliationException)
    ''' <summary>
    ''' Takes no arguments and returns a single log record.
    ''' </summary>
    <OperationContract()>
    Function GetBatchProcessLogStatus() As BatchProcessLog
End Interface
