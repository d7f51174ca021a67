''' <summary>
''' Serializable data contract holding one request string, set through the constructor.
''' </summary>
<Global.System.Serializable, Global.System.Runtime.Serialization.DataContract> _
Public Class EBTRequestDescription

    <Global.System.Runtime.Serialization.DataMember> _
    Public Property RequestString As String

    Public Sub New(RequestString As String)
        Me.RequestString = RequestString
    End Sub

End Class
