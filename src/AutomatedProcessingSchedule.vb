' Answers whether one processing type is due at a given time, and records that it has run. The
' constructor loads every automated processing task once. IsProcessingScheduled and
' UpdateLastExecutionDate then look the task up by AutomatedProcessingType, so both that property
' and Executiondatetime must be set before either is called.
Imports System.Runtime.Serialization, System.Linq
<DataContract()>
Public Class AutomatedProcessingSchedule
    Inherits ModelBase

    Public Sub New()
        Initialize()

    End Sub

    Public Property AutomatedProcessingType As AutomatedProcessingType
    Public Property Executiondatetime As Date

    Public Property AllProcessingTasks As List(Of AutomatedProcessingTask)

    Private Sub Initialize()

        'Pull Automated Processing Schedules from Database
        AllProcessingTasks = DataServicesFactory.GetCommonDataservice.GetAllAutomatedProcessingTasks()

    End Sub

    Public Function IsProcessingScheduled() As Boolean
        ' SingleOrDefault throws if more than one task has this type. If no task has it, the
        ' method returns False.
        Dim Task = (From t In AllProcessingTasks
                    Where t.AutomatedProcessingTypeID = Me.AutomatedProcessingType).SingleOrDefault()
        If Task IsNot Nothing Then
            Return Task.IsScheduled(Executiondatetime)
        End If
        Return False
    End Function

    Public Sub UpdateLastExecutionDate()
        ' Writes the date to the database and then to the cached task, so a later
        ' IsProcessingScheduled on this instance sees the new date.
        DataServicesFactory.GetCommonDataservice.UpdateAutomatedProcessingTaskLastExecutionDate(Me.AutomatedProcessingType, Executiondatetime)
        Dim Task = (From t In AllProcessingTasks
                    Where t.AutomatedProcessingTypeID = Me.AutomatedProcessingType).SingleOrDefault()
        If Task IsNot Nothing Then
            Task.LastExecutionDate = Executiondatetime
        End If
    End Sub

    Private Function CanBeExecuted(ByVal dayscheduled As Integer) As Boolean
        Dim numdaysinmonth = System.DateTime.DaysInMonth(TormevoDate.Year, TormevoDate.Month)
        Return numdaysinmonth < dayscheduled
    End Function

End Class
