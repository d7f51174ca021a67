Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Namespace Global.Tormevo.Framework.Serialization
    ''' <summary>
    ''' Binary serialization of <Serializable> objects (BinaryFormatter), for round trips such as
    ''' SSO's encrypted pass key. Deserialize only data this application produced, or pass a binder
    ''' that allows only the types the data should hold.
    ''' </summary>
    Public Class Binary
        Public Shared Function SerializeToByteArray(ByVal value As Object) As Byte()
            Using stream As New MemoryStream()
                Dim formatter As New BinaryFormatter()
                formatter.Serialize(stream, value)
                Return stream.ToArray()
            End Using
        End Function

        Public Shared Function Deserialize(ByVal bytes As Byte(), Optional ByVal binder As SerializationBinder = Nothing) As Object
            Using stream As New MemoryStream(bytes)
                Dim formatter As New BinaryFormatter() With {.Binder = binder}
                Return formatter.Deserialize(stream)
            End Using
        End Function
    End Class
End Namespace
