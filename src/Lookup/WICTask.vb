Namespace Lookup
''' <summary>
''' The ctWICTaskStatus IDs that tasks are given; new tasks start at 1 (Not Started).
''' </summary>
Public Class WICTask

    Public Enum WICTaskStatuses
        NotStarted = 1
        InProgress = 2
        Complete = 3
    End Enum

End Class
End Namespace
