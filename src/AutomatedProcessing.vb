' Runs one pass of scheduled background jobs. ExecuteAutomatedProcessing loads the automated
' processing tasks and skips any that are disabled or not due. For each remaining task it picks a
' job body, either from GetAutomatedProcessDelegate or from the Select Case of built-in job
' methods. ExecuteAutomatedProcessingTask stamps and saves the task's last execution time, sets
' ProcessId, then runs the body inline or hands it to StartAsynchronousTasks.
' InvokeAutomatedProcessingTask surrounds the body with start, success and failure log entries
' that report elapsed time and free memory. Each job method chains data service calls and reduces
' their outcomes to one Boolean.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Tormevo.Utilities



Partial Public Class AutomatedProcessing
    Inherits ModelBase
    ''' <summary>
    ''' Receives the task name, the message text and the entry type. It stays Nothing when the
    ''' parameterless constructor is used, and then LogProcessingTask writes nothing.
    ''' </summary>
    Private Log As Action(Of String, String, EventLogEntryType)
    Public sub New()
    End Sub
    Public Sub New(logEvent As Action(Of String, String, EventLogEntryType))
        Log = logEvent
    End Sub
    ''' <summary>
    ''' Holds the ID of the task most recently passed to ExecuteAutomatedProcessingTask, so on this
    ''' instance it changes as the loop advances.
    ''' </summary>
    Public Property ProcessId As Integer

