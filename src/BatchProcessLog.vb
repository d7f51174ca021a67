Imports System.Runtime.Serialization
Imports Tormevo.Core.Utilities

<DataContract>
Public Class BatchProcessLog
    Inherits ModelBase

    Private m_ProcessStartDateTime As DateTime
    Private m_ProcessEndDateTime As Nullable(Of DateTime)
    Private m_BatchProcessErrorName As String

#Region " Properties "

    <DataMember>
    Public Property BatchProcessID As Integer

    ''' <summary>
    ''' Date and time that the batch process started
    ''' </summary>
    ''' <remarks>SpecifyKind Causes this value to be serialized with the timezone offset, so the client
    ''' will automatically receive the date/time converted to this development location
    ''' </remarks>
    <DataMember>
    Public Property ProcessStartDateTime As DateTime
        Set(ByVal value As DateTime)
            'Cause this value to be treated as a standardized date/time
            m_ProcessStartDateTime = DateTime.SpecifyKind(value, DateTimeKind.Local)
        End Set
        Get
            Return m_ProcessStartDateTime
        End Get
    End Property

    <DataMember>
    Public Property ProcessEndDateTime As Nullable(Of DateTime)
        Set(ByVal value As Nullable(Of DateTime))
            ' SpecifyKind relabels the Kind without converting the clock value. There is no Else,
            ' so assigning an empty value leaves any existing end time in place rather than
            ' clearing it.
            If value.IsNotEmpty() Then
                'Cause this value to be treated as a standardized date/time
                m_ProcessEndDateTime = DateTime.SpecifyKind(value.Value, DateTimeKind.Local)
            End If
        End Set
        Get
            Return m_ProcessEndDateTime
        End Get
    End Property

    <DataMember>
    Public Property BatchFileName As String

    <DataMember>
    Public Property CountOfRecordsInFile As Nullable(Of Integer)

    <DataMember>
    Public Property IsSuccessful As Nullable(Of Boolean)

    <DataMember>
    Public Property BatchProcessErrorID As Nullable(Of Integer)

    <DataMember>
    Public Property InnerExceptionText As String

#End Region

#Region " Calculated Properties "
    ''' <summary>
    ''' Determines if the process was started within the last day
    ''' </summary>
    Public ReadOnly Property ExecutedOnSchedule As Boolean
        Get
            ' The comparison is strict, so a start exactly one day before TormevoDateTime
            ' counts as not on schedule.
            Return ProcessStartDateTime > TormevoDateTime.AddDays(-1)
        End Get
    End Property

    Public ReadOnly Property Duration As Nullable(Of TimeSpan)
        Get
            ' Null while there is no end time. Example: start 10:00:00 and end 10:02:30.5 give
            ' 00:02:30.5. DateTime subtraction ignores Kind.
            Return If(ProcessEndDateTime.HasValue,
                      ProcessEndDateTime.Value - ProcessStartDateTime,
                      New Nullable(Of TimeSpan))
        End Get
    End Property

    Public ReadOnly Property IsCurrentlyRunning As Boolean
        Get
            Return Not ProcessEndDateTime.HasValue
        End Get
    End Property

    ''' <summary>
    ''' Provides a lookup of the description of the batch process type
    ''' </summary>
    Public ReadOnly Property BatchProcessName As String
        Get
            ' CType does not check that the ID is defined in BatchProcessEnum.
            Return Tormevo.Model.Lookup.BatchProcess.GetName(CType(Me.BatchProcessID, Tormevo.Model.Lookup.BatchProcessEnum))
        End Get
    End Property
    ''' <summary>
    ''' Provides a lookup of the name of the batch process error
    ''' </summary>
    Public ReadOnly Property BatchProcessErrorName As String
        Get
            ' The name is cached on first read, and a later change to BatchProcessErrorID does not
            ' refresh it. When no error matches, the cache stays Nothing and the lookup repeats on
            ' each read.
            If m_BatchProcessErrorName Is Nothing Then
                m_BatchProcessErrorName =
                    Configuration.Current.BatchProcessErrors.
                    Where(Function(errors) errors.ID = BatchProcessErrorID).
                    Select(Function(errors) errors.Name).
                    FirstOrDefault()
            End If

            ' If there is an inner exception, add it to the display item
            If Not String.IsNullOrEmpty(Me.InnerExceptionText) Then
                ' A Nothing name concatenates as empty, so the result then starts with "
                ' Innerexception: ".
                Return m_BatchProcessErrorName & " Innerexception: " & Me.InnerExceptionText
            Else
                Return m_BatchProcessErrorName
            End If
        End Get
    End Property

    Public ReadOnly Property SystemProcess As Lookup.SystemProcesses
        Get
            ' Single throws unless BatchProcessID matches exactly one configured batch process.
            ' BatchProcessStep and BatchGroup below behave the same way.
            Return CType(Configuration.Current.BatchProcesses.
                Where(Function(_Process) _Process.ID = BatchProcessID).
                Select(Function(_Process) _Process.SystemProcessID).
                Single(), Lookup.SystemProcesses)
        End Get
    End Property

    Public ReadOnly Property BatchProcessStep As Lookup.BatchProcessSteps
        Get
            Return CType(Configuration.Current.BatchProcesses.
                Where(Function(_Process) _Process.ID = BatchProcessID).
                Select(Function(_Process) _Process.BatchProcessStepID).
                Single(), Lookup.BatchProcessSteps)
        End Get
    End Property

    Public ReadOnly Property BatchGroup As Lookup.BatchGroups
        Get
            Return CType(Configuration.Current.BatchProcesses.
                Where(Function(_Process) _Process.ID = BatchProcessID).
                Select(Function(_Process) _Process.BatchGroupID).
                Single(), Lookup.BatchGroups)
        End Get
    End Property

    ''' <summary>
    ''' Null gives an empty string. Examples: 5m 7.25s gives "5m 7s 250ms", 3h 4m 5s gives "3h 4m
    ''' 5s", and 1d 2h 3m 4s gives "1d 2h 3m", dropping the seconds. A negative span takes the first
    ''' branch, with negative parts.
    ''' </summary>
    Public Shared Function FormatTimespan(span As Nullable(Of TimeSpan)) As String
        If Not span.HasValue Then
            Return String.Empty
        End If

        Dim spanValue As TimeSpan = span.Value
        If spanValue < TimeSpan.FromHours(1) Then
            ' less than an hour, just display m:s:ms
            Return String.Format("{0}m {1}s {2}ms", spanValue.Minutes, _
                                    spanValue.Seconds, _
                                    spanValue.Milliseconds)
        ElseIf spanValue < TimeSpan.FromDays(1) Then
            ' less than a day, display h:m:s
            Return String.Format("{0}h {1}m {2}s", spanValue.Hours, _
                                    spanValue.Minutes, _
                                    spanValue.Seconds)
        Else
            Return String.Format("{0}d {1}h {2}m", spanValue.Days, _
                                 spanValue.Hours, _
                                 spanValue.Minutes)
        End If
    End Function

