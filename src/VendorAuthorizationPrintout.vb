' Builds the printable vendor application as a FlowDocument from a VendorInformation model. Create
' first decides whether the application counts as updated, which fixes both the header date line
' and the form record that supplies the instruction and attestation text. It then sets up the page
' header and footer through AddPageLayout, computes column widths from the page's client area and
' registers the section and column styles. Finally it calls the section builders in a fixed order,
' so the sections print top to bottom in that order. Repeating records such as contacts and owners
' each get a heading row whose wide cell holds a nested table built with the narrower sub-section
' styles.
Imports PdfSharp.Wrapper
Imports Tormevo.Framework
Imports Tormevo.Framework.Formatting

''' <summary>
''' Every member is Shared and the class cannot be inherited. It keeps no fields beyond two
''' constants, so each Create call works only on the document it makes itself.
''' </summary>
Public NotInheritable Class VendorAuthorizationPrintout
#Region "Constants"
    ''' <summary>
    ''' Point size for data text. It is passed both to the page header and footer styles and to the
    ''' two content section styles.
    ''' </summary>
    Private Const DataFontSize As Double = 8
    ''' <summary>
    ''' Point size for heading text. Only the two content section styles receive it.
    ''' </summary>
    Private Const HeadingFontSize As Double = 10
#End Region

#Region "Layout"
    ''' <summary>
    ''' Returns a fresh document for one application on each call. The styles are registered on x
    ''' before any section builder runs, because every builder looks up style IDs from the style
    ''' objects created here.
    ''' </summary>
    Public Shared Function Create(model As VendorInformation) As FlowDocument
        Dim HeaderDateString As String
        Dim VendorFormData As VendorPDFForms

        ' One check decides both the header wording and which form record feeds the instruction
        ' and attestation sections. The check itself is delegated to the vendor data service.
        Dim IsVendorUpdated As Boolean = IsVendorApplicationUpdated(model)
        If IsVendorUpdated Then
            ' For an updated application the header shows the operation record's last
            ' modification. That value is rebuilt from its tick count into a plain Date so it can
            ' be formatted like the other dates.
            Dim td = New Date(model.VendorOperation.LastModifiedDate.Ticks)
            ' MM/dd/yyyy pads the month and day to two digits and prints a four-digit year. The
            ' same pattern is used for every date in the document.
            HeaderDateString = "Date Updated: " & td.ToString("MM/dd/yyyy")

            ' Takes the first form record with ID 6, or Nothing if the lookup is empty. A Nothing
            ' form later drops the whole instruction section and the whole attestation table.
            VendorFormData = VendorDocuments.GetVendorFormByID(6).FirstOrDefault()
        Else
            ' Looks up the captured signature by the authorization's ID. When a signature exists,
            ' its capture date becomes the submission date.
            Dim VSObj = VendorSignature.GetVendorSignature(model.VendorAuthorization.ID)

            ' Falls back to the authorization's application date when no signature record is
            ' found.
            Dim td As Date = If(VSObj IsNot Nothing, VSObj.DateCaptured, model.VendorAuthorization.ApplicationDate)
            HeaderDateString = "Date Submitted: " & td.ToString("MM/dd/yyyy")

            ' A non-updated application uses form record 4 instead. Either branch leaves
            ' VendorFormData as Nothing when no matching record exists.
            VendorFormData = VendorDocuments.GetVendorFormByID(4).FirstOrDefault()
        End If

        ' Every builder below appends to this one document. Its page style comes from
        ' AddPageLayout, so the client width must only be read after that call.
        Dim x As New FlowDocument()

        ' Adds the page style, header and footer before anything else, because ClientAreaWidth is
        ' read from x.CurrentPageStyle afterwards. The report date passed here is the current
        ' time.
        AddPageLayout(x, TormevoDateTime.Now, HeaderDateString, False, DataFontSize)  ' Add the Header and Footer for all pages

        'Instantiate section styles
        Dim ccSectionStyle As FlowDocumentSectionStyle
        Dim ccColumnStyle As TertiaryElementStyle
        Dim subSectionStyle As FlowDocumentSectionStyle
        Dim subSectionColumnStyle As TertiaryElementStyle
        Dim fodColumnStyle As TertiaryElementStyle

        ' 18 points is a quarter inch at 72 points per inch. It serves as the left offset of the
        ' main sections and as the first width of the free-form column style.
        Const PageContentLeftMargin As Double = 18  ' 1/4 inch
        ' Middle width of fodColumnStyle, which only the state-defined questions table uses.
        Const FodLeftMarginColumnWidth As Double = 144   '2 inches

        Dim PageContentWidth As Double
        Dim LeftMarginColumnWidth As Integer
        Dim LeftColumnWidth As Double
        Dim SubSectionWidth As Double
        Dim SubSectionLeftMarginColumnWidth As Integer
        Dim SubSectionLeftColumnWidth As Double

        ' Worked example, assuming a 576-point client area: each main value column is (576 - 2 ×
        ' 126) / 2 = 162 points. The sub-section width is 576 - 126 = 450 and its column is (450 -
        ' 2 × 72) / 2 = 153. The free-form style splits into 18, 144 and 576 - 144 - 18 = 414.
        PageContentWidth = x.CurrentPageStyle.ClientAreaWidth()
        ' 126 points is one and three quarter inches. Two of these margin columns are taken off
        ' the client width before the rest is halved between the two value columns.
        LeftMarginColumnWidth = 126    '7/4 inches

        'Two columns for each record
        LeftColumnWidth = (PageContentWidth - (2 * LeftMarginColumnWidth)) / 2

        ' Nested contact and owner tables, and the hours rows, use this width, which is one margin
        ' column narrower than the full content width.
        SubSectionWidth = PageContentWidth - LeftMarginColumnWidth
        SubSectionLeftMarginColumnWidth = 72    '1 inch
        ' Same halving rule as the main columns, but with a one-inch margin column.
        SubSectionLeftColumnWidth = (SubSectionWidth - (2 * SubSectionLeftMarginColumnWidth)) / 2

        ' Main section style with a quarter-inch left offset and the two font sizes. Arguments
        ' left empty take the declared defaults of the optional parameters.
        ccSectionStyle = x.AddSectionStyle(, False, False, False, , PageContentLeftMargin, DataFontSize, HeadingFontSize)
        ' Column style for every top-level label/value table. The computed value width goes in the
        ' first position and the margin width in the third.
        ccColumnStyle = x.AddTertiaryColumnStyle(LeftColumnWidth, , LeftMarginColumnWidth)

        ' Style for nested tables. It gets an explicit width of SubSectionWidth and no left
        ' offset.
        subSectionStyle = x.AddSectionStyle(SubSectionWidth, False, False, False, , , DataFontSize, HeadingFontSize)
        ' Column style handed down to the nested contact and owner tables and to the
        ' hours-of-operation rows.
        subSectionColumnStyle = x.AddTertiaryColumnStyle(SubSectionLeftColumnWidth, , SubSectionLeftMarginColumnWidth)

        ' The three widths add up to the full client width. Only the state-defined questions
        ' section receives this style.
        fodColumnStyle = x.AddTertiaryColumnStyle(PageContentLeftMargin, FodLeftMarginColumnWidth, PageContentWidth - FodLeftMarginColumnWidth - PageContentLeftMargin)

        'Data

        AddVendorInstruction(x, ccSectionStyle, ccColumnStyle, subSectionStyle, subSectionColumnStyle, VendorFormData)
        ' Vendor details print right after the instruction section, whether or not a corporate
        ' parent exists.
        AddVendorInformation(x, ccSectionStyle, ccColumnStyle, model)
        ' The four corporate sections print only when the vendor record carries a parent ID
        ' greater than zero. A missing or non-positive ID skips all four, and when they do print
        ' they come before the vendor's own addresses.
        If model.Vendor Is Nothing = False AndAlso model.Vendor.VendorParentID.HasValue AndAlso model.Vendor.VendorParentID.Value > 0 Then
            AddVendorParentInformation(x, ccSectionStyle, ccColumnStyle, model)
            AddVendorParentAddresses(x, ccSectionStyle, ccColumnStyle, subSectionStyle, subSectionColumnStyle, model)
            AddVendorParentContacts(x, ccSectionStyle, ccColumnStyle, subSectionStyle, subSectionColumnStyle, model)
            AddVendorParentOwners(x, ccSectionStyle, ccColumnStyle, subSectionStyle, subSectionColumnStyle, model)
        End If
        ' The vendor's own addresses, contacts and owners follow any corporate sections.
        AddVendorAddresses(x, ccSectionStyle, ccColumnStyle, subSectionStyle, subSectionColumnStyle, model)
        AddVendorContacts(x, ccSectionStyle, ccColumnStyle, subSectionStyle, subSectionColumnStyle, model)
        ' This section skips itself when model.VendorParent is loaded, so the corporate owners
        ' take the place of the vendor owners. If the parent ID is set but no parent object is
        ' loaded, the vendor owners still print and the corporate information block is skipped.
        AddVendorOwners(x, ccSectionStyle, ccColumnStyle, subSectionStyle, subSectionColumnStyle, model)
        AddVendorHoursOfOperations(x, ccSectionStyle, ccColumnStyle, subSectionStyle, subSectionColumnStyle, model)
        AddVendorOperation(x, ccSectionStyle, ccColumnStyle, subSectionStyle, subSectionColumnStyle, model)

        ' Cost containment, the state-defined questions and the attestation close the document, in
        ' that order.
        AddCostContainment(x, ccSectionStyle, ccColumnStyle, subSectionStyle, subSectionColumnStyle, model)
        ' Unlike every other section, this one receives fodColumnStyle in place of the main column
        ' style.
        AddStateDefinedQuestions(x, ccSectionStyle, fodColumnStyle, subSectionStyle, subSectionColumnStyle, model)
        ' The attestation uses the same form record chosen for the instruction section.
        AddVendorAttestation(x, ccSectionStyle, ccColumnStyle, subSectionStyle, subSectionColumnStyle, VendorFormData, model)

        Return x
    End Function

    ' Load the basic page layout onto the document
    Private Shared Sub AddPageLayout(ByVal flowDocument As IFlowDocument, ByVal ReportedDate As Date?, ByVal HeaderDateString As String, Optional ByVal Landscape As Boolean = False, Optional ByVal DataFontSize As Double? = Nothing)
        ' A Nothing document leaves the method without doing anything.
        If flowDocument Is Nothing Then
            Exit Sub
        End If

        ' The report date is stored on the document itself as well as being printed in the header
        ' and footer.
        flowDocument.CreatedDate = ReportedDate

        ' Letter paper with an 18-point ElementThickness and 36 as the last argument. Create
        ' always passes False for Landscape, so the pages are portrait.
        flowDocument.Add(flowDocument.CreatePageStyle(ElementPaperKind.Letter, Landscape, New ElementThickness(18), Nothing, 36))

        Dim pageHeaderSectionStyle = flowDocument.AddSectionStyle(, , , , 18, 18, DataFontSize) 'No dimension on this table, it is spacing 
        ' Only the fourth argument, 108 points (one and a half inches), is given for the header
        ' column style.
        Dim pageHeaderLeftColumnStyle = flowDocument.AddTertiaryColumnStyle(Nothing, Nothing, Nothing, 108)

        ' The two footer section styles differ only in their fourth flag, which is True here and
        ' left at its default for the centred style.
        Dim pageFooterSectionStyle = flowDocument.AddSectionStyle(, , True, True, , , DataFontSize)
        Dim pageFooterCenterSectionStyle = flowDocument.AddSectionStyle(, , True, , , , DataFontSize)

        ' The footer column style sets only its second width, 72 points or one inch.
        Dim pageFooterCenterColumnStyle = flowDocument.AddTertiaryColumnStyle(Nothing, 72)

        ' The header is added before the footers. Both footers share the centred column style.
        AddPage1Header(flowDocument, pageHeaderSectionStyle, pageHeaderLeftColumnStyle, ReportedDate, HeaderDateString)
        ' The first footer receives Nothing as its date and the second receives the real report
        ' date. Each footer uses its own section style.
        AddPageFooter(flowDocument, pageFooterSectionStyle, pageFooterCenterColumnStyle, Nothing)
        AddPageFooter(flowDocument, pageFooterCenterSectionStyle, pageFooterCenterColumnStyle, ReportedDate)
    End Sub

    ''' <summary>
    ''' Adds a three-column header table with two rows. The first row holds the "Vendor Application"
    ''' title and the report date text; the second holds the Date Updated or Date Submitted line
    ''' built in Create.
    ''' </summary>
    Private Shared Sub AddPage1Header(ByVal flowDocument As IFlowDocument, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal ReportedDate As Date?, ByVal HeaderDateString As String)
        If flowDocument Is Nothing Then
            Exit Sub
        End If

        ' AddTable registers the table on the document straight away, so no later Add call is
        ' needed here.
        Dim pageHeaderTable = flowDocument.AddTable(SectionStyle.Table.ID)
        pageHeaderTable.AddColumn(ColumnStyle.Left.ID)
        pageHeaderTable.AddColumn(ColumnStyle.Middle.ID)
        pageHeaderTable.AddColumn(ColumnStyle.Right.ID)
        ' In the format string the single-quoted text is copied literally, so the cell reads
        ' "Report Date:" followed by the MM/dd/yyyy date.
        pageHeaderTable.AddPageHeaderRow(SectionStyle, Nothing, "Vendor Application", ReportedDate.ToString("'Report Date: 'MM/dd/yyyy"))
        pageHeaderTable.AddPageHeaderRow(SectionStyle, Nothing, HeaderDateString, Nothing)
    End Sub

    ''' <summary>
    ''' Adds a three-column footer table with a centred page number and the report date text.
    ''' AddPageLayout calls it twice with different section styles and dates.
    ''' </summary>
    Private Shared Sub AddPageFooter(ByVal flowDocument As IFlowDocument, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal ReportedDate As Date?)
        If flowDocument Is Nothing Then
            Exit Sub
        End If

        Dim pageFooterTable = flowDocument.AddTable(SectionStyle.Table.ID)
        pageFooterTable.AddColumn(ColumnStyle.Left.ID)
        pageFooterTable.AddColumn(ColumnStyle.Middle.ID)
        pageFooterTable.AddColumn(ColumnStyle.Right.ID)
        pageFooterTable.AddPageFooterWithCenteredPageNumberRow(SectionStyle, Nothing, ReportedDate.ToString("'Report Date: 'MM/dd/yyyy"))
    End Sub

    ''' <summary>
    ''' Adds a standalone table holding one blank row, used to separate sections. It follows both
    ''' the instruction section and the attestation section.
    ''' </summary>
    Private Shared Sub AddSpace(ByVal flowDocument As IFlowDocument, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle)
        If flowDocument Is Nothing Then
            Exit Sub
        End If

        Dim table = flowDocument.AddTable(SectionStyle.Table.ID)
        ' Two label/value pairs per row give the table four columns.
        table.AddLabelValuePairsColumns(ColumnStyle, 2)
        ' New String(3) {} is a four-element array of Nothing strings (upper bound 3), one per
        ' column, so the row prints empty.
        table.AddLabelValuePairsRow(SectionStyle, New String(3) {})
    End Sub
#End Region

#Region "Attestation"
    ''' <summary>
    ''' Builds the attestation table. After its heading, the table gets the statement and signature
    ''' block when attestation is allowed both system-wide and on the form, then any extra statement
    ''' from form record 7. The table reaches the document only when a form record was passed in,
    ''' while the spacer is added either way.
    ''' </summary>
    Private Shared Sub AddVendorAttestation(ByVal flowDocument As IFlowDocument, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal SubSectionStyle As FlowDocumentSectionStyle, ByVal SubSectionColumnStyle As TertiaryElementStyle, ByVal VendorAttestationForm As VendorPDFForms, ByVal m As VendorInformation)

        'Note: This information comes from TB_MS_VENDOR_FORM DATABASE table:
        'ATTEST_STMNT = is the vendor attestation statement, stating the term definition of the vendor attestation for the on-line application.
        'SHOW_ATTESTATION = allows Admin System State to turn on/off the vendor attestation statement. 
        If flowDocument Is Nothing Then
            Exit Sub
        End If
        ' CreateTable keeps the table off the document until the Add below. Because of that, a
        ' missing form drops the whole section, heading included.
        Dim table As ElementTable = flowDocument.CreateTable(SectionStyle.Table.ID)
        table.AddLabelValuePairsColumns(ColumnStyle, 2)
        table.AddSectionHeadingRow(SectionStyle, "Vendor Attestation")
        If VendorAttestationForm IsNot Nothing Then

            Dim statement As String = VendorAttestationForm.AttestStmnt
            Dim ShowAttestation As String = VendorAttestationForm.ShowAttestation

            ' Both the system setting and the form's ShowAttestation flag must allow it. ToUpper
            ' lets "yes", "Yes" and "YES" all match.
            If SystemConfiguration.Current.UtilizeAttestation Then
                If ShowAttestation.ToUpper() = "YES" Then
                    PDFSurveyUtility.AddQuestionRow(table, SectionStyle, ColumnStyle, statement)
                    ' The signature rows go into the same table, directly after the statement.
                    AddVendorSignature(flowDocument, SectionStyle, ColumnStyle, m, table)
                End If
            End If

            ' Fetched whichever form record Create chose, so this extra text prints under both the
            ' updated and submitted headers.
            Dim AttestationFormData As VendorPDFForms = VendorDocuments.GetVendorFormByID(7).FirstOrDefault()

            If AttestationFormData IsNot Nothing Then
                If AttestationFormData.AttestStmnt Is Nothing = False Then
                    ' A blank four-cell row separates the extra statement from the rows above it.
                    table.AddLabelValuePairsRow(SectionStyle, New String(3) {})
                    PDFSurveyUtility.AddQuestionRow(table, SectionStyle, ColumnStyle, AttestationFormData.AttestStmnt)
                End If
            End If

            ' Reached only when VendorAttestationForm is not Nothing.
            flowDocument.Add(table)
        End If
        AddSpace(flowDocument, SectionStyle, ColumnStyle)
    End Sub

    ''' <summary>
    ''' Prints the form's instruction text under a "Vendor Instruction" heading, but only when
    ''' ShowInstructions reads YES in any letter case. When it does not, the heading is dropped as
    ''' well, since the table is never added. The spacer follows in every case.
    ''' </summary>
    Private Shared Sub AddVendorInstruction(ByVal flowDocument As IFlowDocument, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal SubSectionStyle As FlowDocumentSectionStyle, ByVal SubSectionColumnStyle As TertiaryElementStyle, ByVal VendorAttestationForm As VendorPDFForms)


        If flowDocument Is Nothing Then
            Exit Sub
        End If
        Dim table As ElementTable = flowDocument.CreateTable(SectionStyle.Table.ID)
        table.AddLabelValuePairsColumns(ColumnStyle, 2)
        table.AddSectionHeadingRow(SectionStyle, "Vendor Instruction")
        If VendorAttestationForm IsNot Nothing Then
            Dim Instruction As String = VendorAttestationForm.Instruction
            Dim ShowInstructions As String = VendorAttestationForm.ShowInstructions
            'When set to no, the instructions are hidden
            If ShowInstructions.ToUpper() = "YES" Then
                PDFSurveyUtility.AddQuestionRow(table, SectionStyle, ColumnStyle, Instruction)
                ' The Add call sits inside the check, so hidden instructions leave no empty
                ' heading behind.
                flowDocument.Add(table)
            End If
        End If
        AddSpace(flowDocument, SectionStyle, ColumnStyle)
    End Sub

    ''' <summary>
    ''' Appends name, title and date rows to the table passed in, with blank rows between them. When
    ''' no signature exists these are write-in lines; otherwise they show the captured values. Rows
    ''' go into table, not into flowDocument, and only a Nothing document stops the method early.
    ''' </summary>
    Private Shared Sub AddVendorSignature(ByVal flowDocument As IFlowDocument, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal m As VendorInformation, table As ElementTable)
        If flowDocument Is Nothing Then
            Exit Sub
        End If

        ' A leading blank row separates the signature block from the statement above it.
        table.AddLabelValuePairsRow(SectionStyle, New String(3) {})

        If m.VendorSignature Is Nothing Then
            ' This underscore line serves as the write-in space for all three fields.
            Dim strLine As String = "___________________________________"

            PDFSurveyUtility.AddQuestionRow(table, SectionStyle, ColumnStyle, String.Format("{0} {1}", "Owner/Officer Name:", strLine))
            table.AddLabelValuePairsRow(SectionStyle, New String(3) {})
            PDFSurveyUtility.AddQuestionRow(table, SectionStyle, ColumnStyle, String.Format("{0} {1}", "Title (if officer):", strLine))
            table.AddLabelValuePairsRow(SectionStyle, New String(3) {})
            PDFSurveyUtility.AddQuestionRow(table, SectionStyle, ColumnStyle, String.Format("{0} {1}", "Date:", strLine))
        Else
            PDFSurveyUtility.AddQuestionRow(table, SectionStyle, ColumnStyle, String.Format("{0} {1}", "Owner/Officer Name:", m.VendorSignature.SigneeName))
            table.AddLabelValuePairsRow(SectionStyle, New String(3) {})
            PDFSurveyUtility.AddQuestionRow(table, SectionStyle, ColumnStyle, String.Format("{0} {1}", "Title (if officer):", m.VendorSignature.SigneeTitle))
            table.AddLabelValuePairsRow(SectionStyle, New String(3) {})
            ' The capture date prints as MM/dd/yyyy, matching the header's date format.
            PDFSurveyUtility.AddQuestionRow(table, SectionStyle, ColumnStyle, String.Format("{0} {1}", "Date:", m.VendorSignature.DateCaptured.ToString("MM/dd/yyyy")))
        End If
    End Sub
#End Region

#Region "Vendor Information"

    ''' <summary>
    ''' Gathers display strings from the model, turning each missing lookup object into an empty
    ''' string, and hands them to the overload that lays out the table. Nothing happens when m is
    ''' Nothing.
    ''' </summary>
    Private Shared Sub AddVendorInformation(ByVal flowDocument As IFlowDocument, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal m As VendorInformation)

        If m Is Nothing = False Then
            Dim strVendorName As String = m.Vendor.Name
            Dim strStateTaxID As String = m.Vendor.StateTaxId
            Dim strFederalId As String = m.Vendor.FederalTaxId
            Dim strFoodPermitNumber As String = m.Vendor.FoodPermitNumber
            Dim strSNAPId As String = m.Vendor.VendorSNAPId
            ' A missing WIC ID record gives an empty string, which switches the ID cell to the
            ' application ID in the overload.
            Dim strWicID As String = If(m.VendorWicID Is Nothing, String.Empty, m.VendorWicID.VendorWICId)
            ' Holds an Integer despite its prefix. It is converted with CStr at the call.
            Dim strApplicationID As Integer = m.Vendor.ApplicationIdentifier
            Dim strStatus As String = If(m.VendorAuthorizationStatus Is Nothing, String.Empty, m.VendorAuthorizationStatus.Name)
            Dim strStoreType As String = If(m.VendorStoreType Is Nothing, String.Empty, m.VendorStoreType.Name)
            Dim strOwnershipType As String = If(m.VendorOwnershipType Is Nothing, String.Empty, m.VendorOwnershipType.Name)
            Dim strVendorSortField As String = m.Vendor.VendorSortField
            Dim strVendorPhone As String = If(m.VendorPhone Is Nothing, String.Empty, m.VendorPhone.Number)
            Dim strVendorFax As String = If(m.VendorFax Is Nothing, String.Empty, m.VendorFax.Number)
            Dim strLocalAgency As String = If(m.VendorLocalAgency Is Nothing, String.Empty, m.VendorLocalAgency.DisplayName)

            AddVendorInformation(flowDocument, SectionStyle, ColumnStyle, strVendorName, strWicID, CStr(strApplicationID), strStatus, strSNAPId, strStateTaxID, strFederalId, strStoreType, strFoodPermitNumber,
                             strOwnershipType, strVendorSortField, strVendorPhone, strVendorFax, strLocalAgency)

        End If
    End Sub

    ''' <summary>
    ''' Lays out a heading and seven rows. Six rows hold two pairs each, and the last holds only the
    ''' local agency.
    ''' </summary>
    Private Shared Sub AddVendorInformation(ByVal flowDocument As IFlowDocument, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal VendorName As String, ByVal WicID As String, ByVal ApplicationIdentifier As String, ByVal Status As String, ByVal SnapID As String, ByVal StateTaxID As String, ByVal FederalTaxID As String, ByVal StoreType As String, ByVal FoodPermitNumber As String, ByVal OwnershipType As String, ByVal VendorSortField As String, ByVal Phone As String, ByVal Fax As String, ByVal LocalAgency As String)
        If flowDocument Is Nothing Then
            Exit Sub
        End If

        ' AddTable adds the table to the document at once, before its rows are filled.
        Dim table = flowDocument.AddTable(SectionStyle.Table.ID)

        table.AddLabelValuePairsColumns(ColumnStyle, 2)

        table.AddSectionHeadingRow(SectionStyle, "Vendor Information")

        ' Example: a blank WicID with ApplicationIdentifier 1234 shows "Application ID" and
        ' "A1234", while a WicID of 5678 shows "Vendor ID" and "V5678". A whitespace-only WIC ID
        ' counts as blank.
        table.AddLabelValuePairsRow(SectionStyle, "Vendor Name", VendorName, If(String.IsNullOrWhiteSpace(WicID), "Application ID", "Vendor ID"), If(String.IsNullOrWhiteSpace(WicID), "A" & ApplicationIdentifier, "V" & WicID))
        table.AddLabelValuePairsRow(SectionStyle, "Status", Status, "SNAP ID", SnapID)
        table.AddLabelValuePairsRow(SectionStyle, "State Tax ID", StateTaxID, "Federal Tax ID", FederalTaxID)
        table.AddLabelValuePairsRow(SectionStyle, "Store Type", StoreType, "Food Permit Number", FoodPermitNumber)
        table.AddLabelValuePairsRow(SectionStyle, "Ownership Type", OwnershipType, "Vendor Sort Field", VendorSortField)
        ' Phone and fax both pass through US.FormatPhone, including the empty strings produced for
        ' missing records.
        table.AddLabelValuePairsRow(SectionStyle, "Phone", US.FormatPhone(Phone), "Fax", US.FormatPhone(Fax))
        table.AddLabelValuePairsRow(SectionStyle, "Local Agency", LocalAgency)
    End Sub


    ''' <summary>
    ''' Needs both m and m.VendorParent to be present. The parent phone, fax and communication
    ''' preference lookups each fall back to an empty string.
    ''' </summary>
    Private Shared Sub AddVendorParentInformation(ByVal flowDocument As IFlowDocument, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal m As VendorInformation)
        If m Is Nothing = False AndAlso m.VendorParent Is Nothing = False Then
            Dim strParentName As String = m.VendorParent.Name
            Dim strFederalId As String = m.VendorParent.FederalTaxId
            Dim strPhone As String = If(m.VendorParentPhone Is Nothing, String.Empty, m.VendorParentPhone.Number)
            Dim strFax As String = If(m.VendorParentFax Is Nothing, String.Empty, m.VendorParentFax.Number)
            Dim strEmailAddress As String = m.VendorParent.OfficeEmailAddress
            Dim strCommunicationPreference As String = If(m.VendorParentCommuncationPreference Is Nothing, String.Empty, m.VendorParentCommuncationPreference.Name)

            AddVendorParentInformation(flowDocument, SectionStyle, ColumnStyle, strParentName, strFederalId, strPhone, strFax, strEmailAddress, strCommunicationPreference)
        End If
    End Sub

    Private Shared Sub AddVendorParentInformation(ByVal flowDocument As IFlowDocument, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal CorporateParentName As String, ByVal FederalTaxID As String, ByVal Phone As String, ByVal Fax As String, ByVal Email As String, ByVal CommunicationPreferences As String)
        ' A blank corporate name skips the whole section, even when other fields have values. The
        ' document is not touched in that case.
        If String.IsNullOrWhiteSpace(CorporateParentName) Then
            Exit Sub
        End If

        Dim table = flowDocument.AddTable(SectionStyle.Table.ID)

        table.AddLabelValuePairsColumns(ColumnStyle, 2)

        table.AddSectionHeadingRow(SectionStyle, "Corporate Information")

        table.AddLabelValuePairsRow(SectionStyle, "Corporation Name", CorporateParentName, "Corporate Federal Tax ID", FederalTaxID)
        table.AddLabelValuePairsRow(SectionStyle, "Phone Number", US.FormatPhone(Phone), "Fax Number", US.FormatPhone(Fax))
        table.AddLabelValuePairsRow(SectionStyle, "Email Address", Email, "Communication Preferences", CommunicationPreferences)
    End Sub

    ''' <summary>
    ''' Formats one address into a single multi-line string and writes it as a label plus one value
    ''' spanning the remaining columns.
    ''' </summary>
    Private Shared Sub AddAddressRow(ByVal table As IElementTable, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal LabelString As String, ByVal AddressLine1 As String, ByVal AddressLine2 As String, ByVal City As String, ByVal County As String, ByVal StateAbbreviation As String, ByVal ZipCode As String)
        If table Is Nothing Then
            Exit Sub
        End If

        ' vbCr separates the address lines and the third address line is passed empty. The
        ' system's RequiredUpperCase setting is handed to the formatter as its last argument.
        Dim AddressString As String = US.FormatAddress(vbCr, AddressLine1, AddressLine2, String.Empty, City, County, StateAbbreviation, ZipCode, SystemConfiguration.Current.RequiredUpperCase)

        ' The span argument is the column count less one. With the four columns every caller sets
        ' up, the value is given 3.
        table.AddLabelValuePairRow(SectionStyle, LabelString, AddressString, table.ColumnCount() - 1)

    End Sub
