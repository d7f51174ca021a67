' Turns a list of batch process logs into group-level figures: overall success, earliest start,
' latest end and several duration measures. Sub-groups are built by joining the logs to the
' configured batch processes and filtering on a system process or batch group. A run history is
' built from the logs the first time it is read and then kept in a cache. A shared dispatcher
' reruns the job behind a batch group and turns any exception into a logged failure. It reads the
' shared FormulaSupplier for rebate invoices.
Imports Tormevo.Logging, Tormevo.Model.Interfaces, Tormevo.Framework, System.Collections.Generic, System.Runtime.Serialization, System.Text

Partial Public Class BatchProcessGroup
    ''' <summary>
    ''' Cache for BatchProcessHistoryItems. It is filled by CreateHistoryItems on the first read and
    ''' reused after that, so later changes to the log list do not reach it.
    ''' </summary>
    Private m_HistoryItems As BatchProcessHistoryItem()

#Region "    Constructors    "

    ''' <summary>
    ''' Stores the caller's list reference as is, so later changes to that list show in every
    ''' statistic. Name is left as Nothing.
    ''' </summary>
    Friend Sub New(batchProcessLogs As IList(Of BatchProcessLog))
        Me.m_BatchProcessLogs = batchProcessLogs
    End Sub

    ''' <summary>
    ''' Named form used by GetFlowProcessGroup and GetBatchProcessGroup. Each passes a new list
    ''' built by its query, so the sub-group does not share the parent's list object.
    ''' </summary>
    Friend Sub New(name As String, batchProcessLogs As IList(Of BatchProcessLog))
        Me.Name = name
        Me.m_BatchProcessLogs = batchProcessLogs
    End Sub

