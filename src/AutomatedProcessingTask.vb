' Describes one scheduled automated job and decides whether it may run at a given moment. A job is
' tied to a system process ID or a batch group ID. RecordCount and Duration load batch logs for
' the system process when that ID is set and fall back to the batch group otherwise. IsScheduled
' combines a daily time window with once-a-day or once-a-month limits, measured against
' LastExecutionDate. Several read-only properties call data services on every read, so each access
' makes fresh service calls.
Imports System.Runtime.Serialization
Imports Tormevo.Framework.Helper
Imports Tormevo.Model.Lookup

Public Class AutomatedProcessingTask
    Inherits ModelBase

#Region "Data Members"
    Private m_AutomatedProcessingTypeID As Integer
    Private m_ctBatchGroupID As Integer?
    Private m_IsEnabled As Boolean
    Private m_IsMultithreadingUtilized As Boolean
    ''' <summary>
    ''' Cache for IsRestartableProcessVisible; Nothing means it has not been computed yet, and it is
    ''' reset whenever the batch group changes.
    ''' </summary>
    Private m_IsRestartableProcessVisible As Boolean?
    Private _StartTime As TimeSpan
    Private _EndTime As System.TimeSpan
    Private m_IsOnlyExecuteOnceADay As Boolean
    Private m_LastExecutionDate As Date
    Private _IsOnlyExecuteOnceAMonth As Boolean
    Private _DayOfMonth As Integer?
    Private _ctSystemProcessID As Integer?