#Region "New Line Level 2"
    ''' <summary>
    ''' Adds a row with a right-anchored label cell and returns a second, left-anchored cell given 3
    ''' as its third argument. Callers place a nested table in that cell. A Nothing table returns
    ''' Nothing, and the receiving builders then exit early.
    ''' </summary>
    Private Shared Function AddHeadingCell(ByVal table As IElementTable, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal LabelString As String) As ElementTableCell
        If table Is Nothing Then
            Return Nothing
        End If

        Dim HeadingRow As ElementTableRow

        HeadingRow = table.AddRow(SectionStyle.Row.ID)
        HeadingRow.AddCell(SectionStyle.DataAnchor.Right.ID, LabelString)
        Return HeadingRow.AddCell(SectionStyle.DataAnchor.Left.ID,, 3)
    End Function

    ''' <summary>
    ''' Prints both the physical and mailing address rows in every case. Each part falls back to an
    ''' empty string when the address, its county or its state is missing.
    ''' </summary>
    Private Shared Sub AddVendorParentAddresses(ByVal flowDocument As IFlowDocument, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal SubSectionStyle As FlowDocumentSectionStyle, ByVal SubSectionColumnStyle As TertiaryElementStyle, ByVal m As VendorInformation)
        If flowDocument Is Nothing Then Exit Sub

        Dim table = flowDocument.CreateTable(SectionStyle.Table.ID)

        table.AddLabelValuePairsColumns(ColumnStyle, 2)

        table.AddSectionHeadingRow(SectionStyle, "Corporate - Addresses")

        ' Each field re-checks the address object, so a missing address still yields a row whose
        ' value is formatted from empty parts.
        Dim PhysicalAddressLine1 As String = If(m.VendorParentPhysicalAddress Is Nothing, String.Empty, m.VendorParentPhysicalAddress.StreetAddress1)
        Dim PhysicalAddressLine2 As String = If(m.VendorParentPhysicalAddress Is Nothing, String.Empty, m.VendorParentPhysicalAddress.StreetAddress2)
        Dim PhysicalAddressCity As String = If(m.VendorParentPhysicalAddress Is Nothing, String.Empty, m.VendorParentPhysicalAddress.City)
        Dim PhysicalAddressCounty As String = If(m.VendorParentPhysicalAddress Is Nothing OrElse m.VendorParentPhysicalAddress.County Is Nothing, String.Empty, m.VendorParentPhysicalAddress.County.CountyName)
        Dim PhysicalAddressState As String = If(m.VendorParentPhysicalAddress Is Nothing OrElse m.VendorParentPhysicalAddress.State Is Nothing, String.Empty, m.VendorParentPhysicalAddress.State.Abbreviation)
        Dim PhysicalAddressZipCode As String = If(m.VendorParentPhysicalAddress Is Nothing, String.Empty, m.VendorParentPhysicalAddress.ZipCode)

        AddAddressRow(table, SectionStyle, ColumnStyle, "Physical Address", PhysicalAddressLine1, PhysicalAddressLine2, PhysicalAddressCity, PhysicalAddressCounty, PhysicalAddressState, PhysicalAddressZipCode)

        Dim MailingAddressLine1 As String = If(m.VendorParentMailingAddress Is Nothing, String.Empty, m.VendorParentMailingAddress.StreetAddress1)
        Dim MailingAddressLine2 As String = If(m.VendorParentMailingAddress Is Nothing, String.Empty, m.VendorParentMailingAddress.StreetAddress2)
        Dim MailingAddressCity As String = If(m.VendorParentMailingAddress Is Nothing, String.Empty, m.VendorParentMailingAddress.City)
        Dim MailingAddressCounty As String = If(m.VendorParentMailingAddress Is Nothing OrElse m.VendorParentMailingAddress.County Is Nothing, String.Empty, m.VendorParentMailingAddress.County.CountyName)
        Dim MailingAddressState As String = If(m.VendorParentMailingAddress Is Nothing OrElse m.VendorParentMailingAddress.State Is Nothing, String.Empty, m.VendorParentMailingAddress.State.Abbreviation)
        Dim MailingAddressZipCode As String = If(m.VendorParentMailingAddress Is Nothing, String.Empty, m.VendorParentMailingAddress.ZipCode)

        AddAddressRow(table, SectionStyle, ColumnStyle, "Mailing Address", MailingAddressLine1, MailingAddressLine2, MailingAddressCity, MailingAddressCounty, MailingAddressState, MailingAddressZipCode)

        flowDocument.Add(table)
    End Sub

    ''' <summary>
    ''' Skips the section when the parent contact list is missing or empty. Otherwise contacts are
    ''' numbered from 1 in collection order, and each gets a heading cell holding its own nested
    ''' table.
    ''' </summary>
    Private Shared Sub AddVendorParentContacts(ByVal flowDocument As IFlowDocument, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal SubSectionStyle As FlowDocumentSectionStyle, ByVal SubSectionColumnStyle As TertiaryElementStyle, ByVal m As VendorInformation)
        If flowDocument Is Nothing OrElse m.VendorParentContacts Is Nothing OrElse Not m.VendorParentContacts.Any() Then Exit Sub

        Dim table = flowDocument.CreateTable(SectionStyle.Table.ID)

        table.AddLabelValuePairsColumns(ColumnStyle, 2)

        table.AddSectionHeadingRow(SectionStyle, "Corporate Contacts - All")

        Dim i As Integer = 0

        For Each item In m.VendorParentContacts
            i += 1
            ' i starts at 0 and is incremented before use, so the first heading carries the number
            ' 1.
            Dim HeadingCell As ElementTableCell = AddHeadingCell(table, SectionStyle, ColumnStyle, String.Format("Corporate Contact {0})", i))

            ' IsPrimary is nullable, and GetValueOrDefault turns a missing value into False, which
            ' prints as No. Person and phone fields each fall back to an empty string.
            AddVendorParentContact(HeadingCell, SubSectionStyle, SubSectionColumnStyle, item.IsPrimary.GetValueOrDefault(), If(item.Person Is Nothing, String.Empty, item.Person.FirstName), If(item.Person Is Nothing, String.Empty, item.Person.MiddleName), If(item.Person Is Nothing, String.Empty, item.Person.LastName), If(item.Person Is Nothing, String.Empty, item.Person.Suffix), item.Title, If(item.Phone Is Nothing, String.Empty, item.Phone.Number), If(item.Person Is Nothing, String.Empty, item.Person.EmailAddress))
        Next

        flowDocument.Add(table)
    End Sub

    ''' <summary>
    ''' Builds a detached nested table with Primary, Name/Title and Phone/Email rows, then places it
    ''' in the given cell.
    ''' </summary>
    Private Shared Sub AddVendorParentContact(ByVal cell As IElementTableCell, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal IsPrimary As Boolean, ByVal FirstName As String, ByVal MiddleName As String, ByVal LastName As String, ByVal Suffix As String, ByVal Title As String, ByVal Phone As String, ByVal Email As String)
        If cell Is Nothing Then Exit Sub

        ' The extension is called with a Nothing document, so this table reaches the output only
        ' through cell.Add below.
        Dim table = PdfSharp.Wrapper.FlowDocumentExtensions.CreateTable(Nothing, SectionStyle.Table.ID)

        table.AddLabelValuePairsColumns(ColumnStyle, 2)

        table.AddLabelValuePairsRow(SectionStyle, "Primary Contact", If(IsPrimary, "Yes", "No"))
        ' The name parts are joined by US.FormatFullName with its final flag set to False.
        table.AddLabelValuePairsRow(SectionStyle, "Name", US.FormatFullName(FirstName, MiddleName, LastName, Suffix, False), "Title", Title)
        table.AddLabelValuePairsRow(SectionStyle, "Phone Number", US.FormatPhone(Phone), "Email Address", Email)

        cell.Add(table)
    End Sub

    ''' <summary>
    ''' Mirrors the contact section for corporate owners, except that the heading carries the sum of
    ''' every owner's PercentOwned.
    ''' </summary>
    Private Shared Sub AddVendorParentOwners(ByVal flowDocument As IFlowDocument, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal SubSectionStyle As FlowDocumentSectionStyle, ByVal SubSectionColumnStyle As TertiaryElementStyle, ByVal m As VendorInformation)
        If flowDocument Is Nothing OrElse m.VendorParentOwners Is Nothing OrElse Not m.VendorParentOwners.Any() Then Exit Sub

        ' Example: owners at 60 and 40 give "Total Percent Owned: 100%". The sum is printed as
        ' computed and is not compared with 100.
        Dim TotalPercentOwned As Integer = m.VendorParentOwners.Select(Function(o) o.PercentOwned).Sum()

        Dim table = flowDocument.CreateTable(SectionStyle.Table.ID)

        table.AddLabelValuePairsColumns(ColumnStyle, 2)

        table.AddSectionHeadingRow(SectionStyle, String.Format("Corporate Owners - All (Total Percent Owned: {0}%)", TotalPercentOwned))

        Dim i As Integer = 0
        For Each item In m.VendorParentOwners
            i += 1

            Dim headingCell As ElementTableCell = AddHeadingCell(table, SectionStyle, ColumnStyle, String.Format("Corporate Owner {0})", i))

            ' Fields come straight from each item and its Person, Phone and ResidentialAddress,
            ' each defaulting to an empty string when missing.
            AddVendorParentOwner(headingCell, SubSectionStyle, SubSectionColumnStyle, CStr(item.PercentOwned), If(item.Person Is Nothing, String.Empty, item.Person.FirstName), If(item.Person Is Nothing, String.Empty, item.Person.MiddleName), If(item.Person Is Nothing, String.Empty, item.Person.LastName), If(item.Person Is Nothing, String.Empty, item.Person.Suffix), If(item.Phone Is Nothing, String.Empty, item.Phone.Number), If(item.Person Is Nothing, String.Empty, item.Person.EmailAddress), If(item.ResidentialAddress Is Nothing, String.Empty, item.ResidentialAddress.StreetAddress1), If(item.ResidentialAddress Is Nothing, String.Empty, item.ResidentialAddress.StreetAddress2), If(item.ResidentialAddress Is Nothing, String.Empty, item.ResidentialAddress.City), If(item.ResidentialAddress Is Nothing OrElse item.ResidentialAddress.County Is Nothing, String.Empty, item.ResidentialAddress.County.CountyName), If(item.ResidentialAddress Is Nothing OrElse item.ResidentialAddress.State Is Nothing, String.Empty, item.ResidentialAddress.State.Abbreviation), If(item.ResidentialAddress Is Nothing, String.Empty, item.ResidentialAddress.ZipCode))
        Next

        flowDocument.Add(table)
    End Sub

    ''' <summary>
    ''' Nested owner table holding a name with percentage row, a phone row and an address row.
    ''' </summary>
    Private Shared Sub AddVendorParentOwner(ByVal cell As IElementTableCell, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal PercentOwned As String, ByVal FirstName As String, ByVal MiddleName As String, ByVal LastName As String, ByVal Suffix As String, ByVal Phone As String, ByVal Email As String, ByVal AddressLine1 As String, ByVal AddressLine2 As String, ByVal City As String, ByVal County As String, ByVal StateAbbreviation As String, ByVal ZipCode As String)
        If cell Is Nothing Then Exit Sub

        Dim table = PdfSharp.Wrapper.FlowDocumentExtensions.CreateTable(Nothing, SectionStyle.Table.ID)

        table.AddLabelValuePairsColumns(ColumnStyle, 2)

        table.AddLabelValuePairsRow(SectionStyle, "Name", US.FormatFullName(FirstName, MiddleName, LastName, Suffix, False), "% Owned", PercentOwned)
        table.AddLabelValuePairsRow(SectionStyle, "Phone Number", US.FormatPhone(Phone))
        ' AddAddressRow works on the nested table, so its span is based on that table's column
        ' count.
        AddAddressRow(table, SectionStyle, ColumnStyle, "Address", AddressLine1, AddressLine2, City, County, StateAbbreviation, ZipCode)

        cell.Add(table)
    End Sub
#End Region
#End Region

#Region "Vendor -  Owner, Address, Contact"
    ''' <summary>
    ''' Same layout as the corporate addresses, taken from the vendor's own physical and mailing
    ''' addresses. Both rows always print.
    ''' </summary>
    Private Shared Sub AddVendorAddresses(ByVal flowDocument As IFlowDocument, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal SubSectionStyle As FlowDocumentSectionStyle, ByVal SubSectionColumnStyle As TertiaryElementStyle, ByVal m As VendorInformation)
        If flowDocument Is Nothing Then
            Exit Sub
        End If

        Dim table = flowDocument.CreateTable(SectionStyle.Table.ID)

        table.AddLabelValuePairsColumns(ColumnStyle, 2)

        table.AddSectionHeadingRow(SectionStyle, "Vendor - Addresses")

        Dim PhysicalAddressLine1 As String = If(m.VendorPhysicalAddress Is Nothing, String.Empty, m.VendorPhysicalAddress.StreetAddress1)
        Dim PhysicalAddressLine2 As String = If(m.VendorPhysicalAddress Is Nothing, String.Empty, m.VendorPhysicalAddress.StreetAddress2)
        Dim PhysicalAddressCity As String = If(m.VendorPhysicalAddress Is Nothing, String.Empty, m.VendorPhysicalAddress.City)
        Dim PhysicalAddressCounty As String = If(m.VendorPhysicalAddress Is Nothing OrElse m.VendorPhysicalAddress.County Is Nothing, String.Empty, m.VendorPhysicalAddress.County.CountyName)
        Dim PhysicalAddressState As String = If(m.VendorPhysicalAddress Is Nothing OrElse m.VendorPhysicalAddress.State Is Nothing, String.Empty, m.VendorPhysicalAddress.State.Abbreviation)
        Dim PhysicalAddressZipCode As String = If(m.VendorPhysicalAddress Is Nothing, String.Empty, m.VendorPhysicalAddress.ZipCode)

        AddAddressRow(table, SectionStyle, ColumnStyle, "Physical Address", PhysicalAddressLine1, PhysicalAddressLine2, PhysicalAddressCity, PhysicalAddressCounty, PhysicalAddressState, PhysicalAddressZipCode)

        Dim MailingAddressLine1 As String = If(m.VendorMailingAddress Is Nothing, String.Empty, m.VendorMailingAddress.StreetAddress1)
        Dim MailingAddressLine2 As String = If(m.VendorMailingAddress Is Nothing, String.Empty, m.VendorMailingAddress.StreetAddress2)
        Dim MailingAddressCity As String = If(m.VendorMailingAddress Is Nothing, String.Empty, m.VendorMailingAddress.City)
        Dim MailingAddressCounty As String = If(m.VendorMailingAddress Is Nothing OrElse m.VendorMailingAddress.County Is Nothing, String.Empty, m.VendorMailingAddress.County.CountyName)
        Dim MailingAddressState As String = If(m.VendorMailingAddress Is Nothing OrElse m.VendorMailingAddress.State Is Nothing, String.Empty, m.VendorMailingAddress.State.Abbreviation)
        Dim MailingAddressZipCode As String = If(m.VendorMailingAddress Is Nothing, String.Empty, m.VendorMailingAddress.ZipCode)

        AddAddressRow(table, SectionStyle, ColumnStyle, "Mailing Address", MailingAddressLine1, MailingAddressLine2, MailingAddressCity, MailingAddressCounty, MailingAddressState, MailingAddressZipCode)

        flowDocument.Add(table)
    End Sub

    ''' <summary>
    ''' Same as the corporate contacts, but reading m.VendorContacts and labelling each entry Vendor
    ''' Contact. A missing or empty list skips the section.
    ''' </summary>
    Private Shared Sub AddVendorContacts(ByVal flowDocument As IFlowDocument, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal SubSectionStyle As FlowDocumentSectionStyle, ByVal SubSectionColumnStyle As TertiaryElementStyle, ByVal m As VendorInformation)
        If flowDocument Is Nothing OrElse m.VendorContacts Is Nothing OrElse Not m.VendorContacts.Any() Then
            Exit Sub
        End If

        Dim table = flowDocument.CreateTable(SectionStyle.Table.ID)

        table.AddLabelValuePairsColumns(ColumnStyle, 2)

        table.AddSectionHeadingRow(SectionStyle, "Vendor Contacts - All")

        Dim i As Integer = 0
        For Each item In m.VendorContacts
            i += 1

            Dim HeadingCell As ElementTableCell = AddHeadingCell(table, SectionStyle, ColumnStyle, String.Format("Vendor Contact {0})", i))

            AddVendorContact(HeadingCell, SubSectionStyle, SubSectionColumnStyle, item.IsPrimary.GetValueOrDefault(), If(item.Person Is Nothing, String.Empty, item.Person.FirstName), If(item.Person Is Nothing, String.Empty, item.Person.MiddleName), If(item.Person Is Nothing, String.Empty, item.Person.LastName), If(item.Person Is Nothing, String.Empty, item.Person.Suffix), item.Title, If(item.Phone Is Nothing, String.Empty, item.Phone.Number), If(item.Person Is Nothing, String.Empty, item.Person.EmailAddress))
        Next

        flowDocument.Add(table)
    End Sub

    ''' <summary>
    ''' Nested vendor contact table with the same three rows as the corporate contact table.
    ''' </summary>
    Private Shared Sub AddVendorContact(ByVal cell As IElementTableCell, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal IsPrimary As Boolean, ByVal FirstName As String, ByVal MiddleName As String, ByVal LastName As String, ByVal Suffix As String, ByVal Title As String, ByVal Phone As String, ByVal Email As String)
        If cell Is Nothing Then
            Exit Sub
        End If

        Dim table = PdfSharp.Wrapper.FlowDocumentExtensions.CreateTable(Nothing, SectionStyle.Table.ID)

        table.AddLabelValuePairsColumns(ColumnStyle, 2)

        table.AddLabelValuePairsRow(SectionStyle, "Primary Contact", If(IsPrimary, "Yes", "No"))
        table.AddLabelValuePairsRow(SectionStyle, "Name", US.FormatFullName(FirstName, MiddleName, LastName, Suffix, False), "Title", Title)
        table.AddLabelValuePairsRow(SectionStyle, "Phone Number", US.FormatPhone(Phone), "Email Address", Email)

        cell.Add(table)
    End Sub

    ''' <summary>
    ''' Skipped when a parent object is loaded, or when the owner list is missing or empty. Each
    ''' item wraps its owner in item.VendorOwner, so every field checks that wrapper before its
    ''' Person, Phone or Address.
    ''' </summary>
    Private Shared Sub AddVendorOwners(ByVal flowDocument As IFlowDocument, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal SubSectionStyle As FlowDocumentSectionStyle, ByVal SubSectionColumnStyle As TertiaryElementStyle, ByVal m As VendorInformation)
        If flowDocument Is Nothing OrElse m.VendorParent IsNot Nothing OrElse m.VendorOwners Is Nothing OrElse Not m.VendorOwners.Any() Then
            Exit Sub
        End If

        ' Totalled the same way as the corporate owners, and shown in the heading.
        Dim TotalPercentOwned As Integer = m.VendorOwners.Select(Function(o) o.PercentOwned).Sum()

        Dim table = flowDocument.CreateTable(SectionStyle.Table.ID)

        table.AddLabelValuePairsColumns(ColumnStyle, 2)

        table.AddSectionHeadingRow(SectionStyle, String.Format("Vendor Owners - All (Total Percent Owned: {0}%)", TotalPercentOwned))

        Dim i As Integer = 0

        For Each item In m.VendorOwners
            i += 1

            Dim HeadingCell As ElementTableCell = AddHeadingCell(table, SectionStyle, ColumnStyle, String.Format("Vendor Owner {0})", i))

            ' Unlike the corporate owners, the address here comes from VendorOwner.Address.
            AddVendorOwner(HeadingCell, SubSectionStyle, SubSectionColumnStyle, CStr(item.PercentOwned), If(item.VendorOwner IsNot Nothing AndAlso item.VendorOwner.Person IsNot Nothing, item.VendorOwner.Person.FirstName, String.Empty), If(item.VendorOwner IsNot Nothing AndAlso item.VendorOwner.Person IsNot Nothing, item.VendorOwner.Person.MiddleName, String.Empty), If(item.VendorOwner IsNot Nothing AndAlso item.VendorOwner.Person IsNot Nothing, item.VendorOwner.Person.LastName, String.Empty), If(item.VendorOwner IsNot Nothing AndAlso item.VendorOwner.Person IsNot Nothing, item.VendorOwner.Person.Suffix, String.Empty), If(item.VendorOwner IsNot Nothing AndAlso item.VendorOwner.Phone IsNot Nothing, item.VendorOwner.Phone.Number, String.Empty), If(item.VendorOwner IsNot Nothing AndAlso item.VendorOwner.Person IsNot Nothing, item.VendorOwner.Person.EmailAddress, String.Empty), If(item.VendorOwner IsNot Nothing AndAlso item.VendorOwner.Address IsNot Nothing, item.VendorOwner.Address.StreetAddress1, String.Empty), If(item.VendorOwner IsNot Nothing AndAlso item.VendorOwner.Address IsNot Nothing, item.VendorOwner.Address.StreetAddress2, String.Empty), If(item.VendorOwner IsNot Nothing AndAlso item.VendorOwner.Address IsNot Nothing, item.VendorOwner.Address.City, String.Empty), If(item.VendorOwner IsNot Nothing AndAlso item.VendorOwner.Address IsNot Nothing AndAlso item.VendorOwner.Address.County IsNot Nothing, item.VendorOwner.Address.County.CountyName, String.Empty), If(item.VendorOwner IsNot Nothing AndAlso item.VendorOwner.Address IsNot Nothing AndAlso item.VendorOwner.Address.State IsNot Nothing, item.VendorOwner.Address.State.Abbreviation, String.Empty), If(item.VendorOwner IsNot Nothing AndAlso item.VendorOwner.Address IsNot Nothing, item.VendorOwner.Address.ZipCode, String.Empty))
        Next

        flowDocument.Add(table)
    End Sub

    ''' <summary>
    ''' Nested vendor owner table with the same rows as the corporate owner table.
    ''' </summary>
    Private Shared Sub AddVendorOwner(ByVal cell As IElementTableCell, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal PercentOwned As String, ByVal FirstName As String, ByVal MiddleName As String, ByVal LastName As String, ByVal Suffix As String, ByVal Phone As String, ByVal Email As String, ByVal AddressLine1 As String, ByVal AddressLine2 As String, ByVal City As String, ByVal County As String, ByVal StateAbbreviation As String, ByVal ZipCode As String)
        If cell Is Nothing Then
            Exit Sub
        End If

        Dim table = PdfSharp.Wrapper.FlowDocumentExtensions.CreateTable(Nothing, SectionStyle.Table.ID)

        table.AddLabelValuePairsColumns(ColumnStyle, 2)

        table.AddLabelValuePairsRow(SectionStyle, "Name", US.FormatFullName(FirstName, MiddleName, LastName, Suffix, False), "% Owned", PercentOwned)
        table.AddLabelValuePairsRow(SectionStyle, "Phone Number", US.FormatPhone(Phone))
        AddAddressRow(table, SectionStyle, ColumnStyle, "Address", AddressLine1, AddressLine2, City, County, StateAbbreviation, ZipCode)

        cell.Add(table)
    End Sub
