''' <summary>
''' The stored log entity of a monitor entry; MonitorLog adds its grouping fields.
''' </summary>
Public Class MonitorLogBase
    Inherits ModelBase
End Class
