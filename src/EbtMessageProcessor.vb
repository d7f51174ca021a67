' Processes EBT response files. ProcessMessage downloads the list of returned files through the
' redemption data service and logs the batch. For each file it then checks the file's header,
' calls the subclass's ResponseMessage for the message-specific work, and saves and sends a
' confirmation file. State for the current file lives in shared properties (FileName,
' BatchProcessError, InnerException, RecordCount, EBTInterfaceFile) and in the BatchData dataset,
' so subclasses read and set these rather than receiving arguments. The confirmation name in
' m_ErrorFileName is chosen per file before any save or send, and BatchData's confirmation tables
' are cleared after each file.
Imports System.Configuration
Imports System.IO
Imports Tormevo.Model.DataServicesFactory

Public MustInherit Class EbtMessageProcessor
    Implements IDisposable

    ''' <summary>
    ''' Name of the confirmation file that SaveFile and SendFile use. ProcessMessage rebuilds it for
    ''' every file, so the initial value only matters if those methods run before the loop.
    ''' </summary>
    Private m_ErrorFileName As String = "Resp-"
    Private m_FullPath As String
    ''' <summary>
    ''' Local folder from the UploadedDirectory app setting. It is joined with each downloaded file
    ''' name, and DeleteLocalFiles empties it.
    ''' </summary>
    Private m_FileDirectory As String
    ''' <summary>
    ''' Creates an empty BatchData dataset and a non-null InnerException, so the logging calls and
    ''' IsFileAlreadyProcessed can use both at once.
    ''' </summary>
    Sub New()
        m_FileDirectory = ConfigurationManager.AppSettings("UploadedDirectory")
        BatchData = New MIStoEBTBatchFile
        InnerException = String.Empty
    End Sub

    ''' <summary>
    ''' Runs the whole response cycle and never throws. Any exception is caught, logged with the
    ''' current FileName and followed by a failure confirmation. Because the Try wraps the loop, an
    ''' exception on one file stops processing of the files after it.
    ''' </summary>
    Public Sub ProcessMessage()
        Dim intBatchProcessError As Integer
        Dim IsReprocessed As Boolean
        GetRedemptionDataService().LogBatchProcess(intBatchProcessError, BatchProcessID, BatchProcessError, Path.GetFileName(FileName), InnerException, RecordCount, False)
        Dim returnval As Tuple(Of Boolean, List(Of String), String)
        Try
            ' The returned tuple holds success, the downloaded file names and a message. On
            ' failure the message is logged with error code 9 and nothing further happens.
            returnval = GetRedemptionDataService().DownloadXMLResponseMessage(BatchProcessType, SystemConfiguration.Current.WICEBTSystemID)
            If returnval.Item1 = False Then
                GetRedemptionDataService().LogBatchProcess(intBatchProcessError, BatchProcessID, 9, Path.GetFileName(FileName), returnval.Item3, RecordCount, False)
                Exit Sub
            Else
                'handle possibility that response to a transaction file has more than one file returned
                FileNameList = returnval.Item2

                ' No files is not treated as an error: the batch is logged with a record count of
                ' 0 and the success flag set.
                If FileNameList Is Nothing OrElse FileNameList.Count = 0 Then
                    GetRedemptionDataService().LogBatchProcess(intBatchProcessError, BatchProcessID, BatchProcessError, Path.GetFileName(FileName), returnval.Item3, 0, True)
                    Exit Sub
                End If
                ' Both counts here are the number of files, not records. RecordCount is reset to 0
                ' for each file inside the loop, while BatchRecordCount keeps the file count for
                ' every per-file log entry.
                RecordCount = returnval.Item2.Count
                BatchRecordCount = returnval.Item2.Count
                ' FileName briefly holds the bare first name for the batch-level log entry. Inside
                ' the loop it becomes a full path.
                FileName = FileNameList.First()
                GetRedemptionDataService().LogBatchProcess(intBatchProcessError, BatchProcessID, BatchProcessError, FileName, InnerException, BatchRecordCount, True)
                ' Per-file log entries are written under the next batch process ID.
                BatchProcessID = BatchProcessID + 1

                For Each strFileName In FileNameList
                    Dim intFileID = 0
                    FileName = m_FileDirectory & "\" & strFileName
                    ' Confirmation name per EBT system. For example, with a file named batch.xml,
                    ' Indiana gives Resp-batch.xml, SPIRIT gives RESP.batch.xml, the EPPICard
                    ' systems give batch.c.xml and Florida gives CONFIRMATION_batch.xml. Any other
                    ' system gets just Resp-.
                    m_ErrorFileName = ""
                    RecordCount = 0
                    Select Case SystemConfiguration.Current.WICEBTSystemID
                        Case Lookup.WICEBTSystemEnum.Indiana
                            m_ErrorFileName = "Resp-"
                            m_ErrorFileName = m_ErrorFileName + Path.GetFileName(FileName)
                        Case Lookup.WICEBTSystemEnum.SPIRIT
                            m_ErrorFileName = "RESP."
                            m_ErrorFileName = m_ErrorFileName + Path.GetFileName(FileName)
                        Case Lookup.WICEBTSystemEnum.TexasEPPICard, Lookup.WICEBTSystemEnum.EPPICard
                            m_ErrorFileName = Path.GetFileName(FileName)
                            ' If the name has no dot, LastIndexOf returns -1 and Insert throws,
                            ' which sends control to the outer Catch.
                            m_ErrorFileName = m_ErrorFileName.Insert(m_ErrorFileName.LastIndexOf("."), ".c")
                        Case Lookup.WICEBTSystemEnum.Florida
                            m_ErrorFileName = "CONFIRMATION_" + Path.GetFileName(FileName)
                        Case Else
                            m_ErrorFileName = "Resp-"
                    End Select

                    GetRedemptionDataService().LogBatchProcess(intFileID, BatchProcessID, BatchProcessError, Path.GetFileName(FileName), InnerException, BatchRecordCount, False)
                    'check if file is already processed
                    If IsFileAlreadyProcessed() Then
                        IsReprocessed = False
                    Else
                        IsReprocessed = ResponseMessage()
                    End If

                    If IsReprocessed = True Then
                        'response is generated
                        GetRedemptionDataService().LogBatchProcess(intFileID, BatchProcessID, BatchProcessError, Path.GetFileName(FileName), InnerException, BatchRecordCount, IsSuccessful)
                        GenerateResponseXMLFile(IsReprocessed)
                        intFileID = intFileID + 1
                    Else
                        ' The known skip reasons still get a confirmation file that is archived
                        ' and removed from FTP. AlreadyCurrentlyExecuting only logs and sends
                        ' nothing. Any other failure falls through to a confirmation that also
                        ' empties the local folder.
                        If BatchProcessError = Lookup.BatchProcessErrorEnum.NoDatatoProcess Or BatchProcessError = Lookup.BatchProcessErrorEnum.InvalidDataEncounteredinXMLFile Or BatchProcessError = Lookup.BatchProcessErrorEnum.HasAlreadySuccessfullyProcessedFile Then
                            GetRedemptionDataService().LogBatchProcess(intFileID, BatchProcessID, BatchProcessError, Path.GetFileName(FileName), InnerException, BatchRecordCount, IsSuccessful)
                            GenerateResponseXMLFile(IsReprocessed)
                            intFileID = intFileID + 1
                        ElseIf BatchProcessError = Lookup.BatchProcessErrorEnum.AlreadyCurrentlyExecuting Then
                            GetRedemptionDataService().LogBatchProcess(intFileID, BatchProcessID, BatchProcessError, Path.GetFileName(FileName), InnerException, BatchRecordCount, IsSuccessful)
                            intFileID = intFileID + 1
                        Else
                            GetRedemptionDataService().LogBatchProcess(intFileID, BatchProcessID, BatchProcessError, Path.GetFileName(FileName), InnerException, BatchRecordCount, IsSuccessful)
                            GenerateResponseXMLFile(IsReprocessed)

                        End If
                    End If
                    ' These tables must be cleared for each file. GenerateHeaderRecord adds a
                    ' header only when the table is empty, and rejected rows would otherwise carry
                    ' over to the next file.
                    BatchData.BatchConfirmationRejectedDetail.Clear()
                    BatchData.BatchConfirmationFileHeader.Clear()
                    BatchData.BatchFileHeader.Clear()

                Next strFileName
            End If
        Catch ex As Exception
            ' Prefers an InnerException already recorded by the processing steps over the
            ' exception caught here.
            Dim ExceptionTostring As String = If(String.IsNullOrWhiteSpace(InnerException), ex.ToString(), InnerException)
            GetRedemptionDataService().LogBatchProcess(0, BatchProcessID, BatchProcessError, Path.GetFileName(FileName), ExceptionTostring, BatchRecordCount, IsSuccessful)
            GenerateResponseXMLFile(False)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the current file must not be processed. It reads the file's
    ''' BatchFileHeader rows and builds an EBTFile record for each one. A row that is neither
    ''' running nor already successful is saved and kept as EBTInterfaceFile for later updates. A
    ''' file with no header rows returns False and leaves EBTInterfaceFile as Nothing.
    ''' </summary>
    Protected Function IsFileAlreadyProcessed() As Boolean
        Dim blnIsFileCurrentlyExecuting As Boolean = False
        ' Cleared so a record from the previous file is never updated for this one.
        EBTInterfaceFile = Nothing
        Try
            BatchData.InferXmlSchema(FileName, {"http://tempuri.org/MIStoEBTBatchFile.xsd"})
            BatchData.BatchFileHeader.ReadXml(FileName)
        Catch ex As Exception
            InnerException = ex.ToString()
            BatchProcessError = Lookup.BatchProcessErrorEnum.InvalidDataEncounteredinXMLFile
            blnIsFileCurrentlyExecuting = True
            Return blnIsFileCurrentlyExecuting
        End Try
        If BatchData.BatchFileHeader.Rows.Count <> 0 Then
            For Each row As MIStoEBTBatchFile.BatchFileHeaderRow In BatchData.BatchFileHeader
                Dim fileToBeCheck As New EBTFile
                fileToBeCheck.ctBatchProcessID = BatchProcessID
                fileToBeCheck.EBTFileName = Path.GetFileName(FileName)
                fileToBeCheck.FileSequenceNumber = row.FileSequenceNumber
                fileToBeCheck.IsSuccessful = False
                fileToBeCheck.ProcessStartDate = TormevoDateTime.Now
                fileToBeCheck.RecordCount = row.RecordCount
                fileToBeCheck.WICEBTSystemId = row.WICEBTSystemID

                If fileToBeCheck.IsFileCurrentlyExecuting Then
                    BatchProcessError = Lookup.BatchProcessErrorEnum.AlreadyCurrentlyExecuting
                    blnIsFileCurrentlyExecuting = True
                ElseIf fileToBeCheck.IsFileAlreadySuccessfullyProcessed Then
                    BatchProcessError = Lookup.BatchProcessErrorEnum.HasAlreadySuccessfullyProcessedFile
                    blnIsFileCurrentlyExecuting = True
                    ' Adds rejected detail 0013 to the confirmation for an already processed file.
                    BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(1, "0013")
                End If
                ' Once a row has set the flag it stays set, so no later row in the same file is
                ' saved either.
                If Not blnIsFileCurrentlyExecuting Then
                    fileToBeCheck.Save()
                    EBTInterfaceFile = fileToBeCheck
                End If
            Next
        End If

        Return blnIsFileCurrentlyExecuting

    End Function

    ''' <summary>
    ''' Adds the confirmation header only if the table is empty, so repeated calls for one file keep
    ''' the first header. That is why ProcessMessage clears the table between files.
    ''' </summary>
    Protected Sub GenerateHeaderRecord(ByVal MessageType As String)
        If BatchData.BatchConfirmationFileHeader.Count = 0 Then
            BatchData.BatchConfirmationFileHeader.AddBatchConfirmationFileHeaderRow(SystemConfiguration.Current.WICEBTSystemID,
                                                                                     MessageType,
                                                                                     SystemConfiguration.Current.MessageVersion,
                                                                                     SystemConfiguration.Current.EBTStateAgencyID(),
                                                                                     SystemConfiguration.Current.WICMISSystemID,
                                                                                     TormevoDate.Today,
                                                                                     FileSequenceNumber,
                                                                                     RecordCount,
                                                                                     RejectedCount)
        End If
    End Sub

    ''' <summary>
    ''' Writes BatchData under the current confirmation name, so it depends on ProcessMessage having
    ''' set m_ErrorFileName for this file.
    ''' </summary>
    Protected Sub SaveFile()
        GetRedemptionDataService().SaveXMLResponseFile(m_ErrorFileName, BatchData)
    End Sub

    Protected Sub SendFile()
        GetRedemptionDataService().SendXMLResponseFile(m_ErrorFileName)
    End Sub

    ''' <summary>
    ''' Sends the confirmation and then cleans up. Success adds detail 0000, saves, sends, archives
    ''' and removes the file from FTP. The known skip reasons do the same without 0000. Any other
    ''' failure saves and sends, then deletes the local files instead of archiving. An exception
    ''' clears the rejected details, and Finally always records the outcome on EBTInterfaceFile when
    ''' there is one.
    ''' </summary>
    Protected Sub GenerateResponseXMLFile(ByVal ProcessSucceeded As Boolean)

        Try
            If ProcessSucceeded Then
                BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(1, "0000")
                SaveFile()
                SendFile()
                ArchiveFile()
                DeleteFileFromFTP()
                If EBTInterfaceFile IsNot Nothing Then EBTInterfaceFile.IsSuccessful = True
            Else
                If BatchProcessError = Lookup.BatchProcessErrorEnum.NoDatatoProcess Or BatchProcessError = Lookup.BatchProcessErrorEnum.InvalidDataEncounteredinXMLFile Or BatchProcessError = Lookup.BatchProcessErrorEnum.HasAlreadySuccessfullyProcessedFile Or BatchProcessError = Lookup.BatchProcessErrorEnum.AlreadyCurrentlyExecuting Then
                    SaveFile()
                    SendFile()
                    ArchiveFile()
                    DeleteFileFromFTP()
                    If EBTInterfaceFile IsNot Nothing Then EBTInterfaceFile.IsSuccessful = False
                Else
                    SaveFile()
                    SendFile()
                    DeleteLocalFiles()
                    If EBTInterfaceFile IsNot Nothing Then EBTInterfaceFile.IsSuccessful = False
                End If
            End If
        Catch ex As Exception
            If EBTInterfaceFile IsNot Nothing Then EBTInterfaceFile.IsSuccessful = False
            BatchData.BatchConfirmationRejectedDetail.Clear()
        Finally
            If EBTInterfaceFile IsNot Nothing Then
                UpdateEBTFileRecord()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Removes the remote copy by bare file name, since FileName holds the local path.
    ''' </summary>
    Protected Sub DeleteFileFromFTP()
        GetRedemptionDataService().DeleteFileFromFTP(Path.GetFileName(FileName))
    End Sub

    ''' <summary>
    ''' Deletes every file in the upload folder, not only the current one.
    ''' </summary>
    Protected Sub DeleteLocalFiles()
        Dim filePaths As String() = Directory.GetFiles(m_FileDirectory)
        For Each filePath As String In filePaths
            File.Delete(filePath)
        Next
    End Sub

    Protected Sub ArchiveFile()
        GetRedemptionDataService().ArchiveFile(FileName)
    End Sub

    ''' <summary>
    ''' Stamps the end date and saves the record, except for the already-processed and
    ''' already-running errors.
    ''' </summary>
    Protected Sub UpdateEBTFileRecord()
        If BatchProcessError <> Lookup.BatchProcessErrorEnum.HasAlreadySuccessfullyProcessedFile And BatchProcessError <> Lookup.BatchProcessErrorEnum.AlreadyCurrentlyExecuting Then
            EBTInterfaceFile.ProcessEndDate = TormevoDateTime.Now
            EBTInterfaceFile.Save()
        End If
    End Sub