#End Region

#Region "Vendor Operations"
    ''' <summary>
    ''' Prints one row per weekday, Monday first and Sunday last. Each row shows that day's hours,
    ''' or an empty value when the vendor has none.
    ''' </summary>
    Private Shared Sub AddVendorHoursOfOperations(ByVal flowDocument As IFlowDocument, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal SubSectionStyle As FlowDocumentSectionStyle, ByVal SubSectionColumnStyle As TertiaryElementStyle, ByVal m As VendorInformation)
        If flowDocument Is Nothing Then
            Exit Sub
        End If

        Dim table = flowDocument.CreateTable(SectionStyle.Table.ID)

        table.AddLabelValuePairsColumns(ColumnStyle, 2)

        table.AddSectionHeadingRow(SectionStyle, "Vendor Operations - Hours of Operation")

        Dim DayOfWeekIDList As List(Of Integer)

        ' The sort key puts Sunday (0) after every other day, and ThenBy orders the rest
        ' numerically. The resulting list is 1, 2, 3, 4, 5, 6, 0: Monday through Saturday, then
        ' Sunday.
        DayOfWeekIDList = [Enum].GetValues(GetType(DayOfWeek)).Cast(Of Object)().OrderBy(Function(e) If(DirectCast(e, DayOfWeek) = DayOfWeek.Sunday, 1, 0)).ThenBy(Function(e) DirectCast(e, Integer)).Select(Function(e) DirectCast(e, Integer)).ToList()

        For Each DayOfWeekId As Integer In DayOfWeekIDList
            ' Only the first hours record matching a day is used. A day with no record still gets
            ' a row.
            AddVendorHoursOfOperation(table, SubSectionStyle, SubSectionColumnStyle, DayOfWeekId, m.VendorHoursOfOperations.FirstOrDefault(Function(e) e.DayOfWeek = DayOfWeekId))
        Next

        flowDocument.Add(table)
    End Sub

    ''' <summary>
    ''' Turns minutes after midnight into 12-hour clock text, or an empty string for Nothing.
    ''' Example: 810 splits into 13 hours and 30 minutes and prints 01:30 PM, while 0 prints 12:00
    ''' AM.
    ''' </summary>
    Private Shared Function FormatHoursOfOperationString(ByVal Time As Short?) As String
        Dim HoursString As String = String.Empty

        If Time.HasValue Then
            Dim TimeValue As Integer = If(Time.HasValue = False, 0, Time.GetValueOrDefault)

            ' Adding the span to Date.MinValue lets the Date formatter produce the clock time. A
            ' value of 1440 or more carries into the next day, so 1500 prints 01:00 AM.
            Dim TimeSpanValue As Date = Date.MinValue.Add(New TimeSpan(TimeValue \ 60, TimeValue Mod 60, 0))
            ' hh pads the hour to two digits, and tt adds the current culture's AM/PM designator.
            HoursString = TimeSpanValue.ToString("hh:mm tt")
        End If

        Return HoursString
    End Function

    ''' <summary>
    ''' Writes the day's enum name, such as Monday, as the label. The value is the record's hours
    ''' text, spanning the rest of the row.
    ''' </summary>
    Private Shared Sub AddVendorHoursOfOperation(ByVal table As IElementTable, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal Day As Integer, ByVal HOO As HoursOfOperation)
        If table Is Nothing Then
            Exit Sub
        End If

        Dim DayString As String = [Enum].GetName(GetType(DayOfWeek), Day)

        ' The hours text comes from HoursOfOperation.GetTimeSpanString, not from
        ' FormatHoursOfOperationString.
        Dim HoursString As String = If(HOO Is Nothing, String.Empty, HOO.GetTimeSpanString())

        table.AddLabelValuePairRow(SectionStyle, DayString, HoursString, table.ColumnCount() - 1)
    End Sub

    ''' <summary>
    ''' Prints sales figures, store size, shopping area, supplier sources and five yes/no checkbox
    ''' questions. The list of other states follows when the vendor is authorized elsewhere. Every
    ''' field copes with a missing operation record.
    ''' </summary>
    Private Shared Sub AddVendorOperation(ByVal flowDocument As IFlowDocument, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal SubSectionStyle As FlowDocumentSectionStyle, ByVal SubSectionColumnStyle As TertiaryElementStyle, ByVal m As VendorInformation)
        If flowDocument Is Nothing Then
            Exit Sub
        End If

        Dim table = flowDocument.CreateTable(SectionStyle.Table.ID)

        table.AddLabelValuePairsColumns(ColumnStyle, 2)

        table.AddSectionHeadingRow(SectionStyle, "Vendor Operations")

        Dim vo As VendorOperation = m.VendorOperation

        ' Concatenating with String.Empty turns a Nothing sales year into an empty string before
        ' Trim.
        Dim salesYear = String.Concat(String.Empty, If(vo Is Nothing, String.Empty, vo.SalesYear)).Trim()

        ' A sales label counts as Actual when either the actual total or the actual SNAP figure
        ' has a value.
        Dim IsActual = (vo IsNot Nothing AndAlso (vo.ActualTotalSales.HasValue OrElse vo.ActualSNAPSales.HasValue))

        ' Example: with no sales year the label would read "Actual  Total SNAP Sales" with two
        ' spaces. Replace collapses them into one.
        Dim TotalSalesLabelString = String.Concat(If(IsActual, "Actual ", "Projected "), salesYear, " Total SNAP Sales").Replace("  ", " ")
        ' The two-argument If picks the actual figure when it has a value and the projected one
        ' otherwise, separately for each figure. An Actual label can therefore sit beside a
        ' projected SNAP amount when only actual total sales were entered. "C" formats the amount
        ' as currency.
        Dim TotalSalesDataString As String = NullableExtensions.ToString(If(vo IsNot Nothing, If(vo.ActualSNAPSales, vo.ProjectedSNAPSales), Nothing), "C")
        Dim TotalFoodSalesLabelString = String.Concat(If(IsActual, "Actual ", "Projected "), salesYear, " Total Food Sales").Replace("  ", " ")
        Dim TotalFoodSalesDataString As String = NullableExtensions.ToString(If(vo IsNot Nothing, If(vo.ActualTotalSales, vo.ProjectedTotalSales), Nothing), "C")

        table.AddLabelValuePairsRow(SectionStyle, TotalSalesLabelString, TotalSalesDataString, TotalFoodSalesLabelString, TotalFoodSalesDataString)

        ' A missing operation record prints 0 registers and 0 square feet rather than blanks.
        Dim NumberOfRegistersString As String = String.Concat(String.Empty, CStr(If(vo Is Nothing, 0, vo.NumberOfRegisters)))
        Dim GrocerySquareFootageString As String = String.Concat(String.Empty, CStr(If(vo Is Nothing, 0, vo.SquareFootage)))
        table.AddLabelValuePairsRow(SectionStyle, "Number of Registers", NumberOfRegistersString, "Grocery Square Footage", GrocerySquareFootageString)

        ' "d" is the whole-number format, applied through NullableExtensions so a missing radius
        ' can still be formatted.
        Dim NormalShoppingAreaString = String.Concat(String.Empty, If(vo Is Nothing, String.Empty, NullableExtensions.ToString(vo.ShoppingRadius, "d")))
        table.AddLabelValuePairRow(SectionStyle, "Normal Shopping Area", NormalShoppingAreaString, table.ColumnCount() - 1)

        Dim PrimaryFormulaSupplierID As String = If(m.PrimaryFormulaSupplier Is Nothing, String.Empty, m.PrimaryFormulaSupplier.Name)
        Dim SecondaryFormulaSupplierID As String = If(vo Is Nothing, String.Empty, vo.SecondaryFormulaSupplier)
        ' Example: no primary supplier and a secondary supplier named Acme gives the Secondary
        ' label with Acme. Whenever a primary supplier exists, it wins and the label stays
        ' Primary.
        Dim SourceOfFormulaConditionNameString As String = If(String.IsNullOrWhiteSpace(PrimaryFormulaSupplierID) AndAlso Not String.IsNullOrWhiteSpace(SecondaryFormulaSupplierID), "Secondary Source of Formula", "Primary Source of Formula")
        ' When both suppliers are blank, the Primary label is shown beside the blank secondary
        ' value.
        Dim SourceOfFormulaString As String = If(String.IsNullOrWhiteSpace(PrimaryFormulaSupplierID), SecondaryFormulaSupplierID, PrimaryFormulaSupplierID)

        Dim PrimaryGrocerySupplierID As String = If(m.PrimaryGrocerySupplier Is Nothing, String.Empty, m.PrimaryGrocerySupplier.Name)
        Dim SecondaryGrocerySupplierID As String = If(vo Is Nothing, String.Empty, vo.SecondaryGrocerySupplier)
        Dim SourceOfGroceryConditionNameString As String = If(String.IsNullOrWhiteSpace(PrimaryGrocerySupplierID) AndAlso Not String.IsNullOrWhiteSpace(SecondaryGrocerySupplierID), "Secondary Source of Grocery", "Primary Source of Grocery")
        Dim SourceOfGroceryString As String = If(String.IsNullOrWhiteSpace(PrimaryGrocerySupplierID), SecondaryGrocerySupplierID, PrimaryGrocerySupplierID)


        table.AddLabelValuePairsRow(SectionStyle, SourceOfFormulaConditionNameString, SourceOfFormulaString, SourceOfGroceryConditionNameString, SourceOfGroceryString)

        ' A missing operation record makes this value, and the E-WIC one below, False.
        Dim VendorHasScanners As Boolean = (vo IsNot Nothing AndAlso vo.HasScanningCapability)
        PDFSurveyUtility.AddQuestionRow(table, SectionStyle, ColumnStyle, "Does vendor have scanners?")
        PDFSurveyUtility.AddYesNoCheckBoxRow(table, SectionStyle, ColumnStyle, VendorHasScanners)

        Dim IsEWICCapable As Boolean = (vo IsNot Nothing AndAlso vo.HasWICScanningCapability)
        PDFSurveyUtility.AddQuestionRow(table, SectionStyle, ColumnStyle, "Is Vendor E-WIC Capable?")
        PDFSurveyUtility.AddYesNoCheckBoxRow(table, SectionStyle, ColumnStyle, IsEWICCapable)

        ' Left as returned, so a missing record passes Nothing to the checkbox row rather than
        ' False.
        Dim UnemploymentAndWorkersCompensationIsCompliant = If(vo Is Nothing, Nothing, vo.IsCompliantWithUnemployment)
        PDFSurveyUtility.AddQuestionRow(table, SectionStyle, ColumnStyle, "Compliant with Unemployment and Workers Compensation?")
        PDFSurveyUtility.AddYesNoCheckBoxRow(table, SectionStyle, ColumnStyle, UnemploymentAndWorkersCompensationIsCompliant)

        ' Comes from the vendor record, not from the operation record.
        Dim DoNotContactValue = m.Vendor.DoNotContact
        PDFSurveyUtility.AddQuestionRow(table, SectionStyle, ColumnStyle, "Do not contact this vendor?")
        PDFSurveyUtility.AddYesNoCheckBoxRow(table, SectionStyle, ColumnStyle, DoNotContactValue)

        ' Wrapped in New Boolean? so that a missing record yields Nothing instead of False.
        Dim VendorIsAuthorizedByOtherStates = If(vo Is Nothing, Nothing, New Boolean?(vo.IsAuthorizedByOtherStates))
        PDFSurveyUtility.AddQuestionRow(table, SectionStyle, ColumnStyle, "Is Vendor authorized by Other States?")
        PDFSurveyUtility.AddYesNoCheckBoxRow(table, SectionStyle, ColumnStyle, VendorIsAuthorizedByOtherStates)

        ' The free-form states row appears only when the operation record says the vendor is
        ' authorized by other states.
        If vo IsNot Nothing AndAlso vo.IsAuthorizedByOtherStates Then
            Dim AuthorizedStatesString As String = If(vo Is Nothing, String.Empty, vo.GetAuthorizedStatesString())

            ' An empty or whitespace states string prints "No other states specified." instead. A
            ' non-empty string gets a trailing newline.
            If Not String.IsNullOrWhiteSpace(AuthorizedStatesString) Then PDFSurveyUtility.AddFreeFormRow(table, SectionStyle, ColumnStyle, AuthorizedStatesString & Environment.NewLine) Else PDFSurveyUtility.AddFreeFormRow(table, SectionStyle, ColumnStyle, "No other states specified.")
        End If

        flowDocument.Add(table)
    End Sub
