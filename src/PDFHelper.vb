' Turns scanned images and PDFs into stored PDF files and pulls images back out of them.
' CreateScannedPDF merges the given files through PDFDocumentStream and hands the bytes to
' FileStorage, whose returned path CopyToLocalFile copies and then deletes for .jpg sources.
' ExtractImage returns image files whole and sends PDFs to MediumHelper.
Imports System.IO
Imports Tormevo.Framework
Imports PdfSharp.Wrapper

Public NotInheritable Class PDFHelper

    ''' <summary>
    ''' Returns Nothing when no file added a page, so there is nothing to store.
    ''' </summary>
    Public Shared Function CreateScannedPDF(ParamArray FilePaths() As String) As String
        Dim bytes As Byte() = CreatePDF(FilePaths)
        If bytes IsNot Nothing Then
            Try
                Dim d As New FileStorage
                Return d.ImportBytesToIsolatedStorageFile(bytes, ".pdf")
            Finally
                Erase bytes
                bytes = Nothing
            End Try
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' One PDF of the files in order: a .pdf file adds its pages and any other file is read as an
    ''' image on a page of its own. Returns Nothing when no page was added.
    ''' </summary>
    Private Shared Function CreatePDF(ParamArray FilePaths() As String) As Byte()
        Using pdf As New PDFDocumentStream()
            For Each FilePath In FilePaths
                ' Appending String.Empty turns a Nothing path into an empty string before
                ' GetExtension and ToLower run. The comparison ignores case.
                If Path.GetExtension(FilePath & String.Empty).ToLower() = ".pdf" Then pdf.AddPDF(FilePath) Else pdf.AddImagePage(FilePath)
            Next
            Return If(pdf.IsOpen(), pdf.ToArray(), Nothing)
        End Using
    End Function

    Public Shared Function CreateFileBytesToIsolatedStorageFile(ParamArray FilePaths() As String) As String
        ' Only the first path is read. Its bytes are stored with a .pdf extension whatever they
        ' contain.
        Dim bytes As Byte() = File.ReadAllBytes(FilePaths(0))
        If bytes IsNot Nothing Then
            Try
                Dim d As New FileStorage
                Return d.ImportBytesToIsolatedStorageFile(bytes, ".pdf")
            Finally
                Erase bytes
                bytes = Nothing
            End Try
        End If
        Return Nothing
    End Function

    Public Shared Function CopyToLocalFile(sourceFilePath As String, outputFilePath As String) As Boolean

        ' Only .jpg and .pdf are handled; any other extension, .jpeg included, returns False.
        Select Case Path.GetExtension(sourceFilePath & String.Empty).ToLower()
            Case ".jpg"
                Dim pdfPath As String = CreateScannedPDF(sourceFilePath)
                Dim copied As Boolean = Framework.FileStorage.CopyToLocalFile(pdfPath, outputFilePath)
                ' The temporary PDF is deleted whether or not the copy succeeded.
                Framework.FileStorage.DeleteLocalFile(pdfPath)
                Return copied
            Case ".pdf"
                Return Framework.FileStorage.CopyToLocalFile(sourceFilePath, outputFilePath)
        End Select
        Return False
    End Function

    Public Shared Function ExtractImage(sourceFilePath As String, ImageIndex As Integer) As Byte()

        ' Image files come back whole, and ImageIndex is not used for them.
        If Framework.FileStorage.IsImageExtension(sourceFilePath) Then
            Return Framework.FileStorage.ReadLocalFile(sourceFilePath)
        Else

            Dim strExt = Path.GetExtension(sourceFilePath & String.Empty).ToUpper()

            If strExt = ".PDF" Then
                Using memstream As New MemoryStream()
                    Dim bytes As Byte() = Framework.FileStorage.ReadLocalFile(sourceFilePath)
                    If bytes IsNot Nothing AndAlso bytes.Any Then memstream.Write(bytes, 0, bytes.Length)
                    Try
                        Return MediumHelper.ExtractImage(memstream, FlowDocumentMimeType.PDF, ImageIndex)
                    Catch ex As Exception
                        ' When PDFsharp reports this unsupported feature, the whole PDF's bytes
                        ' are returned instead of a single image.
                        If ex.Message.Contains("The current implementation of PDFsharp cannot handle this PDF feature introduced with Acrobat 6.") Then
                            Return bytes
                        Else
                            Throw ex
                        End If
                    End Try
                End Using
            End If
        End If

        Return Nothing
    End Function

End Class
