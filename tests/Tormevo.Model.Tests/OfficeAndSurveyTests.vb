Imports System.IO
Imports Microsoft.Office.Interop.Excel
Imports PdfSharp.Wrapper

''' <summary>
''' Excel start-up and shutdown (through stubs/Excel), the
''' Excel-template reports' refusal outside an interactive session, assessment question tables
''' in a PDF, and the saved authorization printout's path. IDs of the 883xxx range.
''' </summary>
Public Class OfficeAndSurveyTests

    <Fact>
    Public Sub HiddenExcelHasNoPromptsAndClosesItsWorkbooks()
        ' CreateExcel returns a hidden instance with alerts, events and sound off, so no dialog
        ' can block an unattended run.
        Dim excel = OfficeAutomation.CreateExcel()
        Assert.False(excel.Visible)
        Assert.False(excel.DisplayAlerts)
        Assert.False(excel.EnableEvents)
        Assert.False(excel.EnableSound)

        ' Making the instance visible also turns alerts back on.
        OfficeAutomation.SetExcelVisible(excel, True, False)
        Assert.True(excel.Visible)
        Assert.True(excel.DisplayAlerts)

        excel.Workbooks.Add()
        excel.Workbooks.Add()
        ' CloseExcel closes every open workbook, here the two added above, leaving the collection
        ' empty.
        OfficeAutomation.CloseExcel(excel)
        Assert.Empty(excel.Workbooks.Cast(Of Workbook)())
    End Sub

    <Theory>
    <InlineData(XlFileFormat.xlExcel8, 65536)>
    <InlineData(XlFileFormat.xlOpenXMLWorkbook, 1048576)>
    <InlineData(6, 0)>
    Public Sub MaximumRowsFollowTheFileFormat(format As XlFileFormat, rows As Integer)
        ' The row limit is 65536 for the legacy xls format and 1048576 for xlsx, and 0 comes back
        ' for a format the method does not map, such as 6.
        Assert.Equal(rows, OfficeAutomation.GetExcelMaximumRows(format))
    End Sub

    ' Excel automation is refused outside an interactive session (always so under Mono),
    ' before any file or Excel instance is made.
    <Fact>
    Public Sub InventoryAuditWorkbookIsRefusedOutsideAnInteractiveSession()
        ' The refusal depends on a non-interactive host, so the test checks that precondition
        ' first.
        Assert.False(Environment.UserInteractive)
        Dim refused = Assert.Throws(Of NotSupportedException)(Function() New InventoryAuditXLSXReport(New Byte() {1, 2, 3}))
        Assert.Equal("ExcelAutomation is not supported in service layer processes.", refused.Message)
    End Sub

    <Fact>
    Public Sub AssessmentTableNumbersThePrintedQuestionsWithTheirAnswers()
        ' Answered questions are numbered and printed whatever their IsActive value; the inactive
        ' question with no answer is left out entirely.
        Dim questions As New List(Of AssessmentQuestion) From {
            New AssessmentQuestion With {.ID = 883141, .IsActive = True, .QuestionTypeID = QuestionTypeEnum.FreeForm_Text, .QuestionText = "LM Store hours?"},
            New AssessmentQuestion With {.ID = 883142, .IsActive = False, .QuestionTypeID = QuestionTypeEnum.Multiple_Choice, .QuestionText = "LM Retired question",
                .AssessmentQuestionAnswers = New List(Of AssessmentQuestionAnswer)},
            New AssessmentQuestion With {.ID = 883143, .IsActive = False, .QuestionTypeID = QuestionTypeEnum.Multiple_Select, .QuestionText = "LM Payment types",
                .AssessmentQuestionAnswers = New List(Of AssessmentQuestionAnswer) From {
                    New AssessmentQuestionAnswer With {.ID = 1, .AnswerText = "LM Cash"},
                    New AssessmentQuestionAnswer With {.ID = 2, .AnswerText = "LM Card"}}}}
        ' The multiple-select answer names option 2 and also carries free text, which prints after
        ' the full option list.
        Dim answers As New List(Of AssessmentAnswer) From {
            New AssessmentAnswer With {.AssessmentQuestionID = 883141, .FreeFormAnswerText = "LM Nine to five"},
            New AssessmentAnswer With {.AssessmentQuestionID = 883143, .AssessmentQuestionAnswerID = 2, .FreeFormAnswerText = "LM Debit only"}}

        Dim text As String
        ' The document is rendered to PDF in memory and its text is pulled out for comparison.
        Using document As New FlowDocument, stream As New MemoryStream
            Dim section = document.AddSectionStyle()
            Dim columns = document.AddTertiaryColumnStyle()
            PDFSurveyUtility.AddAssessmentQuestionsTable(document, section, columns, "LM Questions", questions, answers)
            MediumHelper.Save(document, FlowDocumentMimeType.Pdf, stream)
            text = AllText(stream.ToArray())
        End Using

        ' Splitting on line feeds and dropping blank lines leaves only the printed order of texts
        ' to compare.
        Dim lines = text.Split(ChrW(10)).Select(Function(l) l.Trim()).Where(Function(l) l <> "").ToList()
        Assert.Equal({"LM Questions", "1. LM Store hours?", "LM Nine to five", "2. LM Payment types", "LM Cash", "LM Card", "LM Debit only"}, lines.ToArray())
    End Sub

    <Fact>
    Public Sub AssessmentTableNeedsADocument()
        ' Null document, section and columns must return quietly; the test passes by completing
        ' without an exception.
        PDFSurveyUtility.AddAssessmentQuestionsTable(Nothing, Nothing, Nothing, "LM", New List(Of AssessmentQuestion), Nothing)
        PDFSurveyUtility.AddQuestionRow(Nothing, Nothing, Nothing, "LM")
    End Sub

    ' the newest saved application printout (document key 4) of the authorization
    <Fact>
    Public Sub SavedPrintoutPathIsTheNewestApplicationDocument()
        Dim vendor As New Vendor With {.ID = 883170}
        ' Two saved documents share key 4; the one with ID 9 is the newest and supplies the path,
        ' while the key 3 document is ignored.
        Dim authorization As New VendorAuthorization With {.ID = 883171, .VendorID = 883170, .ScannedDocuments = New List(Of VendorAuthorizationToScannedDocument) From {
            New VendorAuthorizationToScannedDocument With {.ID = 5, .DocumentKey = 4, .ServerFilePath = "lm/old.pdf"},
            New VendorAuthorizationToScannedDocument With {.ID = 9, .DocumentKey = 4, .ServerFilePath = "lm/new.pdf"},
            New VendorAuthorizationToScannedDocument With {.ID = 12, .DocumentKey = 3, .ServerFilePath = "lm/other.pdf"}}}
        DataServices.InMemoryDataService.Keep(authorization)

        Assert.Equal("lm/new.pdf", Queries.GetSavedVendorAuthorizationDocumentPath(vendor, 883171))
        ' An authorization ID of 0 or a missing vendor yields an empty string rather than Nothing.
        Assert.Equal("", Queries.GetSavedVendorAuthorizationDocumentPath(vendor, 0))
        Assert.Equal("", Queries.GetSavedVendorAuthorizationDocumentPath(Nothing, 883171))
    End Sub

    <Fact>
    Public Sub PrintoutIsNotSavedWithoutASignatureOrAnAuthorization()
        ' A VendorInformation with nothing set has no signature, so nothing is saved; Nothing and
        ' an authorization ID of 0 also return False.
        Assert.False(Queries.SaveSignedVendorAuthorizationPrintout(New VendorInformation))
        Assert.False(Queries.SaveSignedVendorAuthorizationPrintout(Nothing))
        Assert.False(Queries.SaveVendorAuthorizationPrintout(0))
    End Sub

End Class