#End Region

#Region "Cost Containment"
    ''' <summary>
    ''' Prints the cost containment questions with yes/no radio rows and the expected split of food
    ''' sales. It also asks an inventory question whose wording depends on the authorization status.
    ''' </summary>
    Private Shared Sub AddCostContainment(ByVal flowDocument As IFlowDocument, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal SubSectionStyle As FlowDocumentSectionStyle, ByVal SubSectionColumnStyle As TertiaryElementStyle, ByVal m As VendorInformation)
        If flowDocument Is Nothing Then Exit Sub

        Dim table = flowDocument.CreateTable(SectionStyle.Table.ID)

        table.AddLabelValuePairsColumns(ColumnStyle, 2)

        table.AddSectionHeadingRow(SectionStyle, "Cost Containment")

        Dim vo As VendorOperation = m.VendorOperation

        ' Nullable answers pass through unchanged, so a missing record gives Nothing to each radio
        ' row.
        Dim ExpectationThatYourAnnualRevenue = If(vo Is Nothing, Nothing, vo.WICSalesMoreThan50Percent)
        PDFSurveyUtility.AddQuestionRow(table, SectionStyle, ColumnStyle, "Is it expected that more than 50 percent of your annual revenue from the sale of food items will be derived from WIC sales?")
        PDFSurveyUtility.AddYesNoRadioButtonRow(table, SectionStyle, ColumnStyle, ExpectationThatYourAnnualRevenue)

        Dim StoreWhereTheWICFoodItemSales = If(vo Is Nothing, Nothing, vo.Percent50OwnAuthStore)
        PDFSurveyUtility.AddQuestionRow(table, SectionStyle, ColumnStyle, "Do you currently own a WIC authorized store where the WIC sales are above 50% of the total annual food sales?")
        PDFSurveyUtility.AddYesNoRadioButtonRow(table, SectionStyle, ColumnStyle, StoreWhereTheWICFoodItemSales)

        ' "0" rounds to a whole number, so 40 prints 40%. The percent sign is appended even when
        ' the value is missing, leaving just "%".
        Dim WIC As String = String.Concat(If(vo Is Nothing, String.Empty, NullableExtensions.ToString(vo.Percent50WICPercent, "0")), "%")
        Dim SNAP As String = String.Concat(If(vo Is Nothing, String.Empty, NullableExtensions.ToString(vo.Percent50SNAPPercent, "0")), "%")
        Dim CASH As String = String.Concat(If(vo Is Nothing, String.Empty, NullableExtensions.ToString(vo.Percent50CASHPercent, "0")), "%")
        Dim CC As String = String.Concat(If(vo Is Nothing, String.Empty, NullableExtensions.ToString(vo.Percent50CredDebPercent, "0")), "%")
        ' The four percentages share one line, separated by tabs.
        Dim PercentOfFoodSalesString = String.Concat("WIC: ", WIC, vbTab, "SNAP: ", SNAP, vbTab, "Cash: ", CASH, vbTab, "Credit/Debit: ", CC)

        PDFSurveyUtility.AddQuestionRow(table, SectionStyle, ColumnStyle, "What percentage (%) of total food sales is expected to be?")
        PDFSurveyUtility.AddFreeFormRow(table, SectionStyle, ColumnStyle, PercentOfFoodSalesString)

        Dim WicAuthorization = If(vo Is Nothing, Nothing, vo.Percent50WICAuthRequired)
        PDFSurveyUtility.AddQuestionRow(table, SectionStyle, ColumnStyle, "Is WIC authorization required in order for your store to open for business?")
        PDFSurveyUtility.AddYesNoRadioButtonRow(table, SectionStyle, ColumnStyle, WicAuthorization)

        ' A vendor with no authorization record, or with any status other than Authorized, gets
        ' the question about available invoices. An authorized vendor gets the six-month question.
        If m.VendorAuthorization Is Nothing OrElse m.VendorAuthorization.VendorAuthorizationStatusID <> Vendor.VendorAuthorizationStatuses.Authorized Then
            Dim InventoryAnnually = If(vo Is Nothing, Nothing, vo.Percent50InveInvoAvail)
            PDFSurveyUtility.AddQuestionRow(table, SectionStyle, ColumnStyle, "Do you have inventory invoices available for food items purchased and currently stocked in your store?")
            PDFSurveyUtility.AddYesNoRadioButtonRow(table, SectionStyle, ColumnStyle, InventoryAnnually)
        Else
            Dim Inventory As Boolean? = If(vo Is Nothing, Nothing, vo.Percent50InveInvo6Month)
            PDFSurveyUtility.AddQuestionRow(table, SectionStyle, ColumnStyle, "Do you have inventory invoices available for the past 6 months?")
            PDFSurveyUtility.AddYesNoRadioButtonRow(table, SectionStyle, ColumnStyle, Inventory)
        End If

        ' The 0-72 range appears only in the question text; the value below prints as stored.
        PDFSurveyUtility.AddQuestionRow(table, SectionStyle, ColumnStyle, "How many months of inventory invoices available (valid entry is 0-72 months)?")

        ' A missing record, a missing month count, zero or a negative count all print "0". In VB a
        ' comparison with a Nothing nullable yields Nothing, which If treats as false.
        If vo IsNot Nothing AndAlso vo.Percent50InveInvoMon > 0 Then PDFSurveyUtility.AddFreeFormRow(table, SectionStyle, ColumnStyle, CStr(vo.Percent50InveInvoMon.Value)) Else PDFSurveyUtility.AddFreeFormRow(table, SectionStyle, ColumnStyle, "0")

        Dim MinimalInventoryOFTheCharacteristicsNeeded = If(vo Is Nothing, Nothing, vo.Percent50MinInveInStock)
        PDFSurveyUtility.AddQuestionRow(table, SectionStyle, ColumnStyle, "Do you currently have in stock the required minimum inventory?")
        PDFSurveyUtility.AddYesNoRadioButtonRow(table, SectionStyle, ColumnStyle, MinimalInventoryOFTheCharacteristicsNeeded)

        flowDocument.Add(table)
    End Sub
#End Region

#Region "State Defined Questions"
    ''' <summary>
    ''' Hands the whole section to PDFSurveyUtility, passing the question definitions and the saved
    ''' answers. Its column style is the fodColumnStyle chosen in Create.
    ''' </summary>
    Private Shared Sub AddStateDefinedQuestions(ByVal flowDocument As IFlowDocument, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal SubSectionStyle As FlowDocumentSectionStyle, ByVal SubSectionColumnStyle As TertiaryElementStyle, ByVal m As VendorInformation)
        PDFSurveyUtility.AddAssessmentQuestionsTable(flowDocument, SectionStyle, ColumnStyle, "State Defined Questions", m.StateDefinedQuestions, m.VendorAuthorizationQuestionAnswers)
    End Sub

#End Region
    ''' <summary>
    ''' Public, so other code can make the same updated-or-submitted check. Create uses it to choose
    ''' both the header wording and the form record.
    ''' </summary>
    Public Shared Function IsVendorApplicationUpdated(model As VendorInformation) As Boolean
        Return DataServicesFactory.GetVendorDataservice().IsVendorApplicationUpdated(model)
    End Function
End Class
