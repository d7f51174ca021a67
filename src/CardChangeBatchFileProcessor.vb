' Reads an EBT card change batch XML file into the shared BatchData dataset and checks each row's
' household ID, card number, status date, status type and reason. Each failed check adds a
' rejected-detail row carrying the 1-based row number and an error code. Valid rows become
' EBTCardStatusChangeRequest objects, but the food data service saves them only when every row in
' the file passed. Otherwise nothing is saved and the rejections are listed in InnerException.
' Results go out through inherited state: IsSuccessful, RecordCount, BatchProcessError and
' InnerException.
Imports Tormevo.Utilities.Extensions
Imports Tormevo.Utilities.Functions
Imports Tormevo.Utilities.Services

Public Class CardChangeBatchFileProcessor
    Inherits EbtMessageProcessor

    Private Const m_MessageType As String = "9400"

    ''' <summary>
    ''' Sets the batch group and process ID on the inherited properties so that this processor is
    ''' identified as the FTP-retrieved card change file job.
    ''' </summary>
    Public Sub New()
        Me.BatchProcessType = Lookup.BatchGroups.CardChangeFile
        Me.BatchProcessID = Lookup.BatchProcessEnum.RetrieveCardChangeBatchFileviaFTP
    End Sub

    ''' <summary>
    ''' Returns True only when every row is saved, or when the file has no rows at all. Every other
    ''' path returns False with the reason held in BatchProcessError and InnerException.
    ''' </summary>
    Protected Overrides Function ResponseMessage() As Boolean
        ' Counts the rows read so far, starting at 1 for the first row, and is stored as the row
        ' number on each rejection for that row.
        Dim RecordCnt As Integer = 0
        Try
            ' InferXmlSchema builds a schema from the file and skips elements in the listed
            ' namespace. ReadXml then loads the rows; a missing or malformed file ends in the
            ' catch with no records counted.
            Me.BatchData.InferXmlSchema(Me.FileName, New String() {"http://tempuri.org/MIStoEBTBatchFile.xsd"})
            Me.BatchData.CardChangeBatchFile.ReadXml(Me.FileName)
        Catch ex As Exception
            Me.InnerException = ex.ToString()
            SetErrorValues()
            Me.RecordCount = 0
            Return False
        End Try

        'Adding sequence of WicId into list to use for showing data into xml error file.
        Dim wicIDs As New List(Of String)

        If Me.BatchData.CardChangeBatchFile.Rows.Count <> 0 Then
            Dim correctRows As New List(Of EBTCardStatusChangeRequest)

            ' The checks below do not stop at the first failure, so one row can add several
            ' rejections, for example both 1020 and 1301.
            For Each datarow As MIStoEBTBatchFile.CardChangeBatchFileRow In Me.BatchData.CardChangeBatchFile
                Dim HasError As Boolean = False
                RecordCnt = RecordCnt + 1

                Dim changeRequest As New EBTCardStatusChangeRequest()
                With changeRequest

                    ' The household ID is tried, in order, as a family WIC ID, then as a
                    ' participant ID, then (for North Carolina only) against the CNDS transaction
                    ' history, then as a mock participant. The first nonzero ID found sets the
                    ' matching field; if none is found, or a lookup throws, the row is rejected
                    ' with 1020.
                    If Not String.IsNullOrWhiteSpace(datarow.HouseholdID) Then
                        Try
                            changeRequest.FamilyIdentifier = datarow.HouseholdID
                            Dim ID As Integer = Family.GetIDByWicID(datarow.HouseholdID)
                            If ID <> 0 Then
                                .FamilyID = ID
                            Else
                                Dim fosterIndividualId As Integer = Individual.GetIDByParticipantID(datarow.HouseholdID)
                                If fosterIndividualId = 0 AndAlso
                                    SystemConfiguration.Current.StateFipsCode = StateFIPSCodeEnum.NorthCarolina Then
                                    fosterIndividualId = Individual.GetIDFromCndsTransactionHistory(datarow.HouseholdID)
                                End If
                                If fosterIndividualId <> 0 Then
                                    .FosterIndividualID = fosterIndividualId
                                Else
                                    Dim mockParticipantId As Integer = MockParticipant.GetIDByWicID(datarow.HouseholdID)
                                    If mockParticipantId <> 0 Then
                                        .MockParticipantID = mockParticipantId
                                    Else
                                        BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(CType(RecordCnt, Long), "1020")
                                        wicIDs.Add(datarow.HouseholdID)
                                        HasError = True
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(CType(RecordCnt, Long), "1020")
                            wicIDs.Add(datarow.HouseholdID)
                            HasError = True
                        End Try
                    Else
                        BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(CType(RecordCnt, Long), "1020")
                        wicIDs.Add(datarow.HouseholdID)
                        HasError = True
                    End If

                    If Not String.IsNullOrWhiteSpace(datarow.EBTCardNumber) Then
                        ' When the configuration lets the EBT system add new card numbers, any
                        ' non-blank number is accepted. Otherwise the number must match an
                        ' existing inventory item of the EBT card product type, or the row is
                        ' rejected with 1301.
                        If SystemConfiguration.Current.AllowEBTSystemToAddNewCardNumbersToTormevo Then
                            changeRequest.EBTCardNumber = datarow.EBTCardNumber
                        Else
                            Dim cardItem As Item = DataServicesFactory.GetInventoryDataservice().GetItemByProductType(datarow.EBTCardNumber, CType(ProductTypes.EBTCard, Integer))
                            If cardItem IsNot Nothing Then
                                changeRequest.EBTCardNumber = datarow.EBTCardNumber
                            Else
                                BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(CType(RecordCnt, Long), "1301")
                                wicIDs.Add(datarow.EBTCardNumber)
                                HasError = True
                            End If
                        End If
                    Else
                        BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(CType(RecordCnt, Long), "1301")
                        wicIDs.Add(datarow.EBTCardNumber)
                        HasError = True
                    End If

                    ' In Visual Basic, comparing with Nothing tests against the column type's
                    ' default value, so a default value counts as missing and is rejected with
                    ' 1402.
                    If datarow.CardStatusDate <> Nothing Then
                        changeRequest.CardStatusDate = TormevoDateTime.ConvertFromEBT(datarow.CardStatusDate)
                    Else
                        BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(CType(RecordCnt, Long), "1402")
                        wicIDs.Add("")
                        HasError = True
                    End If

                    ' Uses the same default-value test as the date; a missing status type is
                    ' rejected with 1403.
                    If datarow.CardStatusID <> Nothing Then
                        changeRequest.CardStatusTypeID = datarow.CardStatusID
                    Else
                        BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(CType(RecordCnt, Long), "1403")
                        wicIDs.Add(datarow.CardStatusID.ToString())
                        HasError = True
                    End If

                    ' The reason must convert to a 16-bit number. A non-numeric value such as
                    ' "A1", or an out-of-range one such as "40000", throws and is rejected with
                    ' 1404.
                    If Not String.IsNullOrEmpty(datarow.CardStatusReasonID) Then
                        Try
                            changeRequest.CardStatusReasonID = CType(datarow.CardStatusReasonID, Short)
                        Catch ex As Exception
                            BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(CType(RecordCnt, Long), "1404")
                            wicIDs.Add(datarow.CardStatusReasonID)
                            HasError = True
                        End Try
                    Else
                        BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(CType(RecordCnt, Long), "1404")
                        wicIDs.Add("")
                        HasError = True
                    End If
                End With

                ' Only rows with no failed check are queued for saving.
                If Not HasError Then
                    correctRows.Add(changeRequest)
                End If
            Next

            If correctRows.Count <> 0 Then
                Dim TotalFilesCount As Integer = Me.BatchData.CardChangeBatchFile.Rows.Count

                ' The save is all-or-nothing: with 3 rows and 1 rejected, correctRows holds 2,
                ' which is not 3, so no row is saved.
                If correctRows.Count = TotalFilesCount Then

                    'Matching the number of records present in file to number of records fetched from database, Proceeding with transaction insertion
                    Dim result As Tuple(Of Boolean, String) = DataServicesFactory.GetFoodDataService.ProcessEBTCardChangeStatus(correctRows)

                    ' The loaded rows are cleared whether the save succeeds or fails. RecordCount
                    ' is added to the existing value rather than replaced.
                    Me.BatchData.CardChangeBatchFile.Clear()
                    If result.Item1 Then
                        Me.IsSuccessful = True
                        Me.RecordCount = Me.RecordCount + RecordCnt
                        Return True
                    Else
                        Me.BatchProcessError = BatchError.InsufficientVendorCashAvailable
                        Me.IsSuccessful = False
                        Me.RecordCount = Me.RecordCount + RecordCnt
                        Me.InnerException = result.Item2
                        Return False
                    End If

                Else

                    Me.BatchData.CardChangeBatchFile.Clear()
                    SetErrorValues()

                    Me.RecordCount = Me.RecordCount + RecordCnt
                    ' Each rejection is added as a new line with its row number and code. The
                    ' offending value from wicIDs is included when one exists at the same index.
                    Me.InnerException = Me.InnerException + " XML file was processed with errors. Check the Response Message file for the details."

                    Dim index As Integer = 0
                    For Each datarow As MIStoEBTBatchFile.BatchConfirmationRejectedDetailRow In Me.BatchData.BatchConfirmationRejectedDetail
                        Me.InnerException = Me.InnerException & vbNewLine & " Row " & datarow.OriginalRowCount & " had error code " & datarow.FunctionReturnCode
                        If wicIDs.Count > index Then
                            Me.InnerException = Me.InnerException & ", the value in the file was " & "'" & wicIDs(index) & "'"
                        End If
                        index = index + 1
                    Next

                    Return False

                End If
            Else
                ' Reached when no row passed. If rejections exist, they are reported under
                ' NoMatchFound. If none exist, a single 9999 rejection on row 1 is added and no
                ' records are counted.
                If Me.BatchData.BatchConfirmationRejectedDetail.Count > 0 Then
                    Me.RecordCount = RecordCnt
                    Me.InnerException = Me.InnerException + " XML file was processed with errors. Check the Response Message file for the details."

                    Dim index As Integer = 0
                    For Each datarow As MIStoEBTBatchFile.BatchConfirmationRejectedDetailRow In Me.BatchData.BatchConfirmationRejectedDetail
                        Me.InnerException = Me.InnerException & vbNewLine & " Row " & datarow.OriginalRowCount & " had error code " & datarow.FunctionReturnCode
                        If wicIDs.Count > index Then
                            Me.InnerException = Me.InnerException & ", the value in the file was " & "'" & wicIDs(index) & "'"
                        End If
                        index = index + 1
                    Next
                    Me.BatchProcessError = BatchError.NoMatchFound
                Else
                    Me.RecordCount = 0
                    Me.InnerException = Me.InnerException + " XML file contains unmatching data with tormevo database."
                    Me.BatchProcessError = BatchError.InvalidFileHeader
                    Me.BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(CType(1, Long), "9999")
                End If
                Me.IsSuccessful = False
                Return False
            End If
        Else
            ' An empty table is reported as successful with zero records.
            Me.BatchProcessError = BatchError.InvalidFileHeader
            Me.IsSuccessful = True
            Me.RecordCount = 0
            Me.RejectedCount = 0
            Return True
        End If

    End Function

    ''' <summary>
    ''' Shared by the XML read failure and the partial-error path. It marks the batch as failed
    ''' without touching RecordCount or InnerException.
    ''' </summary>
    Private Sub SetErrorValues()
        Me.BatchProcessError = BatchError.NoMatchFound ' setting batch process error to "13"
        Me.IsSuccessful = False
    End Sub

    Public Enum CardStatus
        Active = 1
        Inactive = 2
    End Enum

End Class