#End Region
#Region "    Properties      "

    Public Property Name As String

    Private m_BatchProcessLogs As IList(Of BatchProcessLog)
    Public ReadOnly Property BatchProcessLogs As BatchProcessLog()
        Get
            ' Returns a new array on each read, so callers that change the array do not change the
            ' group's logs.
            Return m_BatchProcessLogs.ToArray
        End Get
    End Property

    Public ReadOnly Property BatchProcessHistoryItems As BatchProcessHistoryItem()
        Get
            ' Builds the cache lazily. An empty group gets an empty array rather than Nothing, so
            ' the build runs only once even then.
            If m_HistoryItems Is Nothing Then CreateHistoryItems()
            Return m_HistoryItems
        End Get
    End Property

    Public ReadOnly Property HasLogs As Boolean
        Get
            ' A Nothing list counts as empty. Every aggregate property below checks this first and
            ' returns Nothing for an empty group.
            Return m_BatchProcessLogs IsNot Nothing AndAlso m_BatchProcessLogs.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' Three-state result: Nothing for no logs, False if any log reports False, otherwise True.
    ''' </summary>
    Public ReadOnly Property IsSuccessful As Boolean?
        Get
            If Not HasLogs Then Return Nothing

            For Each log In m_BatchProcessLogs
                ' log.IsSuccessful is nullable, so Not on an unknown value gives Nothing, and If
                ' treats that as not true. A log that is still unknown therefore does not make the
                ' group fail. For example, logs {True, Nothing} give True, and {True, False} give
                ' False.
                If Not log.IsSuccessful Then Return False
            Next

            Return True
        End Get
    End Property

    Public ReadOnly Property ProcessStartDateTime As DateTime?
        Get
            If Not HasLogs Then Return Nothing

            ' Earliest start across all logs, in whatever order the logs are listed.
            Return m_BatchProcessLogs.Min(Function(log) log.ProcessStartDateTime)
        End Get
    End Property

    Public ReadOnly Property ProcessEndDateTime As DateTime?
        Get
            If Not HasLogs Then Return Nothing

            ' Latest end among the logs that have one. LINQ Max skips Nothing values, so running
            ' logs are ignored, and the result is Nothing only when no log has ended.
            Return m_BatchProcessLogs.Max(Function(log) log.ProcessEndDateTime)
        End Get
    End Property

    Public ReadOnly Property Duration As TimeSpan?
        Get
            If Not HasLogs OrElse
               Not ProcessStartDateTime.HasValue OrElse
               Not ProcessEndDateTime.HasValue Then Return Nothing

            ' Wall-clock span of the whole group, gaps between runs included. For example, runs
            ' 08:00–08:10 and 09:00–09:05 give 1:05:00.
            Return ProcessEndDateTime - ProcessStartDateTime
        End Get
    End Property

    Public ReadOnly Property LastDuration As TimeSpan?
        Get
            If Not HasLogs OrElse
               Not ProcessStartDateTime.HasValue OrElse
               Not ProcessEndDateTime.HasValue Then Return Nothing

            ' Scans from the end of the list as stored, not sorted by time. It takes the
            ' last-listed log that has an end time and returns that log's own length. Logs that
            ' are still running are skipped.
            For index As Integer = m_BatchProcessLogs.Count - 1 To 0 Step -1
                If Not m_BatchProcessLogs(index).ProcessEndDateTime.HasValue Then Continue For
                Dim entry = m_BatchProcessLogs(index)
                Return entry.ProcessEndDateTime - entry.ProcessStartDateTime
            Next

            Return ProcessEndDateTime - ProcessStartDateTime
        End Get
    End Property

    Public ReadOnly Property AverageDuration As TimeSpan?
        Get
            If Not HasLogs OrElse
               Not ProcessStartDateTime.HasValue OrElse
               Not ProcessEndDateTime.HasValue Then Return Nothing

            ' The guard above means ProcessEndDateTime has a value, so at least one log has ended.
            ' That makes entryCount at least 1 by the time of the division.
            Dim totalDuration As New TimeSpan
            Dim entryCount As Long = 0
            For Each entry In m_BatchProcessLogs
                Dim logDuration = EntryDuration(entry)
                If logDuration.HasValue Then
                    totalDuration = totalDuration.Add(logDuration.Value)
                    entryCount += 1
                End If
            Next

            ' Mean of the finished runs only, using integer division on ticks, so any remainder of
            ' a tick is dropped. For example, runs of 10 min and 5 min plus one still running give
            ' 7 min 30 s.
            Return New TimeSpan(totalDuration.Ticks \ entryCount)
        End Get
    End Property

    Public ReadOnly Property FullDuration As TimeSpan?
        Get
            If Not HasLogs OrElse
               Not ProcessStartDateTime.HasValue OrElse
               Not ProcessEndDateTime.HasValue Then Return Nothing

            Dim totalDuration As New TimeSpan
            For Each entry In m_BatchProcessLogs
                Dim logDuration = EntryDuration(entry)
                If logDuration.HasValue Then totalDuration = totalDuration.Add(logDuration.Value)
            Next

            ' Sum of the individual run lengths, leaving out gaps and running logs. For the
            ' 08:00–08:10 and 09:00–09:05 runs this is 15 min, while Duration gives 1:05:00.
            Return totalDuration
        End Get
    End Property

    Public ReadOnly Property ExecutedOnSchedule As Boolean
        Get
            ' Compares the group's earliest start, not its latest, against the application clock
            ' minus one day. A group holding a run from two days ago plus one from an hour ago
            ' therefore gives False.
            Return ProcessStartDateTime.HasValue AndAlso
                   ProcessStartDateTime.Value > Model.TormevoDateTime.Now.AddDays(-1)
        End Get
    End Property

    Public ReadOnly Property IsCurrentlyRunning As Boolean
        Get
            ' True if any log reports itself as running. This goes through BatchProcessLogs, so it
            ' works on an array copy.
            Return BatchProcessLogs.Any(Function(o) o.IsCurrentlyRunning)
        End Get
    End Property

    ''' <summary>
    ''' Same check, limited to logs whose BatchGroup matches. Logs of other groups are ignored even
    ''' if they are running.
    ''' </summary>
    Public ReadOnly Property IsCurrentlyRunning(batchGroupID As Lookup.BatchGroups) As Boolean
        Get
            For Each log In m_BatchProcessLogs
                If log.BatchGroup = batchGroupID Then
                    If log.IsCurrentlyRunning Then Return True
                End If
            Next

            Return False
        End Get
    End Property

    ''' <summary>
    ''' Shared by every instance. RestartProcess passes its ID when rerunning the rebate invoice, or
    ''' 0 when it is Nothing.
    ''' </summary>
    Private Shared m_FormulaSupplier As FormulaSupplier
    ' Static FormulaSupplier
    Public Shared Property FormulaSupplier As FormulaSupplier
        Get
            Return m_FormulaSupplier
        End Get
        Set(value As FormulaSupplier)
            m_FormulaSupplier = value
        End Set
    End Property

#End Region
#Region "    Methods         "

    Public Function GetFlowProcessGroup(systemProcessID As Lookup.SystemProcesses) As BatchProcessGroup
        ' Single throws when the configuration holds zero or several system processes with this
        ' ID, so the caller must pass a configured one.
        Dim sp = (From processes In Configuration.Current.SystemProcesses
                  Where processes.ID = systemProcessID
                  Select processes).Single
        ' The inner join drops logs whose BatchProcessID has no configured batch process. The join
        ' keeps the logs in their original order.
        Dim bpLogs = (From logs In m_BatchProcessLogs
                      Join processes In Configuration.Current.BatchProcesses
                          On logs.BatchProcessID Equals processes.ID
                      Where processes.SystemProcessID = systemProcessID
                      Select logs).ToList

        Return New BatchProcessGroup(sp.Name,
                                     bpLogs)
    End Function

    Public Function GetBatchProcessGroup(batchGroupID As Lookup.BatchGroups) As BatchProcessGroup
        ' Single throws unless exactly one configured batch group has this ID.
        Dim sp = (From processes In Configuration.Current.BatchGroups
                  Where processes.ID = batchGroupID
                  Select processes).Single
        ' Keeps the logs whose configured batch process belongs to the batch group. The new group
        ' gets the batch group's configured name.
        Dim bpLogs = (From logs In m_BatchProcessLogs
                      Join processes In Configuration.Current.BatchProcesses
                          On logs.BatchProcessID Equals processes.ID
                      Where processes.BatchGroupID = batchGroupID
                      Select logs).ToList

        Return New BatchProcessGroup(sp.Name,
                                     bpLogs)
    End Function

    ''' <summary>
    ''' Nothing when no log belongs to a batch process of this step. Ordering is stable, so if two
    ''' starts are equal, the one listed first wins.
    ''' </summary>
    Public Function GetLatestBatchProcessLogByStep(stepID As Lookup.BatchProcessSteps) As BatchProcessLog
        ' Return the latest log of the given step
        Return (From _Log In m_BatchProcessLogs
                Join _Process In Configuration.Current.BatchProcesses
                      On _Log.BatchProcessID Equals _Process.ID
                Where _Process.BatchProcessStepID = stepID
                Order By _Log.ProcessStartDateTime Descending
                Select _Log).FirstOrDefault
    End Function

    Public Function GetLatestBatchProcessLogByStepWhichIsNewerThan(stepID As Lookup.BatchProcessSteps,
                                                                   PredecessorEndDatetime As DateTime) As BatchProcessLog
        ' Like GetLatestBatchProcessLogByStep, but a log must also start no earlier than the given
        ' end time. A start exactly equal to it still qualifies.
        Return (From _Log In m_BatchProcessLogs
                Join _Process In Configuration.Current.BatchProcesses
                      On _Log.BatchProcessID Equals _Process.ID
                Where _Process.BatchProcessStepID = stepID And
                      _Log.ProcessStartDateTime >= PredecessorEndDatetime
                Order By _Log.ProcessStartDateTime Descending
                Select _Log).FirstOrDefault
    End Function

    ''' <summary>
    ''' Groups logs into runs. Sorted by start, each log with the same step as the earliest log
    ''' opens a new run, and every other log is folded into the run opened most recently. For
    ''' example, steps A, B, C, A, B become two runs: A+B+C and A+B.
    ''' </summary>
    Private Sub CreateHistoryItems()
        If Me.m_BatchProcessLogs.Count = 0 Then
            Me.m_HistoryItems = {}
            Exit Sub
        End If

        Dim history As New List(Of BatchProcessHistoryItem)
        ' Sorting by start time matters, because grouping depends on a run's opening log coming
        ' before its follow-up steps.
        Dim logs = (From e In Me.m_BatchProcessLogs Order By e.ProcessStartDateTime).ToArray
        ' This stays fixed to the earliest log's step for the whole loop. It is never moved to the
        ' step just seen.
        Dim previousStep = logs(0).BatchProcessStep
        Dim item As BatchProcessHistoryItem = Nothing

        For Each entry In logs
            'Create a new item for each entry of the first process step, otherwise update the current item.
            If entry.BatchProcessStep = previousStep Then
                item = CreateNewHistoryItem(entry)
                history.Add(item)
            Else
                ' The first sorted log always matches previousStep, so item has already been set
                ' before any update reaches here.
                UpdateHistoryItem(item, entry)
            End If
        Next

        ' Keeps only the ten runs that started most recently, newest first.
        Me.m_HistoryItems = (From e In history Order By e.ProcessStartTime Descending).Take(10).ToArray

    End Sub

    ''' <summary>
    ''' Copies one log's timing, outcome, record count and file name into a new run. An error text
    ''' is set only when the outcome is False or still unknown.
    ''' </summary>
    Private Function CreateNewHistoryItem(log As BatchProcessLog) As BatchProcessHistoryItem
        Dim item As New BatchProcessHistoryItem
        With item
            .BatchProcessID = log.BatchProcessID
            .ProcessStartTime = log.ProcessStartDateTime
            .IsSuccessful = log.IsSuccessful
            .ProcessEndTime = log.ProcessEndDateTime
            .CountOfRecordsInFile = log.CountOfRecordsInFile
            .FileName = log.BatchFileName
            If Not log.IsSuccessful.HasValue OrElse Not log.IsSuccessful.Value Then .ErrorDescription = log.BatchProcessErrorName
        End With

        Return item

    End Function

    Private Sub UpdateHistoryItem(ByRef item As BatchProcessHistoryItem, log As BatchProcessLog)
        ' The end time moves forward only when the later log has one, so a step that is still
        ' running leaves the last known end in place.
        If log.ProcessEndDateTime IsNot Nothing Then item.ProcessEndTime = log.ProcessEndDateTime

        ' Outcome and error text always come from the latest step, even when they replace an
        ' earlier failure.
        item.IsSuccessful = log.IsSuccessful
        item.ErrorDescription = log.BatchProcessErrorName

        ' Keeps the largest record count seen. Comparing with a Nothing count gives Nothing, which
        ' OrElse resolves by the second test. For example, an item at 100 and a log at 250 gives
        ' 250. An item at Nothing takes the log's count.
        If log.CountOfRecordsInFile > item.CountOfRecordsInFile OrElse item.CountOfRecordsInFile Is Nothing Then
            item.CountOfRecordsInFile = log.CountOfRecordsInFile
        End If


    End Sub

    ''' <summary>
    ''' Nothing for a log that has not ended. AverageDuration and FullDuration use this to skip
    ''' running logs.
    ''' </summary>
    Private Function EntryDuration(ByRef entry As BatchProcessLog) As TimeSpan?
        If Not entry.ProcessEndDateTime.HasValue Then Return Nothing
        Return entry.ProcessEndDateTime - entry.ProcessStartDateTime
    End Function


    ''' <summary>
    ''' Reruns the job for one batch group. A branch that returns a service result passes that
    ''' Boolean up. A branch that only calls something falls out of the Select and returns True. Any
    ''' exception, including the ArgumentException for an unhandled group, is logged and turned into
    ''' False.
    ''' </summary>
    Public Shared Function RestartProcess(ByVal batchGroup As Tormevo.Model.Lookup.BatchGroups) As Boolean
        Try
            Select Case batchGroup
                Case Lookup.BatchGroups.AutoEMailer
                    Return DataServicesFactory.GetAppointmentDataService.ProcessEmailManageCommunicationQueueBatch()
                Case Lookup.BatchGroups.AutoSMS
                    Return DataServicesFactory.GetCertificationDataService().ProcessAutoSMS()
                Case Lookup.BatchGroups.CardChangeFile
                    ' Any result from this call is not used. This branch reports True unless the
                    ' call throws.
                    DataServicesFactory.GetRedemptionDataService.EBTBatchProcess(28)
                Case Lookup.BatchGroups.OperationsSystem
                    ' Need to run both Disqualify and Requalify

                    If Not RestartProcess(Lookup.BatchGroups.SanctionedIndividualsDisqualify) Then Return False
                    ' Runs disqualify, then requalify, then inventory maintenance, and stops at
                    ' the first False. Each nested call catches and logs its own exceptions, so a
                    ' failure shows up here as False.
                    If Not RestartProcess(Lookup.BatchGroups.SanctionedIndividualsRequalify) Then Return False
                    Return RestartProcess(Lookup.BatchGroups.InventoryMaintenance)

                Case Lookup.BatchGroups.MonitoringVisitRoutineNotification
                    DataServicesFactory.GetVendorDataservice.VendorBatch_MonitoringVisitRoutineNotification()
                Case Lookup.BatchGroups.RedemptionFile
                    Return DataServicesFactory.GetRedemptionDataService.ProcessRedemptionFile()
                Case Lookup.BatchGroups.SanctionedIndividualsDisqualify
                    DataServicesFactory.GetFamilyDataservice.SetIndividualDQStatus()
                Case Lookup.BatchGroups.SanctionedIndividualsRequalify
                    DataServicesFactory.GetFamilyDataservice.RemoveIndividualDQStatus()
                Case Lookup.BatchGroups.FinanceSystemTransactionFile
                    Return DataServicesFactory.GetFinanceDataService.ProcessFinanceTransactionFile()
                Case Lookup.BatchGroups.VendorFile
                    Return DataServicesFactory.GetRedemptionDataService.ProcessVendorFile()
                Case Lookup.BatchGroups.PriceFile
                    Return DataServicesFactory.GetRedemptionDataService.ProcessPriceFile()
                Case Lookup.BatchGroups.IssuanceFile
                    Return DataServicesFactory.GetRedemptionDataService.ProcessIssuanceFile()
                Case Lookup.BatchGroups.FarmersMarketRedemptionFile
                    Return DataServicesFactory.GetRedemptionDataService.ProcessFarmersMarketRedemptionFile()
                Case Lookup.BatchGroups.FarmersMarketIssuanceFile
                    Return DataServicesFactory.GetRedemptionDataService.ProcessFarmersMarketIssuanceFile()
                Case Lookup.BatchGroups.FarmersMarketVendorFile
                    Return DataServicesFactory.GetRedemptionDataService.ProcessFarmersMarketVendorFile()
                Case Lookup.BatchGroups.NteCalculation
                    Return NTERule.CalculateNte()
                Case Lookup.BatchGroups.FITypeCalculation
                    Return DataServicesFactory.GetRedemptionDataService.ProcessFITypeCalculation()
                Case Lookup.BatchGroups.ReProcessExceptions
                    Return DataServicesFactory.GetRedemptionDataService.ReprocessFIReconciliationExceptions()
                Case Lookup.BatchGroups.ObligationCalculation
                    Return DataServicesFactory.GetFinanceDataService.CalculateFoodInstrumentRedemptionProbabilities()
                Case Lookup.BatchGroups.HighRiskUpdate
                    DataServicesFactory.GetVendorDataservice.VendorBatch_UpdateHighRisk(Nothing)
                Case Lookup.BatchGroups.ReminderAlertGeneration
                    DataServicesFactory.GetCommonDataservice.VendorBatch_UpdateReminderAlertTasks()
                    Return True
                Case Lookup.BatchGroups.VendorStatusUpdate
                    Return DataServicesFactory.GetVendorDataservice.VendorBatch_UpdateVendorStatus(Nothing)
                Case Lookup.BatchGroups.VendorSystemAlert
                    Return DataServicesFactory.GetVendorDataservice.VendorBatch_SystemAlert(Nothing)
                Case Lookup.BatchGroups.ComplianceBuyUpdate
                    ' Reports success without calling any service.
                    Return True
                Case Lookup.BatchGroups.ClinicCertification
                    Return DataServicesFactory.GetCertificationDataService.ProcessCertificationBatch()
                Case Lookup.BatchGroups.WICVendorBatchFile
                    ' Each file-type branch builds a specific EbtBatchFileProcessor and calls
                    ' GenerateFile. Success means only that no exception was thrown.
                    Dim EBTFileProcessor As EbtBatchFileProcessor = New WICVendorBatchFileProcessor
                    EBTFileProcessor.GenerateFile()
                Case Lookup.BatchGroups.FMNPVendorBatchFile
                    Dim EBTFileProcessor As EbtBatchFileProcessor = New FMNPVendorBatchFileProcessor
                    EBTFileProcessor.GenerateFile()
                Case Lookup.BatchGroups.WICCorporationBatchFile
                    Dim EBTFileProcessor As EbtBatchFileProcessor = New WICCorporationBatchFileProcessor
                    EBTFileProcessor.GenerateFile()
                Case Lookup.BatchGroups.CategorySubcategoryBatchFile
                    Dim EBTFileProcessor As EbtBatchFileProcessor = New FoodCategorySubcategoryBatchFileProcessor
                    EBTFileProcessor.GenerateFile()
                Case Lookup.BatchGroups.UPCPLUNTEBatchFile
                    Dim EBTFileProcessor As EbtBatchFileProcessor = New UpcPluNteBatchFileProcessor
                    EBTFileProcessor.GenerateFile()
                Case Lookup.BatchGroups.RequestACHPaymentFile
                    Dim EBTFileProcessor As EbtBatchFileProcessor = New RequestACHPaymentBatchFileProcessor
                    EBTFileProcessor.GenerateFile()
                Case Lookup.BatchGroups.WICVendorOperationalActivationFile
                    DataServicesFactory.GetRedemptionDataService.EBTBatchProcess(29)
                Case Lookup.BatchGroups.DailyBenefitActivityFile
                    DataServicesFactory.GetRedemptionDataService.EBTBatchProcess(30)
                Case Lookup.BatchGroups.RedemptionFileEBT
                    DataServicesFactory.GetRedemptionDataService.EBTBatchProcess(31)
                Case Lookup.BatchGroups.FoodInstrumentRebateCalculation
                    Return DataServicesFactory.GetFinanceDataService.GenerateAndUpdateRebateInvoiceDetail()
                Case Lookup.BatchGroups.EbtFailures
                    Return DataServicesFactory.GetFoodDataService.ReprocessEbtFailures
                Case Lookup.BatchGroups.ClinicNutritionEducation
                    Return DataServicesFactory.GetCertificationDataService().ProcessClinicNutritionEducation()
                Case Lookup.BatchGroups.RebateInvoice
                    ' The date range runs from the first of the current month to today. If today
                    ' is the 17th, the range is the 1st through the 17th. The supplier ID is 0
                    ' when FormulaSupplier has not been set.
                    Dim firstdayofthecurrentmonth As New DateTime(TormevoDate.Today.Year, TormevoDate.Today.Month, 1)
                    Dim prevmonthdate As DateTime = TormevoDate.Today.Date
                    Dim selectedLocalAgencyName As String = ""
                    Return DataServicesFactory.GetFinanceDataService.GenerateAndUploadRebateFile(selectedLocalAgencyName, firstdayofthecurrentmonth, prevmonthdate, If(FormulaSupplier Is Nothing, 0, FormulaSupplier.ID))
                Case Lookup.BatchGroups.ClinicAutoDialer
                    Return DataServicesFactory.GetAppointmentDataService.ProcessAutoDialerManageCommunicationQueueBatch()
                Case Lookup.BatchGroups.ClinicCheckOut
                    Return DataServicesFactory.GetCertificationDataService.ProcessClinicCheckOut()
                Case Lookup.BatchGroups.ReconcileEBTBenefitActivity
                    Return DataServicesFactory.GetFoodDataService.ReconcileEBTBenefitActivity()
                Case Lookup.BatchGroups.GadLocData
                    Return DataServicesFactory.GetFinanceDataService.GenerateandUpdateGADLOCData()
                Case Lookup.BatchGroups.ReconcileEBTRedemption
                    Return DataServicesFactory.GetFoodDataService.ReconcileEBTRedemptions()
                Case Lookup.BatchGroups.ClinicorLocalAgencyThresholdOverflow
                    ' Prefers the selected local agency and falls back to the selected clinic.
                    ' With neither selected, no check runs and the method returns True.
                    If Not AppUser.SelectedLocalAgency Is Nothing Then
                        Return DataServicesFactory.GetFinanceDataService.CheckforClinicorLocalAgencyThresholdOverflow(Nothing, AppUser.SelectedLocalAgency.ID)
                    ElseIf Not AppUser.SelectedClinicLocation Is Nothing Then
                        Return DataServicesFactory.GetFinanceDataService.CheckforClinicorLocalAgencyThresholdOverflow(AppUser.SelectedClinicLocation.ID, Nothing)
                    End If
                Case Lookup.BatchGroups.CndsNightlyBatchProcess
                    Return DataServicesFactory.GetFamilyDataservice.ProcessCndsBatchJob()
                Case Lookup.BatchGroups.EnvironmentalHealthLab
                    Return DataServicesFactory.GetCertificationDataService.GetEnvironmentalHealthExtract()
                Case Lookup.BatchGroups.StaffTraining
                    Return DataServicesFactory.GetSecurityDataservice.UpdateStaffTrainingRecords()
                Case Lookup.BatchGroups.StaffAndCertificationReportsBatchProcess
                    Return DataServicesFactory.GetSecurityDataservice.ExecuteLocalAgnecyStatisticsEndofDayProcessing()
                Case Lookup.BatchGroups.InactivateExpiredUserAccounts
                    Return DataServicesFactory.GetSecurityDataservice.UpdateExpiredAppuserAccounts()
                Case Lookup.BatchGroups.FamilyWorkFlowBatchProcess
                    Return DataServicesFactory.GetSecurityDataservice.ExecuteFamilyWorkFlowEndofDayProcessing()
                Case Lookup.BatchGroups.ReprocessUnallocatedTransactions
                    Return DataServicesFactory.GetFinanceDataService.ReprocessUnallocatedTransactions()
                Case Lookup.BatchGroups.VirginiaCustomerServiceIssueFile
                    Return DataServicesFactory.GetVendorDataservice().PrirerelCustomerServiceSystemFTPFileTransfer()
                Case Lookup.BatchGroups.MCHProductInventoryUpdate
                    Return DataServicesFactory.GetInventoryDataservice().GetMCHProductInventoryFromFTP(TormevoDate.Today, "")
                Case Lookup.BatchGroups.PerformCAPOrderFTPTransfer
                    Return DataServicesFactory.GetInventoryDataservice().PerformCAPOrderFTPTransfer()
                Case Lookup.BatchGroups.WICtoMARODualParticipation
                    Return DataServicesFactory.GetCertificationDataService().CreateWicParticipantList()
                Case Lookup.BatchGroups.MAROtoWICDualParticipation
                    Return DataServicesFactory.GetCertificationDataService().ProcessMAROParticipantsList()
                Case Lookup.BatchGroups.InventoryMaintenance
                    ' Picks the warehouse from the user's location context. If no branch replaces
                    ' it, the ID of a newly constructed Warehouse is passed on.
                    Dim _warehouse As New Warehouse
                    Select Case AppUser.LocationContext
                        Case LocationContext.Clinic
                            If Not AppUser.SelectedClinicLocation Is Nothing Then
                                ' The selected clinic only gates this lookup. The ID itself comes
                                ' from Clinic.Current.
                                _warehouse = Warehouse.GetWarehouseByClinicID(Clinic.Current.ID)
                            End If
                        Case LocationContext.LocalAgency
                            If Not AppUser.SelectedLocalAgency Is Nothing Then
                                _warehouse = Warehouse.GetWarehouseByLocalAgencyID(Clinic.Current.LocalAgencyID)
                            End If
                        Case LocationContext.StateAgency
                            If Not AppUser.SelectedStateAgency Is Nothing Then
                                _warehouse = Warehouse.GetWarehouseByStateID(AppUser.SelectedStateAgency.ID)
                            End If
                    End Select

                    Return DataServicesFactory.GetInventoryDataservice().CheckForLowInventory(_warehouse.ID)
                Case Lookup.BatchGroups.ProcessExceptions
                    DataServicesFactory.GetRedemptionDataService.ProcessEBTExceptions()
                Case Lookup.BatchGroups.ProcessAidtoCountiesFile
                    Return DataServicesFactory.GetFinanceDataService.ProcessAidtoCountiesFile()
                Case Lookup.BatchGroups.VaMedicaidClaims837File
                    ' Takes the first state agency and runs the 837 job only when its StateID is
                    ' VA. Otherwise the branch falls through and returns True. With no state
                    ' agency, reading StateID throws and the catch returns False.
                    Dim agency = DataServicesFactory.GetCommonDataservice.GetStateAgencies().Take(1).SingleOrDefault
                    'Only for Virginia.
                    If agency.StateID = StateID.VA Then
                        Return DataServicesFactory.GetFinanceDataService.GenerateAndTransmitMedicaidClaims837File()
                    End If
                Case Lookup.BatchGroups.VaMedicaidAdvice835File
                    ' Same state-agency gate as the 837 branch, applied to the 835 retrieval.
                    Dim agency = DataServicesFactory.GetCommonDataservice.GetStateAgencies().Take(1).SingleOrDefault
                    'Only for Virginia.
                    If agency.StateID = StateID.VA Then
                        Return DataServicesFactory.GetFinanceDataService.RetrieveAndProcessMedicaidAdvice835File()
                    End If
                Case Lookup.BatchGroups.DualParticipation
                    Return DataServicesFactory.GetFamilyDataservice().DualParticipationBuild()
                Case Lookup.BatchGroups.MasterCalendarCleanup
                    Return DataServicesFactory.GetAppointmentDataService().CleanupMasterCalendarSlots()
                Case Lookup.BatchGroups.TelehealthPortalDataCleanup
                    Return DataServicesFactory.GetAppointmentDataService().ProcessTelehealthPortalDataCleanup()
                Case Lookup.BatchGroups.AutoBenefitsProcess
                    DataServicesFactory.GetFoodDataService.AutoBenefitsProcess()
                Case Else
                    ' Thrown inside the Try, so an unhandled group is logged by the catch below
                    ' and gives False rather than reaching the caller.
                    Throw New ArgumentException("Invalid batch group argument: " _
                        & batchGroup.ToString)

            End Select
        Catch ex As Exception
            ' Records both the group's name and its numeric value, then saves the log under the
            ' Batch module before returning False.
            Dim message As String = String.Format("Error while executing restartable process group {0} ({1}).",
                                                  batchGroup, CInt(batchGroup))
            Call (New ExceptionLog(message, NavModules.Batch, ex)).Save()
            Return False
        End Try

        Return True
    End Function

#End Region

    ''' <summary>
    ''' One run of a multi-step batch process as assembled by CreateHistoryItems. Its start comes
    ''' from the run's opening log, and its end, outcome and record count come from later steps.
    ''' </summary>
    Public Class BatchProcessHistoryItem
        Public Property BatchProcessID As Int32
        Public Property ProcessStartTime As DateTime
        Public Property ProcessEndTime As DateTime?
        Public Property IsSuccessful As Boolean?
        Public Property ErrorDescription As String
        Public Property CountOfRecordsInFile As Integer?
        Public Property FileName As String

        Public ReadOnly Property Duration As TimeSpan?
            Get
                ' Nothing while the run has no end time. Otherwise it is the time from the opening
                ' step's start to the last known end.
                If Not ProcessEndTime.HasValue Then Return Nothing
                Return ProcessEndTime - ProcessStartTime
            End Get
        End Property

    End Class

End Class