#Region "Process An Automated Processing Task"

    ''' <summary>
    ''' Returns False if any task run inline reports failure. Skipped tasks, tasks whose extra day
    ''' check fails, and background tasks never make it False. The current time is read once, so
    ''' every task in the pass is checked against the same moment and stamped with it.
    ''' </summary>
    Public Function ExecuteAutomatedProcessing() As Boolean
        Dim currDateTime As DateTime = TormevoDateTime.Now
        Dim blnSuccessful As Boolean = True
        ' Tasks are handled in the order this call returns them. An inline task finishes before
        ' the next task is looked at.
        For Each process As AutomatedProcessingTask In AutomatedProcessingTask.GetAllAutomatedProcessingTasks()
            If Not process.IsEnabled Then
                Continue For
            End If
            If Not process.IsScheduled(currDateTime) Then
                Continue For
            End If
            'check for customized classes
            Dim customProcess = CType(process.AutomatedProcessingTypeID, AutomatedProcessingType)
            ' Types with a delegate are handled here and skipped past the Select Case below. A
            ' type listed in both places only ever runs its delegate. A background task takes its
            ' delegate from its own instance, so the ProcessId it reads is not that of a later task.
            Dim pDelegate = If(process.IsMultithreadingUtilized, New AutomatedProcessing(Log) With {.ProcessId = process.ID}, Me).GetAutomatedProcessDelegate(customProcess)
            ' Nothing means the type has no custom delegate, so control falls through to the
            ' Select Case.
            If pDelegate IsNot Nothing Then
                ' The lambda adapts the ExecuteTaskDelegate to the Func(Of Boolean) that
                ' ExecuteAutomatedProcessingTask expects.
                If Not ExecuteAutomatedProcessingTask(process, currDateTime, Function() pDelegate()) Then
                    blnSuccessful = False
                End If
                Continue For
            End If
            'run old school static classes
            Select Case CType(process.AutomatedProcessingTypeID, AutomatedProcessingType)
                Case AutomatedProcessingType.ClinicEOD
                    If Not ExecuteAutomatedProcessingTask(process, currDateTime, AddressOf ExecuteClinicEndOfDayProcessing) Then
                        blnSuccessful = False
                    End If
                Case AutomatedProcessingType.Redemption
                    If Not ExecuteAutomatedProcessingTask(process, currDateTime, AddressOf ExecuteRedemptionProcessing) Then
                        blnSuccessful = False
                    End If
                Case AutomatedProcessingType.VendorEOD
                    If Not ExecuteAutomatedProcessingTask(process, currDateTime, AddressOf ExecuteVendorProcessing) Then
                        blnSuccessful = False
                    End If
                Case AutomatedProcessingType.WicMaroDualParticipation
                    ' Runs only on day 1 of January or July. On any other day the task is left
                    ' untouched, so its LastExecutionDate is not updated and nothing is logged,
                    ' even when IsScheduled returned True.
                    If TormevoDate.Day = 1 AndAlso ((TormevoDate.Month = 1) OrElse (TormevoDate.Month = 7)) Then
                        If Not ExecuteAutomatedProcessingTask(process, currDateTime, AddressOf ExecuteWicMaroDualParticipationListProcessing) Then
                            blnSuccessful = False
                        End If
                    End If
                Case AutomatedProcessingType.FamilyWorkFlowEOD
                    If Not ExecuteAutomatedProcessingTask(process, currDateTime, AddressOf ExecuteFamilyWorkFlowEndofDayProcessing) Then
                        blnSuccessful = False
                    End If
                Case AutomatedProcessingType.EnvironmentalHealthLab
                    ' Runs only when today's day of week matches the configured execution day. On
                    ' other days the task is skipped without being stamped or logged.
                    If TormevoDate.DayOfWeek = SystemConfiguration.Current.EnvironmentalHealthLabExecutionDay Then
                        If Not ExecuteAutomatedProcessingTask(process, currDateTime, AddressOf ExecuteEnvironmentalHealthLabExtractProcessing) Then
                            blnSuccessful = False
                        End If
                    End If
                Case AutomatedProcessingType.CAPOrderProcessing
                    If Not ExecuteAutomatedProcessingTask(process, currDateTime, AddressOf ExecuteCAPOrderProcessing) Then
                        blnSuccessful = False
                    End If

                Case AutomatedProcessingType.EBT
                    If Not ExecuteAutomatedProcessingTask(process, currDateTime, AddressOf ExecuteEBTEODProcessing) Then
                        blnSuccessful = False
                    End If

                Case AutomatedProcessingType.ProcessABIQueue
                    If Not ExecuteAutomatedProcessingTask(process, currDateTime, AddressOf ProcessABI) Then
                        blnSuccessful = False
                    End If

                Case AutomatedProcessingType.EBTFailures
                    If Not ExecuteAutomatedProcessingTask(process, currDateTime, AddressOf ExecuteEBTFailuresProcessing) Then
                        blnSuccessful = False
                    End If
                Case AutomatedProcessingType.WIRMAidtoCounties
                    If Not ExecuteAutomatedProcessingTask(process, currDateTime, AddressOf ExecuteProcessAidtoCountiesFile) Then
                        blnSuccessful = False
                    End If
                Case AutomatedProcessingType.AutoSMS
                    If Not ExecuteAutomatedProcessingTask(process, currDateTime, AddressOf ExecuteProcessSMSCommunicationBatch) Then
                        blnSuccessful = False
                    End If
                Case Else
                    ' A type with no built-in handler runs only if the task names a batch group,
                    ' which is then restarted. Without a group, the task is silently ignored: it
                    ' is neither stamped nor logged.
                    If process.ctBatchGroupID.HasValue Then
                        If Not ExecuteAutomatedProcessingTask(process, currDateTime, Function() BatchProcessGroup.RestartProcess(CType(process.ctBatchGroupID.Value, Lookup.BatchGroups))) Then
                            blnSuccessful = False
                        End If
                    End If
            End Select
        Next
        Return blnSuccessful
    End Function


    ''' <summary>
    ''' Returns the job's result for an inline task. For a background task it returns True at once,
    ''' without waiting for the job.
    ''' </summary>
    Private Function ExecuteAutomatedProcessingTask(process As AutomatedProcessingTask, executionTime As DateTime, performTask As Func(Of Boolean)) As Boolean
        ' The execution time is saved before the job runs, so the stamp is stored whether the job
        ' later succeeds, fails or is still running in the background.
        process.LastExecutionDate = executionTime
        process.Save()
        ' GenerateAndUploadRebateFile reads ProcessId to find its formula supplier, so it must
        ' be set before performTask is invoked. A background task reads the ProcessId of its
        ' own instance instead, as this one changes with the next task.
        ProcessId = process.ID
        If process.IsMultithreadingUtilized Then
            ' InvokeAutomatedProcessingTask's result is discarded inside this Sub lambda. A
            ' background job's failure therefore shows only in the log and never in
            ' ExecuteAutomatedProcessing's result.
            StartAsynchronousTasks(New Action() {Sub() InvokeAutomatedProcessingTask(process, performTask)})
            Return True
        End If
        Return InvokeAutomatedProcessingTask(process, performTask)
    End Function

    ''' <summary>
    ''' The start entry is written before the stopwatch starts, so the reported elapsed time covers
    ''' only performTask. An exception from performTask passes straight out of this method, and no
    ''' completion or failure entry is written for it.
    ''' </summary>
    Private Function InvokeAutomatedProcessingTask(process As AutomatedProcessingTask, performTask As Func(Of Boolean)) As Boolean
        LogProcessingTask(process, "Process has started.", EventLogEntryType.Information, Nothing)
        Dim stopwatch = New Stopwatch
        stopwatch.Start()
        If performTask.Invoke Then
            stopwatch.Stop()
            LogProcessingTask(process, "Process has completed successfully.", EventLogEntryType.Information, stopwatch)
            Return True
        End If
        stopwatch.Stop()
        LogProcessingTask(process, "Process has failed.", EventLogEntryType.Error, stopwatch)
        Return False
    End Function

    ''' <summary>
    ''' A Nothing stopWatch marks the start entry, for which GetDuration reports the clock time
    ''' instead of a duration.
    ''' </summary>
    Private Sub LogProcessingTask(process As AutomatedProcessingTask, formatMessage As String, EventType As EventLogEntryType, stopWatch As Stopwatch)
        If Log Is Nothing Then
            Exit Sub
        End If
        ' The enum name of the processing type is the default log source. For a task with a batch
        ' group it is replaced by the batch group's enum name, so the Case Else entries are
        ' identified by their group.
        Dim taskName = [Enum].GetName(GetType(AutomatedProcessingType), process.AutomatedProcessingTypeID)
        If process.ctBatchGroupID.HasValue Then
            taskName = [Enum].GetName(GetType(Lookup.BatchGroups), process.ctBatchGroupID.Value)
        End If
        ' The three messages passed in have no {0} placeholder, so formatting leaves the text
        ' unchanged. The task name appears only as the first argument given to Log.
        Dim message = String.Format(formatMessage, taskName)
        ' Each extra detail starts with a carriage return, so it appears on its own line in the
        ' entry.
        message += GetDuration(stopWatch)
        message += GetAvailablePhysicalMemory()
        Log.Invoke(taskName, message, EventType)
    End Sub

    Private Function GetDuration(stopWatch As Stopwatch) As String
        If stopWatch Is Nothing Then
            ' Example: a start entry ends with a line like "Started Time: 03/07/2024 09:05:02.117
            ' PM", a 12-hour time to the millisecond.
            Return ControlChars.Cr & String.Format("Started Time: {0:MM/dd/yyyy hh:mm:ss.fff tt}", TormevoDateTime.Now)
        Else
            Dim ts = stopWatch.Elapsed
            ' The "c" format gives [d.]hh:mm:ss[.fffffff], so a run of 65.5 seconds shows as
            ' 00:01:05.5000000.
            Return ControlChars.Cr & String.Format("Elapsed Time: {0:c}", ts)
        End If
    End Function

    ''' <summary>
    ''' Picks the largest unit that keeps the value at or above 1, using 1024 steps. For example,
    ''' 524,288,000 bytes is below 1,073,741,824, so it is shown as "500 MB". A value of
    ''' 3,221,225,472 bytes is shown as "3 GB". All the thresholds fit in Integer, and the highest
    ''' is 1024 cubed, 1,073,741,824.
    ''' </summary>
    Private Function GetAvailablePhysicalMemory() As String
        Dim mem As Double = My.Computer.Info.AvailablePhysicalMemory
        If mem < (1024) Then
            Return ControlChars.Cr & String.Format("Available Memory: {0:#,##0} Bytes", mem)
        ElseIf mem < (1024 * 1024) Then
            Return ControlChars.Cr & String.Format("Available Memory: {0:#,##0.###} KB", mem / 1024)
        ElseIf mem < (1024 * 1024 * 1024) Then
            Return ControlChars.Cr & String.Format("Available Memory: {0:#,##0.###} MB", mem / (1024 * 1024))
        Else
            Return ControlChars.Cr & String.Format("Available Memory: {0:#,##0.###} GB", mem / (1024 * 1024 * 1024))
        End If
    End Function


