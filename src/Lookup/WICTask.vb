Namespace Lookup
''' <summary>
''' The ctWICTaskStatus ID a finished task is given (new tasks start at 1, Not Started).
''' </summary>
Public Class WICTask

    Public Enum WICTaskStatuses
        Complete = 3
    End Enum

End Class
End Namespace
