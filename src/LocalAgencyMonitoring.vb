' Model for one local agency's monitoring record under a given FFY, and a static gateway for all
' monitoring data. Nearly every Shared method gets a common data service from DataServicesFactory
' on each call, passes its arguments straight through and returns the service's result. No state
' is kept between calls. The methods cover a chain of records: clinic monitorings, their links to
' monitoring functional areas, the tasks and follow-ups under each link, and the staff and contact
' staff tied to a clinic monitoring. The only instance behaviour is CopyValuesTo, which copies
' scalar fields onto another instance.
Imports System.Runtime.Serialization
Imports Tormevo.Model.Monitoring

<Serializable(), DataContract()>
Public Class LocalAgencyMonitoring
    Inherits ModelBase


    ''' <summary>
    ''' LocalAgencyID and FFY place a record. GetLocalAgencyMonitoringByFFY filters on the FFY
    ''' value.
    ''' </summary>
    <DataMember()>
    Public Property LocalAgencyID As Integer
    <DataMember()>
    Public Property FFY As Integer


    <DataMember()>
    Public Property IsOnSiteMonitoring As Boolean
    <DataMember()>
    Public Property IsScheduled As Boolean

    <DataMember()>
    Public Property ClinicMonitorings As LocalAgencyMonitoring
    <DataMember()>
    Public Property LocalAgency As LocalAgency

