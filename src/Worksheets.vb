' Builds printable PDF worksheets with iTextSharp and returns them as byte arrays: a vendor price
' survey, a blank compliance buy price log and a training sign-in roster, plus a chapter listing
' the UPCs defined for a peer group's price survey. Each public Print method creates a Letter-size
' Document over a MemoryStream and attaches ReportPageEvents so every page gets a number. It then
' has a Get...Document builder produce a Chapter, adds that chapter and closes the document before
' reading the stream. The builders compose their sections from shared helpers: StandardHeader or
' StandardPlainHeader at the top, StandardFooter for the signoff blocks, and the
' AddCell/AddHeaderCell overloads for every table cell. The header and footer helpers take the
' section ByRef and replace it with new sections, so callers keep adding to whichever section was
' created last. Most failing blocks show a message box when the process is interactive and are
' rethrown otherwise.
Imports System.IO
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Tormevo.Interfaces
Imports System.Text

Public Class Worksheets
    Inherits ModelBase

    ''' <summary>
    ''' Page event handler that writes "Page N" on each page as that page ends, drawing straight
    ''' onto the page content rather than into the flowing layout.
    ''' </summary>
    Private Class ReportPageEvents
        Inherits PdfPageEventHelper

        Public Overrides Sub OnEndPage(writer As PdfWriter, document As Document)
            MyBase.OnEndPage(writer, document)

            Dim pageText As String = "Page " & document.PageNumber

            Dim content As PdfContentByte = writer.DirectContent
            content.BeginText()
            ' A Helvetica base font is created on every call, with CP1250 encoding and not
            ' embedded, so the viewer supplies the glyphs.
            content.SetFontAndSize(BaseFont.CreateFont(BaseFont.HELVETICA, BaseFont.CP1250, BaseFont.NOT_EMBEDDED), 10)
            ' X is half of the right margin edge and Y is 30 points below the bottom margin. With
            ' the price survey margins (Letter 612 by 792, left and right 20, bottom 50), Right is
            ' 592 and Bottom is 50, which gives x 296 and y 20. With the library's default
            ' 36-point margins it gives x 288 and y 6.
            content.SetTextMatrix(document.Right / 2.0F, document.Bottom - 30)
            content.ShowText(pageText)
            content.EndText()
            content = Nothing
        End Sub
    End Class
