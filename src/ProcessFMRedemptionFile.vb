' Processes a farmers market redemption file line by line. The first line is a header, and each
' later line is parsed with the layout chosen by the banking provider setting. Each detail record
' is matched to a food instrument by serial number and run through a chain of reconciliation
' checks. It is then either saved as a reconciliation exception or marked redeemed, and a
' rejection row is also written when the record carries a rejection reason and the instrument
' exists. ProcessFile returns how many detail records it handled.
Imports System.IO
Imports System.Configuration


Public Class ProcessFMRedemptionFile
    Public RDS As IRedemptionDataService
    Public DS As IDataService

    ''' <summary>
    ''' The same service object backs both RDS, used for reconciliation exceptions, and DS, used to
    ''' build the FoodContext for rejections.
    ''' </summary>
    Public Sub New(ByRef redemptionService As IRedemptionDataService)
        RDS = redemptionService
        DS = redemptionService


    End Sub
    ''' <summary>
    ''' Reads the file from the upload directory combined with the output directory of FTP
    ''' configuration 1. The loop stops at the first blank line, and after each record it reads
    ''' ahead: a line that turns out to be the last in the file is kept as the trailer and is not
    ''' parsed. Example: header, three details and trailer returns 3, while header, D1 and D2 with
    ''' no trailer parses only D1 and returns 1.
    ''' </summary>
    Public Function ProcessFile(ByVal _FarmersMarketRedemptionFileName As String) As Integer
        Dim FmrpHeaderRecord As String = String.Empty
        Dim FmrpTrailerRecord As String = String.Empty
        Dim Index As Integer = 0


        Dim UploadDirectory As String = ConfigurationManager.AppSettings("UploadedDirectory")
        Dim dropConfig As Tormevo.Model.FtpConfig = DataServicesFactory.GetCommonDataservice().GetFtpConfig(1)

        Using FileReader As New StreamReader(Path.Combine(UploadDirectory, dropConfig.OutputDirectory, _FarmersMarketRedemptionFileName))

            Select Case Tormevo.Model.SystemConfiguration.Current.BankingProvider
                Case 2
                    ' Concatenating with String.Empty turns the Nothing that ReadLine returns at
                    ' end of file into an empty string, so Trim does not fail.
                    FmrpHeaderRecord = String.Concat(String.Empty, FileReader.ReadLine()).Trim()
                Case Else
                    FmrpHeaderRecord = String.Concat(String.Empty, FileReader.ReadLine()).Trim()
            End Select

            Dim line As String = String.Concat(String.Empty, FileReader.ReadLine()).Trim()

            Do While System.String.IsNullOrEmpty(line) = False

                Dim Parser As New FMFIRedemptionParser(line)
                Select Case Tormevo.Model.SystemConfiguration.Current.BankingProvider
                    Case 2
                        Parser.Parse(FMFIRedemptionParser.ParseType.SolutranExisting)
                    Case Else
                        Parser.Parse(FMFIRedemptionParser.ParseType.ECD029)
                End Select
                If Parser.RecordType = FMFIRedemptionParser.RecordTypeEnum.Detail Then
                    Dim partialException = Parser.GetPartialReconciliationException()
                    Dim _RedeemedFMFI As FarmersMarketFoodInstrument = Nothing

                    ' Only a positive serial triggers a lookup. Otherwise _RedeemedFMFI stays
                    ' Nothing, and the checks save an unknown-serial exception.
                    Select Case partialException.NewestSerialNumber
                        Case Is > 0 '(can not redeem unknown available FoodInstrument
                            _RedeemedFMFI = DataServicesFactory.GetFoodDataService.GetFarmersMarketFoodInstrumentBySerialNumber(partialException.NewestSerialNumber)
                    End Select

                    ' Runs before the rejection step. The rejection is written whichever check
                    ' ended the chain.
                    CheckForReconciliationExceptionAndRedeem(partialException, _RedeemedFMFI)
                    If _RedeemedFMFI IsNot Nothing AndAlso _RedeemedFMFI.ID > 0 Then
                        ' A reason of Nothing, from a matching ID 2, counts as 0 and writes no
                        ' rejection.
                        Dim _RejectedId As Integer = If(partialException.FMRejectedReasonID.HasValue, partialException.FMRejectedReasonID.Value, 0)
                        If _RejectedId > 0 Then
                            WriteRejectionIfPossible(partialException, _RedeemedFMFI, _RejectedId)
                        End If

                    End If
                    ' Counts every detail record, whether it ended in an exception or a
                    ' redemption.
                    Index += 1
                End If

                line = String.Concat(String.Empty, FileReader.ReadLine()).Trim()
                If FileReader.Peek() = -1 Then
                    FmrpTrailerRecord = line
                    Exit Do
                End If
            Loop

        End Using
        Return Index

    End Function

    ''' <summary>
    ''' Runs the checks in order, and the first one that saves an exception ends processing of the
    ''' record. Only a record that passes all four is redeemed and has its open exceptions
    ''' completed. The unknown-serial check must stay first, because the later checks read
    ''' properties of the instrument and would fail on Nothing.
    ''' </summary>
    Private Sub CheckForReconciliationExceptionAndRedeem(ByVal FMFIReconciliationException As FarmersMarketFoodInstrumentReconciliationException, ByVal _RedeemedFMFI As FarmersMarketFoodInstrument)
        If CheckFor_UnknownFISerialNumber(FMFIReconciliationException, _RedeemedFMFI) Then Return
        If CheckFor_UnknownVendorID(FMFIReconciliationException, _RedeemedFMFI) Then Return
        If CheckFor_PaidWithoutIssuance(FMFIReconciliationException, _RedeemedFMFI) Then Return
        If CheckFor_DuplicateRedemption(FMFIReconciliationException, _RedeemedFMFI) Then Return
        MarkFmfiAsRedeemed(FMFIReconciliationException, _RedeemedFMFI)
        ClearExceptions(FMFIReconciliationException, _RedeemedFMFI)


    End Sub
    Private Sub UpdatePaidAndPresentedAmountsInFI(ByVal FMFIReconciliationException As FarmersMarketFoodInstrumentReconciliationException, ByRef _RedeemedFMFI As FarmersMarketFoodInstrument)
        Dim Dr As FarmersMarketFoodInstrumentRejection = FarmersMarketFoodInstrumentRejection.FarmersMarketFoodInstrumentRejectionBySerialNumber(FMFIReconciliationException.PresentedSerialNumberAsDecimal)

        If (Dr Is Nothing) OrElse (Dr.ID = 0) Then


            _RedeemedFMFI.PaidAmount = Decimal.Zero
            _RedeemedFMFI.PresentmentAmount = FMFIReconciliationException.PaidAmount
        Else
            _RedeemedFMFI.PaidAmount = FMFIReconciliationException.PaidAmount

        End If

        DataServicesFactory.GetFoodDataService().SaveorUpdateFarmersMarketFoodInstrument(_RedeemedFMFI)

    End Sub

    ''' <summary>
    ''' Records the rejection against the instrument, dated with the exception's PaidDate, which the
    ''' parser took from the record's processed date.
    ''' </summary>
    Private Sub WriteRejectionIfPossible(ByRef exception As FarmersMarketFoodInstrumentReconciliationException, ByRef _RedeemedFMFI As FarmersMarketFoodInstrument, ByVal _RejectedReasonId As Integer)

        Dim _Rejection = New FarmersMarketFoodInstrumentRejection() With
            {
                .FarmersMarketFoodInstrumentID = _RedeemedFMFI.ID,
                .FMRejectedReasonID = _RejectedReasonId,
                .RejectedDate = exception.PaidDate,
                .SerialNumber = exception.PresentedSerialNumberAsDecimal
            }
        AddorUpdateFarmersMarketFoodInstrumentRejection(_Rejection)
    End Sub

    ''' <summary>
    ''' Each call opens its own FoodContext and saves at once. A rejection with a positive ID is
    ''' updated in place; any other is inserted.
    ''' </summary>
    Public Function AddorUpdateFarmersMarketFoodInstrumentRejection(ByVal rejection As FarmersMarketFoodInstrumentRejection) As FarmersMarketFoodInstrumentRejection

        Using ctx As New FoodContext(DS)
            If rejection.ID > 0 Then
                ctx.FarmersMarketFoodInstrumentRejections.AttachAsModified(rejection)
            Else
                ctx.FarmersMarketFoodInstrumentRejections.AddObject(rejection)
            End If
            DirectCast(ctx, ContextBase).SaveChanges()
        End Using
        Return rejection
    End Function
    ''' <summary>
    ''' A missing instrument is saved as a new exception of type 1, with ID reset to 0 so it
    ''' inserts. When the instrument is found, the exception is linked to its ID, and the later
    ''' checks carry that link into any exception they save.
    ''' </summary>
    Private Function CheckFor_UnknownFISerialNumber(ByVal exception As FarmersMarketFoodInstrumentReconciliationException, ByVal _RedeemedFMFI As FarmersMarketFoodInstrument) As Boolean

        If _RedeemedFMFI Is Nothing Then

            exception.ID = 0
            exception.ExceptionDate = Tormevo.Model.TormevoDate.Today.Date
            exception.FIReconciliationExceptionID = 1
            RDS.AddorUpdateFarmersMarketFoodInstrumentReconciliationException(exception)

            Return True
        Else
            exception.FarmersMarketFoodInstrumentID = _RedeemedFMFI.ID
            Return False
        End If
    End Function
    ''' <summary>
    ''' Looks up the vendor for the stamp text in the WIC ID history. On a match the instrument gets
    ''' that vendor and is saved at once, even if a later check stops the record. With no match, or
    ''' a vendor ID of 0, a type 2 exception is saved.
    ''' </summary>
    Private Function CheckFor_UnknownVendorID(ByVal exception As FarmersMarketFoodInstrumentReconciliationException, ByVal foodInstrument As FarmersMarketFoodInstrument) As Boolean
        Dim vendorWICIDText As String = exception.PresentedVendorWicId

        Dim fmVendorWicIdHistory As FarmersMarketVendorWICIdHistory
        fmVendorWicIdHistory = DataServicesFactory.GetVendorDataservice().GetFarmersMarketVendorWICIdHistorybyWICId(vendorWICIDText)

        If (fmVendorWicIdHistory IsNot Nothing) AndAlso (fmVendorWicIdHistory.FarmersMarketVendorID > 0) Then
            foodInstrument.FarmersMarketVendorID = fmVendorWicIdHistory.FarmersMarketVendorID
            DataServicesFactory.GetFoodDataService().SaveorUpdateFarmersMarketFoodInstrument(foodInstrument)
            Return False
        End If

        exception.ID = 0
        exception.ExceptionDate = Tormevo.Model.TormevoDate.Today.Date
        exception.FIReconciliationExceptionID = 2
        RDS.AddorUpdateFarmersMarketFoodInstrumentReconciliationException(exception)
        Return True
    End Function
    ''' <summary>
    ''' A paid record for an instrument still Printing or Pending is saved as a type 5 exception.
    ''' Records with a zero paid amount, such as rejected ones, never match.
    ''' </summary>
    Private Function CheckFor_PaidWithoutIssuance(ByVal exception As FarmersMarketFoodInstrumentReconciliationException, ByVal foodInstrument As FarmersMarketFoodInstrument) As Boolean


        If (exception.PaidAmount > Decimal.Zero) AndAlso (foodInstrument.FICreationStatusID = Lookup.FICreationStatusEnum.Printing Or foodInstrument.FICreationStatusID = Lookup.FICreationStatusEnum.Pending) Then
            exception.ID = 0
            exception.ExceptionDate = Tormevo.Model.TormevoDate.Today.Date
            exception.IsCompleted = False
            exception.FIReconciliationExceptionID = 5
            RDS.AddorUpdateFarmersMarketFoodInstrumentReconciliationException(exception)
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Type 3 is raised only when both the incoming record and the instrument already show a
    ''' positive paid amount. A rejected record, or an instrument redeemed with zero paid, passes
    ''' through.
    ''' </summary>
    Private Function CheckFor_DuplicateRedemption(ByVal exception As FarmersMarketFoodInstrumentReconciliationException, ByVal foodInstrument As FarmersMarketFoodInstrument) As Boolean

        ' Statuses 6, 7 and 8 are what MarkFmfiAsRedeemed sets for a payment; a prior paid amount
        ' with any of those statuses raises a duplicate.
        If (exception.PaidAmount > Decimal.Zero) AndAlso ((foodInstrument.FICreationStatusID = Lookup.FICreationStatusEnum.Redeemed Or foodInstrument.FICreationStatusID = Lookup.FICreationStatusEnum.RedeemedAfterLDTS Or foodInstrument.FICreationStatusID = Lookup.FICreationStatusEnum.RedeemedAfterExpiration) AndAlso (foodInstrument.PaidAmount > Decimal.Zero)) Then
            exception.ID = 0
            exception.ExceptionDate = Tormevo.Model.TormevoDate.Today.Date
            exception.IsCompleted = False
            exception.FIReconciliationExceptionID = 3
            RDS.AddorUpdateFarmersMarketFoodInstrumentReconciliationException(exception)
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' When the instrument already has a presentment amount, only paid amount and date are updated,
    ''' and only for a record with no rejection reason. Otherwise presentment, paid amount and paid
    ''' date are copied from the record. StatusatRedemption keeps the status from before it is
    ''' overwritten below.
    ''' </summary>
    Private Sub MarkFmfiAsRedeemed(ByVal exception As FarmersMarketFoodInstrumentReconciliationException, ByVal FMFI As FarmersMarketFoodInstrument)
        If FMFI.PresentmentAmount > 0 Then 'and exception doesn't contains a rejection
            If Not exception.FMRejectedReasonID.HasValue Then
                FMFI.PaidAmount = exception.PaidAmount
                FMFI.PaidDate = exception.PaidDate
            Else
                'do not overwrite the existing FMFI.PaidAmount, FMFI.PaidDate we can pad for the rejected serial number

            End If
        Else
            ' We should not be allowing to come here with out presentment amount option....
            FMFI.PresentmentAmount = exception.PresentmentAmount
            FMFI.PaidAmount = exception.PaidAmount
            FMFI.PaidDate = exception.PaidDate
            FMFI.StatusatRedemption = FMFI.FICreationStatusID
        End If

        ' The status comes from whichever paid date is now on the instrument, which may be the
        ' older one if it was not overwritten. Example: with last use on day 10 and expiration on
        ' day 20, day 10 gives Redeemed, day 15 RedeemedAfterLDTS and day 21
        ' RedeemedAfterExpiration.
        If FMFI.PaidDate > FMFI.ExpirationDate Then
            FMFI.FICreationStatusID = Lookup.FICreationStatusEnum.RedeemedAfterExpiration
        ElseIf FMFI.PaidDate > FMFI.LastUseDate AndAlso FMFI.PaidDate <= FMFI.ExpirationDate Then
            FMFI.FICreationStatusID = Lookup.FICreationStatusEnum.RedeemedAfterLDTS
        Else
            FMFI.FICreationStatusID = Lookup.FICreationStatusEnum.Redeemed
        End If

        DataServicesFactory.GetFoodDataService().SaveorUpdateFarmersMarketFoodInstrument(FMFI)
    End Sub
    ''' <summary>
    ''' Runs only after a successful redemption. It marks every exception stored under the
    ''' instrument's serial number as completed, including any raised on earlier runs.
    ''' </summary>
    Private Sub ClearExceptions(ByVal exception As FarmersMarketFoodInstrumentReconciliationException, ByVal foodInstrument As FarmersMarketFoodInstrument)

        Dim exceptions = RDS.GetFarmersMarketFoodInstrumentReconciliationExceptionsBySerialNumber(foodInstrument.SerialNumber)

        For Each e In exceptions
            e.IsCompleted = True
            RDS.AddorUpdateFarmersMarketFoodInstrumentReconciliationException(e)
        Next


    End Sub
    Private Sub CheckforExistingFarmersMarketReconciliationExceptionwithSameReasonsandUpdateStatusFlag(ByVal exception As FarmersMarketFoodInstrumentReconciliationException)
        Dim exceptions = RDS.GetFarmersMarketFoodInstrumentReconciliationExceptionsbySerialNumberandFIReconciliationExceptionId(exception.PresentedSerialNumber, exception.FIReconciliationExceptionID)

        For Each e In exceptions
            e.IsCompleted = True
            RDS.AddorUpdateFarmersMarketFoodInstrumentReconciliationException(e)
        Next


    End Sub

End Class