#Region " CRUD "
    ''' <summary>
    ''' Returns complete list of monitoring functional areas available for monitoring
    ''' </summary>
    Public Shared Function GetAllMonitoringFunctionalAreas() As List(Of MonitoringFunctionalArea)
        ' A data service is fetched fresh on each call, so this class holds no connection or
        ' cached result between calls.
        Return DataServicesFactory.GetCommonDataservice().GetAllMonitoringFunctionalAreas()
    End Function

    ''' <summary>
    ''' The result is the ClinicMonitoringToMonitoringFunctionalArea link rows for the given clinic
    ''' monitoring, not MonitoringFunctionalArea objects.
    ''' GetClinicMonitoringToMonitoringFunctionalAreaByClinicMonitoringID takes the same ID and
    ''' returns the same type.
    ''' </summary>
    Public Shared Function GetAllMonitoringFunctionalAreasByClinicMonitoringID(_ClinicMonitoringID As Integer) As List(Of ClinicMonitoringToMonitoringFunctionalArea)
        Return DataServicesFactory.GetCommonDataservice().GetAllMonitoringFunctionalAreasByClinicMonitoringID(_ClinicMonitoringID)
    End Function

    ''' <summary>
    ''' This goes one level below the functional area links. Given the ID of a
    ''' ClinicMonitoringToMonitoringFunctionalArea row, it returns the task-link rows under that
    ''' link.
    ''' </summary>
    Public Shared Function GetAllClinicMonitoringTasksByClinicMonitoringToMonitoringFunctionalAreaID(_ClinicMonitoringToMonitoringFunctionalAreaID As Integer) As List(Of ClinicMonitoringToMonitoringFunctionalAreaToClinicMonitoringTask)
        Return DataServicesFactory.GetCommonDataservice().GetAllClinicMonitoringTasksByClinicMonitoringToMonitoringFunctionalAreaID(_ClinicMonitoringToMonitoringFunctionalAreaID)
    End Function

    ''' <summary>
    ''' Returns complete list of monitoring tasks available for monitoring
    ''' </summary>
    Public Shared Function GetAllClinicMonitoringTasks() As List(Of ClinicMonitoringTask)
        Return DataServicesFactory.GetCommonDataservice().GetAllClinicMonitoringTasks()
    End Function
    ''' <summary>
    ''' Both IDs are required, so follow-ups are scoped to one task within one functional area link.
    ''' The result uses the same task-link type as the task lists.
    ''' </summary>
    Public Shared Function GetAllClinicMonitoringTaskFollowUpsForClinicMonitoringTask(ByVal ClinicMonitoringToMonitoringFunctionalAreaID As Integer, ByVal ClinicMonitoringTaskID As Integer) As List(Of ClinicMonitoringToMonitoringFunctionalAreaToClinicMonitoringTask)
        Return DataServicesFactory.GetCommonDataservice().GetAllClinicMonitoringTaskFollowUpsForClinicMonitoringTask(ClinicMonitoringToMonitoringFunctionalAreaID, ClinicMonitoringTaskID)
    End Function

    ''' <summary>
    ''' The single Integer is forwarded unchanged. The result type matches
    ''' GetAllClinicMonitoringTasksByClinicMonitoringToMonitoringFunctionalAreaID.
    ''' </summary>
    Public Shared Function GetClinicMonitoringToMonitoringFunctionalAreaToClinicMonitoringTasksByClinicMonitoringToMonitoringFunctionalAreaID(_MonitoringFunctionalAreaID As Integer) As List(Of ClinicMonitoringToMonitoringFunctionalAreaToClinicMonitoringTask)
        Return DataServicesFactory.GetCommonDataservice().GetClinicMonitoringToMonitoringFunctionalAreaToClinicMonitoringTasksByClinicMonitoringToMonitoringFunctionalAreaID(_MonitoringFunctionalAreaID)
    End Function

    ''' <summary>
    ''' Returns a single link row, not a list. The variant taking both a functional area ID and a
    ''' clinic monitoring ID narrows the lookup to one clinic monitoring.
    ''' </summary>
    Public Shared Function GetClinicMonitoringToMonitoringFunctionalAreaByFunctionalAreaID(_MonitoringFunctionalAreaID As Integer) As ClinicMonitoringToMonitoringFunctionalArea
        Return DataServicesFactory.GetCommonDataservice().GetClinicMonitoringToMonitoringFunctionalAreaByFunctionalAreaID(_MonitoringFunctionalAreaID)
    End Function

    Public Shared Function GetClinicMonitoringToMonitoringFunctionalAreaByClinicMonitoringID(_ClinicMonitoringID As Integer) As List(Of ClinicMonitoringToMonitoringFunctionalArea)
        Return DataServicesFactory.GetCommonDataservice().GetClinicMonitoringToMonitoringFunctionalAreaByClinicMonitoringID(_ClinicMonitoringID)
    End Function

    ''' <summary>
    ''' Returns ClinicMonitoringTask definitions, not per-monitoring task links.
    ''' GetClinicTaskListByFunctionalArea has the same signature and result type.
    ''' </summary>
    Public Shared Function GetAllClinicMonitoringTasksByMonitoringFunctionalAreaID(_MonitoringFunctionalAreaID As Integer) As List(Of ClinicMonitoringTask)
        Return DataServicesFactory.GetCommonDataservice().GetAllClinicMonitoringTasksByMonitoringFunctionalAreaID(_MonitoringFunctionalAreaID)
    End Function

    Public Shared Function GetClinicTaskListByFunctionalArea(_FunctionalAreaID As Integer) As List(Of ClinicMonitoringTask)
        Return DataServicesFactory.GetCommonDataservice().GetClinicTaskListByFunctionalArea(_FunctionalAreaID)
    End Function
    ''' <summary>
    ''' Add all local agencies to LocalAgencyMonitoring table
    ''' </summary>
    Public Shared Function AddNewLocalAgenciesToLocalAgencyMonitoring() As Boolean
        ' Takes no input. The Boolean from the data service is the caller's only indication of the
        ' outcome.
        Return DataServicesFactory.GetCommonDataservice().AddNewLocalAgenciesToLocalAgencyMonitoring()
    End Function

    Public Shared Function GetClinicMonitoringToMonitoringFunctionalAreaByFunctionalAreaIDAndCLinicMonitoringID(_MonitoringFunctionalAreaID As Integer, ByVal _ClinicMonitoringID As Integer) As ClinicMonitoringToMonitoringFunctionalArea
        Return DataServicesFactory.GetCommonDataservice().GetClinicMonitoringToMonitoringFunctionalAreaByFunctionalAreaIDAndCLinicMonitoringID(_MonitoringFunctionalAreaID, _ClinicMonitoringID)
    End Function

    Public Shared Function GetAllLocalAgenciesMonitoring() As List(Of LocalAgencyMonitoring)
        ' Returns rows for every FFY. Use GetLocalAgencyMonitoringByFFY to limit the result to one
        ' value.
        Return DataServicesFactory.GetCommonDataservice().GetAllLocalAgenciesMonitoring()
    End Function

    ''' <summary>
    ''' Returns list of all local agencies in LocalAgencyMonitoring table by FFY
    ''' </summary>
    Public Shared Function GetLocalAgencyMonitoringByFFY(ByVal _FFY As Integer) As List(Of LocalAgencyMonitoring)
        Return DataServicesFactory.GetCommonDataservice().GetLocalAgencyMonitoringByFFY(_FFY)
    End Function
    Public Shared Function GetAllClinicMonitoring() As List(Of ClinicMonitoring)
        Return DataServicesFactory.GetCommonDataservice().GetAllClinicMonitoring()
    End Function
    Public Shared Function GetClinicMonitoringByID(_ClinicMonitoringID As Integer) As ClinicMonitoring
        Return DataServicesFactory.GetCommonDataservice().GetClinicMonitoringByID(_ClinicMonitoringID)
    End Function

    ''' <summary>
    ''' Staff and contact staff are separate link types. Each is fetched by clinic monitoring ID and
    ''' has its own AddOrUpdate and Remove method further down.
    ''' </summary>
    Public Shared Function GetClinicMonitoringToStaff(_ClinicMonitoringID As Integer) As List(Of ClinicMonitoringToStaff)
        Return DataServicesFactory.GetCommonDataservice().GetClinicMonitoringToStaff(_ClinicMonitoringID)
    End Function

    Public Shared Function GetClinicMonitoringContactToStaff(_ClinicMonitoringID As Integer) As List(Of ClinicMonitoringContactToStaff)
        Return DataServicesFactory.GetCommonDataservice().GetClinicMonitoringContactToStaff(_ClinicMonitoringID)
    End Function
    ''' <summary>
    ''' There are three ways to list ClinicMonitoring rows: by clinic, by local agency, or by the ID
    ''' of a LocalAgencyMonitoring record.
    ''' </summary>
    Public Shared Function GetClinicMonitoringByClinicID(_ClinicID As Integer) As List(Of ClinicMonitoring)
        Return DataServicesFactory.GetCommonDataservice().GetClinicMonitoringByClinicID(_ClinicID)
    End Function
    Public Shared Function GetClinicMonitoringByLocalAgencyID(_LocalAgencyID As Integer) As List(Of ClinicMonitoring)
        Return DataServicesFactory.GetCommonDataservice().GetClinicMonitoringByLocalAgencyID(_LocalAgencyID)
    End Function
    Public Shared Function GetClinicMonitoringByLocalAgencyMonitoringID(_LocalAgencyMonitoringID As Integer) As List(Of ClinicMonitoring)
        Return DataServicesFactory.GetCommonDataservice().GetClinicMonitoringByLocalAgencyMonitoringID(_LocalAgencyMonitoringID)
    End Function

    ''' <summary>
    ''' Fetches one task-link row by its own ID, the single-row counterpart of the task-link list
    ''' lookups above.
    ''' </summary>
    Public Shared Function GetClinicMonitoringToMonitoringFunctionalAreaToClinicMonitoringTasksByID(_SelectedFunctionalAreaMonitoringTaskListID As Integer) As ClinicMonitoringToMonitoringFunctionalAreaToClinicMonitoringTask
        Return DataServicesFactory.GetCommonDataservice().GetClinicMonitoringToMonitoringFunctionalAreaToClinicMonitoringTasksByID(_SelectedFunctionalAreaMonitoringTaskListID)
    End Function

    ''' <summary>
    ''' The functional area and its task list go to the data service in one call, so they are handed
    ''' over as a unit.
    ''' </summary>
    Public Shared Function AddOrUpdateMonitoringFunctionalArea(ByVal _FunctionalArea As MonitoringFunctionalArea, ByVal _ClinicMonitoringTasks As List(Of ClinicMonitoringTask)) As Integer
        Return DataServicesFactory.GetCommonDataservice().AddOrUpdateMonitoringFunctionalArea(_FunctionalArea, _ClinicMonitoringTasks)
    End Function

    ''' <summary>
    ''' The AddOrUpdate methods pass the whole object and make no insert-or-update check in this
    ''' layer. Each returns the service's Integer unchanged.
    ''' </summary>
    Public Shared Function AddOrUpdateClinicMonitoring(ByVal _ClinicMonitoring As ClinicMonitoring) As Integer
        Return DataServicesFactory.GetCommonDataservice().AddOrUpdateClinicMonitoring(_ClinicMonitoring)
    End Function

    Public Shared Function AddOrUpdateClinicMonitoringToMonitoringFunctionalArea(ByVal _ClinicMonitoringToMonitoringFunctionalArea As ClinicMonitoringToMonitoringFunctionalArea) As Integer
        Return DataServicesFactory.GetCommonDataservice().AddOrUpdateClinicMonitoringToMonitoringFunctionalArea(_ClinicMonitoringToMonitoringFunctionalArea)
    End Function
    Public Shared Function AddOrUpdateClinicMonitoringToMonitoringFunctionalAreaToClinicMonitoringTask(ByVal _ClinicMonitoringToMonitoringFunctionalAreaToClinicMonitoringTask As ClinicMonitoringToMonitoringFunctionalAreaToClinicMonitoringTask) As Integer
        Return DataServicesFactory.GetCommonDataservice().AddOrUpdateClinicMonitoringToMonitoringFunctionalAreaToClinicMonitoringTask(_ClinicMonitoringToMonitoringFunctionalAreaToClinicMonitoringTask)

    End Function

    ''' <summary>
    ''' The whole LocalAgencyMonitoring instance is passed, including whatever ClinicMonitorings and
    ''' LocalAgency values it holds.
    ''' </summary>
    Public Shared Function AddOrUpdateLocalAgencyMonitoring(ByVal _LocalAgency As LocalAgencyMonitoring) As Integer
        Return DataServicesFactory.GetCommonDataservice().AddOrUpdateLocalAgencyMonitoring(_LocalAgency)
    End Function

    Public Shared Function AddOrUpdateClinicMonitoringToStaff(ByVal _ClinicMonitoringToStaff As ClinicMonitoringToStaff) As Integer
        Return DataServicesFactory.GetCommonDataservice().AddOrUpdateClinicMonitoringToStaff(_ClinicMonitoringToStaff)
    End Function

    Public Shared Function AddOrUpdateClinicMonitoringContactToStaff(ByVal _ClinicMonitoringContactToStaff As ClinicMonitoringContactToStaff) As Integer
        Return DataServicesFactory.GetCommonDataservice().AddOrUpdateClinicMonitoringContactToStaff(_ClinicMonitoringContactToStaff)
    End Function

    ''' <summary>
    ''' Keyed by clinic monitoring ID, so it targets staff links through their clinic monitoring
    ''' rather than one row at a time. The surrounding parentheses do not change the Boolean
    ''' returned.
    ''' </summary>
    Public Shared Function RemoveClinicMonitoringToStaff(_ClinicMonitoringID As Integer) As Boolean
        Return (DataServicesFactory.GetCommonDataservice().RemoveClinicMonitoringToStaff(_ClinicMonitoringID))
    End Function
    Public Shared Function RemoveClinicMonitoringContactToStaff(_ClinicMonitoringID As Integer) As Boolean
        Return (DataServicesFactory.GetCommonDataservice().RemoveClinicMonitoringContactToStaff(_ClinicMonitoringID))
    End Function
    ''' <summary>
    ''' Takes a single task list ID. RemoveClinicMonitoringFunctionalAreaTasks instead takes a list
    ''' of task-link objects in one call.
    ''' </summary>
    Public Shared Function RemoveClinicTaskList(_ClinicTaskListID As Integer) As Boolean
        Return (DataServicesFactory.GetCommonDataservice().RemoveClinicTaskList(_ClinicTaskListID))
    End Function
    Public Shared Function RemoveClinicMonitoringFunctionalAreaTasks(ClinicMonitoringTaskList As List(Of ClinicMonitoringToMonitoringFunctionalAreaToClinicMonitoringTask)) As Boolean
        Return (DataServicesFactory.GetCommonDataservice().RemoveClinicMonitoringFunctionalAreaTasks(ClinicMonitoringTaskList))
    End Function

    Public Shared Function RemoveMonitoringFunctionalArea(_FunctionalAreaID As Integer) As Boolean
        Return (DataServicesFactory.GetCommonDataservice().RemoveMonitoringFunctionalArea(_FunctionalAreaID))
    End Function

    Public Shared Function RemoveClinicMonitoringSchedule(_ClinicMonitoringID As Integer) As Boolean
        Return (DataServicesFactory.GetCommonDataservice().RemoveClinicMonitoringSchedule(_ClinicMonitoringID))
    End Function

    ''' <summary>
    ''' Argument order matters: the first is the functional area being replaced and the second its
    ''' replacement.
    ''' </summary>
    Public Shared Function ChangeScheduledMonitoringFunctionalArea(_PreviousFunctionalAreaID As Integer, _NewFunctionalAreaID As Integer) As Boolean
        Return (DataServicesFactory.GetCommonDataservice().ChangeScheduledMonitoringFunctionalArea(_PreviousFunctionalAreaID, _NewFunctionalAreaID))
    End Function

    Public Shared Function CloseMonitoringTask(_MonitoringTask As ClinicMonitoringTask) As Boolean

    End Function

    ''' <summary>
    ''' Item1 is an Integer and Item2 a nullable Integer, so callers must handle Item2 being
    ''' Nothing.
    ''' </summary>
    Public Shared Function GetCountOfOpenFollowupTasksForMonitoringTask(ByVal ClinicMonitoringToMonitoringFunctionalAreaID As Integer, ByVal ClinicMonitoringTaskID As Integer) As Tuple(Of Integer, Integer?)

        Return DataServicesFactory.GetCommonDataservice().GetCountOfOpenFollowupTasksForMonitoringTask(ClinicMonitoringToMonitoringFunctionalAreaID, ClinicMonitoringTaskID)

    End Function

    ''' <summary>
    ''' Scoped to a whole clinic monitoring, unlike the follow-up count above, which needs a link ID
    ''' and a task ID.
    ''' </summary>
    Public Shared Function GetCountOfOpenTasksForClinicMonitoring(ByVal ClinicMonitoringID As Integer) As Integer

        Return DataServicesFactory.GetCommonDataservice().GetCountOfOpenTasksForClinicMonitoring(ClinicMonitoringID)

    End Function

    ''' <summary>
    ''' Gets the latest completed date for followups on the current monitoring task.  
    ''' However, this is NOT the same as the CompletedDate for the MonitoringTask itself.
    ''' 
    ''' CompletedDate -> This is explicity set by the user
    ''' LatestFollowupCompletedDate -> This is the MAX Completed Date of all of the followups
    ''' for the parent ClinicMonitoringTask
    ''' 
    ''' </summary>
    ''' <param name="ClinicMonitoringToMonitoringFunctionalAreaID">ID of the current clinic monitoring to monitoring functional area</param>
    ''' <param name="ClinicMonitoringTaskID">ID of the current clinic monitoring task</param>
    Public Shared Function GetLatestFollowupCompletedDateForClinicMonitoringTask(ByVal ClinicMonitoringToMonitoringFunctionalAreaID As Integer, ByVal ClinicMonitoringTaskID As Integer) As Date?

        ' The result is nullable, so callers must handle Nothing before using the date.
        Return DataServicesFactory.GetCommonDataservice().GetLatestFollowupCompletedDateForClinicMonitoringTask(ClinicMonitoringToMonitoringFunctionalAreaID, ClinicMonitoringTaskID)

    End Function

    ''' <summary>
    ''' This is the clinic monitoring-level counterpart of the follow-up date lookup. It is also
    ''' nullable, so check HasValue before use.
    ''' </summary>
    Public Shared Function GetLatestCompletedDateForClinicMonitoring(ByVal ClinicMonitoringID As Integer) As Date?

        Return DataServicesFactory.GetCommonDataservice().GetLatestCompletedDateForClinicMonitoring(ClinicMonitoringID)
    End Function
#End Region

    ''' <summary>
    ''' Copies only ID and the four scalar fields, so the target keeps its own ClinicMonitorings and
    ''' LocalAgency. ByRef has no effect because Target is never reassigned. A Nothing target throws
    ''' NullReferenceException.
    ''' </summary>
    Public Overloads Sub CopyValuesTo(ByRef Target As LocalAgencyMonitoring)
        With Target
            .ID = Me.ID
            .LocalAgencyID = Me.LocalAgencyID
            .FFY = Me.FFY
            .IsOnSiteMonitoring = Me.IsOnSiteMonitoring
            .IsScheduled = Me.IsScheduled
        End With
    End Sub

End Class
