' Builds a PDF with iTextSharp by writing into this stream object itself: OnCreateDocument binds a
' Document and a PdfWriter to Me, and each adding method creates that pair the first time it is
' needed. AddPDF copies every page of another PDF onto a new page as an imported template, turning
' it a quarter turn when its orientation differs from the target paper. AddImagePage puts one
' image on each new page, scaled to fit. Page size comes from PaperKind and Landscape and margins
' from the inherited margin properties; NewPage re-applies both for each page. OnCloseDocument
' flushes and closes the pair and clears both fields, so IsOpen reports False afterwards.
Imports System.IO
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Drawing.Printing
Imports System.Windows

''' <summary>
''' Creates a PDF document.
''' </summary>
Public Class PDFDocumentStream
    Inherits PrintDocumentStream

    ''' <summary>
    ''' Used on all four sides by the constructors that take no margin arguments.
    ''' </summary>
    Public Const DefaultMargin As Single = 18

    ''' <summary>
    ''' Set together by OnCreateDocument and cleared together by OnCloseDocument; IsOpen requires
    ''' both to exist and the document to be open.
    ''' </summary>
    Private mDocument As Document
    Private mWriter As PdfWriter

    Public ReadOnly Property VerticalPosition As Single
        Get
            ' Reads the writer's current y position on the page, which needs an open document:
            ' mWriter is Nothing before the first add and after closing.
            Return mWriter.GetVerticalPosition(False)
        End Get
    End Property

    Public Sub New()
        ' Letter paper with the default margin on every side.
        MyClass.New(PaperKind.Letter, New Thickness(DefaultMargin, DefaultMargin, DefaultMargin, DefaultMargin))
    End Sub

    Public Sub New(PaperKind As PaperKind)
        MyClass.New(PaperKind, New Thickness(DefaultMargin, DefaultMargin, DefaultMargin, DefaultMargin))
    End Sub

    Public Sub New(PaperKind As PaperKind, Margin As Thickness)
        ' Every other constructor chains here. It only stores paper and margins; no Document
        ' exists until content is first added.
        MyBase.New()
        Me.PaperKind = PaperKind
        Me.Margin = Margin
    End Sub

    Public Sub New(PaperKind As PaperKind, MarginLeft As Double, MarginTop As Double, MarginRight As Double, MarginBottom As Double)
        MyClass.New(PaperKind, New Thickness(MarginLeft, MarginTop, MarginRight, MarginBottom))
    End Sub

    ''' <summary>
    ''' Called once per imported page after that page has been placed, with pageIndex running from 1
    ''' to pageCount, so the receiver can draw over the page just added.
    ''' </summary>
    Public Delegate Sub PageImported(pdf As PDFDocumentStream, pageIndex As Integer, pageCount As Integer)
    Public Function AddPDF(filePath As String, Optional callBack As PageImported = Nothing) As Boolean
        If File.Exists(filePath) Then
            ' Opened read-only and released as soon as the stream overload returns.
            Using stream As New FileStream(filePath, FileMode.Open, FileAccess.Read)
                Return AddPDF(stream, callBack)
            End Using
        End If
        ' A path that does not exist adds no pages and returns False.
        Return False
    End Function

    Public Function AddPDF(contents() As Byte, Optional callBack As PageImported = Nothing) As Boolean

        ' Nothing or an empty array returns False without creating a document.
        If contents IsNot Nothing AndAlso contents.Length > 0 Then
            Using stream As New MemoryStream()
                ' Write leaves the position at the end of the data; the stream overload seeks back
                ' to 0 before PdfReader reads it.
                stream.Write(contents, 0, contents.Length)
                Return AddPDF(stream, callBack)
            End Using
        End If
        Return False

    End Function

    ''' <summary>
    ''' False only means a Nothing stream; data PdfReader cannot parse makes its constructor throw
    ''' instead.
    ''' </summary>
    Public Function AddPDF(stream As Stream, Optional callBack As PageImported = Nothing) As Boolean

        If stream IsNot Nothing Then

            If Not IsOpen() Then
                ' Creates the document lazily, so adding a PDF to a fresh instance is enough to
                ' start the output.
                OnCreateDocument(EventArgs.Empty)
            End If

            ' A non-seekable stream is read from wherever its position already is.
            If stream.CanSeek Then
                stream.Seek(0, SeekOrigin.Begin)
            End If

            Dim reader As New PdfReader(stream)
            Dim pages As Integer = reader.NumberOfPages
            Dim stamper As PdfContentByte = mWriter.DirectContent
            ' Worked out once, so every page of this call is compared against the same target size
            ' even if PaperKind changes from a callback.
            Dim documentSize As Rectangle = GetPageSize(PaperKind, Landscape)
            For page As Integer = 1 To pages
                ' One output page per source page. iText ignores a new-page request while the
                ' current page is still empty, so the page opened by OnCreateDocument receives the
                ' first import instead of staying blank.
                NewPage()
                ' GetImportedPage takes 1-based page numbers, which is why the loop runs from 1 to
                ' NumberOfPages.
                Dim template As PdfImportedPage = mWriter.GetImportedPage(reader, page)

                'Handle changes in document size (fixes rotation and landscaping)

                If (documentSize.Width <= documentSize.Height) AndAlso template.Width > template.Height _
                   OrElse documentSize.Width > documentSize.Height AndAlso template.Width <= template.Height Then
                    ' Turns the imported page a quarter turn. With the matrix (a, b, c, d, e,
                    ' f), x' = a·x + c·y + e and y' = b·x + d·y + f, so a source point (x, y)
                    ' lands at (y, W − x), where W is the source page width after its own
                    ' rotation.
                    stamper.AddTemplate(template, 0, -1, 1, 0, 0, reader.GetPageSizeWithRotation(page).Width)
                Else
                    ' Same orientation: the page is placed unscaled at the origin. For example, a
                    ' 612×792 target with a 612×792 source lands here, while a 792×612 source on
                    ' that target takes the turned branch.
                    stamper.AddTemplate(template, 1, 0, 0, 1, 0, 0)
                End If

                If callBack IsNot Nothing Then
                    ' The writer's margins are set back to the current margin properties before
                    ' each callback, so drawing from the callback starts from the document
                    ' margins.
                    mWriter.SetMargins(MarginLeft, MarginRight, MarginTop, MarginBottom)
                    ' page is 1-based here, not a zero-based index.
                    callBack(Me, page, pages)
                End If

            Next

            ' Reached after the last page, including its callback, has been handled.
            Return True

        End If

        Return False

    End Function

    Public Function AddImagePage(Path As String) As Boolean
        ' Whatever ReadLocalFile returns goes to the byte overload, where Nothing or an empty
        ' array gives False.
        Dim bytes = Framework.FileStorage.ReadLocalFile(Path)
        Return AddImagePage(bytes)
    End Function

    Public Function AddImagePage(buffer As Byte()) As Boolean
        If buffer IsNot Nothing AndAlso buffer.Any Then
            Using stream As New MemoryStream()
                ' Same as in AddPDF: the stream is left at its end and the stream overload seeks
                ' back to 0.
                stream.Write(buffer, 0, buffer.Length)
                Return AddImagePage(stream)
            End Using
        End If
        Return False
    End Function

    Public Function AddImagePage(stream As Stream) As Boolean

        If stream IsNot Nothing Then

            If stream.CanSeek Then
                stream.Seek(0, SeekOrigin.Begin)
            End If

            ' Both branches start a new page, so every image gets a page of its own. On a fresh
            ' document the request falls on the still-empty first page and adds no blank page.
            If Not IsOpen() Then
                OnCreateDocument(EventArgs.Empty)
                NewPage()
            Else
                NewPage()
            End If

            Dim pageSize As Rectangle = GetPageSize()
            ' iText works out the image format from the data itself.
            Dim pageImage As Image = Image.GetInstance(stream)
            ' Pins the image's lower-left corner to the page corner, so the margins do not apply
            ' to image pages.
            pageImage.SetAbsolutePosition(0, 0)
            ' Keeps the aspect ratio and scales up or down by the smaller ratio. For example, a
            ' 2000×1000 image on a 612×792 page gets 612/2000 = 30.6% against 792/1000 = 79.2%, so
            ' it uses 30.6% and ends up 612×306.
            pageImage.ScaleToFit(pageSize.Width, pageSize.Height)
            ' Returns iText's own result of adding the image.
            Return mDocument.Add(pageImage)

        End If

        Return False

    End Function

    Public Function Add(element As IElement) As Boolean

        ' On first use it opens the document and positions on a first page. Later elements
        ' continue in the document's flow on the current page.
        If Not IsOpen() Then
            OnCreateDocument(EventArgs.Empty)
            NewPage()
        End If

        Return mDocument.Add(element)

    End Function

    ''' <summary>
    ''' True only when the Document exists and is open and a writer is attached. Overriding it lets
    ''' the add methods and PDFHelper tell whether any content has been started.
    ''' </summary>
    Public Overrides Function IsOpen() As Boolean

        If mDocument Is Nothing OrElse Not mDocument.IsOpen() Then
            Return False
        End If

        If mWriter Is Nothing Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Does not create a document; it returns False when none exists. Page size and margins are
    ''' re-applied from PaperKind, Landscape and the margin properties on each call.
    ''' </summary>
    Public Overrides Function NewPage() As Boolean

        If mDocument IsNot Nothing Then
            mDocument.NewPage()
            mDocument.SetPageSize(GetPageSize(PaperKind, Landscape))
            mDocument.SetMargins(MarginLeft, MarginRight, MarginTop, MarginBottom)
            Return True
        End If

        Return False

    End Function

    Protected Overrides Sub OnCreateDocument(e As EventArgs)

        ' The size and margins passed here apply to the first page.
        mDocument = New Document(GetPageSize(PaperKind, Landscape), MarginLeft, MarginRight, MarginTop, MarginBottom)
        ' The writer streams the PDF into this object itself. iText needs the writer attached
        ' before Document.Open for the output to be written.
        mWriter = PdfWriter.GetInstance(mDocument, Me)
        ' Closing the writer then leaves this stream open, so the finished bytes can still be
        ' read, for example through ToArray in PDFHelper.
        mWriter.CloseStream = False

        ' The document must be open before any page settings or content take effect on the output.
        mDocument.Open()
        mDocument.SetPageSize(GetPageSize(PaperKind, Landscape))
        mDocument.SetMargins(MarginLeft, MarginRight, MarginTop, MarginBottom)
        mDocument.NewPage()

    End Sub

    Protected Overrides Sub OnCloseDocument(e As EventArgs)

        ' The Finally block clears both fields even if flushing or closing throws. IsOpen then
        ' reports False, and the next add creates a fresh Document and writer.
        Try
            If mWriter IsNot Nothing Then
                mWriter.Flush()
            End If
            ' Document.Close ends the last page and writes the rest of the PDF into this stream.
            If mDocument IsNot Nothing AndAlso mDocument.IsOpen() Then
                mDocument.Close()
            End If
            If mWriter IsNot Nothing Then
                mWriter.Close()
            End If
        Finally
            mDocument = Nothing
            mWriter = Nothing
        End Try

    End Sub

    Protected Overrides Sub OnMarginChanged(ByVal e As System.EventArgs)

        ' Pushes the new margins into the current document. iText applies margins from the next
        ' page onward, and this needs a created document.
        mDocument.SetMargins(MarginLeft, MarginRight, MarginTop, MarginBottom)

    End Sub

    Protected Overrides Sub OnPaperKindChanged(ByVal e As System.EventArgs)

        ' Pushes the new paper size into the current document. Like the margins, it applies from
        ' the next page, and it needs a created document.
        mDocument.SetPageSize(GetPageSize(PaperKind, Landscape))

    End Sub

    Public Function GetPageSize() As Rectangle
        ' Size for the current PaperKind and Landscape, the same size NewPage gives each page.
        Return GetPageSize(PaperKind, Landscape)
    End Function

    Private Function GetPageSize(PaperKind As PaperKind) As Rectangle
        Return GetPageSize(Me.PaperKind, Landscape)
    End Function

    ''' <summary>
    ''' Landscape swaps the portrait dimensions. For example, a portrait size of 612×792 gives a
    ''' landscape rectangle of 792×612, with the origin at 0,0.
    ''' </summary>
    Private Function GetPageSize(PaperKind As PaperKind, Landscape As Boolean) As Rectangle

        ' Asked for in points, the unit iText uses for page rectangles.
        Dim sizef As System.Drawing.SizeF = GetPageDimensions(PaperKind, System.Drawing.GraphicsUnit.Point)
        If Landscape Then
            Return New Rectangle(0, 0, sizef.Height, sizef.Width)
        End If

        Return New Rectangle(0, 0, sizef.Width, sizef.Height)

    End Function

