' Reads an inbound XML batch file of vendor operational activation records, checks each row
' against current and retired vendor lookups, and either saves every row in one database call or
' reports why rows failed. ResponseMessage loads the header and detail tables into BatchData and
' turns each valid row into a VendorEBTOperationalActivation. Each rejection is recorded twice: as
' a confirmation-rejected detail row and as the offending value in a parallel error list. After
' validation the response header is generated with the 9300 message type, and the database write
' happens only when every row passed.
Imports Tormevo.Common.Services

Partial Public Class WICVendorOperationalActivationBatchFileProcessor
    Inherits EbtMessageProcessor

    Private Const m_MessageType As String = "9300"
    Private Property DataService As IDataService
    ''' <summary>
    ''' Taken from the file header and passed as the as-of date to both vendor lookups; it stays
    ''' Nothing when the header is missing or its date cannot be converted.
    ''' </summary>
    Private Property MessageDatetime As Date?

    Public Sub New()
        MyBase.New()
        Me.BatchProcessType = DataConstants.BatchGroup.WIC_Vendor_Operational_Activation
        Me.BatchProcessID = DataConstants.BatchProcessType.WIC_Vendor_Operational_Activation
    End Sub

    Public Sub New(svc As IDataService)
        ' Chaining to the parameterless constructor sets the batch identifiers before the service
        ' is stored.
        Me.New()
        Me.DataService = svc
    End Sub

    Protected Overrides Function ResponseMessage() As Boolean
        Dim recordCount As Integer = 0
        Dim errorList As List(Of String)
        Dim gotError As Boolean = False
        Dim vendorEbtOpActivationTransaction As List(Of VendorEBTOperationalActivation)

        Try
            BatchData.InferXmlSchema(FileName, {"http://tempuri.org/MIStoEBTBatchFile.xsd"})
            ' If schema inference left the header table empty, the header is read explicitly, and
            ' gotError marks it so the Finally block clears it again.
            If BatchData.BatchFileHeader Is Nothing OrElse BatchData.BatchFileHeader.Count = 0 Then
                gotError = True
                BatchData.BatchFileHeader.ReadXml(FileName)
            End If

            BatchData.WICVendorOperationalActivationBatchFile.ReadXml(FileName)

        Catch ex As Exception
            ' A file that cannot be read is rejected as an input file error.
            InnerException = ex.ToString
            SetErrorValues()
            Return False
        End Try

        Try
            If BatchData.BatchFileHeader IsNot Nothing AndAlso BatchData.BatchFileHeader.Count > 0 Then
                Try
                    ' A header date that cannot be converted is ignored, so the lookups run with
                    ' MessageDatetime as Nothing.
                    MessageDatetime = CType(BatchData.BatchFileHeader(0).MessageDatetime, DateTime)
                Catch
                    ' do nothing
                End Try
            End If

            errorList = New List(Of String)()

            ' An empty file counts as a successful run with nothing to process, and no response
            ' header is generated on this path.
            If BatchData.WICVendorOperationalActivationBatchFile.Rows.Count = 0 Then
                Me.BatchProcessError = DataConstants.EBTBatchFileError.No_Data_To_Process
                Me.IsSuccessful = True
                RecordCount = 0
                RejectedCount = 0
                Return True
            End If

            vendorEbtOpActivationTransaction = New List(Of VendorEBTOperationalActivation)()

            ' Both dictionaries are keyed by the file's vendor ID string, and Item1 of the stored
            ' tuple becomes the record's VendorID; the retired lookup is used only when the
            ' current one misses.
            Dim vendorDictionary = Vendor.GetVendorRedemptionDictionary(DataService, MessageDatetime, Nothing)
            Dim retiredVendorDictionary = Vendor.GetRetiredVendorDictionary(DataService, MessageDatetime)

            For Each transaction In BatchData.WICVendorOperationalActivationBatchFile
                Dim hasError As Boolean = False

                ' recordCount is the 1-based row position written as the rejection row number, so
                ' a failure on the third row is reported as row 3.
                recordCount += 1
                Dim op As New VendorEBTOperationalActivation
                With op
                    If Not String.IsNullOrWhiteSpace(transaction.VendorID) Then
                        If vendorDictionary.ContainsKey(transaction.VendorID) Then
                            Dim tuple = vendorDictionary(transaction.VendorID)

                            .VendorID = tuple.Item1
                        Else
                            If retiredVendorDictionary.ContainsKey(transaction.VendorID) Then
                                Dim tuple = retiredVendorDictionary(transaction.VendorID)

                                .VendorID = tuple.Item1
                            Else
                                ' Code 4038 marks a vendor ID that is found in neither dictionary,
                                ' and the same code is used when the ID is blank.
                                BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(recordCount, "4038")
                                errorList.Add(transaction.VendorID)
                                hasError = True
                            End If
                        End If
                    Else
                        BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(recordCount, "4038")
                        errorList.Add(transaction.VendorID)
                        hasError = True
                    End If

                    ' A code of 1 sets the vendor non-operational and 2 sets it operational; zero
                    ' is rejected with 7101, and any other nonzero code passes without setting
                    ' IsEBTOperational.
                    If transaction.VendorOperationalActivationCode <> 0 Then
                        If transaction.VendorOperationalActivationCode = 1 Then
                            .IsEBTOperational = False
                        ElseIf transaction.VendorOperationalActivationCode = 2 Then
                            .IsEBTOperational = True
                        End If
                    Else
                        BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(recordCount, "7101")
                        errorList.Add(transaction.VendorOperationalActivationCode.ToString)
                        hasError = True
                    End If

                    ' A blank start date is accepted and stored as Nothing, while text that is not
                    ' a date is rejected with 7102.
                    If Not String.IsNullOrEmpty(transaction.VendorOperationalActivationEffectiveStartDate) Then
                        If IsDate(transaction.VendorOperationalActivationEffectiveStartDate) Then
                            .ActivationDate = CType(transaction.VendorOperationalActivationEffectiveStartDate, Date)
                        Else
                            BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(recordCount, "7102")
                            errorList.Add(transaction.VendorOperationalActivationEffectiveStartDate)
                            hasError = True
                        End If
                    Else
                        .ActivationDate = Nothing
                    End If
                End With

                ' One row can add several rejection rows and error values, one per failed field,
                ' but it is kept only if none failed.
                If Not hasError Then
                    vendorEbtOpActivationTransaction.Add(op)
                End If
            Next

            ' When every row was rejected, the run fails and both counts are reset to zero.
            If vendorEbtOpActivationTransaction.Count = 0 Then
                BatchProcessError = DataConstants.EBTBatchFileError.No_Data_To_Process
                IsSuccessful = False
                RecordCount = 0
                RejectedCount = 0
                InnerException = "XML file contains unmatching data with tormevo database."
                GenerateHeaderRecord(m_MessageType)
                Return False
            End If

            ' The counts are added to rather than assigned, and RejectedCount counts rejection
            ' rows, so a row failing two checks counts twice.
            RecordCount += recordCount
            RejectedCount += BatchData.BatchConfirmationRejectedDetail.Count
            GenerateHeaderRecord(m_MessageType)

            ' All-or-nothing: one invalid row keeps the whole batch out of the database. In the
            ' result, Item1 reports success and Item2 carries the error text.
            If vendorEbtOpActivationTransaction.Count = BatchData.WICVendorOperationalActivationBatchFile.Rows.Count Then
                Dim result = VendorEBTOperationalActivation.WICVendorOperationalActivationTransaction(vendorEbtOpActivationTransaction)

                BatchData.WICVendorOperationalActivationBatchFile.Clear()
                If result.Item1 Then
                    IsSuccessful = True
                    Return True
                Else
                    BatchProcessError = DataConstants.EBTBatchFileError.Database_Error
                    IsSuccessful = False
                    InnerException = result.Item2
                    Return False
                End If
            Else
                BatchData.WICVendorOperationalActivationBatchFile.Clear()

                SetErrorValues()
                InnerException += " XML file was processed with errors. Check the Response Message file for the details."

                Dim errorListCount As Integer = 0

                ' Rejection rows and errorList entries are appended in the same order, so the nth
                ' rejection pairs with the nth value. For example, a bad vendor "X" on row 2 reads
                ' "Row 2 had error code 4038, the value in the file was 'X'".
                For Each rejectDetail As MIStoEBTBatchFile.BatchConfirmationRejectedDetailRow In BatchData.BatchConfirmationRejectedDetail
                    InnerException &= vbCrLf & " Row " & rejectDetail.OriginalRowCount & " had error code " & rejectDetail.FunctionReturnCode

                    If errorList.Count > errorListCount Then
                        InnerException &= ", the value in the file was '" & errorList(errorListCount) & "'"
                    End If
                    errorListCount += 1
                Next

                Return False
            End If

        Catch ex As Exception
            ' An unexpected failure rejects the whole file with a single 0098 rejection at row 1,
            ' and every row read so far is counted as both processed and rejected.
            BatchProcessError = DataConstants.EBTBatchFileGenericError.Unexpected_Error
            InnerException = ex.ToString
            BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(1, "0098")

            IsSuccessful = False
            RecordCount = recordCount
            RejectedCount = recordCount
            GenerateHeaderRecord(m_MessageType)
            Return False
        Finally
            Try
                ' Errors raised while clearing the header are ignored, so cleanup cannot replace
                ' the function's result.
                If gotError Then
                    BatchData.BatchFileHeader.Clear()
                End If
            Catch
                ' do nothing
            End Try
        End Try

    End Function

    Private Sub SetErrorValues()
        BatchProcessError = DataConstants.EBTBatchFileError.Input_File_Error
        IsSuccessful = False
    End Sub


End Class
