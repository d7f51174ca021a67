' Stand-in for the PdfSharp.Wrapper flow-document library (not served), written from the project's callers:
' saves a flow document as PDF pages and takes images back out of a PDF, through iTextSharp.LGPLv2.Core.
Imports System.IO
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Namespace PdfSharp.Wrapper

    Public NotInheritable Class MediumHelper

        ''' <summary>Writes the document to the stream, which is left open.</summary>
        Public Shared Sub Save(flowDocument As IFlowDocument, mimeType As FlowDocumentMimeType, stream As Stream)
            Dim renderer As New FlowDocumentRenderer(DirectCast(flowDocument, FlowDocument))
            renderer.WritePdf(stream)
        End Sub

        ''' <summary>
        ''' The bytes of the image at imageIndex (counted from 0 over the images of all pages, in page
        ''' order): a JPEG as it is stored, an 8-bit RGB or grey bitmap as PNG.
        ''' </summary>
        Public Shared Function ExtractImage(stream As Stream, mimeType As FlowDocumentMimeType, imageIndex As Integer) As Byte()
            If stream.CanSeek Then stream.Seek(0, SeekOrigin.Begin)
            Dim reader As New PdfReader(stream)
            Try
                Dim index As Integer = 0
                For page As Integer = 1 To reader.NumberOfPages
                    Dim resources As PdfDictionary = reader.GetPageN(page).GetAsDict(PdfName.Resources)
                    Dim xObjects As PdfDictionary = If(resources Is Nothing, Nothing, resources.GetAsDict(PdfName.Xobject))
                    If xObjects Is Nothing Then Continue For
                    For Each key As PdfName In xObjects.Keys
                        Dim image As PrStream = TryCast(PdfReader.GetPdfObject(xObjects.Get(key)), PrStream)
                        If image Is Nothing OrElse Not PdfName.Image.Equals(image.GetAsName(PdfName.Subtype)) Then Continue For
                        If index = imageIndex Then Return ImageBytes(image)
                        index += 1
                    Next
                Next
                Throw New ArgumentOutOfRangeException(NameOf(imageIndex), $"The PDF holds {index} image(s).")
            Finally
                reader.Close()
            End Try
        End Function

        Private Shared Function ImageBytes(image As PrStream) As Byte()
            Dim filter As PdfObject = PdfReader.GetPdfObject(image.Get(PdfName.Filter))
            If PdfName.Dctdecode.Equals(filter) OrElse PdfName.Jpxdecode.Equals(filter) Then Return PdfReader.GetStreamBytesRaw(image)

            Dim width As Integer = image.GetAsNumber(PdfName.Width).IntValue
            Dim height As Integer = image.GetAsNumber(PdfName.Height).IntValue
            Dim bits As PdfNumber = image.GetAsNumber(PdfName.Bitspercomponent)
            Dim colorSpace As PdfObject = PdfReader.GetPdfObject(image.Get(PdfName.Colorspace))
            Dim components As Integer = If(PdfName.Devicergb.Equals(colorSpace), 3, If(PdfName.Devicegray.Equals(colorSpace), 1, 0))
            If components = 0 OrElse bits Is Nothing OrElse bits.IntValue <> 8 Then
                Throw New NotSupportedException("Only JPEG images and 8-bit RGB or grey images can be taken out of a PDF.")
            End If

            Dim pixels As Byte() = PdfReader.GetStreamBytes(image)
            Using bitmap As New Drawing.Bitmap(width, height, Drawing.Imaging.PixelFormat.Format24bppRgb)
                For y As Integer = 0 To height - 1
                    For x As Integer = 0 To width - 1
                        Dim p As Integer = (y * width + x) * components
                        If components = 3 Then
                            bitmap.SetPixel(x, y, Drawing.Color.FromArgb(pixels(p), pixels(p + 1), pixels(p + 2)))
                        Else
                            bitmap.SetPixel(x, y, Drawing.Color.FromArgb(pixels(p), pixels(p), pixels(p)))
                        End If
                    Next
                Next
                Using png As New MemoryStream()
                    bitmap.Save(png, Drawing.Imaging.ImageFormat.Png)
                    Return png.ToArray()
                End Using
            End Using
        End Function

    End Class

    ''' <summary>
    ''' Lays a flow document out on iText pages: body tables flow down the pages; header and footer tables
    ''' are drawn at the top and bottom of every page (or of the first page only) as each page ends.
    ''' </summary>
    Friend Class FlowDocumentRenderer
        Inherits PdfPageEventHelper

        Private ReadOnly m_Document As FlowDocument
        Private ReadOnly m_PageStyle As ElementPageStyle
        Private m_Writer As PdfWriter

        Friend Sub New(document As FlowDocument)
            m_Document = document
            m_PageStyle = DirectCast(document.CurrentPageStyle, ElementPageStyle)
        End Sub

        Private Function TableStyle(table As ElementTable) As ElementTableStyle
            Return m_Document.FindStyle(Of ElementTableStyle)(table.StyleID)
        End Function

        Private Function Decorations(header As Boolean) As List(Of ElementTable)
            Return m_Document.Tables.Where(Function(t)
                                               Dim style = TableStyle(t)
                                               Return style IsNot Nothing AndAlso If(header, style.IsHeaderElement, style.IsFooterElement AndAlso Not style.IsHeaderElement)
                                           End Function).ToList()
        End Function

        Private Function HeightOf(tables As List(Of ElementTable), pageNumber As Integer) As Single
            Dim total As Single = 0
            For Each table In tables
                total += BuildTable(table, CSng(m_PageStyle.ClientAreaWidth), pageNumber, True).TotalHeight
            Next
            Return total
        End Function

        Friend Sub WritePdf(output As Stream)
            Dim margin = m_PageStyle.Margin
            Dim headerSpace As Single = CSng(If(m_PageStyle.HeaderHeight, HeightOf(Decorations(True), 1)))
            Dim footerSpace As Single = CSng(If(m_PageStyle.FooterHeight, HeightOf(Decorations(False), 1)))
            Dim document As New Document(m_PageStyle.PageSize(), CSng(margin.Left), CSng(margin.Right), CSng(margin.Top) + headerSpace, CSng(margin.Bottom) + footerSpace)
            m_Writer = PdfWriter.GetInstance(document, output)
            m_Writer.CloseStream = False
            m_Writer.PageEvent = Me
            document.Open()
            If m_Document.CreatedDate.HasValue Then m_Writer.Info.Put(PdfName.Creationdate, New PdfDate(m_Document.CreatedDate.Value))

            Dim bodyTables = m_Document.Tables.Where(Function(t) TableStyle(t) Is Nothing OrElse Not (TableStyle(t).IsHeaderElement OrElse TableStyle(t).IsFooterElement)).ToList()
            For Each table In bodyTables
                document.Add(BuildTable(table, CSng(m_PageStyle.ClientAreaWidth), m_Writer.PageNumber, True))
            Next
            ' A document without body tables still gets its one page, with its headers and footers.
            If bodyTables.Count = 0 Then m_Writer.PageEmpty = False
            document.Close()
        End Sub

        Public Overrides Sub OnEndPage(writer As PdfWriter, document As Document)
            Dim margin = m_PageStyle.Margin
            Dim page As Rectangle = document.PageSize
            Dim clientWidth As Single = CSng(m_PageStyle.ClientAreaWidth)

            ' Headers stack down from the top margin, footers down from the top of the footer space.
            Dim y As Single = page.Height - CSng(margin.Top)
            For Each table In Decorations(True)
                y = DrawDecoration(table, writer, clientWidth, y)
            Next
            y = document.BottomMargin
            For Each table In Decorations(False)
                y = DrawDecoration(table, writer, clientWidth, y)
            Next
        End Sub

        Private Function DrawDecoration(table As ElementTable, writer As PdfWriter, clientWidth As Single, y As Single) As Single
            Dim style = TableStyle(table)
            If style.IsFirstPageOnlyElement AndAlso writer.PageNumber <> 1 Then Return y
            Dim pdfTable = BuildTable(table, clientWidth, writer.PageNumber, True)
            Dim x As Single = CSng(m_PageStyle.Margin.Left)
            Select Case ElementStyle.HorizontalAlignment(style.Anchor)
                Case Element.ALIGN_CENTER
                    x += (clientWidth - pdfTable.TotalWidth) / 2
                Case Element.ALIGN_RIGHT
                    x += clientWidth - pdfTable.TotalWidth
            End Select
            pdfTable.WriteSelectedRows(0, -1, x, y, writer.DirectContent)
            Return y - pdfTable.TotalHeight
        End Function

        ''' <summary>
        ''' Column widths come from the column styles; columns without a width share what the table width
        ''' leaves. A nested table (lockWidth False) fills its cell with the same proportions.
        ''' </summary>
        Private Function BuildTable(table As ElementTable, availableWidth As Single, pageNumber As Integer, lockWidth As Boolean) As PdfPTable
            Dim style = TableStyle(table)
            Dim width As Single = If(style IsNot Nothing AndAlso style.Width > 0, CSng(style.Width.Value), availableWidth)

            Dim columnWidths As New List(Of Double?)
            For Each id In table.ColumnStyleIDs
                Dim column = m_Document.FindStyle(Of ElementColumnStyle)(id)
                columnWidths.Add(If(column IsNot Nothing AndAlso column.Width > 0, column.Width, Nothing))
            Next
            If columnWidths.Count = 0 Then columnWidths.Add(Nothing)
            Dim given As Double = columnWidths.Where(Function(w) w.HasValue).Sum(Function(w) w.Value)
            Dim missing As Integer = columnWidths.Where(Function(w) Not w.HasValue).Count()
            Dim share As Double = If(missing = 0, 0, Math.Max(width - given, 1.0) / missing)
            Dim widths As Single() = columnWidths.Select(Function(w) CSng(If(w, share))).ToArray()

            Dim pdfTable As New PdfPTable(widths)
            If lockWidth Then
                pdfTable.TotalWidth = width
                pdfTable.LockedWidth = True
            Else
                pdfTable.WidthPercentage = 100
            End If
            If style IsNot Nothing Then
                pdfTable.HorizontalAlignment = ElementStyle.HorizontalAlignment(style.Anchor)
                pdfTable.KeepTogether = style.KeepTogether
            End If
            pdfTable.SpacingAfter = 0

            For Each row In table.Rows
                Dim rowStyle = m_Document.FindStyle(Of ElementRowStyle)(row.StyleID)
                Dim column As Integer = 0
                For Each cell In row.Cells
                    If column >= widths.Length Then Exit For
                    Dim span As Integer = Math.Min(cell.ColumnSpan, widths.Length - column)
                    Dim cellWidth As Single = widths.Skip(column).Take(span).Sum() * width / widths.Sum()
                    pdfTable.AddCell(BuildCell(cell, span, cellWidth, rowStyle, pageNumber))
                    column += span
                Next
                ' A row is filled up with empty cells, so iText keeps it.
                Do While column < widths.Length
                    Dim filler As New PdfPCell(New Phrase(String.Empty)) With {.Border = Rectangle.NO_BORDER}
                    If rowStyle IsNot Nothing AndAlso rowStyle.Height > 0 Then filler.MinimumHeight = CSng(rowStyle.Height.Value)
                    If rowStyle IsNot Nothing Then filler.BackgroundColor = ElementStyle.ToBaseColor(rowStyle.BackgroundColor)
                    pdfTable.AddCell(filler)
                    column += 1
                Loop
            Next
            If lockWidth Then pdfTable.CalculateHeights(True)
            Return pdfTable
        End Function

        Private Function BuildCell(cell As ElementTableCell, span As Integer, cellWidth As Single, rowStyle As ElementRowStyle, pageNumber As Integer) As PdfPCell
            Dim style = m_Document.FindStyle(Of ElementParagraphStyle)(cell.StyleID)
            Dim heading As Boolean = rowStyle IsNot Nothing AndAlso rowStyle.IsHeading
            Dim anchor As ElementAnchor = If(style Is Nothing, ElementAnchor.Left, style.Anchor)

            Dim pdfCell As New PdfPCell() With {.Colspan = span, .Border = Rectangle.NO_BORDER, .UseAscender = True}
            pdfCell.HorizontalAlignment = ElementStyle.HorizontalAlignment(anchor)
            pdfCell.VerticalAlignment = ElementStyle.VerticalAlignment(anchor)
            If style IsNot Nothing AndAlso style.Margin IsNot Nothing Then
                pdfCell.PaddingLeft = CSng(style.Margin.Left)
                pdfCell.PaddingTop = CSng(style.Margin.Top)
                pdfCell.PaddingRight = CSng(style.Margin.Right)
                pdfCell.PaddingBottom = CSng(style.Margin.Bottom)
            End If
            If rowStyle IsNot Nothing AndAlso rowStyle.Height > 0 Then pdfCell.MinimumHeight = CSng(rowStyle.Height.Value)
            Dim background = If(style IsNot Nothing AndAlso style.BackgroundColor.HasValue, style.BackgroundColor, If(rowStyle Is Nothing, Nothing, rowStyle.BackgroundColor))
            pdfCell.BackgroundColor = ElementStyle.ToBaseColor(background)

            Dim marks As New List(Of ElementMark)
            For Each item In cell.Content
                If TypeOf item Is ElementParagraph Then
                    Dim paragraph = DirectCast(item, ElementParagraph)
                    Dim paragraphStyle = If(m_Document.FindStyle(Of ElementParagraphStyle)(paragraph.StyleID), style)
                    Dim font As Font = If(paragraphStyle Is Nothing, FontFactory.GetFont(FontFactory.HELVETICA, 10, If(heading, Font.BOLD, Font.NORMAL)), paragraphStyle.CreateFont(heading))
                    ' iText draws no tab, so a tab becomes four spaces.
                    Dim text As String = If(paragraph.IsPageNumber, "Page " & pageNumber, If(paragraph.Text, String.Empty).Replace(vbTab, "    "))
                    Dim p As New Paragraph(text, font) With {.Alignment = ElementStyle.HorizontalAlignment(If(paragraphStyle Is Nothing, anchor, paragraphStyle.Anchor))}
                    pdfCell.AddElement(p)
                ElseIf TypeOf item Is ElementTable Then
                    pdfCell.AddElement(BuildTable(DirectCast(item, ElementTable), cellWidth - pdfCell.PaddingLeft - pdfCell.PaddingRight, pageNumber, False))
                ElseIf TypeOf item Is ElementMark Then
                    marks.Add(DirectCast(item, ElementMark))
                End If
            Next
            If marks.Count > 0 Then
                Dim markStyle = m_Document.FindStyle(Of ElementParagraphStyle)(marks(0).StyleID)
                Dim size As Single = CSng(If(markStyle IsNot Nothing AndAlso markStyle.FontSize > 0, markStyle.FontSize.Value, 10.0)) * 0.8F
                Dim markAnchor As ElementAnchor = If(markStyle Is Nothing, anchor, markStyle.Anchor)
                pdfCell.CellEvent = New MarkPainter(marks, size, markAnchor)
                pdfCell.MinimumHeight = Math.Max(pdfCell.MinimumHeight, size + pdfCell.PaddingTop + pdfCell.PaddingBottom)
            End If
            Return pdfCell
        End Function

    End Class

    ''' <summary>Draws check boxes (a square, crossed when selected) and radio buttons (a circle, dotted when selected) in a cell.</summary>
    Friend Class MarkPainter
        Implements IPdfPCellEvent

        Private ReadOnly m_Marks As List(Of ElementMark)
        Private ReadOnly m_Size As Single
        Private ReadOnly m_Anchor As ElementAnchor

        Friend Sub New(marks As List(Of ElementMark), size As Single, anchor As ElementAnchor)
            m_Marks = marks
            m_Size = size
            m_Anchor = anchor
        End Sub

        Public Sub CellLayout(cell As PdfPCell, position As Rectangle, canvases() As PdfContentByte) Implements IPdfPCellEvent.CellLayout
            Dim canvas As PdfContentByte = canvases(PdfPTable.LINECANVAS)
            Dim gap As Single = m_Size / 2
            Dim runWidth As Single = m_Marks.Count * m_Size + (m_Marks.Count - 1) * gap
            Dim x As Single
            Select Case ElementStyle.HorizontalAlignment(m_Anchor)
                Case Element.ALIGN_CENTER
                    x = position.Left + (position.Width - runWidth) / 2
                Case Element.ALIGN_RIGHT
                    x = position.Right - cell.PaddingRight - runWidth
                Case Else
                    x = position.Left + cell.PaddingLeft
            End Select
            Dim y As Single = If(ElementStyle.VerticalAlignment(m_Anchor) = Element.ALIGN_MIDDLE,
                                 position.Bottom + (position.Height - m_Size) / 2,
                                 position.Top - cell.PaddingTop - m_Size)

            canvas.SaveState()
            canvas.SetLineWidth(0.75F)
            canvas.SetColorStroke(BaseColor.Black)
            canvas.SetColorFill(BaseColor.Black)
            For Each mark In m_Marks
                If mark.IsRadioButton Then
                    canvas.Circle(x + m_Size / 2, y + m_Size / 2, m_Size / 2)
                    canvas.Stroke()
                    If mark.IsSelected Then
                        canvas.Circle(x + m_Size / 2, y + m_Size / 2, m_Size / 4)
                        canvas.Fill()
                    End If
                Else
                    canvas.Rectangle(x, y, m_Size, m_Size)
                    canvas.Stroke()
                    If mark.IsSelected Then
                        canvas.MoveTo(x + m_Size * 0.2F, y + m_Size * 0.2F)
                        canvas.LineTo(x + m_Size * 0.8F, y + m_Size * 0.8F)
                        canvas.MoveTo(x + m_Size * 0.2F, y + m_Size * 0.8F)
                        canvas.LineTo(x + m_Size * 0.8F, y + m_Size * 0.2F)
                        canvas.Stroke()
                    End If
                End If
                x += m_Size + gap
            Next
            canvas.RestoreState()
        End Sub
    End Class

End Namespace
