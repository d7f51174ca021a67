' WCF contract for server-side file work: reading text, uploading, downloading, deleting and
' writing files, zipping and unzipping, archiving, and FTP transfers. Paths travel as strings and
' contents as byte arrays. Each FTP operation takes the address, credentials, port and a
' security-type byte as separate arguments on every call.
Imports System.ServiceModel
Imports Tormevo.Common.WebServices
<ServiceContract([Namespace]:="www.fns.usda.gov/WIC/Tormevo")>
Public Interface ITormevoFileService
#Region "Inheritance"

    Inherits IServiceContract

    ''' <summary>
    ''' Under WCF the two ByRef strings come back in the reply, so the caller receives the contents
    ''' or an error message together with the Boolean.
    ''' </summary>
    <OperationContract>
    Function ReadAllText(ByVal filePath As String, ByRef fileContents As String, ByRef errorMessage As String) As Boolean

    <OperationContract()>
    Function Upload(ByVal FileStream As FileStreamInfo) As String

    <OperationContract()>
    Function Download(ByVal FilePath As String) As Byte()

    <OperationContract()>
    Function Delete(ByVal FilePath As String) As Boolean

    <OperationContract()>
    Function WriteFile(ByVal fileStream() As Byte, ByVal filePath As String) As String

    <OperationContract()>
    Function CreateZipFileandAddExistingFiles(ExistingFileInfos As List(Of System.IO.FileInfo), ByVal zipfilePath As String) As String

    <OperationContract()>
    Function ExtractZipFile(ByVal zipFilePath As String) As List(Of System.IO.FileInfo)

    <OperationContract>
    Function ArchiveFile(ByVal filePath As String) As String

    ''' <summary>
    ''' Shares its parameter list with the next two download operations, which per their names
    ''' differ only in how archiving is handled.
    ''' </summary>
    <OperationContract>
    Function DownloadFTPFile(ByVal RemoteFilePath As String, ByVal LocalFilePath As String, ByVal FTPAddress As String, ByVal UserName As String,
                             ByVal Password As String, ByVal FTPDirectory As String, ByVal ftpPort As Integer, ByVal SecurityType As Byte) As String

    <OperationContract>
    Function DownloadFTPFileNoArchive(ByVal RemoteFilePath As String, ByVal LocalFilePath As String, ByVal FTPAddress As String, ByVal UserName As String,
                                      ByVal Password As String, ByVal FTPDirectory As String, ByVal ftpPort As Integer, ByVal SecurityType As Byte) As String

    <OperationContract>
    Function DownloadFTPFileAndReturnArchivedFileName(ByVal RemoteFilePath As String, ByVal LocalFilePath As String, ByVal FTPAddress As String, ByVal UserName As String,
                                                      ByVal Password As String, ByVal FTPDirectory As String, ByVal ftpPort As Integer, ByVal SecurityType As Byte) As String

    <OperationContract>
    Function UploadFTPFile(ByVal localFilepath As String, ByVal FTPAddress As String, ByVal UserName As String,
                           ByVal Password As String, ByVal FTPDirectory As String, ByVal ftpPort As Integer, ByVal SecurityType As Byte) As Boolean

    ''' <summary>
    ''' Unlike the other FTP operations, this returns a System.Net FtpStatusCode rather than a
    ''' Boolean or string.
    ''' </summary>
    <OperationContract>
    Function DeleteFTPFile(ByVal RemoteFilePath As String, ByVal FTPAddress As String, ByVal UserName As String, ByVal Password As String, ByVal FTPDirectory As String, ByVal ftpPort As Integer, ByVal SecurityType As Byte) As System.Net.FtpStatusCode

    ''' <summary>
    ''' This is the only FTP operation without an FTPDirectory argument; the remote directory path
    ''' is passed directly. The optional second pattern defaults to Nothing, but proxies generated
    ''' from service metadata do not carry that default.
    ''' </summary>
    <OperationContract>
    Function GetAllFileNames(ByVal RemoteDirectoryPath As String, ByVal FileNamePattern As String, ByVal FTPAddress As String, ByVal UserName As String,
                             ByVal Password As String, ByVal ftpPort As Integer, ByVal SecurityType As Byte, Optional ByVal AdditionalFileNamePattern As String = Nothing) As List(Of String)

#End Region

End Interface