#End Region
    ''' <summary>
    ''' Starts with the visibility cache unset, so the first read computes it.
    ''' </summary>
    Public Sub New()
        m_IsRestartableProcessVisible = Nothing
    End Sub

#Region "Properties"
    <DataMember()>
    Public Property AutomatedProcessingTypeID As Integer
        Get
            Return m_AutomatedProcessingTypeID
        End Get
        Set(value As Integer)
            m_AutomatedProcessingTypeID = value
        End Set
    End Property

    <DataMember()>
    Public Property ctBatchGroupID As Integer?
        Get
            Return m_ctBatchGroupID
        End Get
        Set(value As Integer?)
            m_ctBatchGroupID = value
            ' Clearing the cache here makes the next read of IsRestartableProcessVisible recompute
            ' it for the new batch group.
            m_IsRestartableProcessVisible = Nothing
        End Set
    End Property

    <DataMember()>
    Public Property IsEnabled As Boolean
        Get
            Return m_IsEnabled
        End Get
        Set(value As Boolean)
            m_IsEnabled = value
        End Set
    End Property

    <DataMember()>
    Public Property IsMultithreadingUtilized As Boolean
        Get
            Return m_IsMultithreadingUtilized
        End Get
        Set(value As Boolean)
            m_IsMultithreadingUtilized = value
        End Set
    End Property

    Public Property IsRestartableProcessVisible As Boolean?
        Get
            ' Computed on first read from the batch group and then kept; with no batch group the
            ' value stays Nothing.
            If Not m_IsRestartableProcessVisible.HasValue AndAlso ctBatchGroupID.HasValue Then
                m_IsRestartableProcessVisible = BatchGroup.GetIsVisible(CType(ctBatchGroupID.Value, BatchGroups))
            End If
            Return m_IsRestartableProcessVisible
        End Get
        Set(ByVal value As Boolean?)
            ' A value can only be stored while a batch group is set; otherwise Nothing is stored,
            ' so a task without a batch group always reports Nothing.
            If value.HasValue AndAlso Not ctBatchGroupID.HasValue Then
                value = Nothing
            End If
            m_IsRestartableProcessVisible = value
        End Set
    End Property

    <DataMember()>
    Property StartTime As TimeSpan
        Get
            Return _StartTime
        End Get
        Set(value As TimeSpan)
            _StartTime = value
        End Set
    End Property

    <DataMember()>
    Property EndTime As TimeSpan
        Get
            Return _EndTime
        End Get
        Set(value As TimeSpan)
            _EndTime = value
        End Set
    End Property

    <DataMember()>
    Public Property IsOnlyExecuteOnceADay As Boolean
        Get
            Return m_IsOnlyExecuteOnceADay
        End Get
        Set(value As Boolean)
            m_IsOnlyExecuteOnceADay = value
        End Set
    End Property

    <DataMember()>
    Public Property LastExecutionDate As Date
        Get
            Return m_LastExecutionDate
        End Get
        Set(value As Date)
            m_LastExecutionDate = value
        End Set
    End Property

    Public Property LastExecutionDisplayDate As String
        Get
            ' Dates before the second day of 1900, including the default Date value, display as an
            ' empty string.
            If LastExecutionDate < New Date(1900, 1, 2) Then
                Return String.Empty
            End If
            ' Month and day are zero-padded to two digits and the year to four, followed by a
            ' trailing space. Month 3, day 7 gives "03/07/", then the four-digit year and a space.
            Return String.Format("{0:D2}/{1:D2}/{2:D4} ", LastExecutionDate.Month, LastExecutionDate.Day, LastExecutionDate.Year)
        End Get
        Set(ByVal value As String)

        End Set
    End Property


    <DataMember()>
    Property IsOnlyExecuteOnceAMonth As Boolean
        Get
            Return _IsOnlyExecuteOnceAMonth
        End Get
        Set(value As Boolean)
            _IsOnlyExecuteOnceAMonth = value
        End Set
    End Property

    <DataMember()>
    Property DayOfMonth As Integer?
        Get
            Return _DayOfMonth
        End Get

        Set(value As Integer?)
            _DayOfMonth = value
        End Set
    End Property

    <DataMember()>
    Property ctSystemProcessID As Integer?
        Get
            Return _ctSystemProcessID
        End Get

        Set(value As Integer?)
            _ctSystemProcessID = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the system process logs when ctSystemProcessID is set, and the batch group logs
    ''' otherwise. With neither ID, or with no logs, the result is Nothing.
    ''' </summary>
    Public ReadOnly Property RecordCount As Integer?
        Get
            Dim intNumberOfRecord As Integer?
            If ctSystemProcessID.HasValue Then
                Dim schedule As IList(Of BatchProcessLog) = BatchProcessGroupFactory.GetFlowBatchProcessLogs(ctSystemProcessID.Value)
                If schedule IsNot Nothing AndAlso schedule.Count > 0 Then
                    ' Adds up CountOfRecordsInFile across every log returned; logs with counts 120
                    ' and 80 give 200.
                    intNumberOfRecord = schedule.Select(Function(_item) _item.CountOfRecordsInFile).DefaultIfEmpty.Sum
                    Return intNumberOfRecord
                Else
                    Return Nothing
                End If
            ElseIf ctBatchGroupID.HasValue Then
                Dim schedule As IList(Of BatchProcessLog) = BatchProcessGroupFactory.GetBatchProcessLogs(ctBatchGroupID.Value)
                If schedule IsNot Nothing AndAlso schedule.Count > 0 Then
                    intNumberOfRecord = schedule.Select(Function(_item) _item.CountOfRecordsInFile).DefaultIfEmpty.Sum
                    Return intNumberOfRecord
                Else
                    Return Nothing
                End If
            End If
            Return intNumberOfRecord
        End Get
    End Property

    ''' <summary>
    ''' Keeps only logs that have an end time and a start after 1900, and returns the one with the
    ''' latest start. Returns Nothing when no log qualifies.
    ''' </summary>
    Private Shared Function Latest(ByRef logs As IList(Of BatchProcessLog)) As BatchProcessLog
        Return logs.Where(Function(le As BatchProcessLog) le.ProcessEndDateTime.HasValue AndAlso le.ProcessStartDateTime > #1/1/1900#).OrderByDescending(Function(le As BatchProcessLog) le.ProcessStartDateTime).Take(1).FirstOrDefault()
    End Function


    ''' <summary>
    ''' Chooses its log source the same way RecordCount does, wraps the logs in a BatchProcessGroup
    ''' named after the task and formats its FullDuration. For example, 1 hour 5 minutes 30 seconds
    ''' gives "1h 5m 30s". Returns Nothing when no duration is available or neither ID is set.
    ''' </summary>
    Public ReadOnly Property Duration As String
        Get
            If ctSystemProcessID.HasValue Then
                Dim schedule As IList(Of BatchProcessLog) = BatchProcessGroupFactory.GetFlowBatchProcessLogs(ctSystemProcessID.Value)
                ' Reading TaskName here triggers its own lookups for the processing type and the
                ' supplier.
                Dim group = New BatchProcessGroup(Me.TaskName, schedule)
                Dim _ts = group.FullDuration

                If _ts.HasValue Then
                    Return String.Format("{0}h {1}m {2}s", _ts.Value.Hours, _ts.Value.Minutes, _ts.Value.Seconds)
                End If
            ElseIf ctBatchGroupID.HasValue Then
                Dim schedule As IList(Of BatchProcessLog) = BatchProcessGroupFactory.GetBatchProcessLogs(ctBatchGroupID.Value)
                Dim group = New BatchProcessGroup(Me.TaskName, schedule)
                Dim _ts = group.FullDuration

                If _ts.HasValue Then
                    Return String.Format("{0}h {1}m {2}s", _ts.Value.Hours, _ts.Value.Minutes, _ts.Value.Seconds)
                End If


            End If

            Return Nothing
        End Get
    End Property

    Public ReadOnly Property TaskName As String
        Get
            ' Starts with the lookup name for the processing type, then appends " - " and the
            ' supplier name when a supplier link exists for this task's ID.
            Dim displayName As String = Lookup.AutomatedProcessingType.GetByID(m_AutomatedProcessingTypeID).Name
            Dim suppXProc As FormulaSupplierToAutomatedProcess = FormulaSupplierToAutomatedProcess.GetFirstByProcessID(ID)
            If suppXProc IsNot Nothing Then
                displayName = String.Concat(displayName, " - ", FormulaSupplier.GetFormulaSupplierByID(suppXProc.FormulaSupplierID).Name)
            End If
            Return displayName
        End Get
    End Property

    Public ReadOnly Property Frequency As String
        Get
            ' Once-a-day is checked first, so a task flagged both daily and monthly shows the
            ' daily text; IsScheduled gives daily the same precedence.
            If IsOnlyExecuteOnceADay Then Return "Execute One Time A Day"
            If IsOnlyExecuteOnceAMonth Then Return "Execute One Time A Month"
            Return "Run Continually"
        End Get
    End Property


