''' <summary>
''' Serializable data contract pairing one EBT request of any type with the response message it
''' received. CreateList wraps a single pair in a new list for callers that expect a list of
''' exchanges.
''' </summary>
<Global.System.Serializable, Global.System.Runtime.Serialization.DataContract> _
Public Class EBTRequestResponsePair(Of TRequest)

    <Global.System.Runtime.Serialization.DataMember> _
    Public Property Request As TRequest

    <Global.System.Runtime.Serialization.DataMember> _
    Public Property Response As EBTResponseMessage

    Public Sub New(request As TRequest, response As EBTResponseMessage)
        Me.Request = request
        Me.Response = response
    End Sub

    Public Shared Function CreateList(request As TRequest, response As EBTResponseMessage) As List(Of EBTRequestResponsePair(Of TRequest))

        Dim result As List(Of EBTRequestResponsePair(Of TRequest))

        result = New List(Of EBTRequestResponsePair(Of TRequest))
        result.Add(New EBTRequestResponsePair(Of TRequest)(request, response))

        Return result

    End Function


End Class
