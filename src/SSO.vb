Imports Tormevo.Framework
Imports Tormevo.Framework.Encryption
Imports Tormevo.Framework.Serialization

<Serializable()> _
Partial Public Class SSO
    Inherits ModelBase


    Public Sub New()

    End Sub


    Private m_UserName As String
    Property UserName As String
        Get
            Return m_UserName
        End Get
        Set(value As String)
            m_UserName = value
        End Set
    End Property

    Private m_Password As String
    Property Password As String
        Get
            Return m_Password
        End Get
        Set(value As String)
            m_Password = value
        End Set
    End Property

    Private m_RedirectUrl As String
    Property RedirectUrl As String
        Get
            Return m_RedirectUrl
        End Get
        Set(value As String)
            m_RedirectUrl = value
        End Set
    End Property

    Private m_SessionID As String
    Property SessionID As String
        Get
            Return m_SessionID
        End Get
        Set(value As String)
            m_SessionID = value
        End Set
    End Property

    ''' <summary>
    ''' Only SSOEncrypt sets this field. SSODecrypt takes its pass key as an argument and does not
    ''' store it here.
    ''' </summary>
    Private m_SSOPasskey As String
    ReadOnly Property SSOPasskey As String
        Get
            Return m_SSOPasskey
        End Get
    End Property

    ''' <summary>
    ''' Serializes this whole object and encrypts the bytes with Triple DES to form the pass key.
    ''' Any exception returns False and leaves the previous pass key in place, because the field is
    ''' assigned only after encryption succeeds.
    ''' </summary>
    Function SSOEncrypt() As Boolean
        Try
            ''TDES the object itself
            Dim ByteArray As Byte() = Binary.SerializeToByteArray(Me)

            ' The result is stored rather than returned. Callers read it through SSOPasskey after
            ' a True result.
            m_SSOPasskey = TripleDES.EncryptByteArray(ByteArray, "")
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reverses SSOEncrypt: it decrypts the pass key, deserializes it through PasskeyBinder, and
    ''' copies UserName, Password, RedirectUrl and SessionID onto this instance. The copies happen
    ''' only after decryption, deserialization and the cast to SSO have all succeeded, so when it
    ''' returns False this object is unchanged.
    ''' </summary>
    Function SSODecrypt(SSOPasskey As String) As Boolean
        Dim DeserializedObject As New Object
        Dim MySSO = New SSO
        Dim ReturnedBytes As Byte()

        Try
            ReturnedBytes = TripleDES.DecryptToByteArray(SSOPasskey, "")
            DeserializedObject = Binary.Deserialize(ReturnedBytes, New PasskeyBinder)
            MySSO = DirectCast(DeserializedObject, SSO)

            Me.UserName = MySSO.UserName
            Me.Password = MySSO.Password
            Me.RedirectUrl = MySSO.RedirectUrl
            Me.SessionID = MySSO.SessionID

            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Lets a pass key build only an SSO; AppUser is the declared type of ModelBase's user
    ''' fields. Any other type is refused before an object of it is made.
    ''' </summary>
    Private Class PasskeyBinder
        Inherits SerializationBinder

        Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
            ' Only the type name is compared; assemblyName is not checked.
            If typeName = GetType(SSO).FullName Then Return GetType(SSO)
            If typeName = GetType(AppUser).FullName Then Return GetType(AppUser)
            Throw New SerializationException(typeName)
        End Function
    End Class

End Class