#End Region

#Region "Methods"
    Public Shared Function GetAutomatedProcessBySupplier(FormulaSupplierID As Integer) As Model.AutomatedProcessingTask
        ' Takes the first supplier link for the supplier, then scans all tasks for the linked task
        ' ID. Returns Nothing when the supplier has no link or no task matches.
        Dim suppXProc As Model.FormulaSupplierToAutomatedProcess = DataServicesFactory.GetVendorDataservice().GetFormulaSupplierToAutomatedProcess().Where(Function(x) x.FormulaSupplierID = FormulaSupplierID).FirstOrDefault()
        If suppXProc Is Nothing Then Return Nothing
        Return DataServicesFactory.GetCommonDataservice().GetAllAutomatedProcessingTasks().Where(Function(mbr) mbr.ID = suppXProc.AutomatedProcessingTaskID).FirstOrDefault()
    End Function

    Public Shared Function GetAutomatedTaskBySystemprocessID(SystemprocessID As Integer) As Model.AutomatedProcessingTask
        Return DataServicesFactory.GetCommonDataservice().GetAutomatedTaskBySystemprocessID(SystemprocessID)
    End Function
    Public Shared Function GetAutomatedTaskByBatchGroupID(BatchGroupID As Integer) As Model.AutomatedProcessingTask
        Return DataServicesFactory.GetCommonDataservice().GetAutomatedTaskByBatchGroupID(BatchGroupID)
    End Function

    Public Shared Function GetAllAutomatedProcessingTasks() As List(Of Model.AutomatedProcessingTask)
        Return DataServicesFactory.GetCommonDataservice().GetAllAutomatedProcessingTasks()
    End Function

    ''' <summary>
    ''' Moves one month ahead, snaps to the first of that month and steps back one day. Any day in
    ''' April becomes a day in May, then the first of May, then the last day of April, giving 30.
    ''' </summary>
    Private Function GetLastDayInMonth(ByVal dDate As Date) As Integer
        dDate = DateAdd(DateInterval.Month, 1, dDate)
        dDate = New Date(Year(dDate), Month(dDate), 1)
        dDate = DateAdd(DateInterval.Day, -1, dDate)
        Return dDate.Day
    End Function

    ''' <summary>
    ''' Applies three gates in order: the time-of-day window, then the daily limit, then the monthly
    ''' day rule. A task with neither limit runs whenever the time falls inside the window.
    ''' </summary>
    Public Function IsScheduled(ExecutionTime As Date) As Boolean

        'Lets see if the is on an active schedule
        Dim ActiveTime As New TimeSpan(ExecutionTime.Hour, ExecutionTime.Minute, ExecutionTime.Second)
        ' Only the clock part of ExecutionTime is compared, and both bounds are inclusive. With a
        ' window of 06:00 to 18:00, 18:00:00 passes and 18:00:01 fails.
        If Not (Me.StartTime <= ActiveTime And
            Me.EndTime >= ActiveTime) Then
            Return False
        End If

        'Lets see if the procedure should only be run once a day
        If Me.IsOnlyExecuteOnceADay Then
            ' Daily tasks return here, so their monthly settings are never consulted. A task that
            ' already ran today is refused until the date changes.
            Return (Me.LastExecutionDate.Date <> ExecutionTime.Date)
        End If

        Dim OkToExecute As Boolean = True

        'Lets see if the procedure should only be run once a month
        If Me.IsOnlyExecuteOnceAMonth Then
            ' Allows one run per calendar month: a recorded execution in the same month and year
            ' blocks the rest of that month.
            If Me.LastExecutionDate.Month = ExecutionTime.Month AndAlso Me.LastExecutionDate.Year = ExecutionTime.Year Then
                Return False
            End If
            Dim DaysInMonth As Integer = System.DateTime.DaysInMonth(ExecutionTime.Year, ExecutionTime.Month)
            ' DayOfMonth must have a value for monthly tasks, because .Value is read here without
            ' a check. If the target day is past the end of the month, the task runs on the
            ' month's last day instead; a target of 31 in a 30-day month runs on day 30.
            If DaysInMonth < Me.DayOfMonth.Value Then
                'If days in month is less then ExecutionDay, then run on last Day of month
                If GetLastDayInMonth(ExecutionTime) <> ExecutionTime.Day Then
                    OkToExecute = False
                End If
            Else
                ' Otherwise the execution day must equal the target day exactly.
                If ExecutionTime.Day <> Me.DayOfMonth.Value Then
                    OkToExecute = False
                End If
            End If
        End If

        Return OkToExecute
    End Function

    Public Function Save() As Integer
        ' Persists this task through the common data service and returns the integer the service
        ' gives back.
        Return DataServicesFactory.GetCommonDataservice().SaveAutomatedProcessingSchedule(Me)
    End Function
#End Region

End Class
