Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates

Namespace Global.Tormevo.Framework
    Public Class TormevoX509Validator
        ''' <summary>
        ''' ServicePointManager callback for the service connections: a server certificate is
        ''' accepted only when the SSL checks found no error (trusted chain, matching name).
        ''' </summary>
        Public Shared Function CertificateValidationCallBack(ByVal sender As Object, ByVal certificate As X509Certificate, ByVal chain As X509Chain, ByVal sslPolicyErrors As SslPolicyErrors) As Boolean
            Return sslPolicyErrors = SslPolicyErrors.None
        End Function
    End Class
End Namespace
