Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Text
Imports iTextSharp.text.pdf
Imports PdfSharp.Wrapper

''' <summary>Reads a written PDF back: page count, and the text shown on a page.</summary>
Friend Module PdfTextReader

    ''' <summary>
    ''' Opens the PDF bytes with iTextSharp's PdfReader and returns its number of pages; the Finally
    ''' closes the reader even when reading throws.
    ''' </summary>
    Public Function PageCount(pdf As Byte()) As Integer
        Dim reader As New PdfReader(pdf)
        Try
            Return reader.NumberOfPages
        Finally
            reader.Close()
        End Try
    End Function

    ''' <summary>The strings of the page's text operators, one line per positioning step.</summary>
    Public Function PageText(pdf As Byte(), page As Integer) As String
        Dim reader As New PdfReader(pdf)
        Try
            ' Tokenises the raw content stream of the given page, numbered from 1, so the parser
            ' can hand back one operation at a time, with the operator as the last item of the
            ' operands list.
            Dim parser As New PdfContentParser(New PrTokeniser(reader.GetPageContent(page)))
            Dim text As New StringBuilder
            Dim operands As New List(Of PdfObject)
            ' Parse refills the operands list with the next operation and returns it; an empty
            ' list means the content stream is used up, which ends the loop.
            While parser.Parse(operands).Count > 0
                ' Only the operator decides what happens: the text-showing operators Tj, ', " and
                ' TJ add their strings, and the positioning operators and ET break the line.
                Select Case operands(operands.Count - 1).ToString()
                    Case "Tj", "'", """", "TJ"
                        For Each operand In operands
                            ' TJ takes an array that mixes strings with kerning numbers;
                            ' flattening it and keeping only PdfString parts drops the numbers, so
                            ' a word split by kerning reads back whole.
                            Dim parts = If(TypeOf operand Is PdfArray, DirectCast(operand, PdfArray).ArrayList.ToList(), New List(Of PdfObject) From {operand})
                            For Each part In parts.OfType(Of PdfString)()
                                ' Each string's bytes are decoded with code page 1252, one
                                ' character per byte.
                                text.Append(Encoding.GetEncoding(1252).GetString(part.GetBytes()))
                            Next
                        Next
                    ' Each positioning step or end of a text block adds a line feed, so callers
                    ' can split on line feeds and compare trimmed lines; breaks that come in a row
                    ' leave empty lines, which callers filter out.
                    Case "Td", "TD", "T*", "Tm", "ET"
                        text.Append(vbLf)
                End Select
            End While
            Return text.ToString()
        Finally
            reader.Close()
        End Try
    End Function

    ''' <summary>
    ''' Joins every page's text with a line feed, asking PageText for pages 1 through PageCount, so
    ''' a search covers the whole document.
    ''' </summary>
    Public Function AllText(pdf As Byte()) As String
        Return String.Join(vbLf, Enumerable.Range(1, PageCount(pdf)).Select(Function(p) PageText(pdf, p)))
    End Function
End Module

''' <summary>
''' Reports, documents and PDF jobs. PDFReportTable and the
''' other PDFDocumentStream/PrintDocumentStream jobs are WPF-blocked under Mono (Thickness).
''' ImageDocumentStream cannot run here: libgdiplus reloads its BMP with 0 dpi.
''' </summary>
Public Class ReportTests

    ' blank compliance-buy log
    <Fact>
    Public Sub ComplianceBuyLogPrintsTitleDateAndThirtyNumberedRows()
        ' The log comes back directly as PDF bytes; the first page is checked for its header, then
        ' all pages are checked for the numbered rows.
        Dim pdf = Worksheets.PrintComplianceBuyLog()

        Dim firstPage = PageText(pdf, 1)
        Assert.Contains("Compliance Buy Price Log Sheet", firstPage)
        Assert.Contains("Print Date: " & Date.Today.ToShortDateString(), firstPage)
        Assert.Contains("FI Serial Number", firstPage)
        Assert.Contains("Page 1", firstPage)
        ' Lines are trimmed and compared whole, so "30" matches only a line of its own, not a date
        ' or a longer number that contains it.
        Dim lines = AllText(pdf).Split(ChrW(10)).Select(Function(l) l.Trim()).ToList()
        Assert.Contains("30", lines)
        Assert.DoesNotContain("31", lines)
    End Sub

    ' training sign-in roster
    <Fact>
    Public Sub TrainingRosterHasCapacityRowsWithAttendeesFirst()
        ' Capacity 3 with an empty list of representatives: the roster should still show three
        ' numbered rows and fit on one page.
        Dim training As New StaffEvent With {.Title = "LM Vendor Training", .Capacity = 3, .ScheduledDate = #5/6/2024#,
            .VendorRepresentatives = New List(Of VendorRepresentative)}

        Dim pdf = Worksheets.PrintTrainingRoster(training)

        Assert.Equal(1, PageCount(pdf))
        Dim text = PageText(pdf, 1)
        Assert.Contains("LM Vendor Training", text)
        Assert.Contains(#5/6/2024#.ToLongDateString(), text)
        Assert.Contains("Please Sign In Next To Your Name Below:", text)
        Dim lines = text.Split(ChrW(10)).Select(Function(l) l.Trim()).ToList()
        ' "3." as a whole line is the last capacity row; the missing "4." shows that the rows stop
        ' at the capacity.
        Assert.Contains("3.", lines)
        Assert.DoesNotContain("4.", lines)
    End Sub

    ' the printout as a flow document, saved as PDF by the wrapper
    <Fact>
    Public Sub VendorApplicationPrintoutShowsTheVendorSections()
        Dim model As New VendorInformation With {
            .Vendor = New Vendor With {.Name = "LM Corner Market", .ApplicationIdentifier = 1234},
            .VendorAuthorization = New VendorAuthorization With {.ID = 880160, .ApplicationDate = #2/3/2024#},
            .VendorHoursOfOperations = New List(Of HoursOfOperation)}

        Dim pdf As Byte()
        ' The document and the stream are both disposed when the Using block ends, so the bytes
        ' are copied out with ToArray inside it.
        Using document = VendorAuthorizationPrintout.Create(model), stream As New MemoryStream
            MediumHelper.Save(document, FlowDocumentMimeType.Pdf, stream)
            pdf = stream.ToArray()
        End Using

        Assert.True(PageCount(pdf) >= 1)
        Dim firstPage = PageText(pdf, 1)
        Assert.Contains("Vendor Application", firstPage)
        ' The application date is written as two-digit month/day/year, and the identifier 1234 is
        ' shown with an "A" prefix as A1234.
        Assert.Contains("Date Submitted: 02/03/2024", firstPage)
        Assert.Contains("Vendor Information", firstPage)
        Assert.Contains("LM Corner Market", firstPage)
        Assert.Contains("Application ID", firstPage)
        Assert.Contains("A1234", firstPage)
        Dim text = AllText(pdf)
        Assert.Contains("Vendor Operations - Hours of Operation", text)
        Assert.Contains("Monday", text)
        Assert.Contains("Cost Containment", text)
    End Sub

    ' price-survey worksheet, whose running page header starts on page 2
    <Fact>
    Public Sub PriceSurveyPageHeaderHasItsBlankLineAndVendorNameOnce()
        Dim vendor As New Vendor With {.ID = 880180, .Name = "LM Header Market", .VendorStoreType = New Lookup.VendorStoreType With {.Name = "LM store"}}
        ' Keeps an operation and an authorization under ID 880180, the same ID as the vendor
        ' handed to the printout.
        DataServices.InMemoryDataService.Keep(New VendorOperation With {.VendorID = 880180},
            New VendorAuthorization With {.VendorID = 880180, .VendorAuthorizationStatus = New Lookup.VendorAuthorizationStatus With {.ID = 3, .Name = "LM status"}})

        ' Forty required UPCs do not fit on the first page, so the worksheet runs to two pages and
        ' its running header appears on page 2.
        Dim survey As New PriceSurvey With {.PriceSurveyStatusID = PriceSurvey.PriceSurveyStatuses.Blank, .SurveyDate = #5/6/2024#, .EffectiveDate = #5/6/2024#,
            .PriceSurveyUpcs = Enumerable.Range(1, 40).Select(Function(i) New PriceSurveyUpc With {.IsRequiredOnPriceSurvey = True}).ToList()}
        Dim pdf = Worksheets.PrintPriceSurvey(survey, vendor, 1)

        ' Page 2 starts with the running header alone: one blank line, then the vendor name once.
        Assert.Equal(2, PageCount(pdf))
        ' Empty strings from consecutive breaks are dropped, so the first three remaining lines
        ' are the header: a single space, the vendor name, then the applicant ID.
        Dim header = PageText(pdf, 2).Split(ChrW(10)).Where(Function(l) l <> "").Take(3).ToArray()
        ' The vendor's ApplicationIdentifier is left unset here, so the header reads A0.
        Assert.Equal({" ", "LM Header Market", "Applicant ID: A0"}, header)
    End Sub

    <Fact>
    Public Sub OverpaymentTableEndsWithTotalsOfItsRows()
        Dim items As New List(Of FoodInstrumentOverpayment) From {
            New FoodInstrumentOverpayment With {.SerialNumber = 880101, .PaidDate = #4/1/2024#, .PaidAmount = 12.5D, .PriceSurveyAmount = 10D, .AmountOverPS = 2.5D},
            New FoodInstrumentOverpayment With {.SerialNumber = 880102, .PaidDate = #4/2/2024#, .PaidAmount = 7.5D, .PriceSurveyAmount = 5D, .AmountOverPS = 2.5D}}
        ' The table is built from the two items alone, then added to a letter-size iTextSharp
        ' document written into memory.
        Dim table As New PDFPriceSurveyOverpaymentTable(items)

        Dim pdf As Byte()
        Using stream As New MemoryStream
            Dim document As New iTextSharp.text.Document(iTextSharp.text.PageSize.LETTER)
            PdfWriter.GetInstance(document, stream)
            document.Open()
            document.Add(table)
            document.Close()
            pdf = stream.ToArray()
        End Using

        ' Two items give four rows, so the table adds two rows beyond its items.
        Assert.Equal(4, table.Rows.Count)
        Dim lines = PageText(pdf, 1).Split(ChrW(10)).Select(Function(l) l.Trim()).Where(Function(l) l <> "").ToList()
        Dim totals = lines.IndexOf("Totals")
        Assert.True(totals > 0)
        ' The three values after the "Totals" label are the column sums, shown as dollars with two
        ' decimals: paid 12.5 + 7.5 = 20, price survey 10 + 5 = 15, over 2.5 + 2.5 = 5.
        Assert.Equal({"$20.00", "$15.00", "$5.00"}, lines.Skip(totals + 1).Take(3).ToArray())
        Assert.Contains("04/02/2024", lines)
    End Sub

    <Fact>
    Public Sub ImageBytesBecomeAPdfImageAndConvertToJpeg()
        Dim png As Byte()
        ' A blank 3 by 2 bitmap, saved as PNG, gives the input bytes.
        Using bitmap As New Bitmap(3, 2), stream As New MemoryStream
            bitmap.Save(stream, ImageFormat.Png)
            png = stream.ToArray()
        End Using

        Dim image As iTextSharp.text.Image = New PDFImage(png)
        ' The PDF image takes its width and height from the PNG's pixel size, 3 by 2.
        Assert.Equal(3.0F, image.Width)
        Assert.Equal(2.0F, image.Height)

        Using source As New MemoryStream(png), target As New MemoryStream
            PDFImage.ConvertImageStream(source, target)
            Dim jpeg = target.ToArray()
            ' Every JPEG begins with the bytes FF D8, its start-of-image marker, so these two
            ' bytes show that JPEG was written.
            Assert.Equal(&HFF, jpeg(0))
            Assert.Equal(&HD8, jpeg(1))
        End Using
    End Sub

    <Fact>
    Public Sub MonitorVisitFormAndDocsAreFoundByTheirID()
        Dim forms = {New VendorPDFForms With {.ID = 5, .Name = "LM five"}, New VendorPDFForms With {.ID = 9, .Name = "LM nine"}}
        ' Forms are matched on ID; an ID of Nothing finds no form and returns Nothing rather than
        ' throwing.
        Assert.Equal("LM nine", Queries.GetVendorMonitorVisitFormsByID(9, forms).Name)
        Assert.Null(Queries.GetVendorMonitorVisitFormsByID(Nothing, forms))

        Dim docs = {New VendorPrintableDocsSharedInfo With {.VenID = 5, .VenName = "LM five"}, New VendorPrintableDocsSharedInfo With {.VenID = 9, .VenName = "LM nine"}}
        ' Docs are matched on VenID the same way as the forms are matched on ID.
        Assert.Equal("LM nine", Queries.GetVendorMonitorVisitDocsByID(9, docs).VenName)
    End Sub

    <Fact>
    Public Sub GrayscaleOfA24BitImageTurnsEveryPixelGray()
        ' One pixel wide: 3 bytes of colour and 1 byte of padding per row.
        Using bitmap As New Bitmap(1, 2, PixelFormat.Format24bppRgb)
            ' Both pixels are pure red, so each gray value comes from the red weight alone.
            bitmap.SetPixel(0, 0, Color.FromArgb(255, 0, 0))
            bitmap.SetPixel(0, 1, Color.FromArgb(255, 0, 0))

            ImageExtensions.ToGrayscale(bitmap)

            ' 255 * 0.299 = 76.2 -> 76
            Assert.Equal(Color.FromArgb(76, 76, 76).ToArgb(), bitmap.GetPixel(0, 0).ToArgb())
            Assert.Equal(Color.FromArgb(76, 76, 76).ToArgb(), bitmap.GetPixel(0, 1).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub GrayscaleRejectsAnIndexedImage()
        ' An 8-bit indexed bitmap stores palette indexes rather than colours, and ToGrayscale
        ' rejects it with NotSupportedException.
        Using bitmap As New Bitmap(2, 2, PixelFormat.Format8bppIndexed)
            Assert.Throws(Of NotSupportedException)(Sub() ImageExtensions.ToGrayscale(bitmap))
        End Using
    End Sub

    <Fact>
    Public Sub ReportsAreKeptAndListedWithAShortDescription()
        ' A 250-character description, which is longer than the 200 characters ShortDescription
        ' keeps.
        Dim report As New Reports With {.Name = "LM_Stock", .DisplayName = "LM Stock Report", .Description = New String("d"c, 250)}
        Assert.True(Reports.AddOrUpdateReports(New List(Of Reports) From {report}))

        Dim found = Reports.GetAllReports().Single(Function(r) r.Name = "LM_Stock")
        Assert.Equal("LM Stock Report", found.DisplayName)
        ' The first 200 characters with "..." appended.
        Assert.Equal(New String("d"c, 200) & "...", found.ShortDescription)
        ' A report with no description gives an empty ShortDescription, not Nothing.
        Assert.Equal("", New Reports().ShortDescription)
    End Sub

    <Theory>
    <InlineData("LM Hello", 1)>
    <InlineData("", 2)>
    Public Sub LocalizedTextIsTheDefaultBelowLanguageTwoOrWhenEmpty(text As String, languageID As Integer)
        ' In both cases the text comes back unchanged: "LM Hello" with language 1, and the empty
        ' string with language 2.
        Assert.Equal(text, Reports.GetLocalizedText(text, languageID))
    End Sub

End Class
