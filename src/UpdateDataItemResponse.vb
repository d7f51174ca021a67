Imports System.Runtime.Serialization

''' <summary>
''' The response of ICertificationDataService.UpdateDataItem.
''' </summary>
<DataContract()>
Public Class UpdateDataItemResponse
End Class
