' Checks whether a TCP server accepts connections within a timeout. IsServerAvailable gets an
' address from GetIPAddress. That function returns IPv4 text unchanged when both IsIPAddress and
' IPAddress.TryParse accept it, and otherwise asks DNS for the first listed address.
' IsServerAvailable then tries a connect bounded by the timeout and closes the client whether or
' not the connect succeeded.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions

Public Class TCPIPCommunications

    Public Shared Function IsIPAddress(ByVal sHostString As String) As Boolean
        Dim sMatchPattern As String = "\b(?:(?:25[0-5]|2[0-4][0-9]|[01]?[0-9][0-9]?)\.){3}(?:25[0-5]|2[0-4][0-9]|[01]?[0-9][0-9]?)\b"
        Dim oMatch As Match = Regex.Match(sHostString, sMatchPattern)
        If oMatch IsNot Nothing AndAlso oMatch.Success Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Shared Function GetIPAddress(ByVal sHostString As String) As String
        Dim oParsedIP As System.Net.IPAddress = Nothing
        If IsIPAddress(sHostString) AndAlso System.Net.IPAddress.TryParse(sHostString, oParsedIP) Then
            Return sHostString
        Else
            ' Host names and anything else the two checks reject come here. Only the first address
            ' in the list is used.
            Dim oHostEntry As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(sHostString)
            If oHostEntry IsNot Nothing AndAlso oHostEntry.AddressList.Length > 0 Then
                Return oHostEntry.AddressList(0).ToString
            Else
                Return Nothing
            End If
        End If
    End Function

    Public Shared Function IsServerAvailable(ByVal pServer As String, ByVal pPort As Integer, Optional ByVal pTimeoutInMilliseconds As Integer = 1500) As Boolean
        Dim oIP As System.Net.IPAddress = Nothing
        Dim oTCPClient As System.Net.Sockets.TcpClient = Nothing

        Try
            ' If GetIPAddress returns Nothing, Parse throws, and the Catch turns that into a False
            ' result.
            oIP = System.Net.IPAddress.Parse(GetIPAddress(pServer))
            oTCPClient = New System.Net.Sockets.TcpClient(oIP.AddressFamily)
            oTCPClient.NoDelay = True
            Dim oResult As IAsyncResult = oTCPClient.BeginConnect(oIP, pPort, Nothing, Nothing)
            ' WaitOne returns False once the timeout passes without the connect finishing. With
            ' the default 1500, a silent host gives False after about 1.5 seconds. Connected is
            ' still checked because a refused connect also completes.
            Dim oSuccess As Boolean = oResult.AsyncWaitHandle.WaitOne(pTimeoutInMilliseconds, True)
            If oSuccess = True AndAlso oTCPClient.Connected Then
                Return True
            End If

        Catch
            ' The client is closed in the Finally block.
        Finally
            oIP = Nothing
            If oTCPClient IsNot Nothing Then
                Try
                    ' Errors from Close are swallowed so the function can still return its result.
                    oTCPClient.Close()

                Catch ex As Exception
                Finally
                    oTCPClient = Nothing
                End Try
            End If

        End Try

        Return False
    End Function
End Class