End Class

''' <summary>
''' Family names in the form FontFactory.GetFont accepts for the built-in PDF fonts. They are
''' suitable as the FontName argument of CreateFont.
''' </summary>
Public NotInheritable Class PdfFontName
    Public Const Courier As String = "Courier"
    Public Const Helvetica As String = "Helvetica"
    Public Const Symbol As String = "Symbol"
    Public Const Times As String = "Times"
    Public Const TimesRoman As String = "Times-Roman"
    Public Const ZapfDingBats As String = "ZapfDingbats"
End Class

''' <summary>
''' The CreateCell overloads turn a value into text and all end in the String overload. The returned
''' cell is never added to the table, so callers pass it on to AddCell.
''' </summary>
Public Module PDFExtensions

    ' <summary>
    ' Creates a cell.
    ' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function CreateCell(table As PdfPTable, Value As Byte, Optional Format As String = Nothing, Optional Anchor As PdfAnchor = PdfAnchor.TopLeft, Optional font As Font = Nothing) As PdfPCell

        ' With no format, CStr uses the current culture; otherwise the value's ToString(Format)
        ' decides the text.
        Dim str As String = If(Format Is Nothing, CStr(Value), Value.ToString(Format))
        Return CreateCell(table, str, Anchor, font)

    End Function

    ' <summary>
    ' Creates a cell.
    ' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function CreateCell(table As PdfPTable, Value? As Byte, Optional Format As String = Nothing, Optional Anchor As PdfAnchor = PdfAnchor.TopLeft, Optional font As Font = Nothing) As PdfPCell

        ' A Nothing value still produces a cell, with empty text and the same anchor and font.
        ' Callers therefore get one cell per value either way.
        If Value.HasValue AndAlso Value.HasValue Then
            Dim str As String = If(Format Is Nothing, CStr(Value.Value), Value.Value.ToString(Format))
            Return CreateCell(table, str, Anchor, font)
        End If
        Return CreateCell(table, String.Empty, Anchor, font)

    End Function

    ' <summary>
    ' Creates a cell.
    ' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function CreateCell(table As PdfPTable, Value As Date, Optional Format As String = Nothing, Optional Anchor As PdfAnchor = PdfAnchor.TopLeft, Optional font As Font = Nothing) As PdfPCell

        ' Without a format, CStr of a Date drops the time part when it is exactly midnight and
        ' shows date and time otherwise.
        Dim str As String = If(Format Is Nothing, CStr(Value), Value.ToString(Format))
        Return CreateCell(table, str, Anchor, font)

    End Function

    ' <summary>
    ' Creates a cell.
    ' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function CreateCell(table As PdfPTable, Value? As Date, Optional Format As String = Nothing, Optional Anchor As PdfAnchor = PdfAnchor.TopLeft, Optional font As Font = Nothing) As PdfPCell

        If Value.HasValue AndAlso Value.HasValue Then
            Dim str As String = If(Format Is Nothing, CStr(Value.Value), Value.Value.ToString(Format))
            Return CreateCell(table, str, Anchor, font)
        End If
        Return CreateCell(table, String.Empty, Anchor, font)

    End Function

    ' <summary>
    ' Creates a cell.
    ' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function CreateCell(table As PdfPTable, Value As Decimal, Optional Format As String = Nothing, Optional Anchor As PdfAnchor = PdfAnchor.TopLeft, Optional font As Font = Nothing) As PdfPCell

        ' For example, 1234.5 with Format "N2" gives "1,234.50" under an en-US culture, while no
        ' format gives "1234.5".
        Dim str As String = If(Format Is Nothing, CStr(Value), Value.ToString(Format))
        Return CreateCell(table, str, Anchor, font)

    End Function

    ' <summary>
    ' Creates a cell.
    ' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function CreateCell(table As PdfPTable, Value? As Decimal, Optional Format As String = Nothing, Optional Anchor As PdfAnchor = PdfAnchor.TopLeft, Optional font As Font = Nothing) As PdfPCell

        If Value.HasValue AndAlso Value.HasValue Then
            Dim str As String = If(Format Is Nothing, CStr(Value.Value), Value.Value.ToString(Format))
            Return CreateCell(table, str, Anchor, font)
        End If
        Return CreateCell(table, String.Empty, Anchor, font)

    End Function

    ' <summary>
    ' Creates a cell.
    ' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function CreateCell(table As PdfPTable, Value As Double, Optional Format As String = Nothing, Optional Anchor As PdfAnchor = PdfAnchor.TopLeft, Optional font As Font = Nothing) As PdfPCell

        ' CStr of a Double follows the current culture's decimal separator.
        Dim str As String = If(Format Is Nothing, CStr(Value), Value.ToString(Format))
        Return CreateCell(table, str, Anchor, font)

    End Function

    ' <summary>
    ' Creates a cell.
    ' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function CreateCell(table As PdfPTable, Value? As Double, Optional Format As String = Nothing, Optional Anchor As PdfAnchor = PdfAnchor.TopLeft, Optional font As Font = Nothing) As PdfPCell

        If Value.HasValue AndAlso Value.HasValue Then
            Dim str As String = If(Format Is Nothing, CStr(Value.Value), Value.Value.ToString(Format))
            Return CreateCell(table, str, Anchor, font)
        End If
        Return CreateCell(table, String.Empty, Anchor, font)

    End Function

    ' <summary>
    ' Creates a cell.
    ' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function CreateCell(table As PdfPTable, Value As Integer, Optional Format As String = Nothing, Optional Anchor As PdfAnchor = PdfAnchor.TopLeft, Optional font As Font = Nothing) As PdfPCell

        Dim str As String = If(Format Is Nothing, CStr(Value), Value.ToString(Format))
        Return CreateCell(table, str, Anchor, font)

    End Function

    ' <summary>
    ' Creates a cell.
    ' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function CreateCell(table As PdfPTable, Value? As Integer, Optional Format As String = Nothing, Optional Anchor As PdfAnchor = PdfAnchor.TopLeft, Optional font As Font = Nothing) As PdfPCell

        If Value.HasValue AndAlso Value.HasValue Then
            Dim str As String = If(Format Is Nothing, CStr(Value.Value), Value.Value.ToString(Format))
            Return CreateCell(table, str, Anchor, font)
        End If
        Return CreateCell(table, String.Empty, Anchor, font)

    End Function

    ' <summary>
    ' Creates a cell.
    ' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function CreateCell(table As PdfPTable, Value As Long, Optional Format As String = Nothing, Optional Anchor As PdfAnchor = PdfAnchor.TopLeft, Optional font As Font = Nothing) As PdfPCell

        Dim str As String = If(Format Is Nothing, CStr(Value), Value.ToString(Format))
        Return CreateCell(table, str, Anchor, font)

    End Function

    ' <summary>
    ' Creates a cell.
    ' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function CreateCell(table As PdfPTable, Value? As Long, Optional Format As String = Nothing, Optional Anchor As PdfAnchor = PdfAnchor.TopLeft, Optional font As Font = Nothing) As PdfPCell

        If Value.HasValue AndAlso Value.HasValue Then
            Dim str As String = If(Format Is Nothing, CStr(Value.Value), Value.Value.ToString(Format))
            Return CreateCell(table, str, Anchor, font)
        End If
        Return CreateCell(table, String.Empty, Anchor, font)

    End Function

    ' <summary>
    ' Creates a cell.
    ' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function CreateCell(table As PdfPTable, Value As SByte, Optional Format As String = Nothing, Optional Anchor As PdfAnchor = PdfAnchor.TopLeft, Optional font As Font = Nothing) As PdfPCell

        ' Widened to Integer before CStr; the digits and sign come out the same.
        Dim str As String = If(Format Is Nothing, CStr(CInt(Value)), Value.ToString(Format))
        Return CreateCell(table, str, Anchor, font)

    End Function

    ' <summary>
    ' Creates a cell.
    ' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function CreateCell(table As PdfPTable, Value As SByte?, Optional Format As String = Nothing, Optional Anchor As PdfAnchor = PdfAnchor.TopLeft, Optional font As Font = Nothing) As PdfPCell

        If Value.HasValue AndAlso Value.HasValue Then
            Dim str As String = If(Format Is Nothing, CStr(CInt(Value.Value)), Value.Value.ToString(Format))
            Return CreateCell(table, str, Anchor, font)
        End If
        Return CreateCell(table, String.Empty, Anchor, font)

    End Function

    ' <summary>
    ' Creates a cell.
    ' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function CreateCell(table As PdfPTable, Value As Short, Optional Format As String = Nothing, Optional Anchor As PdfAnchor = PdfAnchor.TopLeft, Optional font As Font = Nothing) As PdfPCell

        Dim str As String = If(Format Is Nothing, CStr(CInt(Value)), Value.ToString(Format))
        Return CreateCell(table, str, Anchor, font)

    End Function

    ' <summary>
    ' Creates a cell.
    ' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function CreateCell(table As PdfPTable, Value As Short?, Optional Format As String = Nothing, Optional Anchor As PdfAnchor = PdfAnchor.TopLeft, Optional font As Font = Nothing) As PdfPCell

        If Value.HasValue AndAlso Value.HasValue Then
            Dim str As String = If(Format Is Nothing, CStr(CInt(Value.Value)), Value.Value.ToString(Format))
            Return CreateCell(table, str, Anchor, font)
        End If
        Return CreateCell(table, String.Empty, Anchor, font)

    End Function

    ' <summary>
    ' Creates a cell.
    ' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function CreateCell(table As PdfPTable, Value As Single, Optional Format As String = Nothing, Optional Anchor As PdfAnchor = PdfAnchor.TopLeft, Optional font As Font = Nothing) As PdfPCell

        Dim str As String = If(Format Is Nothing, CStr(Value), Value.ToString(Format))
        Return CreateCell(table, str, Anchor, font)

    End Function

    ' <summary>
    ' Creates a cell.
    ' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function CreateCell(table As PdfPTable, Value? As Single, Optional Format As String = Nothing, Optional Anchor As PdfAnchor = PdfAnchor.TopLeft, Optional font As Font = Nothing) As PdfPCell

        If Value.HasValue AndAlso Value.HasValue Then
            Dim str As String = If(Format Is Nothing, CStr(Value.Value), Value.Value.ToString(Format))
            Return CreateCell(table, str, Anchor, font)
        End If
        Return CreateCell(table, String.Empty, Anchor, font)

    End Function

    ' <summary>
    ' Creates a cell.
    ' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function CreateCell(table As PdfPTable, Value As String, Optional Anchor As PdfAnchor = PdfAnchor.TopLeft, Optional font As Font = Nothing) As PdfPCell

        ' Every value overload ends here. A Nothing font gives the Phrase's default font. The
        ' table argument is used only to make this an extension and is not changed.
        Dim cell As New PdfPCell(CType(If(font Is Nothing, New Phrase(Value), New Phrase(Value, font)), Phrase))
        SetCellAnchor(cell, Anchor)
        Return cell

    End Function

    ' <summary>
    ' Creates a cell.
    ' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function CreateCell(table As PdfPTable, Value As PdfPTable, Optional Anchor As PdfAnchor = PdfAnchor.TopLeft) As PdfPCell

        ' Puts a whole nested table inside one cell, aligned by the same anchor rules.
        Dim cell As New PdfPCell(Value)
        SetCellAnchor(cell, Anchor)
        Return cell

    End Function


    ''' <summary>
    ''' Maps each of the nine anchors to one vertical and one horizontal alignment. An Anchor value
    ''' outside these cases leaves the cell's alignment as it was.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub SetCellAnchor(Cell As PdfPCell, Optional Anchor As PdfAnchor = PdfAnchor.TopLeft)

        With Cell
            Select Case Anchor
                Case PdfAnchor.BottomCenter
                    .VerticalAlignment = Element.ALIGN_BOTTOM
                    .HorizontalAlignment = Element.ALIGN_CENTER
                Case PdfAnchor.BottomLeft
                    .VerticalAlignment = Element.ALIGN_BOTTOM
                    .HorizontalAlignment = Element.ALIGN_LEFT
                Case PdfAnchor.BottomRight
                    .VerticalAlignment = Element.ALIGN_BOTTOM
                    .HorizontalAlignment = Element.ALIGN_RIGHT
                Case PdfAnchor.MiddleCenter
                    .VerticalAlignment = Element.ALIGN_MIDDLE
                    .HorizontalAlignment = Element.ALIGN_CENTER
                Case PdfAnchor.MiddleLeft
                    .VerticalAlignment = Element.ALIGN_MIDDLE
                    .HorizontalAlignment = Element.ALIGN_LEFT
                Case PdfAnchor.MiddleRight
                    .VerticalAlignment = Element.ALIGN_MIDDLE
                    .HorizontalAlignment = Element.ALIGN_RIGHT
                Case PdfAnchor.TopCenter
                    .VerticalAlignment = Element.ALIGN_TOP
                    .HorizontalAlignment = Element.ALIGN_CENTER
                Case PdfAnchor.TopLeft
                    .VerticalAlignment = Element.ALIGN_TOP
                    .HorizontalAlignment = Element.ALIGN_LEFT
                Case PdfAnchor.TopRight
                    .VerticalAlignment = Element.ALIGN_TOP
                    .HorizontalAlignment = Element.ALIGN_RIGHT
            End Select
        End With

    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Function CreateCell(table As PdfPTable, Value As UInteger, Optional Format As String = Nothing, Optional Anchor As PdfAnchor = PdfAnchor.TopLeft, Optional font As Font = Nothing) As PdfPCell

        ' Same pattern as the signed overloads: CStr without a format, ToString(Format) with one.
        Dim str As String = If(Format Is Nothing, CStr(Value), Value.ToString(Format))
        Return CreateCell(table, str, Anchor, font)

    End Function

    ' <summary>
    ' Creates a cell.
    ' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function CreateCell(table As PdfPTable, Value? As UInteger, Optional Format As String = Nothing, Optional Anchor As PdfAnchor = PdfAnchor.TopLeft, Optional font As Font = Nothing) As PdfPCell

        If Value.HasValue AndAlso Value.HasValue Then
            Dim str As String = If(Format Is Nothing, CStr(Value.Value), Value.Value.ToString(Format))
            Return CreateCell(table, str, Anchor, font)
        End If
        Return CreateCell(table, String.Empty, Anchor, font)

    End Function

    ' <summary>
    ' Creates a cell.
    ' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function CreateCell(table As PdfPTable, Value As ULong, Optional Format As String = Nothing, Optional Anchor As PdfAnchor = PdfAnchor.TopLeft, Optional font As Font = Nothing) As PdfPCell

        Dim str As String = If(Format Is Nothing, CStr(Value), Value.ToString(Format))
        Return CreateCell(table, str, Anchor, font)

    End Function

    ' <summary>
    ' Creates a cell.
    ' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function CreateCell(table As PdfPTable, Value? As ULong, Optional Format As String = Nothing, Optional Anchor As PdfAnchor = PdfAnchor.TopLeft, Optional font As Font = Nothing) As PdfPCell

        If Value.HasValue AndAlso Value.HasValue Then
            Dim str As String = If(Format Is Nothing, CStr(Value.Value), Value.Value.ToString(Format))
            Return CreateCell(table, str, Anchor, font)
        End If
        Return CreateCell(table, String.Empty, Anchor, font)

    End Function

    ' <summary>
    ' Creates a cell.
    ' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function CreateCell(table As PdfPTable, Value As UShort, Optional Format As String = Nothing, Optional Anchor As PdfAnchor = PdfAnchor.TopLeft, Optional font As Font = Nothing) As PdfPCell

        ' Widened to UInteger before CStr; the digits come out unchanged.
        Dim str As String = If(Format Is Nothing, CStr(CUInt(Value)), Value.ToString(Format))
        Return CreateCell(table, str, Anchor, font)

    End Function

    ' <summary>
    ' Creates a cell.
    ' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function CreateCell(table As PdfPTable, Value As UShort?, Optional Format As String = Nothing, Optional Anchor As PdfAnchor = PdfAnchor.TopLeft, Optional font As Font = Nothing) As PdfPCell

        If Value.HasValue AndAlso Value.HasValue Then
            Dim str As String = If(Format Is Nothing, CStr(CUInt(Value.Value)), Value.Value.ToString(Format))
            Return CreateCell(table, str, Anchor, font)
        End If
        Return CreateCell(table, String.Empty, Anchor, font)

    End Function

    ' <summary>
    ' Creates a font.
    ' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function CreateFont(element As IElement, FontName As String, Optional SizeInPoints As Single = 10.0F, Optional Style As PdfFontStyle = PdfFontStyle.Normal, Optional color As BaseColor = Nothing) As Font

        ' The element argument only makes this an extension and is not read. Style is passed to
        ' iText as its integer style value, and a Nothing color uses the GetFont overload without
        ' a color.
        If color Is Nothing Then
            Return FontFactory.GetFont(FontName, SizeInPoints, CInt(Style))
        End If
        Return FontFactory.GetFont(FontName, SizeInPoints, CInt(Style), color)

    End Function

    ''' <summary>
    ''' Sets the default appearance for new cells.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub SetDefaults(table As PdfPTable)

        ' A full box border 0.25 points wide, with the table spanning 100% of the width between
        ' margins. iText copies DefaultCell only for cells added as text or phrases; a PdfPCell
        ' passed in keeps its own settings.
        table.DefaultCell.Border = Rectangle.BOX
        table.DefaultCell.BorderWidth = 0.25F
        table.WidthPercentage = 100

    End Sub

    ''' <summary>
    ''' Adds a cell to the table.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub AddCell(table As PdfPTable, Optional cell As PdfPCell = Nothing, Optional Border As Integer? = Nothing, Optional FillHeight As Single? = Nothing, Optional BackgrounColor As BaseColor = Nothing)
        ' With no cell given, an empty top-left cell is added. Each optional override is applied
        ' only when supplied. Border is iText's border bitmask, where 0 means no border.
        If cell Is Nothing Then cell = CreateCell(table, String.Empty, PdfAnchor.TopLeft, Nothing)
        If Border.HasValue Then cell.Border = Border.Value
        If FillHeight.HasValue Then cell.MinimumHeight = FillHeight.Value
        If BackgrounColor IsNot Nothing Then cell.BackgroundColor = BackgrounColor

        ' Binds to PdfPTable's own AddCell, since instance methods win over extension methods, so
        ' this does not call itself.
        table.AddCell(cell)
    End Sub


    ''' <summary>
    ''' Adds enough empty rows to the table to accomodate all of the columns.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub AppendMinimumNumberOfRows(table As PdfPTable)

        ' Acts only on a table with exactly one completed row. For example, a 4-column table gets
        ' 4 empty borderless cells, filling one more row; tables with any other row count are left
        ' unchanged.
        If table.Rows.Count = 1 Then
            For Column = 1 To table.NumberOfColumns
                AddCell(table, CreateCell(table, String.Empty, PdfAnchor.TopLeft, Nothing), 0)
            Next
        End If

    End Sub

End Module
