Imports System.Threading

Namespace Global.Tormevo.Framework
    Public Module Utilities

        ''' <summary>
        ''' Runs the actions at the same time and returns when all have finished. An exception
        ''' thrown by any of them is rethrown inside an AggregateException after the others end.
        ''' </summary>
        Public Sub StartAsynchronousTasksAndWait(ByVal ParamArray actions As Action())
            Parallel.Invoke(actions)
        End Sub

        ''' <summary>
        ''' Starts the actions on background threads and returns at once, without waiting for them.
        ''' </summary>
        Public Sub StartAsynchronousTasks(ByVal ParamArray actions As Action())
            For Each action As Action In actions
                Task.Factory.StartNew(action, CancellationToken.None, TaskCreationOptions.LongRunning, TaskScheduler.Default)
            Next
        End Sub

    End Module
End Namespace
