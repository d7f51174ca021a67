' Stand-in for the geocoding web service that GeoCoder.GetGeocodeData calls (its XML API:
' GET <base>?address=<text>&sensor=false answering a <GeocodeResponse>). Used only by the Area N
' tests: an HttpListener on 127.0.0.1 at a free port, started by the test. It knows the places the
' test gives it (address -> latitude, longitude) and answers, for the address it is asked about,
' status OK with that address and its location, or ZERO_RESULTS for an address it does not know.
Imports System.Globalization
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Xml.Linq

Friend NotInheritable Class GeocodeStandIn
    Implements IDisposable

    Private ReadOnly m_Listener As New HttpListener
    Private ReadOnly m_Places As New Dictionary(Of String, Tuple(Of Decimal, Decimal))(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly m_Thread As Thread

    ''' <summary>The base address to give GeoCoder.BaseAddress.</summary>
    Public ReadOnly Property BaseAddress As String

    Public Sub New()
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        BaseAddress = "http://127.0.0.1:" & port & "/maps/api/geocode/xml"
        m_Listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        m_Listener.Start()
        m_Thread = New Thread(AddressOf Serve) With {.IsBackground = True}
        m_Thread.Start()
    End Sub

    Public Sub AddPlace(address As String, latitude As Decimal, longitude As Decimal)
        SyncLock m_Places
            m_Places(address) = Tuple.Create(latitude, longitude)
        End SyncLock
    End Sub

    Private Sub Serve()
        While m_Listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = m_Listener.GetContext()
            Catch
                Return
            End Try
            Dim address = If(context.Request.QueryString("address"), String.Empty)
            Dim place As Tuple(Of Decimal, Decimal) = Nothing
            Dim known As Boolean
            SyncLock m_Places
                known = m_Places.TryGetValue(address, place)
            End SyncLock
            Dim response As New XElement("GeocodeResponse", New XElement("status", If(known, "OK", "ZERO_RESULTS")))
            If known Then
                response.Add(New XElement("result",
                    New XElement("formatted_address", address),
                    New XElement("geometry", New XElement("location",
                        New XElement("lat", place.Item1.ToString(CultureInfo.InvariantCulture)),
                        New XElement("lng", place.Item2.ToString(CultureInfo.InvariantCulture))))))
            End If
            Dim body = Encoding.UTF8.GetBytes(New XDocument(New XDeclaration("1.0", "UTF-8", Nothing), response).ToString())
            context.Response.ContentType = "application/xml; charset=UTF-8"
            context.Response.ContentLength64 = body.Length
            context.Response.OutputStream.Write(body, 0, body.Length)
            context.Response.Close()
        End While
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Listener.Close()
    End Sub

End Class
