''' <summary>
''' Holds an offline flag together with clinic IDs kept as a single string.
''' </summary>
Public Class OfflineClinicFlag
    Public Overridable Property IsOffline As Boolean
    Public Overridable Property ClinicIDs As String
End Class
