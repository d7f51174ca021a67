' Holds the FTP connection settings for one config type and loads or saves them through the data
' services. The password is serialized only as encrypted bytes in PasswordE. The plain Password
' property decrypts through the common data service on every read and encrypts on every changed
' write, caching the plain text in m_Password.
Imports System.Runtime.Serialization
Imports Tormevo.Core.Utilities

<DataContract>
Public Class FtpConfig
    Inherits ModelBase

    <DataMember>
    Public Overridable Property FtpConfigTypeID As Integer

    <DataMember>
    Public Overridable Property FTPHost As String

    <DataMember>
    Public Overridable Property UserName As String

    <DataMember>
    Public Overridable Property PasswordE As Byte()

    <DataMember>
    Public Overridable Property Port As Integer

    <DataMember>
    Public Overridable Property InputDirectory As String

    <DataMember>
    Public Overridable Property OutputDirectory As String

    <DataMember>
    Public Overridable Property SecurityType As Byte

    ''' <summary>
    ''' Plain-text cache of the last password set or decrypted. It has no DataMember attribute, so
    ''' it is refilled by the next read of Password.
    ''' </summary>
    Private m_Password As String

    Public Overridable Property Password As String
        Get
            If PasswordE IsNot Nothing Then
                Dim _commonDataService As ICommonDataService = DataServicesFactory.GetCommonDataservice()
                m_Password = _commonDataService.Decrypt(PasswordE)
                Return m_Password
            Else
                ' Missing encrypted bytes read as an empty string, never Nothing.
                Return ""
            End If
        End Get
        Set(value As String)
            Try
                If Not String.IsNullOrWhiteSpace(value) Then
                    ' Setting the cached value again skips re-encryption. Right after a load the
                    ' cache is empty until Password has been read.
                    If m_Password <> value Then
                        m_Password = value
                        PasswordE = DataServicesFactory.GetCommonDataservice().Encrypt(value)
                    End If
                Else
                    m_Password = Nothing
                    PasswordE = Nothing
                End If
            Catch ex As Exception
                ' A failed encryption clears both the cache and the bytes, leaving no password
                ' rather than a stale one.
                m_Password = Nothing
                PasswordE = Nothing
            End Try
        End Set
    End Property

#Region " Related Functions "
    Public Shared Function GetFtpConfig(FtpConfigTypeID As Integer) As FtpConfig
        Return DataServicesFactory.GetCommonDataservice().GetFtpConfig(FtpConfigTypeID)
    End Function

    Public Shared Function GetFtpConfigByFormulaSupplierID(FormulaSupplierID As Integer) As FtpConfig
        Return DataServicesFactory.GetFinanceDataService().GetFtpConfigByFormulaSupplierID(FormulaSupplierID)
    End Function

    Public Function Save() As Integer
        Dim _CommonDataService As ICommonDataService = DataServicesFactory.GetCommonDataservice()
        Return _CommonDataService.InsertOrUpdateFtpConfig(Me)
    End Function
#End Region
End Class