#End Region

#Region "Process Redemption Import Files"

    'process common redemption issue
    Private Function ExecuteRedemptionProcessing() As Boolean
        ' Each step runs even if an earlier one failed, and any failing step makes the result
        ' False. Exceptions are not caught here.
        Dim res As Boolean = True
        Dim blnResult As Boolean
        ' The seven price, vendor, issuance and reconciliation steps run only when the system is
        ' not fully EBT. The farmers market steps below run in every configuration.
        If Not SystemConfiguration.Current.IsFullyEBT Then
            blnResult = DataServicesFactory.GetRedemptionDataService.ProcessFITypeCalculation
            If Not blnResult Then
                res = False
            End If

            blnResult = NTERule.CalculateNte()
            If Not blnResult Then
                res = False
            End If

            blnResult = DataServicesFactory.GetRedemptionDataService.ProcessPriceFile
            If Not blnResult Then
                res = False
            End If
            blnResult = DataServicesFactory.GetRedemptionDataService.ProcessVendorFile
            If Not blnResult Then
                res = False
            End If
            blnResult = DataServicesFactory.GetRedemptionDataService.ProcessIssuanceFile
            If Not blnResult Then
                res = False
            End If
            ' Restarts the redemption file batch group after the price, vendor and issuance files
            ' have been processed.
            blnResult = BatchProcessGroup.RestartProcess(Tormevo.Model.Lookup.BatchGroups.RedemptionFile)
            If Not blnResult Then
                res = False
            End If

            blnResult = DataServicesFactory.GetRedemptionDataService().ReprocessFIReconciliationExceptions()
            If Not blnResult Then
                res = False
            End If

        End If
        
        
        ' These three farmers market steps run in every configuration, after the EBT-dependent
        ' block when that block runs.
        blnResult = DataServicesFactory.GetRedemptionDataService.ProcessFarmersMarketIssuanceFile
        If Not blnResult Then
            res = False
        End If

        blnResult = DataServicesFactory.GetRedemptionDataService.ProcessFarmersMarketRedemptionFile
        If Not blnResult Then
            res = False
        End If
        blnResult = DataServicesFactory.GetRedemptionDataService.ProcessFarmersMarketVendorFile
        If Not blnResult Then
            res = False
        End If
        Return res
    End Function