#Region "PDF Worksheets"

    ''' <summary>
    ''' Returns the bytes of a one-chapter price survey PDF for the vendor. The margins are 20
    ''' points except for a 50-point bottom margin, which leaves room for the page number drawn 30
    ''' points below it. PrintOption is passed on as the document type id that chooses between the
    ''' all-items layout and the required-items layout.
    ''' </summary>
    Public Shared Function PrintPriceSurvey(ByVal PriceSurvey As PriceSurvey, ByVal Vendor As Vendor, PrintOption As Integer?) As Byte()

        Dim boMyDoc As Document = New Document(PageSize.LETTER, 20, 20, 20, 50)
        Dim myStream As MemoryStream = New MemoryStream(25000)
        ' GetInstance binds the writer to both the document and the stream, so everything added to
        ' the document is encoded into myStream.
        Dim wr As PdfWriter = PdfWriter.GetInstance(boMyDoc, myStream)
        Dim mylabel As PdfPageLabels = New PdfPageLabels

        ' The page event is attached before Open so that the first page is numbered too.
        wr.PageEvent = New Worksheets.ReportPageEvents()
        boMyDoc.Open()

        ' The header starts empty; GetPriceSurveyDocument assigns the vendor page header through
        ' StandardPageHeader while it builds the chapter, before the chapter is added.
        boMyDoc.Header = Nothing

        boMyDoc.NewPage()
        Dim MyChapter As Chapter
        ' Chapter number 0 and form id 2 are passed in, but the builder recomputes the form id
        ' from the document type, so the 2 here does not choose the vendor form.
        MyChapter = GetPriceSurveyDocument(0, 2, PriceSurvey, Vendor, PrintOption, "Price Survey", boMyDoc)

        boMyDoc.Add(MyChapter)
        ' Close flushes the remaining content into the stream, so ToArray has to come after it to
        ' get a complete PDF; ToArray still works once the MemoryStream has been closed.
        boMyDoc.Close()

        Return myStream.ToArray
    End Function


    ''' <summary>
    ''' Returns a blank compliance buy log sheet as PDF bytes, using the library's default Letter
    ''' margins. The chapter is built before Open and added only after it, because content can only
    ''' be added to an open document.
    ''' </summary>
    Public Shared Function PrintComplianceBuyLog() As Byte()
        Dim boMyDoc As Document = New Document(PageSize.LETTER)
        Dim myStream As MemoryStream = New MemoryStream(25000)
        Dim wr As PdfWriter = PdfWriter.GetInstance(boMyDoc, myStream)
        Dim mylabel As PdfPageLabels = New PdfPageLabels

        wr.PageEvent = New Worksheets.ReportPageEvents()
        boMyDoc.NewPage()
        Dim MyChapter As Chapter
        MyChapter = GetComplianceBuyDocument(1)

        boMyDoc.Open()
        boMyDoc.Add(MyChapter)
        boMyDoc.Close()
        Return myStream.ToArray
    End Function

    ''' <summary>
    ''' Returns a sign-in roster PDF for one training event, using the same order as the compliance
    ''' log: create, attach page events, build the chapter, open, add, close.
    ''' </summary>
    Public Shared Function PrintTrainingRoster(ByVal TrainingEvent As StaffEvent) As Byte()
        Dim boMyDoc As Document = New Document(PageSize.LETTER)
        Dim myStream As MemoryStream = New MemoryStream(25000)
        Dim wr As PdfWriter = PdfWriter.GetInstance(boMyDoc, myStream)
        Dim mylabel As PdfPageLabels = New PdfPageLabels

        wr.PageEvent = New Worksheets.ReportPageEvents()
        boMyDoc.NewPage()
        Dim MyChapter As Chapter
        MyChapter = GetTrainingRosterDocument(TrainingEvent)

        boMyDoc.Open()
        boMyDoc.Add(MyChapter)
        boMyDoc.Close()
        Return myStream.ToArray
    End Function

    ''' <summary>
    ''' Vendor Header for All PDFs
    ''' </summary>
    Private Shared Sub StandardHeader(ByVal _reportTitle As String, ByRef _vendor As Vendor, ByRef VenFormID As Integer, ByRef _Chapter As Chapter, ByRef _Section As Section)

        ' Writes the centered vendor title block (report title, vendor name, ID line, address and
        ' phone), then an optional instruction section taken from the vendor form, then a
        ' six-column grid of vendor details. Each of the three parts has its own Try, so when the
        ' message box path is taken a failure in one part does not stop the later parts.
        Dim mytable As New Table(1)
        Dim myHeader As Font = New Font(Font.HELVETICA, 8, Font.BOLD)

        Dim _VendorOperation As New VendorOperation
        ' The New instances are replaced at once by the vendor's current operation and
        ' authorization; if either is Nothing, the detail grid fails when it reads them and lands
        ' in the [Hdr2] handler.
        _VendorOperation = _vendor.CurrentVendorOperation
        Dim _VendorAuthorization As New VendorAuthorization
        _VendorAuthorization = _vendor.CurrentVendorAuthorization

        ' Looks up the vendor form by id; FirstOrDefault yields Nothing when no form exists, and
        ' that skips the instruction block.
        Dim VendorForms As List(Of VendorPDFForms) = VendorDocuments.GetVendorFormByID(VenFormID).ToList
        Dim _Form As VendorPDFForms = VendorForms.Select(Function(_Forms) _Forms).FirstOrDefault

        Try
            Dim p As Paragraph

            ' Add Doc Title
            p = New Paragraph(_reportTitle, New Font(Font.HELVETICA, 18))
            p.Alignment = 1
            _Section.Add(p)

            ' Add Vendor Name
            p = New Paragraph(_vendor.Name, New Font(Font.HELVETICA, 16))
            p.Alignment = 1
            _Section.Add(p)

            ' Add Vendor/App ID
            Dim vendorIDLine As String
            ' A blank or whitespace WicId falls back to the application id; for example, a blank
            ' WicId with ApplicationId 57 prints "Applicant ID: 57".
            If String.IsNullOrWhiteSpace(_vendor.WicId) Then
                vendorIDLine = $"Applicant ID: {_vendor.ApplicationId}"
            Else
                vendorIDLine = $"Vendor ID: {_vendor.WicId}"
            End If
            p = New Paragraph(vendorIDLine, New Font(Font.HELVETICA, 14))
            p.Alignment = 1
            _Section.Add(p)

            ' Add Physical Address / Phone Line
            Dim physAddressPhone As String = ""
            If _vendor.CurrentPhysicalAddress IsNot Nothing Then

                ' Each non-blank part is appended with its own separator: street lines and city
                ' end with ", ", state and ZIP end with a space. For street S1, no second line,
                ' city C, state ST, ZIP Z and no phone, the builder holds "S1, C, ST Z " and the
                ' final Trim gives "S1, C, ST Z". If every part is blank, the paragraph is empty.
                Dim vendorAddr As New StringBuilder
                Dim vendorPhysicalAddress As New Address
                vendorPhysicalAddress = _vendor.CurrentPhysicalAddress

                If vendorPhysicalAddress.StreetAddress1 IsNot Nothing AndAlso vendorPhysicalAddress.StreetAddress1.Trim.Length > 0 Then vendorAddr.Append($"{vendorPhysicalAddress.StreetAddress1.Trim}, ")

                If vendorPhysicalAddress.StreetAddress2 IsNot Nothing AndAlso vendorPhysicalAddress.StreetAddress2.Trim.Length > 0 Then vendorAddr.Append($"{vendorPhysicalAddress.StreetAddress2.Trim}, ")

                If vendorPhysicalAddress.City IsNot Nothing AndAlso vendorPhysicalAddress.City.Trim.Length > 0 Then vendorAddr.Append($"{vendorPhysicalAddress.City}, ")

                If vendorPhysicalAddress.State IsNot Nothing AndAlso vendorPhysicalAddress.State.Abbreviation IsNot Nothing AndAlso vendorPhysicalAddress.State.Abbreviation.Trim.Length > 0 Then vendorAddr.Append($"{vendorPhysicalAddress.State.Abbreviation} ")

                If vendorPhysicalAddress.ZipCode IsNot Nothing AndAlso vendorPhysicalAddress.ZipCode.Trim.Length > 0 Then vendorAddr.Append($"{vendorPhysicalAddress.ZipCode} ")

                ' The phone is appended whenever a phone object exists, with no blank check on its
                ' formatted number.
                If _vendor.Phone IsNot Nothing Then vendorAddr.Append($"{_vendor.Phone.FormattedPhoneNumber}")

                physAddressPhone = vendorAddr.ToString.Trim
            End If
            p = New Paragraph(physAddressPhone, New Font(Font.HELVETICA, 12))
            p.Alignment = 1
            _Section.Add(p)
        Catch ex As Exception
            ' An interactive session shows the error and keeps building; a non-interactive one
            ' rethrows so the caller sees the failure. The bracketed tag identifies which block
            ' failed.
            If Environment.UserInteractive Then MsgBox("Error: " + ex.Message, vbExclamation, "Error Producing " + _reportTitle + " [Hdr1]") Else Throw
        End Try

        Try


            ' Instruction text is shown only when the form exists and its ShowInstructions value
            ' is exactly the string "Yes".
            If _Form IsNot Nothing Then

                mytable = New Table(1)
                With mytable
                    .DefaultCell.NoWrap = False
                    .Width = 100
                    .Cellspacing = 0
                    .Cellpadding = 2
                End With

                If _Form.ShowInstructions = "Yes" Then

                    ' The instructions go into a new section. Because _Section is ByRef, the
                    ' caller's section variable now points at it, so the detail grid below is
                    ' added after the instructions.
                    _Section = _Chapter.AddSection("", 0)
                    _Section.NumberDepth = 0

                    Dim p As Paragraph = New Paragraph("Vendor Instruction", New Font(Font.HELVETICA, 14))
                    p.Alignment = 1
                    _Section.Add(p)
                    AddCell(_Form.Instruction, mytable)
                    _Section.Add(mytable)

                End If
            End If

        Catch exis As Exception
            ' This handler shows the message box whether or not the session is interactive, and it
            ' never rethrows.
            MsgBox("Error: " + exis.Message, vbExclamation, "Error Producing " + _reportTitle + " [PS-Instruction]")
        End Try
        Try

            ' Create New Table To Control Layout
            Dim mytable2 As New Table(6)
            ' Six equal widths split the table into sixths. Cells are added label first, then
            ' value, so each row holds three label/value pairs.
            Dim colWidth = New Integer() {40, 40, 40, 40, 40, 40}
            With mytable2
                .SetWidths(colWidth)
                .DefaultCell.NoWrap = True
                .Width = 100
                .Cellspacing = 0
                .Cellpadding = 2
                .DefaultCellBorder = 0
            End With

            ' Create Single Cells
            AddCell("Local Agency ID:", enCellAlignment.MiddleRight, myHeader, mytable2)
            ' The agency's alternate id is shown only when the vendor has a local agency id, the
            ' agency is loaded and the alternate id is set; otherwise an empty value cell keeps
            ' the grid aligned.
            If _vendor.LocalAgencyID.IsNotEmpty AndAlso _vendor.LocalAgency IsNot Nothing AndAlso _vendor.LocalAgency.AlternateId.IsNotEmpty Then
                AddCell(_vendor.LocalAgency.AlternateId.ToString, enCellAlignment.MiddleLeft, mytable2)
            Else
                AddCell(String.Empty, enCellAlignment.MiddleLeft, mytable2)
            End If

            AddCell("Status:", enCellAlignment.MiddleRight, myHeader, mytable2)
            ' The status and store type names are read without null checks, so a missing status or
            ' store type raises an error that goes to the [Hdr2] handler.
            AddCell(_VendorAuthorization.VendorAuthorizationStatus.Name, enCellAlignment.MiddleLeft, mytable2)

            AddCell("Store Type:", enCellAlignment.MiddleRight, myHeader, mytable2)
            AddCell(_vendor.VendorStoreType.Name, enCellAlignment.MiddleLeft, mytable2)

            AddCell("Peer Group:", enCellAlignment.MiddleRight, myHeader, mytable2)
            ' With no peer group assignment the value is empty. This cell uses the two-argument
            ' AddCell, so no alignment is set on it.
            AddCell(If(_VendorOperation.PeerGroupAssignment IsNot Nothing, _VendorOperation.PeerGroupAssignment.PeerGroup.Name, String.Empty), mytable2)

            AddCell("Number of Registers:", enCellAlignment.MiddleRight, myHeader, mytable2)
            AddCell(_VendorOperation.NumberOfRegisters.ToString, enCellAlignment.MiddleLeft, mytable2)

            ' A blank pair fills the third slot of the second row.
            AddCell(" ", mytable2)
            AddCell(" ", mytable2)

            AddCell("Date:", enCellAlignment.MiddleRight, myHeader, mytable2)
            ' The date value is an underscore line meant to be filled in by hand.
            AddCell("__________________", mytable2)

            ' Only Show if Applicable
            If _VendorOperation.WICSalesMoreThan50Percent = True Then
                AddCell("50% WIC Indicator:", enCellAlignment.MiddleRight, myHeader, mytable2)
                AddCell(If(_VendorOperation.WICSalesMoreThan50Percent, "Yes", "No"), enCellAlignment.MiddleLeft, mytable2)
            Else
                AddCell(" ", mytable2)
                AddCell(" ", mytable2)
            End If


            ' Only Show if Applicable
            If _vendor.FoodPermitNumber IsNot Nothing AndAlso _vendor.FoodPermitNumber.ToString.Trim.Length > 0 Then

                AddCell("Food Permit Number:", enCellAlignment.MiddleRight, myHeader, mytable2)
                AddCell(_vendor.FoodPermitNumber, enCellAlignment.MiddleLeft, mytable2)
            Else
                AddCell(" ", mytable2)
                AddCell(" ", mytable2)
            End If

            ' The grid goes into whatever section _Section now refers to, which is the instruction
            ' section when one was created.
            _Section.Add(mytable2)

        Catch exVendor As Exception
            If Environment.UserInteractive Then MsgBox("Error: " + exVendor.Message, vbExclamation, "Error Producing " + _reportTitle + " [Hdr2]") Else Throw
        End Try

    End Sub
    ''' <summary>
    ''' Footer
    ''' </summary>
    ''' <param name="Title">Document Description</param>
    ''' <param name="_Chapter">PDF Chapter</param>
    ''' <param name="_Section">Writer Section</param>
    Private Shared Sub StandardFooter(ByRef _Chapter As Chapter, ByRef _Section As Section, ShowAttest As String, Title As String)

        ' Appends the signoff blocks as new sections. The store representative block appears when
        ' attestation is enabled system-wide and ShowAttest is "Yes"; the WIC agency
        ' representative block follows in every case. Both use a borderless two-column table with
        ' widths 150 and 50, which is 75% for the name or signature line and 25% for title or
        ' date.
        Dim mytable As New Table(1)
        Try

            If SystemConfiguration.Current.UtilizeAttestation Then

                If ShowAttest = "Yes" Then

                    mytable = New Table(2)
                    Dim colWidth = New Integer() {150, 50}
                    With mytable
                        .DefaultCell.NoWrap = False
                        .Width = 100
                        .SetWidths(colWidth)
                        .Cellspacing = 0
                        .Cellpadding = 2
                        .DefaultCellBorder = 0
                    End With

                    ' Replacing the ByRef section means the caller's variable ends up holding the
                    ' last section added here.
                    _Section = _Chapter.AddSection("", 0)
                    _Section.NumberDepth = 0

                    Dim p As Paragraph = New Paragraph("Store Representative Signoff", New Font(Font.HELVETICA, 14))
                    p.Alignment = 1
                    _Section.Add(p)

                    ' Pairs of empty cells act as spacer rows between the heading and each line of
                    ' signature fields.
                    AddCell("", mytable)
                    AddCell("", mytable)

                    AddHeaderCell("Store Representative Name: ____________________________________________________________", mytable)
                    AddHeaderCell("Title: ____________________", mytable)

                    AddCell("", mytable)
                    AddCell("", mytable)

                    AddHeaderCell("Store Representative Signature: ________________________________________________________", mytable)
                    AddHeaderCell("Date: ____________________", mytable)

                    _Section.Add(mytable)

                End If

            End If

            ' The agency block sits outside the attestation checks, so it prints even when
            ' attestation is turned off.
            mytable = New Table(2)
            Dim colWidth0 = New Integer() {150, 50}
            With mytable
                .DefaultCell.NoWrap = False
                .Width = 100
                .SetWidths(colWidth0)
                .Cellspacing = 0
                .Cellpadding = 2
                .DefaultCellBorder = 0
            End With

            _Section = _Chapter.AddSection("", 0)
            _Section.NumberDepth = 0

            Dim p1 As Paragraph = New Paragraph("WIC Agency Representative Signoff", New Font(Font.HELVETICA, 14))
            p1.Alignment = 1
            _Section.Add(p1)

            AddCell("", mytable)
            AddCell("", mytable)

            AddHeaderCell("WIC Agency Representative Name: ________________________________________________________", mytable)
            AddHeaderCell("Title: ____________________", mytable)

            AddCell("", mytable)
            AddCell("", mytable)

            AddHeaderCell("WIC Agency Representative Signature: ____________________________________________________", mytable)
            AddHeaderCell("Date: ____________________", mytable)

            _Section.Add(mytable)

        Catch ex As Exception
            ' The tag [7] identifies the footer in the error title; the same interactive rule
            ' decides between showing the error and rethrowing it.
            If Environment.UserInteractive Then MsgBox("Error: " + ex.Message, vbExclamation, "Error Producing " + Title + " [7]") Else Throw
        End Try

    End Sub
    ''' <summary>
    ''' Create Page Header Doc
    ''' </summary>
    Private Shared Sub StandardPageHeader(ByVal Vendor As Vendor, ByRef PDFDocument As Document)

        ' Sets the document's running page header: a blank spacer line, the vendor name, the
        ' vendor or applicant ID line and a blank date line, all centered. The HeaderFooter is
        ' created unnumbered, so no page number is appended to it; page numbers come from
        ' ReportPageEvents instead.
        Dim bhead As Phrase = New Phrase
        Dim headerParagraph As Paragraph = New Paragraph
        headerParagraph.Add(New Chunk(" " + vbLf, New Font(Font.HELVETICA, 10)))
        bhead.Add(headerParagraph)

        headerParagraph = New Paragraph
        headerParagraph.Add(New Chunk(Vendor.Name + vbLf, New Font(Font.HELVETICA, 14)))
        headerParagraph.SetAlignment("Center")
        bhead.Add(headerParagraph)

        ' Starts with the vendor ID wording and switches to the applicant wording when WicId is
        ' blank, which is the same rule StandardHeader uses.
        Dim vendorIDLine = $"Vendor ID: {Vendor.WicId}"
        ' Add Vendor/App ID
        If String.IsNullOrWhiteSpace(Vendor.WicId) Then
            vendorIDLine = $"Applicant ID: {Vendor.ApplicationId}"
        End If

        headerParagraph = New Paragraph(New Chunk(vendorIDLine + vbLf, New Font(Font.HELVETICA, 10)))
        headerParagraph.SetAlignment("Center")
        bhead.Add(headerParagraph)

        headerParagraph = New Paragraph(New Chunk("Date: ____________________", New Font(Font.HELVETICA, 10)))
        headerParagraph.SetAlignment("Center")
        bhead.Add(headerParagraph)

        Dim header As HeaderFooter = New HeaderFooter(bhead, False)
        header.Alignment = 1
        PDFDocument.Header = header
    End Sub

    ''' <summary>
    ''' Headers for General Purpose printing such as Peer Group Stuff
    ''' </summary>
    Private Shared Sub StandardPlainHeader(ByVal _reportTitle As String, ByRef _PeerGroupName As String,
                                     ByRef _Chapter As Chapter, ByRef _Section As Section)

        ' Writes only the centered report title and the peer group name into the current section.
        ' It has no vendor details, and its errors are always shown in a message box and never
        ' rethrown.
        Dim mytable As New Table(1)

        Try
            Dim p As Paragraph

            ' Add Doc Title
            p = New Paragraph(_reportTitle, New Font(Font.HELVETICA, 18))
            p.Alignment = 1
            _Section.Add(p)

            ' Add Peer Group Name
            p = New Paragraph(_PeerGroupName, New Font(Font.HELVETICA, 16))
            p.Alignment = 1
            _Section.Add(p)

        Catch ex As Exception
            MsgBox("Error: " + ex.Message, vbExclamation, "Error Producing " + _reportTitle + " [1]")
        End Try

    End Sub

    ''' <summary>
    ''' Price Survey Documet Definition Entities fkt
    ''' </summary>
    Public Shared Function GetPriceSurveyDefinitionDocument(ByVal PriceSurveyUPCs As List(Of PriceSurveyUpc), ByVal PeerGroup As PeerGroup, DocumentTitle As String, ByRef PDFDocument As Document) As Chapter

        ' Builds chapter 1 listing every UPC defined for a peer group's price survey: a plain
        ' title header, a six-column UPC table, then the signoff footer with the store block
        ' requested.
        Dim MyChapter As New Chapter(1)
        MyChapter.NumberDepth = 0
        Dim mytable As New Table(1)
        Dim fcontent As Font = New Font(Font.HELVETICA, 14)
        Dim fsmaller As Font = New Font(Font.HELVETICA, 12)
        Dim f As Font = New Font(Font.HELVETICA, 12)
        Dim fVendorInfo As Font = New Font(Font.HELVETICA, 10)
        fcontent.SetStyle(Font.BOLD)
        f.SetStyle(Font.BOLD)
        Dim wasDeleted As String = "    "
        Dim AddLine As String = " "
        Dim ShowInactive As Boolean = True

        Dim mySection As Section
        Dim LineItem As Paragraph
        mySection = MyChapter.AddSection("", 0)
        mySection.NumberDepth = 0
        Dim p As Paragraph

        Dim SortedList As List(Of PriceSurveyUpc)

        ' The plain header writes into the first section; the table goes into a second section
        ' created below it.
        StandardPlainHeader(DocumentTitle, PeerGroup.Name, MyChapter, mySection)

        Try

            mytable = New Table(6)
            ' The relative widths add up to 245, so Category gets about 20% of the table and Sub
            ' Category about 18%.
            Dim MyPriceSurveyColumns As Integer() = New Integer() {50, 45, 25, 30, 50, 45}

            mySection = MyChapter.AddSection("", 0)
            mySection.NumberDepth = 0
            LineItem = New Paragraph("Price Survey UPC List", fcontent)
            LineItem.Alignment = 0
            mySection.Add(LineItem)

            With mytable
                .DefaultCell.NoWrap = False
                .SetWidths(MyPriceSurveyColumns)
                .Width = 100
                .Cellspacing = 0
                .Cellpadding = 2
            End With

            AddHeaderCell("Category", mytable)
            AddHeaderCell("Sub Category", mytable)
            AddHeaderCell("Package Type/UOM", mytable)

            AddHeaderCell("Required", enCellAlignment.DefaultCenter, mytable)
            AddHeaderCell("UPC", mytable)
            AddHeaderCell("Product Description", mytable)

            ' EndHeaders marks the cells added so far as the header row, so that row repeats when
            ' the table continues onto another page.
            mytable.EndHeaders()

            ' The sort key joins the category description, subcategory description and UPC code
            ' with " ~ ", so rows group by category, then subcategory, then code in one string
            ' comparison; for example, "Dairy ~ Milk ~ 001" sorts before "Dairy ~ Yogurt ~ 001".
            ' An item with a missing UPC, subcategory or category throws here and is handled by
            ' the catch below.
            PriceSurveyUPCs = PriceSurveyUPCs.OrderBy(Function(ps) ps.UPC.FoodSubcategory.FoodCategory.Description + " ~ " + ps.UPC.FoodSubcategory.Description + " ~ " + ps.UPC.Code).ToList()
            Dim UoM As String = "N/A"
            For Each item In PriceSurveyUPCs
                ' The package-type unit of measure is preferred, and an empty one falls back to
                ' the package unit of measure; the "N/A" start value is overwritten on every pass.
                UoM = item.UPC.UPCPackageTypeUnitofMeasure
                If UoM.IsEmpty Then
                    UoM = item.UPC.UPCPackageUnitOfMeasure
                End If
                AddCell(item.UPC.FoodSubcategory.FoodCategory.Description, mytable)
                AddCell(item.UPC.FoodSubcategory.Description, mytable)

                AddCell(UoM, mytable)
                AddCell(If(item.IsRequiredOnPriceSurvey, "Yes", "No"), enCellAlignment.DefaultCenter, mytable)
                AddCell(item.UPC.Code, mytable)
                AddCell(item.UPC.Description, mytable)
            Next

            mySection.Add(mytable)
        Catch ex As Exception
            If Environment.UserInteractive Then MsgBox("Error: " + ex.Message,
                                                vbExclamation, "Error Producing " + DocumentTitle + " [3]") Else Throw
        End Try

        ' Passing "Yes" requests the store representative block, which still depends on the system
        ' attestation setting.
        StandardFooter(MyChapter, mySection, "Yes", DocumentTitle)

        Return MyChapter
    End Function

    ''' <summary>
    ''' Price Survey Documet
    ''' </summary>
    ''' <returns>PDF Chapter with Documnet Contents</returns>
    Public Shared Function GetPriceSurveyDocument(ByVal ChapterNumber As Integer, VenFormID As Integer, ByVal PriceSurvey As PriceSurvey, ByVal Vendor As Vendor, ByVal PriceSurveyDocumentTypeId As Integer?, ByVal PriceSurveyDocumentTitle As String, ByRef PDFDocument As Document) As Chapter
        ' Convenience overload that passes empty comments to the full builder.
        Return GetPriceSurveyDocument(ChapterNumber, VenFormID, PriceSurvey, Vendor, PriceSurveyDocumentTypeId, PriceSurveyDocumentTitle, "", PDFDocument)
    End Function

    ''' <summary>
    ''' Price Survey Documet
    ''' </summary>
    ''' <returns>PDF Chapter with Documnet Contents</returns>
    Public Shared Function GetPriceSurveyDocument(ByVal ChapterNumber As Integer, VenFormID As Integer, ByVal PriceSurvey As PriceSurvey, ByVal Vendor As Vendor, ByVal PriceSurveyDocumentTypeId As Integer?, ByVal PriceSurveyDocumentTitle As String, Comments As String, ByRef PDFDocument As Document) As Chapter
        ' The survey has to be a PriceSurveyVM, or convertible to one, because the item table
        ' reads its Items; otherwise CType throws before anything is built.
        Dim SurveyVM As PriceSurveyVM = CType(PriceSurvey, PriceSurveyVM)

        Dim MyChapter As New Chapter(ChapterNumber)
        MyChapter.NumberDepth = 0
        Dim mytable As New Table(1)
        Dim fcontent As Font = New Font(Font.HELVETICA, 14)
        Dim fsmaller As Font = New Font(Font.HELVETICA, 12)
        Dim f As Font = New Font(Font.HELVETICA, 12)
        Dim fVendorInfo As Font = New Font(Font.HELVETICA, 10)
        fcontent.SetStyle(Font.BOLD)
        f.SetStyle(Font.BOLD)
        Dim wasDeleted As String = "    "
        Dim AddLine As String = " "
        ' A missing type id becomes Integer.MinValue, so only type id 2 selects the required-items
        ' layout. Nothing or 1 gives ShowInactive True, while 2 gives False.
        Dim ShowInactive As Boolean = PriceSurveyDocumentTypeId.GetValueOrDefault(Integer.MinValue) <> 2
        ' The form id parameter is overwritten here, so the form depends only on the layout: form
        ' 2 for all items, form 3 for required items.
        VenFormID = If(ShowInactive, 2, 3)
        Comments = String.Empty ' Comments are disabled

        Dim mySection As Section
        Dim LineItem As Paragraph
        mySection = MyChapter.AddSection("", 0)
        mySection.NumberDepth = 0


        ' The form is looked up here as well because StandardHeader keeps its copy local; this
        ' copy drives the attestation block and the footer.
        Dim VendorForms As List(Of VendorPDFForms) = VendorDocuments.GetVendorFormByID(VenFormID).ToList
        Dim _Form As VendorPDFForms = VendorForms.Select(Function(_Forms) _Forms).FirstOrDefault

        ' StandardHeader writes into the first section and may replace mySection; the info block
        ' below starts a section of its own either way.
        StandardHeader("Price Survey", Vendor, VenFormID, MyChapter, mySection)
        StandardPageHeader(Vendor, PDFDocument)

        ' ADD LOCATION STUFF
        ' Table Definition
        Dim p As Paragraph

        Try

            mytable = New Table(1)
            With mytable
                .DefaultCell.NoWrap = False
                .Width = 100
                .Cellspacing = 0
                .Cellpadding = 2
            End With

            ' The survey information lines get their own section after the header sections.
            mySection = MyChapter.AddSection("", 0)
            mySection.NumberDepth = 0

            LineItem = New Paragraph("Price Survey", f)
            LineItem.Alignment = 0
            mySection.Add(LineItem)

            Dim effectiveInfoLine As String = ""

            ' An expiration date that is set and already past prints a range; an open-ended or
            ' future expiration prints only the effective date. For example, effective date E with
            ' an expiration X earlier than today prints "Effective Period: E - X".
            If PriceSurvey.ExpirationDate.IsNotEmpty AndAlso PriceSurvey.ExpirationDate < Today Then
                effectiveInfoLine = $"Effective Period: {PriceSurvey.EffectiveDate.ToShortDateString} - {PriceSurvey.ExpirationDate.Value.ToShortDateString}"
            Else
                effectiveInfoLine = $"Effective Date: {PriceSurvey.EffectiveDate.ToShortDateString}"
            End If

            LineItem = New Paragraph(effectiveInfoLine, fVendorInfo)
            LineItem.Alignment = 0
            mySection.Add(LineItem)

            LineItem = New Paragraph($"Survey Date: {PriceSurvey.SurveyDate.ToShortDateString}", fVendorInfo)
            LineItem.Alignment = 0
            mySection.Add(LineItem)

            LineItem = New Paragraph($"Status: {PriceSurvey.PriceSurveyStatusDisplay}", fVendorInfo)
            LineItem.Alignment = 0
            mySection.Add(LineItem)

            Dim submittedByUserName As String = String.Empty
            ' A failed user-name lookup is swallowed, so the line still prints, with an empty
            ' name.
            Try
                submittedByUserName = Model.AppUser.GetFullName(PriceSurvey.LastModifiedByAppUserID)
            Catch ex As Exception
            End Try

            LineItem = New Paragraph("Submitted by: " + submittedByUserName, fVendorInfo)
            LineItem.Alignment = 0
            mySection.Add(LineItem)

            mySection.Add(mytable)
        Catch ex As Exception
            If Environment.UserInteractive Then MsgBox("Error: " + ex.Message, vbExclamation, "Error Producing " + PriceSurveyDocumentTitle + " [3]") Else Throw
        End Try

        Try
            If Not String.IsNullOrEmpty(Comments) Then
                mytable = New Table(1)
                With mytable
                    .DefaultCell.NoWrap = False
                    .Width = 100
                    .Cellspacing = 0
                    .Cellpadding = 2
                End With

                mySection = MyChapter.AddSection("", 0)
                mySection.NumberDepth = 0
                p = New Paragraph("Price Survey Instructions", New Font(Font.HELVETICA, 14))
                p.Alignment = 1
                mySection.Add(p)
                AddCell(Comments, mytable)

                mySection.Add(mytable)
            End If
        Catch ex As Exception
            If Environment.UserInteractive Then MsgBox("Error: " + ex.Message, vbExclamation, "Error Producing " + PriceSurveyDocumentTitle + " [3]") Else Throw
        End Try

        Try
            ' The required-items layout has seven columns (widths add up to 290). The all-items
            ' layout adds a Required column and uses eight widths that add up to 310.
            mytable = New Table(7)
            Dim colWidth = New Integer() {50, 45, 25, 30, 35, 50, 55}

            If ShowInactive Then
                mytable = New Table(8)
                colWidth = New Integer() {50, 45, 25, 30, 30, 35, 50, 45}
            End If

            mySection = MyChapter.AddSection("", 0)
            mySection.NumberDepth = 0
            If ShowInactive Then
                LineItem = New Paragraph("Price Survey UPC List - All Items", fcontent)
            Else
                LineItem = New Paragraph("Price Survey UPC List - Required Items", fcontent)
            End If
            LineItem.Alignment = 0
            mySection.Add(LineItem)

            With mytable
                .DefaultCell.NoWrap = False
                .SetWidths(colWidth)
                .Width = 100
                .Cellspacing = 0
                .Cellpadding = 2
            End With

            AddHeaderCell("Category", mytable)
            AddHeaderCell("Subcategory", mytable)
            AddHeaderCell("Package Type/UOM", mytable)
            ' Header cells must match the row cells column for column; the Required column is
            ' added in both places under the same ShowInactive test.
            If ShowInactive Then
                AddHeaderCell("Required", mytable)
            End If
            AddHeaderCell("Submitted Price", mytable)
            AddHeaderCell("Observed Price", mytable)
            AddHeaderCell("UPC", mytable)
            AddHeaderCell("Product Description", mytable)

            mytable.EndHeaders()

            ' Rows sort on category code, subcategory code and UPC code joined with " ~ ", so the
            ' order follows the codes while the cells show descriptions.
            Dim SortedItems As List(Of PriceSurveyItemVM) = SurveyVM.Items.OrderBy(Function(ps) ps.FoodCategoryCode + " ~ " + ps.FoodSubCategoryCode + " ~ " + ps.UpcCode).ToList()
            Dim UoM As String = "N/A"

            For Each item In SortedItems
                ' Required items always print. Non-required items print only in the all-items
                ' layout and only when their adjusted price is positive; for example, a
                ' non-required item priced 0 is left out, and one priced 1.25 prints with Required
                ' "No".
                If item.IsRequired Or (ShowInactive And item.AdjustedSurveyPrice > 0) Then
                    UoM = item.UnitOfMeasureDescription
                    ' An empty unit of measure is shown as "N/A".
                    If UoM.IsEmpty Then
                        UoM = "N/A"
                    End If
                    AddCell(item.FoodCategoryDescription, mytable)
                    AddCell(item.FoodSubCategoryDescription, mytable)

                    AddCell(UoM, mytable)
                    If (ShowInactive) Then
                        AddCell(If(item.IsRequired, "Yes", "No"), mytable)
                    End If
                    ' The price is formatted with a literal dollar sign and two decimals, so 3.5
                    ' prints as "$3.50"; the Observed Price cell after it is left blank for a
                    ' hand-written value.
                    AddCell(item.AdjustedSurveyPrice.ToString("$0.00"), mytable)
                    AddCell("", mytable)
                    AddCell(item.UpcCode, mytable)
                    AddCell(item.UpcDescription, mytable)
                End If
            Next

            mySection.Add(mytable)
        Catch ex As Exception
            If Environment.UserInteractive Then MsgBox("Error: " + ex.Message, vbExclamation, "Error Producing " + PriceSurveyDocumentTitle + " [3]") Else Throw
        End Try

        Try

            ' The attestation text requires the form, the system-wide attestation setting, and the
            ' form's ShowAttestation value equal to "Yes".
            If _Form IsNot Nothing Then
                mytable = New Table(1)
                With mytable
                    .DefaultCell.NoWrap = False
                    .Width = 100
                    .Cellspacing = 0
                    .Cellpadding = 2
                End With

                ' Disable if Attestations turned off by Admins
                If SystemConfiguration.Current.UtilizeAttestation Then

                    If _Form.ShowAttestation = "Yes" Then

                        mySection = MyChapter.AddSection("", 0)
                        mySection.NumberDepth = 0

                        p = New Paragraph("Vendor Attestation", New Font(Font.HELVETICA, 14))
                        p.Alignment = 1
                        mySection.Add(p)
                        ' The attestation statement comes from the form and is placed in a
                        ' one-column, full-width table.
                        AddCell(_Form.AttestStmnt, mytable)
                        mySection.Add(mytable)

                    End If

                End If
            End If

        Catch ex As Exception
            If Environment.UserInteractive Then MsgBox("Error: " + ex.Message, vbExclamation, "Error Producing " + PriceSurveyDocumentTitle + " [PS-Attestation]") Else Throw
        End Try

        ' Without a form the footer receives "No", so only the agency signoff prints; with a form,
        ' the form's flag decides whether the store block prints.
        StandardFooter(MyChapter, mySection, If(_Form IsNot Nothing, _Form.ShowAttestation, "No"), PriceSurveyDocumentTitle)

        Return MyChapter
    End Function


#End Region

#Region "Compliance Buy Price Log Sheet"


    Private Shared Function GetComplianceBuyDocument(ByVal ChapterNumber As Integer) As Chapter

        ' Builds a blank compliance buy log: a centered title, the print date, spacer lines, then
        ' a five-column table of 30 numbered empty rows to be filled in by hand.
        Dim MyChapter As New Chapter(ChapterNumber)
        MyChapter.NumberDepth = 0
        Dim fTitle As Font = New Font(Font.HELVETICA, 18)
        Dim fcontent As Font = New Font(Font.HELVETICA, 12)
        Dim fsubTitle As Font = New Font(Font.HELVETICA, 12)
        Dim fTableTitle As Font = New Font(Font.HELVETICA, 10)

        fTitle.SetStyle(Font.BOLD)
        fsubTitle.SetStyle(Font.BOLD)

        Dim ReportTitle As String = "Compliance Buy Price Log Sheet"
        ' The print date comes from TormevoDate when the sheet is built.
        Dim PrintedDate As String = "Print Date: " + TormevoDate.ToShortDateString
        Dim PeerGroupName As String = " "
        Dim AddLine As String = " "

        Dim mySection As Section
        Dim LineItem As Paragraph

        mySection = MyChapter.AddSection("", 0)
        mySection.NumberDepth = 0
        LineItem = New Paragraph(ReportTitle, fTitle)
        LineItem.Alignment = 1
        mySection.Add(LineItem)

        LineItem = New Paragraph(PrintedDate, fcontent)
        LineItem.Alignment = 1
        mySection.Add(LineItem)

        LineItem = New Paragraph(AddLine, fsubTitle)
        mySection.Add(LineItem)

        LineItem.Alignment = 0
        mySection.Add(LineItem)

        ' The relative widths add up to 310, so Remark takes almost half the width. The table's
        ' column count is taken from this array, so the count and the widths always agree.
        Dim ComplianceBuyItemColumns As Integer() = New Integer() {15, 75, 45, 25, 150}

        Dim ComplianceBuyLogTable As Table = New Table(ComplianceBuyItemColumns.Count)
        With ComplianceBuyLogTable
            .GrayFill = 0.9F
            .SetWidths(ComplianceBuyItemColumns)
            .DefaultCell.NoWrap = True
            .Width = 100
            .Cellspacing = 0
            .Cellpadding = 2
        End With

        AddHeaderCell("No.", ComplianceBuyLogTable)
        AddHeaderCell("FI Serial Number", ComplianceBuyLogTable)
        AddHeaderCell("Receipt Amount", ComplianceBuyLogTable)
        AddHeaderCell("Vendor ID", ComplianceBuyLogTable)
        AddHeaderCell("Remark", ComplianceBuyLogTable)
        ComplianceBuyLogTable.EndHeaders()


        ' There are always 30 rows. Each call adds one number cell and four empty cells and
        ' returns the same table.
        For RowCounter As Integer = 1 To 30
            ComplianceBuyLogTable = AddComplianceBuyLogRow(RowCounter.ToString, ComplianceBuyLogTable)
        Next

        mySection.Add(ComplianceBuyLogTable)

        Return MyChapter
    End Function
    ''' <summary>
    ''' Appends exactly five cells, one per column, so each call completes one row.
    ''' </summary>
    Private Shared Function AddComplianceBuyLogRow(_Number As String, _ComplianceBuyLogTable As Table) As Table

        AddCell(_Number, _ComplianceBuyLogTable)
        AddCell("", _ComplianceBuyLogTable)
        AddCell("", _ComplianceBuyLogTable)
        AddCell("", _ComplianceBuyLogTable)
        AddCell("", _ComplianceBuyLogTable)

        Return _ComplianceBuyLogTable
    End Function


