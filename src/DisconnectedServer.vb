' Serializable data-contract model that holds a single server MAC address string, which is stored
' and returned unchanged.
Imports System.Runtime.Serialization
<DataContract()> _
Partial Public Class DisconnectedServer
    Inherits ModelBase
    Private _MACAddress As String
    <DataMember()> _
    Public Overridable Property MACAddress() As String
        Get
            Return _MACAddress
        End Get
        Set(ByVal value As String)
            _MACAddress = value

        End Set
    End Property
End Class
