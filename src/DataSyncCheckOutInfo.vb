Imports System.Runtime.Serialization

''' <summary>
''' The checkout state of a clinic for offline synchronization, as GetCheckOutInfo returns it.
''' </summary>
<DataContract()>
Public Class DataSyncCheckOutInfo
    <DataMember()>
    Public Property CheckoutDate As DateTime?
End Class