#Region " Methods "
    ''' <summary>
    ''' Does the message-specific work on the current file and returns whether it succeeded. A False
    ''' result is expected to come with BatchProcessError, and InnerException where there is one,
    ''' set.
    ''' </summary>
    Protected MustOverride Function ResponseMessage() As Boolean


#End Region

#Region " Overrides "

#End Region
#Region " Properties "

    Protected Property BatchData() As MIStoEBTBatchFile
    Protected Property MessageVersion() As String

    Protected Property FileSequenceNumber() As Long
    Protected Property RejectedCount() As Long
    Protected Property EBTInterfaceFile() As EBTFile
    Property FileName() As String
    Property IsSuccessful() As Boolean
    Property InnerException() As String
    Property BatchProcessID() As Integer
    Property RecordCount() As Integer
    Property BatchRecordCount() As Integer
    ''' <summary>
    ''' Holds BatchProcessErrorEnum values as plain integers. It is not reset between files.
    ''' </summary>
    Property BatchProcessError() As Integer
    Property SecureFTP() As Boolean
    Property BatchProcessType() As Integer
    Property FileNameList() As List(Of String)
#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean

    ''' <summary>
    ''' Standard dispose pattern. Only the BatchData dataset is released, and only on an explicit
    ''' Dispose.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Dispose of managed resources.
                Me.BatchData.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by the VB compiler to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code. Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
