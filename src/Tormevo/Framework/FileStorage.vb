Imports System.IO

Namespace Global.Tormevo.Framework
    ''' <summary>
    ''' Local files used while building documents: byte buffers stored as temporary files, and
    ''' plain reads, copies and deletes by path.
    ''' </summary>
    Public Class FileStorage

        Private Shared ReadOnly s_ImageExtensions As String() = {".jpg", ".jpeg", ".png", ".gif", ".bmp", ".tif", ".tiff"}

        ''' <summary>
        ''' Writes the bytes to a new file of this user's temporary folder, named by a new GUID and
        ''' the given extension (".pdf", ".xlsx"), and returns the file's full path.
        ''' </summary>
        Public Function ImportBytesToIsolatedStorageFile(ByVal bytes As Byte(), ByVal extension As String) As String
            Dim filePath As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & extension)
            IO.File.WriteAllBytes(filePath, bytes)
            Return filePath
        End Function

        ''' <summary>
        ''' The file's bytes, or Nothing when there is no such file.
        ''' </summary>
        Public Shared Function ReadLocalFile(ByVal filePath As String) As Byte()
            If Not IO.File.Exists(filePath) Then Return Nothing
            Return IO.File.ReadAllBytes(filePath)
        End Function

        ''' <summary>
        ''' Copies the file, replacing the target. False when the source does not exist.
        ''' </summary>
        Public Shared Function CopyToLocalFile(ByVal sourceFilePath As String, ByVal outputFilePath As String) As Boolean
            If Not IO.File.Exists(sourceFilePath) Then Return False
            IO.File.Copy(sourceFilePath, outputFilePath, True)
            Return True
        End Function

        Public Shared Sub DeleteLocalFile(ByVal filePath As String)
            If IO.File.Exists(filePath) Then IO.File.Delete(filePath)
        End Sub

        ''' <summary>
        ''' True when the path ends in a picture extension (.jpg, .jpeg, .png, .gif, .bmp, .tif,
        ''' .tiff), in any letter case.
        ''' </summary>
        Public Shared Function IsImageExtension(ByVal filePath As String) As Boolean
            Return s_ImageExtensions.Contains(Path.GetExtension(filePath & String.Empty).ToLowerInvariant())
        End Function

    End Class
End Namespace
