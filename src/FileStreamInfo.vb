Imports System.Runtime.Serialization

''' <summary>
''' The file sent to ITormevoFileService.Upload.
''' </summary>
<DataContract()>
Public Class FileStreamInfo
End Class