#End Region

#Region " Related Functions "

    ''' <summary>
    ''' The latest log of each batch process of the system process, in batch process order.
    ''' Without a context the logs come from the redemption data service, one batch group at a
    ''' time; with one, from CommonContext.
    ''' </summary>
    Public Shared Function GetLatestBySystem(systemProcessID As Lookup.SystemProcesses, Optional CommonContext As CommonContext = Nothing) As List(Of BatchProcessLog)
        Dim _Processes As List(Of Lookup.BatchProcess) = Configuration.Current.BatchProcesses.Where(Function(_Process) _Process.SystemProcessID = CInt(systemProcessID)).ToList()
        Dim _BatchProcessIDs As Integer() = _Processes.Select(Function(_Process) _Process.ID).ToArray()
        Dim _Logs As IEnumerable(Of BatchProcessLog)
        If CommonContext Is Nothing Then
            Dim _RedemptionDataService As IRedemptionDataService = DataServicesFactory.GetRedemptionDataService()
            _Logs = _Processes.Select(Function(_Process) _Process.BatchGroupID).Distinct().SelectMany(Function(_GroupID) _RedemptionDataService.GetAllBatchProcessLogsByGroup(_GroupID))
        Else
            _Logs = CommonContext.BatchProcessLogs.Where(Function(_Log) _BatchProcessIDs.Contains(_Log.BatchProcessID)).ToList()
        End If
        Return _Logs.Where(Function(_Log) _BatchProcessIDs.Contains(_Log.BatchProcessID)).
            GroupBy(Function(_Log) _Log.BatchProcessID).
            Select(Function(_Group) _Group.OrderByDescending(Function(_Log) _Log.ProcessStartDateTime).First()).
            OrderBy(Function(_Log) _Log.BatchProcessID).
            ToList()
    End Function

    Public Shared Function GetAllByGroup(batchGroupId As Lookup.BatchGroups, Optional CommonContext As CommonContext = Nothing) As List(Of BatchProcessLog)
        ' Without a context, the redemption data service does the lookup. With one, the group is
        ' resolved to process IDs from configuration and logs are read newest first. A group with
        ' no processes gives an empty list.
        If CommonContext Is Nothing Then
            'we should always be including the common context
            Dim _RedemptionDataService As IRedemptionDataService = DataServicesFactory.GetRedemptionDataService()
            Return _RedemptionDataService.GetAllBatchProcessLogsByGroup(CInt(batchGroupId))
        Else
            Dim _BatchProcessIDs As Integer() =
                Configuration.Current.BatchProcesses.
                    Where(Function(_Process) _Process.BatchGroupID = CInt(batchGroupId)).
                    Select(Function(_Process) _Process.ID).
                    ToArray()
            Return CommonContext.BatchProcessLogs.
                Where(Function(_Log) _BatchProcessIDs.Contains(_Log.BatchProcessID)).
                OrderByDescending(Function(_Log) _Log.ProcessStartDateTime).
                ToList()
        End If
    End Function

#End Region

End Class
