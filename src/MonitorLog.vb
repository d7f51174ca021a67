' Partial class that adds group name and ID properties to MonitorLog.
Partial Public Class MonitorLog
    Inherits MonitorLogBase

    Public Property GroupName As String

    Public Property GroupID As Integer

End Class
