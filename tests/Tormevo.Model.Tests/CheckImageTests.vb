Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports iTextSharp.text.pdf

''' <summary>
''' The redeemed-check preview table. It is a plain iTextSharp PdfPTable (not a
''' PDFDocumentStream), so it is written to a PDF and the drawn images are read back.
''' </summary>
Public Class CheckImageTests

    Private Shared Function Png(width As Integer, height As Integer) As Byte()
        Using bitmap As New Bitmap(width, height), stream As New MemoryStream
            bitmap.Save(stream, ImageFormat.Png)
            Return stream.ToArray()
        End Using
    End Function

    ''' <summary>The images the page draws, in drawing order: pixel size and the drawn size (from the cm before Do).</summary>
    Private Shared Function DrawnImages(pdf As Byte()) As List(Of Tuple(Of Integer, Integer, Single, Single))
        Dim reader As New PdfReader(pdf)
        Try
            Dim xObjects = DirectCast(PdfReader.GetPdfObject(reader.GetPageN(1).GetAsDict(PdfName.Resources).Get(PdfName.Xobject)), PdfDictionary)
            Dim parser As New PdfContentParser(New PrTokeniser(reader.GetPageContent(1)))
            Dim operands As New List(Of PdfObject)
            Dim matrix As Single() = Nothing
            Dim drawn As New List(Of Tuple(Of Integer, Integer, Single, Single))
            While parser.Parse(operands).Count > 0
                Select Case operands(operands.Count - 1).ToString()
                    Case "cm"
                        matrix = operands.Take(6).Select(Function(o) CSng(DirectCast(o, PdfNumber).FloatValue)).ToArray()
                    Case "Do"
                        Dim image = DirectCast(PdfReader.GetPdfObject(xObjects.Get(DirectCast(operands(0), PdfName))), PdfDictionary)
                        drawn.Add(Tuple.Create(image.GetAsNumber(PdfName.Width).IntValue, image.GetAsNumber(PdfName.Height).IntValue, matrix(0), matrix(3)))
                End Select
            End While
            Return drawn
        Finally
            reader.Close()
        End Try
    End Function

    ' front image in the first row, back image in the second, each fitted to the full width
    <Fact>
    Public Sub CheckPreviewDrawsTheFrontThenTheBackAtFullWidth()
        Dim table As New PDFRedeemedCheckPreviewTable(Png(40, 20), Png(30, 10))

        Dim pdf As Byte()
        Using stream As New MemoryStream
            Dim document As New iTextSharp.text.Document(iTextSharp.text.PageSize.LETTER)
            PdfWriter.GetInstance(document, stream)
            document.Open()
            document.Add(table)
            document.Close()
            pdf = stream.ToArray()
        End Using

        Dim drawn = DrawnImages(pdf)
        Assert.Equal(2, drawn.Count)
        Assert.Equal({40, 20}, {drawn(0).Item1, drawn(0).Item2})
        Assert.Equal({30, 10}, {drawn(1).Item1, drawn(1).Item2})
        ' Letter is 612 pt wide with 36 pt margins: both fill the 540 pt column (less the cell's thin border)
        For Each image In drawn
            Assert.InRange(image.Item3, 530.0F, 540.0F)
        Next
        Assert.Equal(drawn(0).Item3 / 2, drawn(0).Item4, 1)
        Assert.Equal(drawn(1).Item3 / 3, drawn(1).Item4, 1)
    End Sub

End Class