#End Region

#Region "Process Vendor End of Day"

    ''' <summary>
    ''' Each call has its own Try, so an exception in one step does not stop the later steps. The
    ''' first four steps can make the result False only by throwing. The last two can also make it
    ''' False by returning False.
    ''' </summary>
    Private Function ExecuteVendorProcessing() As Boolean
        Dim blnSuccessful = True
        Try
            DataServicesFactory.GetVendorDataservice.VendorBatch_UpdateHighRisk(Nothing)
        Catch
            blnSuccessful = False
        End Try
        Try
            DataServicesFactory.GetCommonDataservice().VendorBatch_UpdateReminderAlertTasks()
        Catch
            blnSuccessful = False
        End Try
        Try
            DataServicesFactory.GetVendorDataservice.VendorBatch_MonitoringVisitRoutineNotification()
        Catch ex As Exception
            blnSuccessful = False
        End Try
        Try
            DataServicesFactory.GetVendorDataservice.UpdateGeographicAreaParticipantsToVendors()
        Catch ex As Exception
            blnSuccessful = False
        End Try

        Try

            If Not DataServicesFactory.GetVendorDataservice.VendorBatch_UpdateVendorStatus(Nothing) Then
                blnSuccessful = False
            End If
        Catch ex As Exception
            blnSuccessful = False
        End Try

        Try

            If Not DataServicesFactory.GetVendorDataservice.VendorBatch_SystemAlert(Nothing) Then
                blnSuccessful = False
            End If

        Catch ex As Exception
            blnSuccessful = False
        End Try


        Return blnSuccessful
    End Function

#End Region

#Region "Process Clinic End of Day"

    ''' <summary>
    ''' Staff training records are updated even if certification batch processing failed.
    ''' </summary>
    Private Function ExecuteClinicEndOfDayProcessing() As Boolean
        Dim blnSuccessful As Boolean = True

        Dim blnResult = DataServicesFactory.GetCertificationDataService().ProcessCertificationBatch()
        If Not blnResult Then
            blnSuccessful = False
        End If

        blnResult = DataServicesFactory.GetSecurityDataservice.UpdateStaffTrainingRecords()
        If Not blnResult Then
            blnSuccessful = False
        End If

        Return blnSuccessful
    End Function

