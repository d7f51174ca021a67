Imports System.Data
Imports System.IO
Imports System.Reflection
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' The FNS-798 workbook. FNS798Report.Generate798Report writes the report
''' data the finance service gives into an Excel workbook (the stand-in in stubs/Excel); the test
''' saves it, opens the file again and reads the cells. Report798.Upload798Report reads such a
''' workbook back.
''' </summary>
Public Class Report798Tests

    ''' <summary>
    ''' The report data the finance service answers GenerateReport with: the stand-in finds it by
    ''' the operation's argument names (stateagencyID, ParticipationMonth).
    ''' </summary>
    Private Class Report798Data
        Inherits DataSet
        Public Property StateAgencyID As Integer
        Public Property ParticipationMonth As ParticipationMonth
    End Class

    ''' <summary>A federal year the service finds by a date in it (GetFiscalYearByDate(dateInYear, …)).</summary>
    Private Class FederalYearOfDate
        Inherits FiscalYear
        Public Property DateInYear As Date
    End Class

    Private Shared Sub Keep(ParamArray items As Object())
        Global.DataServices.InMemoryDataService.Keep(items)
    End Sub

    ''' <summary>One table of a month row per line: a label in column A, then twelve months.</summary>
    Private Shared Function Table(ParamArray rows()() As Object) As DataTable
        Dim t As New DataTable
        t.Columns.Add("LINE", GetType(String))
        For m = 1 To 12
            t.Columns.Add("M" & m, GetType(Decimal))
        Next
        For Each r In rows
            Dim values(12) As Object
            values(0) = r(0)
            For m = 1 To 12
                values(m) = If(m < r.Length, r(m), 0D)
            Next
            t.Rows.Add(values)
        Next
        Return t
    End Function

    ''' <summary>
    ''' The user the report header names: logged in at the state agency. Session state of the
    ''' library, set as a login would; Restore puts back what was there.
    ''' </summary>
    Private Shared Function LogInAt(agency As StateAgency) As Action
        Dim loggedIn = GetType(AppUser).GetField("m_LoggedInUser", BindingFlags.NonPublic Or BindingFlags.Static)
        Dim previousUser = loggedIn.GetValue(Nothing)
        Dim previousContext = AppUser.LocationContext
        Dim previousAgency = AppUser.SelectedStateAgency
        Dim user As New AppUser
        GetType(AppUser).GetField("m_StateAgencies", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(user, New List(Of StateAgency) From {agency})
        loggedIn.SetValue(Nothing, user)
        AppUser.LocationContext = Global.Tormevo.Model.LocationContext.StateAgency
        AppUser.SelectedStateAgency = agency
        Return Sub()
                   loggedIn.SetValue(Nothing, previousUser)
                   AppUser.LocationContext = previousContext
                   AppUser.SelectedStateAgency = previousAgency
               End Sub
    End Function

    <Fact>
    Public Sub TheFns798WorkbookHoldsTheReportDataAndItsTotals()
        Dim agency As New StateAgency With {.ID = 9120, .StateAgencyName = "AreaI State Agency"}
        Dim month As New ParticipationMonth With {.ID = 9120, .Year = 2091, .Month = 2, .Description = "February 2091"}
        Keep(New FederalYearOfDate With {.StartDate = #10/1/2090#, .YearTypeID = YearTypeEnum.Federal, .DateInYear = #2/2/2091#})
        Dim data As New Report798Data With {.StateAgencyID = 9120, .ParticipationMonth = month}
        ' page 1: rows 11-12 (obligations, rebates), 16-17, 29, 42; page 2 from row 4
        data.Tables.Add(Table(New Object() {"Gross", 500D, 300D}, New Object() {"Rebates", 120D, 20D}))
        data.Tables.Add(Table(New Object() {"Outlays", 40D}, New Object() {"Unliquidated", 2D}))
        data.Tables.Add(Table(New Object() {"Reported", 1D, 1D}))
        data.Tables.Add(Table(New Object() {"Participation", 7D}))
        data.Tables.Add(Table(New Object() {"Grant", 9D}))
        Keep(data)

        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "AreaI-798-" & Guid.NewGuid().ToString("N") & ".xlsx")
        Dim restore = LogInAt(agency)
        Try
            Dim app = New FNS798Report().Generate798Report(9120, month, False, True)
            For Each wb As Excel.Workbook In app.Workbooks
                wb.SaveAs(path)
            Next
            app.Quit()
        Finally
            restore()
        End Try

        Dim sheet = New Excel.Application().Workbooks.Open(path).Worksheets(1)
        File.Delete(path)
        Assert.Equal("798 - Page 1", sheet.Name)
        Assert.Equal("AreaI State Agency", sheet.Range("A6").Value2)
        Assert.Equal(2091, Convert.ToInt32(sheet.Range("E6").Value2))
        ' row 13 = row 11 - row 12 per month; N is the year's total
        Assert.Equal(380D, Convert.ToDecimal(sheet.Range("B13").Value2))
        Assert.Equal(280D, Convert.ToDecimal(sheet.Range("C13").Value2))
        Assert.Equal(800D, Convert.ToDecimal(sheet.Range("N11").Value2))
        Assert.Equal(660D, Convert.ToDecimal(sheet.Range("N13").Value2))
        ' row 18 = row 16 + row 17
        Assert.Equal(42D, Convert.ToDecimal(sheet.Range("B18").Value2))
    End Sub

    <Fact>
    Public Sub TheFoodUnliquidatedObligationsAreAddedInTheReportMonthsColumn()
        ' March is the sixth month of the federal year, September the last
        Dim report As New Report798 With {.ReportMonth = #3/1/2091#, .FoodUnliquidatedObligations = 50,
            .FoodGrossOutlays = Enumerable.Repeat(100, 12).ToList()}
        Assert.Equal(150, report.FoodGrossOutlaysPlusUnliquidatedObligations(5))
        Assert.Equal(100, report.FoodGrossOutlaysPlusUnliquidatedObligations(11))
    End Sub

    ''' <summary>A workbook of three sheets, as the 798 upload expects, with the given page-1 cells.</summary>
    Private Shared Function SavedUploadWorkbook(cells As Dictionary(Of String, Object)) As String
        Dim app As New Excel.Application
        Dim wb = app.Workbooks.Add()
        wb.Sheets.Add(After:=wb.Sheets(1))
        wb.Sheets.Add(After:=wb.Sheets(2))
        For Each cell In cells
            wb.Worksheets(1).Range(cell.Key).Value = cell.Value
        Next
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "AreaI-798-upload-" & Guid.NewGuid().ToString("N") & ".xlsx")
        wb.SaveAs(path)
        app.Quit()
        Return path
    End Function

    <Theory>
    <InlineData(Nothing, "2091", "Invalid or empty State Agency ID")>
    <InlineData(91, Nothing, "Invalid or empty Fiscal Year")>
    <InlineData(91, "", "Invalid or empty Fiscal Year")>
    Public Sub AnUploadNeedsTheStateAgencyAndTheFiscalYear(stateAgencyID As Object, fiscalYear As Object, expected As String)
        Dim cells As New Dictionary(Of String, Object)
        If stateAgencyID IsNot Nothing Then cells("A8") = stateAgencyID
        If fiscalYear IsNot Nothing Then cells("E6") = fiscalYear
        Dim path = SavedUploadWorkbook(cells)
        Try
            Assert.Equal(expected, Report798.Upload798Report(path))
        Finally
            File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub AnUploadKeepsEachMonthsCloseAndItsWICCategoryRows()
        Dim october As New ParticipationMonth With {.Year = 2094, .Month = 10}, november As New ParticipationMonth With {.Year = 2094, .Month = 11}
        Keep(New FiscalYear With {.StartDate = #10/1/2094#, .YearTypeID = YearTypeEnum.Federal}, october, november, New FoodClassification With {.ctWicCategoryID = 1})
        ' each month the service lists (other tests keep some too) reads its own column from B on: a
        ' food amount and a rebate (a month of no amounts is not closed) and pregnant women
        Dim cells As New Dictionary(Of String, Object) From {{"A8", 9130}, {"E6", 2095}}
        For Each column In "BCDEFGHIJKLMNOPQRSTUVWXYZ"
            cells(column & "11") = 400D : cells(column & "12") = 40D : cells(column & "29") = 5
        Next
        Dim path = SavedUploadWorkbook(cells)
        Try
            Assert.Equal("File has been uploaded successfully.", Report798.Upload798Report(path))
        Finally
            File.Delete(path)
        End Try
        Assert.Equal(400D, MonthEndClose.GetMonthEndCloseByParticipationMonth(9130, october.ID).FoodRedemptionAmountPaid)
        Assert.Equal(40D, MonthEndClose.GetMonthEndCloseByParticipationMonth(9130, november.ID).RebateAmount)
        Assert.Equal(5, Assert.Single(MonthlyTotalWICCategory.GetByParticipationMonthID(9130, november.ID)).ParticipationCount)
    End Sub

    <Fact>
    Public Sub AnUploadKeepsNoCloseForAMonthWhoseAmountsAreAllBlank()
        Dim march As New ParticipationMonth With {.Year = 2097, .Month = 3}
        Keep(New FiscalYear With {.StartDate = #10/1/2096#, .YearTypeID = YearTypeEnum.Federal}, march)
        Dim path = SavedUploadWorkbook(New Dictionary(Of String, Object) From {{"A8", 9136}, {"E6", 2097}})
        Try
            Assert.Equal("File has been uploaded successfully.", Report798.Upload798Report(path))
        Finally
            File.Delete(path)
        End Try
        Assert.Null(MonthEndClose.GetMonthEndCloseByParticipationMonth(9136, march.ID))
    End Sub

    <Fact>
    Public Sub AnFns798RecordIsReadBackByItsID()
        Dim report As New FNS798Report With {.StateAgencyID = 9131, .Description = "AreaI 798 kept"}
        Keep(report)
        Assert.Same(report, FNS798Report.RetriveFNS798ReportbyID(report.ID))
    End Sub

    <Fact>
    Public Sub TheAnnualNetFoodCostSubtractsTheRebatesReceivedAsLine12Does()
        Dim report As New Report798 With {.FoodGrossOutlays = New List(Of Integer) From {1000},
                                          .FoodRebatesReceived = New List(Of Integer) From {200},
                                          .FoodProgramIncome = New List(Of Integer) From {50}}
        Assert.Equal(750, report.AnnualNetFederalCostFood)
    End Sub

    <Fact>
    Public Sub Line43IsTheSmallerOfTheCollectionsAndTheSpendforwardToTheFollowingYear()
        ' CalculatePage2 stores the spendforward to the following year negated: 400 forward is -400
        Dim report As New Report798 With {.NsaPostpaymentVendorCollections = New List(Of Integer) From {300},
                                          .NsaParticipantCollections = New List(Of Integer) From {200},
                                          .SpendforwardToFollowingYear = -400}
        Assert.Equal(400, report.SpendforwardAttributedToCollections)
    End Sub

End Class
