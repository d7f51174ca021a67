Imports System.Runtime.Serialization

''' <summary>
''' The request of ICertificationDataService.UpdateDataItem.
''' </summary>
<DataContract()>
Public Class UpdateDataItemRequest
End Class
