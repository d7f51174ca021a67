Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports Tormevo.Framework
Imports System.ServiceModel.Description
Imports System.Configuration
Imports System.Net

Public Class DataServiceBase
    Implements IDataService
    ''' <summary>
    ''' This is a process-wide cache of the transfer-encrypted service credentials, shared by every
    ''' instance and filled lazily by GetClientCredentials. String.Empty marks the not-yet-loaded
    ''' state.
    ''' </summary>
    Private Shared EncryptedUsername As String = String.Empty
    Private Shared EncryptedPassword As String = String.Empty
    Private Shared appConfigPublicKey As String = "<APP_CONFIG_KEY>"
    Private Shared transferPublicKey As String = "<TRANSFER_KEY>"
    Private Shared m_synclock As New Object

    Public Shared Function CreateSessionToken(param1 As String, param2 As String) As String
        ' The token joins the current UTC time and both parameters with commas, then encrypts the
        ' result with the transfer key. The time text follows the current culture's DateTime
        ' format.
        Dim sessionTokenString = String.Format("{0},{1},{2}", DateTime.UtcNow, param1, param2)
        Dim encryptedSessionToken = Encryption64.Encrypt(sessionTokenString, transferPublicKey)
        Return encryptedSessionToken
    End Function

    ''' <summary>
    ''' Gets the User ID of the logged in user.
    ''' </summary>
    ''' <value>The logged in user ID.</value>
    ''' <remarks>
    ''' All data operations performed via the Data Service layer
    ''' should be performed via toe <paramref name="Principal Invoker"/>,
    ''' which is represented by the <see cref="LoggedInUserID" /> integer value
    ''' </remarks>
    Public ReadOnly Property LoggedInUserID As Integer Implements IDataService.LoggedInUserID
        Get
            ' Web requests take the ID from the session key AppUserID. A request with no such
            ' entry falls back to 1.
            If Not System.Web.HttpContext.Current Is Nothing Then
                If Not System.Web.HttpContext.Current.Session("AppUserID") Is Nothing Then
                    Return CInt(System.Web.HttpContext.Current.Session("AppUserID"))
                Else
                    Return 1
                End If
            Else
                ' Outside ASP.NET, a WCF call may carry the ID in an incoming header named UserID
                ' in the expected namespace. The number is read from the header's Actor string,
                ' not from a body.
                If Not OperationContext.Current Is Nothing AndAlso Not OperationContext.Current.IncomingMessageHeaders Is Nothing Then
                    Dim appUserHeaderInfo As MessageHeaderInfo = OperationContext.Current.IncomingMessageHeaders.Where(Function(Header) Header.Name = "UserID" And Header.Namespace = "Tormevo.Clinic.ViewModel").FirstOrDefault
                    If appUserHeaderInfo IsNot Nothing Then
                        Dim appUserID = CInt(appUserHeaderInfo.Actor)
                        ' Only IDs of 2 or more are taken from the header, so 0, 1 or a negative
                        ' value fall through to the default of 1. CInt throws if Actor is not
                        ' numeric.
                        If appUserID >= 2 Then
                            Return appUserID
                        End If
                    End If
                End If
                Return 1
            End If
        End Get
    End Property

    Public Function GetClientCredentials(isDynamic As Boolean) As System.ServiceModel.Description.ClientCredentials
        Dim clientCredential As New Description.ClientCredentials
        If Not isDynamic Then
            ' This is double-checked locking. The unlocked test skips the lock once both values
            ' are cached, and the test inside the lock stops a thread that waited from loading and
            ' encrypting again.
            If String.IsNullOrEmpty(EncryptedUsername) OrElse String.IsNullOrEmpty(EncryptedPassword) Then
                SyncLock (m_synclock)
                    If String.IsNullOrEmpty(EncryptedUsername) OrElse String.IsNullOrEmpty(EncryptedPassword) Then

                        ' The setting holds "username;password" encrypted with the config key. It
                        ' is decrypted, split on semicolons with empty parts dropped, and parts 0
                        ' and 1 are used.
                        Dim encryptedString = ConfigurationManager.AppSettings.Item("TormevoSecureServiceEncryptionKey")
                        Dim decryptedString As String = Encryption64.Decrypt(encryptedString, appConfigPublicKey)
                        Dim clientUserName As String = String.Empty
                        Dim clientpwd As String = String.Empty

                        ' When the decrypted text is empty or lacks a semicolon, both names stay
                        ' empty, and those empty values are what gets encrypted and cached.
                        If Not String.IsNullOrEmpty(decryptedString) AndAlso decryptedString.Contains(";") Then
                            Dim credentials As String() = decryptedString.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
                            clientUserName = credentials(0)
                            clientpwd = credentials(1)
                        End If

                        EncryptedUsername = Encryption64.Encrypt(clientUserName, transferPublicKey)
                        EncryptedPassword = Encryption64.Encrypt(clientpwd, transferPublicKey)

                        ' The certificate callback is process-wide, so it is set only if none
                        ' exists, and only during this first credential load.
                        If ServicePointManager.ServerCertificateValidationCallback Is Nothing Then
                            ServicePointManager.ServerCertificateValidationCallback = AddressOf TormevoX509Validator.CertificateValidationCallBack
                        End If
                    End If
                End SyncLock
            End If
            clientCredential.UserName.UserName = EncryptedUsername
            clientCredential.UserName.Password = EncryptedPassword
        Else
            ' The dynamic path is never cached. Each call re-encrypts the current login name and
            ' session token, with the token sent in the password field.
            clientCredential.UserName.UserName = Encryption64.Encrypt(AppUser.LoginUserName, transferPublicKey)
            clientCredential.UserName.Password = Encryption64.Encrypt(AppUser.SessionToken, transferPublicKey)
        End If


        Return clientCredential
    End Function

End Class