#End Region

    ''' <summary>
    ''' Passes the security data service's result straight through.
    ''' </summary>
    Public Function ExecuteFamilyWorkFlowEndofDayProcessing() As Boolean
        Dim blnSuccessful As Boolean = True


        Dim blnResult = DataServicesFactory.GetSecurityDataservice.ExecuteFamilyWorkFlowEndofDayProcessing() 
        If Not blnResult Then
            blnSuccessful = False
        End If

        Return blnSuccessful
    End Function

    Private Function ExecuteEnvironmentalHealthLabExtractProcessing() As Boolean
        Dim blnSuccessful As Boolean = True
        Dim blnResult = DataServicesFactory.GetCertificationDataService().GetEnvironmentalHealthExtract
        If Not blnResult Then
            blnSuccessful = False
        End If

        Return blnSuccessful
    End Function

    Private Function ExecuteCAPOrderProcessing() As Boolean
        Dim blnSuccessful As Boolean = True

        Dim blnResult = DataServicesFactory.GetInventoryDataservice().PerformCAPOrderFTPTransfer()
        If Not blnResult Then
            blnSuccessful = False
        End If

        Return blnSuccessful
    End Function

    ''' <summary>
    ''' Reached only through GetAutomatedProcessDelegate for the Finance type. All five finance
    ''' steps run in this order whatever the earlier results were.
    ''' </summary>
    Private Function ExecuteFinanceProcessing() As Boolean
        Dim blnSuccessful = True

        Dim blnResult As Boolean
        'execute background process to reprocess any unallocated transactions
        blnResult = DataServicesFactory.GetFinanceDataService.ReprocessUnallocatedTransactions()
        If Not blnResult Then
            blnSuccessful = False
        End If

        'generate rebate invoice items
        blnResult = DataServicesFactory.GetFinanceDataService.GenerateAndUpdateRebateInvoiceDetail()
        If Not blnResult Then
            blnSuccessful = False
        End If

        'calculate food instrument redemption probabilities
        blnResult = DataServicesFactory.GetFinanceDataService.CalculateFoodInstrumentRedemptionProbabilities()
        If Not blnResult Then
            blnSuccessful = False
        End If

        'process finance external transactions
        blnResult = DataServicesFactory.GetFinanceDataService.ProcessFinanceTransactionFile()
        If Not blnResult Then
            blnSuccessful = False
        End If

        'Generate and Update GADLOC Data
        blnResult = DataServicesFactory.GetFinanceDataService.GenerateandUpdateGADLOCData
        If Not blnResult Then
            blnSuccessful = False
        End If

        Return blnSuccessful

    End Function

    ''' <summary>
    ''' Generates the five EBT batch files, then runs the four EBT batch groups in a fixed order.
    ''' None of these nine steps affects the result. Only the two reconciliations can make it False,
    ''' and an exception from any step ends the method.
    ''' </summary>
    Private Function ExecuteEBTEODProcessing() As Boolean
        Dim blnSuccessful = True
        Dim blnResult As Boolean

        Dim wC As EbtBatchFileProcessor = New WICCorporationBatchFileProcessor()
        wC.GenerateFile()

        Dim wv As EbtBatchFileProcessor = New WICVendorBatchFileProcessor()
        wv.GenerateFile()

        Dim fcs As EbtBatchFileProcessor = New FoodCategorySubcategoryBatchFileProcessor()
        fcs.GenerateFile()

        Dim upn As EbtBatchFileProcessor = New UpcPluNteBatchFileProcessor()
        upn.GenerateFile()

        Dim ach As EbtBatchFileProcessor = New RequestACHPaymentBatchFileProcessor()
        ach.GenerateFile()

        DataServicesFactory.GetRedemptionDataService.EBTBatchProcess(Tormevo.Model.Lookup.BatchGroups.EbtSchemeFile)
        DataServicesFactory.GetRedemptionDataService.EBTBatchProcess(Tormevo.Model.Lookup.BatchGroups.EbtParticipantAccountFile)
        DataServicesFactory.GetRedemptionDataService.EBTBatchProcess(Tormevo.Model.Lookup.BatchGroups.EbtInstrumentFile)
        DataServicesFactory.GetRedemptionDataService.EBTBatchProcess(Tormevo.Model.Lookup.BatchGroups.EbtParticipantSchemeXrefFile)

        'Reconcile EBT Benefit Activity
        blnResult = DataServicesFactory.GetFoodDataService().ReconcileEBTBenefitActivity()
        If Not blnResult Then
            blnSuccessful = False
        End If

        blnResult = DataServicesFactory.GetFoodDataService().ReconcileEBTRedemptions()
        If Not blnResult Then
            blnSuccessful = False
        End If

        Return blnSuccessful
    End Function

    Private Function ExecuteEBTFailuresProcessing() As Boolean
        Dim blnSuccessful = True
        Dim blnResult = DataServicesFactory.GetFoodDataService().ReprocessEbtFailures()
        If Not blnResult Then
            blnSuccessful = False
        End If
        Return blnSuccessful
    End Function

    Private Function ProcessABI() As Boolean
        Dim blnSuccessful = True
        Dim blnResult = DataServicesFactory.GetFoodDataService().AutoBenefitsProcess()
        If Not blnResult Then
            blnSuccessful = False
        End If
        Return blnSuccessful
    End Function

    Private Function ExecuteWicMaroDualParticipationListProcessing() As Boolean
        Dim blnSuccessful As Boolean = True

        Dim blnResult = DataServicesFactory.GetCertificationDataService().CreateWicParticipantList()
        If Not blnResult Then
            blnSuccessful = False
        End If
        Return blnSuccessful
    End Function

    ''' <summary>
    ''' The If and the final Return both hand back the finance service's result unchanged.
    ''' </summary>
    Private Function ExecuteProcessAidtoCountiesFile() As Boolean
        Dim blnResult = DataServicesFactory.GetFinanceDataService().ProcessAidtoCountiesFile()
        If Not blnResult Then
            Return False
        End If
        Return blnResult

    End Function

    ''' <summary>
    ''' Returns the appointment service's SMS batch result unchanged.
    ''' </summary>
    Private Function ExecuteProcessSMSCommunicationBatch() As Boolean
        Dim blnResult = DataServicesFactory.GetAppointmentDataService().ProcessSMSCommunicationBatch()
        If Not blnResult Then
            Return False
        End If
        Return blnResult

    End Function

    ''' <summary>
    ''' Relies on ProcessId having been set for this task before the call. With no formula supplier
    ''' linked to the process, it returns False and uploads nothing.
    ''' </summary>
    Private Function GenerateAndUploadRebateFile() As Boolean
        Dim fsap = FormulaSupplierToAutomatedProcess.GetFirstByProcessID(Me.ProcessId)
        If fsap Is Nothing Then
            Return False
        Else
            ' Covers the month to date. For example, on day 14 of a month the range runs from day
            ' 1 to day 14 of that month.
            Return DataServicesFactory.GetFinanceDataService().GenerateAndUploadRebateFile(String.Empty, New Date(TormevoDate.Today.Year, TormevoDate.Today.Month, 1), TormevoDate.Today.Date, fsap.FormulaSupplierID)
        End If

    End Function


#Region "Custom Classes For Automated Processing Tasks"

    ''' <summary>
    ''' Only Finance, RebateInvoice and SecurityEOD get a delegate. Any other type returns Nothing
    ''' and is dispatched by the Select Case in ExecuteAutomatedProcessing.
    ''' </summary>
    Public Function GetAutomatedProcessDelegate(autoProcId As Tormevo.Model.AutomatedProcessingType) As ExecuteTaskDelegate
        Select Case autoProcId
            Case AutomatedProcessingType.Finance
                Return AddressOf ExecuteFinanceProcessing
            Case AutomatedProcessingType.RebateInvoice
                Return AddressOf GenerateAndUploadRebateFile
            Case AutomatedProcessingType.SecurityEOD
                ' The data service instance is obtained when this delegate is created, not when
                ' the delegate is later invoked.
                Return AddressOf DataServicesFactory.GetSecurityDataservice().UpdateExpiredAppuserAccounts
            Case Else
                Return Nothing
        End Select
    End Function

#End Region

End Class
