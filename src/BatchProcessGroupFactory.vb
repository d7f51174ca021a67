Imports System.Collections.Generic
''' <summary>
''' Builds BatchProcessGroup objects for the processing dashboard. Instance methods wrap a log
''' list with a display name, while the shared methods return the raw lists.
''' </summary>
Public Class BatchProcessGroupFactory

#Region " Properties "

    ''' <summary>
    ''' Data for batches to display
    ''' </summary>
    ''' <remarks>
    ''' Default = Today
    ''' </remarks>
    Public Property AsOfDate As DateTime

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Default Constructor
    ''' </summary>
    Public Sub New()
        ' Uses TormevoDate rather than the system clock, and keeps only the date part so
        ' any time of day is dropped.
        AsOfDate = TormevoDate.Today.Date
    End Sub

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="asOfDate">ACH As Of Date</param>
    Public Sub New(asOfDate As DateTime)
        Me.AsOfDate = asOfDate
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Get the batches that should be shown on the Processing Dashboard and show the last log for each batch.
    ''' </summary>
    Public Function GetBatchOverviewProcessGroup() As BatchProcessGroup
        ' The overview group is the only one built without a group name.
        Return New BatchProcessGroup(GetOverviewBatchProcessLogs())
    End Function

    ''' <summary>
    ''' Get a workflow of batches by system process ID and show the last log for each batch.
    ''' </summary>
    ''' <param name="systemProcessID">System process ID</param>
    Public Function GetBatchFlowProcessGroup(systemProcessID As Tormevo.Model.Lookup.SystemProcesses) As BatchProcessGroup
        ' Keeps only the latest log for each batch in this process, with the group named from
        ' the SystemProcess lookup.
        Return New BatchProcessGroup(Lookup.SystemProcess.GetName(systemProcessID), BatchProcessLog.GetLatestBySystem(systemProcessID, Nothing))
    End Function

    ''' <summary>
    ''' Get a group of batch logs by batch group ID and show all their logs.
    ''' </summary>
    ''' <param name="batchGroupID">Batch group ID</param>
    Public Function GetBatchProcessGroup(batchGroupID As Tormevo.Model.Lookup.BatchGroups) As BatchProcessGroup
        ' The data service takes the group as a plain integer, so the enum is cast to its
        ' underlying value.
        Return New BatchProcessGroup(Lookup.BatchGroup.GetName(batchGroupID), GetBatchProcessLogs(CInt(batchGroupID)))
    End Function

    ''' <summary>
    ''' Get an process group of batch log by batch group ID.
    ''' </summary>
    ''' <param name="batchGroupID">Batch group ID</param>
    Public Function GetAllLogsProcessGroup(batchGroupID As Tormevo.Model.Lookup.BatchGroups) As BatchProcessGroup
        Return New BatchProcessGroup(Lookup.BatchGroup.GetName(batchGroupID), BatchProcessLog.GetAllByGroup(batchGroupID, Nothing))
    End Function

    ''' <summary>
    ''' Get the batches that should be shown on the Processing Dashboard
    ''' </summary>
    Public Shared Function GetOverviewBatchProcessLogs() As IList(Of BatchProcessLog)
        Return DataServicesFactory.GetRedemptionDataService().GetBatchProcessLogs()
    End Function

    ''' <summary>
    ''' Get a workflow of batches by system process ID
    ''' </summary>
    ''' <param name="systemProcessID">System process ID as number</param>
    Public Shared Function GetFlowBatchProcessLogs(systemProcessID As Integer) As IList(Of BatchProcessLog)
        ' CType accepts any integer, even one that matches no defined SystemProcesses member.
        Return BatchProcessLog.GetLatestBySystem(CType(systemProcessID, Model.Lookup.SystemProcesses), Nothing)
    End Function

    ''' <summary>
    ''' Get a group of batch logs by batch group ID
    ''' </summary>
    ''' <param name="batchGroupID">Group ID as number</param>
    Public Shared Function GetBatchProcessLogs(batchGroupID As Integer) As IList(Of BatchProcessLog)
        Return DataServicesFactory.GetRedemptionDataService().GetBatchProcessLogsByGroup(batchGroupID)
    End Function

#End Region

End Class
