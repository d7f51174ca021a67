' Stand-in for the geocoding web service that GeoCoder.GetGeocodeData (src/GeoCoder.vb) calls: its XML
' API, GET <base address>maps/api/geocode/xml?address=<text>&sensor=false answering a <GeocodeResponse>.
' A plain HTTP server (HttpListener) on the base address it is given (the GeoCoder_BaseAddress setting,
' a loopback address). It knows the places it is told (address -> latitude, longitude) and answers, for
' the address it is asked about, status OK with that address and its location, or ZERO_RESULTS for an
' address it does not know, and 404 for any other path. Written from the caller in src/.
Imports System.Globalization
Imports System.Net
Imports System.Text
Imports System.Threading
Imports System.Xml.Linq

Namespace Geocoder

    Public NotInheritable Class GeocodeService
        Implements IDisposable

        Private ReadOnly m_Listener As New HttpListener
        Private ReadOnly m_Places As New Dictionary(Of String, Tuple(Of Decimal, Decimal))(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly m_Thread As Thread

        ''' <summary>Starts answering on baseAddress (e.g. http://127.0.0.1:48731/).</summary>
        Public Sub New(baseAddress As String)
            m_Listener.Prefixes.Add(If(baseAddress.EndsWith("/"), baseAddress, baseAddress & "/"))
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
                If Not context.Request.Url.AbsolutePath.EndsWith("/maps/api/geocode/xml", StringComparison.OrdinalIgnoreCase) Then
                    context.Response.StatusCode = 404
                    context.Response.Close()
                    Continue While
                End If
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

End Namespace