#End Region

#Region "Training Roster"

    Private Shared Function GetTrainingRosterDocument(ByVal TrainingEvent As StaffEvent) As Chapter

        ' Builds the sign-in roster: event title, long-form scheduled date, the sign-in
        ' instruction, a spacer, then a four-column table with one row for each seat of the
        ' event's capacity.
        Dim MyChapter As New Chapter(1)
        MyChapter.NumberDepth = 0
        Dim fTitle As Font = New Font(Font.HELVETICA, 18)
        Dim fTimeAndPlace As Font = New Font(Font.HELVETICA, 12)
        Dim fsubTitle As Font = New Font(Font.HELVETICA, 12)
        Dim fTableTitle As Font = New Font(Font.HELVETICA, 10)

        fTitle.SetStyle(Font.BOLD)
        fsubTitle.SetStyle(Font.BOLD)

        Dim ReportTitle As String = TrainingEvent.Title
        Dim TimeAndPlace As String = TrainingEvent.ScheduledDate.ToLongDateString
        Dim PrintedDate As String = "Please Sign In Next To Your Name Below:"
        Dim AddLine As String = " "
        Dim emptyField As String = " "

        Dim mySection As Section
        Dim LineItem As Paragraph

        mySection = MyChapter.AddSection("", 0)
        mySection.NumberDepth = 0
        LineItem = New Paragraph(ReportTitle, fTitle)
        LineItem.Alignment = 1
        mySection.Add(LineItem)

        LineItem = New Paragraph(TimeAndPlace, fTimeAndPlace)
        LineItem.Alignment = 1
        mySection.Add(LineItem)

        LineItem = New Paragraph(PrintedDate, fsubTitle)
        LineItem.Alignment = 1
        mySection.Add(LineItem)

        LineItem = New Paragraph(emptyField, fsubTitle)
        LineItem.Alignment = 0
        mySection.Add(LineItem)

        ' The widths add up to 300, so the number column gets 5% of the width and Name, Vendor and
        ' Signature each get about 32%.
        Dim TrainingRosterItemColumns As Integer() = New Integer() {15, 95, 95, 95}

        Dim TrainingRosterTable As Table = New Table(TrainingRosterItemColumns.Count)
        With TrainingRosterTable
            .GrayFill = 1.0F
            .SetWidths(TrainingRosterItemColumns)
            .DefaultCell.NoWrap = True
            .Width = 100
            .Cellspacing = 0
            .Cellpadding = 2
        End With

        AddHeaderCell("", TrainingRosterTable)
        AddHeaderCell("Name", TrainingRosterTable)
        AddHeaderCell("Vendor", TrainingRosterTable)
        AddHeaderCell("Signature", TrainingRosterTable)
        TrainingRosterTable.EndHeaders()


        Dim AttendeeList As List(Of VendorRepresentative) = TrainingEvent.VendorRepresentatives.ToList
        ' Attendees are put in order using VendorRepresentative's default comparison before the
        ' rows are numbered.
        AttendeeList.Sort()

        ' Rows run from 1 to Capacity: seats with an attendee get a filled row and the rest get
        ' blank numbered rows. With capacity 5 and 3 attendees, rows 1 to 3 carry names and rows 4
        ' and 5 are blank. Attendees beyond the capacity are not listed, and a capacity of 0
        ' leaves only the header row.
        For i As Integer = 0 To TrainingEvent.Capacity - 1
            If i < AttendeeList.Count Then
                TrainingRosterTable = AddTrainingRosterRow(i + 1, AttendeeList(i), TrainingRosterTable)
            Else
                TrainingRosterTable = AddBlankTrainingRosterRow(i + 1, TrainingRosterTable)
            End If
        Next


        mySection.Add(TrainingRosterTable)

        Return MyChapter
    End Function
    ''' <summary>
    ''' Fills one row for an attendee: the number with a trailing period, the full name, the vendor
    ''' from the first vendor link, and an empty signature cell, which keeps the row at four cells.
    ''' </summary>
    Private Shared Function AddTrainingRosterRow(_RowNumber As Integer, _Attendee As VendorRepresentative, _TrainingRosterTable As Table) As Table

        AddCell(_RowNumber.ToString + ".", _TrainingRosterTable)
        AddCell(_Attendee.FullName, _TrainingRosterTable)

        If _Attendee.VendorToVendorRepresentatives.Count > 0 Then
            Dim MyVendor As Vendor = _Attendee.VendorToVendorRepresentatives(0).Vendor
            ' When the link's Vendor is not populated, the vendor is loaded by the link's
            ' VendorID.
            If IsNothing(MyVendor) Then
                MyVendor = Vendor.GetVendor(_Attendee.VendorToVendorRepresentatives(0).VendorID)
            End If
            AddCell(MyVendor.Name, _TrainingRosterTable)
        Else
            AddCell("", _TrainingRosterTable)
        End If

        AddCell("", _TrainingRosterTable)

        Return _TrainingRosterTable
    End Function
    ''' <summary>
    ''' Blank row with only the seat number, keeping the four-cell row shape.
    ''' </summary>
    Private Shared Function AddBlankTrainingRosterRow(_RowNumber As Integer, _TrainingRosterTable As Table) As Table

        AddCell(_RowNumber.ToString + ".", _TrainingRosterTable)
        AddCell("", _TrainingRosterTable)
        AddCell("", _TrainingRosterTable)
        AddCell("", _TrainingRosterTable)

        Return _TrainingRosterTable
    End Function

#End Region

#Region " Cell Alignment Options "
    ''' <summary>
    ''' The combined values set both axes; the Default values set only one axis and leave the other
    ''' at the cell's own default. The numbers written below are the library's alignment constants:
    ''' 0, 1 and 2 for left, center and right, and 4, 5 and 6 for top, middle and bottom.
    ''' </summary>
    Private Enum enCellAlignment
        TopLeft = 0
        TopCenter = 1
        TopRight = 2
        MiddleLeft = 3
        MiddleCenter = 4
        MiddleRight = 5
        BottomLeft = 6
        BottomCenter = 7
        BottomRight = 8
        DefaultLeft = 9
        DefaultCenter = 10
        DefaultRight = 11
        DefaultTop = 12
        DefaultMiddle = 13
    End Enum

    Private Shared Sub AddHeaderCell(ByVal ColumnName As String, ByVal Table As Table)
        ' Header cells default to left alignment.
        AddHeaderCell(ColumnName, enCellAlignment.DefaultLeft, Table)
    End Sub

    Private Shared Sub AddHeaderCell(ByVal ColumnName As String, ByVal Alignment As enCellAlignment, ByVal Table As Table)
        ' Builds a bold 8-point header cell, sets its alignment from the enum and flags it as a
        ' header; callers add header cells before calling EndHeaders.
        Dim Cell = New Cell(New Phrase(ColumnName, New Font(Font.HELVETICA, 8, Font.BOLD)))
        Select Case Alignment
            Case enCellAlignment.TopLeft
                Cell.VerticalAlignment = 4
                Cell.HorizontalAlignment = 0
            Case enCellAlignment.TopCenter
                Cell.VerticalAlignment = 4
                Cell.HorizontalAlignment = 1
            Case enCellAlignment.TopRight
                Cell.VerticalAlignment = 4
                Cell.HorizontalAlignment = 2
            Case enCellAlignment.MiddleLeft
                Cell.VerticalAlignment = 5
                Cell.HorizontalAlignment = 0
            Case enCellAlignment.MiddleCenter
                Cell.VerticalAlignment = 5
                Cell.HorizontalAlignment = 1
            Case enCellAlignment.MiddleRight
                Cell.VerticalAlignment = 5
                Cell.HorizontalAlignment = 2
            Case enCellAlignment.BottomLeft
                Cell.VerticalAlignment = 6
                Cell.HorizontalAlignment = 0
            Case enCellAlignment.BottomCenter
                Cell.VerticalAlignment = 6
                Cell.HorizontalAlignment = 1
            Case enCellAlignment.BottomRight
                Cell.VerticalAlignment = 6
                Cell.HorizontalAlignment = 2
            Case enCellAlignment.DefaultLeft
                Cell.HorizontalAlignment = 0
            Case enCellAlignment.DefaultCenter
                Cell.HorizontalAlignment = 1
            Case enCellAlignment.DefaultRight
                Cell.HorizontalAlignment = 2
            Case enCellAlignment.DefaultTop
                Cell.VerticalAlignment = 4
            Case enCellAlignment.DefaultMiddle
                Cell.VerticalAlignment = 5

        End Select
        ' The Header flag, together with the table's EndHeaders call, makes these cells the
        ' repeating header row.
        Cell.Header = True
        Table.AddCell(Cell)
    End Sub

    ''' <summary>
    ''' PDF Add Cell Overload
    ''' </summary>
    Private Shared Sub AddCell(ByVal Data As Object, ByVal Table As Table)

        ' Plain 8-point cell with no alignment set. Nothing or DBNull gives an empty cell, so the
        ' row still receives its cell. A DateTime prints through its default ToString, so both the
        ' date and the time appear.
        Dim Cell As Cell = New Cell
        If IsNothing(Data) = False AndAlso Data IsNot DBNull.Value Then
            If TypeOf Data Is System.DateTime Then
                Cell = New Cell(New Phrase(CDate(Data).ToString(), New Font(Font.HELVETICA, 8, 0)))
            Else
                Cell = New Cell(New Phrase(Data.ToString(), New Font(Font.HELVETICA, 8, 0)))
            End If
        End If
        Table.AddCell(Cell)
    End Sub

    Private Shared Sub AddCell(ByVal Data As Object, ByVal FontToUse As Font, ByVal Table As Table)
        ' Font-taking overload; the alignment defaults to DefaultLeft.
        AddCell(Data, enCellAlignment.DefaultLeft, FontToUse, Table)
    End Sub

    Private Shared Sub AddCell(ByVal Data As Object, ByVal Alignment As enCellAlignment, ByVal Table As Table)
        ' Uses the same 8-point normal font as the plain overload.
        AddCell(Data, Alignment, New Font(Font.HELVETICA, 8, 0), Table)
    End Sub

    Private Shared Sub AddCell(ByVal Data As Object, ByVal Alignment As enCellAlignment, ByVal FontToUse As Font, ByVal Table As Table)
        Dim Cell As Cell

        ' An empty cell skips the alignment mapping entirely; a text cell gets the same
        ' enum-to-alignment mapping as the header cells.
        If Data Is DBNull.Value OrElse Data Is Nothing Then
            Cell = New Cell()
        Else
            If TypeOf Data Is System.DateTime Then
                Cell = New Cell(New Phrase(CDate(Data).ToString(), FontToUse))
            Else
                Cell = New Cell(New Phrase(Data.ToString(), FontToUse))
            End If

            Select Case Alignment
                Case enCellAlignment.TopLeft
                    Cell.VerticalAlignment = 4
                    Cell.HorizontalAlignment = 0
                Case enCellAlignment.TopCenter
                    Cell.VerticalAlignment = 4
                    Cell.HorizontalAlignment = 1
                Case enCellAlignment.TopRight
                    Cell.VerticalAlignment = 4
                    Cell.HorizontalAlignment = 2
                Case enCellAlignment.MiddleLeft
                    Cell.VerticalAlignment = 5
                    Cell.HorizontalAlignment = 0
                Case enCellAlignment.MiddleCenter
                    Cell.VerticalAlignment = 5
                    Cell.HorizontalAlignment = 1
                Case enCellAlignment.MiddleRight
                    Cell.VerticalAlignment = 5
                    Cell.HorizontalAlignment = 2
                Case enCellAlignment.BottomLeft
                    Cell.VerticalAlignment = 6
                    Cell.HorizontalAlignment = 0
                Case enCellAlignment.BottomCenter
                    Cell.VerticalAlignment = 6
                    Cell.HorizontalAlignment = 1
                Case enCellAlignment.BottomRight
                    Cell.VerticalAlignment = 6
                    Cell.HorizontalAlignment = 2
                Case enCellAlignment.DefaultLeft
                    Cell.HorizontalAlignment = 0
                Case enCellAlignment.DefaultCenter
                    Cell.HorizontalAlignment = 1
                Case enCellAlignment.DefaultRight
                    Cell.HorizontalAlignment = 2
                Case enCellAlignment.DefaultTop
                    Cell.VerticalAlignment = 4
                Case enCellAlignment.DefaultMiddle
                    Cell.VerticalAlignment = 5
            End Select
        End If

        Table.AddCell(Cell)
    End Sub

#End Region

#Region " Supporting Functions "

    ''' <summary>
    ''' Turns DBNull into an empty string and converts anything else with CStr, which throws for
    ''' values that cannot convert to String.
    ''' </summary>
    Private Shared Function CheckNullString(ByVal Item As Object) As String
        If Item Is DBNull.Value Then
            Return String.Empty
        End If
        Return CStr(Item)
    End Function

    ''' <summary>
    ''' Maps 0 to 6 onto Sunday through Saturday, the same numbering System.DayOfWeek uses; any
    ''' other id gives an empty string.
    ''' </summary>
    Private Shared Function GetDayOfWeek(ByVal id As Integer) As String
        Select Case id
            Case 0
                Return "Sunday"
            Case 1
                Return "Monday"
            Case 2
                Return "Tuesday"
            Case 3
                Return "Wednesday"
            Case 4
                Return "Thursday"
            Case 5
                Return "Friday"
            Case 6
                Return "Saturday"
            Case Else
                Return ""
        End Select
    End Function

#End Region

End Class
