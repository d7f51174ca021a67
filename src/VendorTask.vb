''' <summary>
''' VendorTask object holding the properties of a task assigned for a vendor
''' </summary>
Public Class VendorTask
    Inherits ModelBase


    Public Property TaskPrority As String
    Public Property TaskStatus As String
    Public Property TaskDescription As String
    Public Property TaskType As String
    Public Property Comment As String
    ''' <summary>
    ''' Both dates are nullable, so Nothing is a legal value and readers must handle a task with
    ''' no completion date.
    ''' </summary>
    Public Property AssignmentDate As Date?
    Public Property CompletionDate As Date?
    Public Property AssignedByUserID As String
    Public Property NavPage As String


End Class


'Management Class
Public Class VendorTaskManagement
    Inherits ModelBase


    Public Shared Function SearchVendorTasks(VendorName As String) As List(Of VendorTask)

        ' A fresh list is built on every call, so callers may alter the result without
        ' affecting other callers.
        Dim Tasks As New List(Of VendorTask)
        Return Tasks

    End Function
End Class
