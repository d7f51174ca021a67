' Holds one stored report record and builds its three-page Excel workbook through Office COM
' interop. The properties are serialized data members that the finance data service saves and
' loads, and the Save overloads copy back the ID and file location that service returns.
' Generate798Report drives the workbook build: DefineStyles opens Excel and creates the sheets,
' GenerateHeader and FormatCells lay out page 1, DataTableToExcelSheet writes the DataSet tables,
' InsertFormulas adds the arithmetic, GenerateHeaderandFooterForSheet2 applies number formats, and
' the optional addendum fills page 3. The Excel objects and the month and agency IDs live in
' instance fields that these private methods share, so they only work after Generate798Report has
' set them up.
#Region "Imports"
Imports System.Runtime.Serialization
Imports System.Reflection
Imports System.ServiceModel
Imports Tormevo.Framework
Imports Tormevo.Logging
Imports PdfSharp.Pdf
Imports PdfSharp
Imports System.Web.Mail
Imports System.Net.Mail
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Tormevo.Common.WebServices
Imports System.Web.Security.AntiXss
Imports System.Security.Permissions
Imports System.Data.SqlClient
Imports System.Data.Entity.Core.Objects
Imports Excel = Microsoft.Office.Interop.Excel
#End Region

#Region "FNS798Report"

<DataContract()> _
Partial Public Class FNS798Report
    Inherits ModelBase

#Region "Assignment Operators"

    ''' <summary>
    ''' The override adds DataMember and passes storage to ModelBase, so the inherited ID is
    ''' serialized with the other report fields.
    ''' </summary>
    <DataMember()> _
    Public Overrides Property ID() As Integer
        Get
            Return MyBase.ID
        End Get
        Set(ByVal Value As Integer)
            MyBase.ID = Value
        End Set
    End Property

    Private _StateAgencyID As Integer
    <DataMember()> _
    Public Overridable Property StateAgencyID As Integer
        Get
            Return _StateAgencyID
        End Get
        Set(ByVal value As Integer)
            _StateAgencyID = value
        End Set
    End Property

    Private _ParticipationMonthID As Integer
    <DataMember()> _
    Public Overridable Property ParticipationMonthID As Integer
        Get
            Return _ParticipationMonthID
        End Get
        Set(ByVal value As Integer)
            _ParticipationMonthID = value
        End Set
    End Property

    Private _Version As Integer
    <DataMember()> _
    Public Overridable Property Version As Integer
        Get
            Return _Version
        End Get
        Set(ByVal value As Integer)
            _Version = value
        End Set
    End Property

    ''' <summary>
    ''' Kept in step with the ForecastModel navigation property, whose setter copies the model's ID
    ''' here.
    ''' </summary>
    Private _ForecastModelID As Integer
    <DataMember()> _
    Public Overridable Property ForecastModelID As Integer
        Get
            Return _ForecastModelID
        End Get
        Set(ByVal value As Integer)
            _ForecastModelID = value
        End Set
    End Property

    Private _IsExported As Boolean
    <DataMember()> _
    Public Overridable Property IsExported As Boolean
        Get
            Return _IsExported
        End Get
        Set(ByVal value As Boolean)
            _IsExported = value
        End Set
    End Property

    Private _IsImported As Boolean
    <DataMember()> _
    Public Overridable Property IsImported As Boolean
        Get
            Return _IsImported
        End Get
        Set(ByVal value As Boolean)
            _IsImported = value
        End Set
    End Property

    Private _ctReportStatusID As Integer
    <DataMember()> _
    Public Overridable Property ctReportStatusID As Integer
        Get
            Return _ctReportStatusID
        End Get
        Set(ByVal value As Integer)
            _ctReportStatusID = value
        End Set
    End Property

    Private _Description As String
    <DataMember()> _
    Public Overridable Property Description As String
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property

    ''' <summary>
    ''' Kept in step with GeneratedByAppUser, whose setter copies the user's ID here.
    ''' </summary>
    Private _GeneratedByAppUserID As Integer
    <DataMember()> _
    Public Overridable Property GeneratedByAppUserID As Integer
        Get
            Return _GeneratedByAppUserID
        End Get
        Set(ByVal value As Integer)
            _GeneratedByAppUserID = value
        End Set
    End Property

    Private _GeneratedDate As Date
    <DataMember()> _
    Public Overridable Property GeneratedDate As Date
        Get
            Return _GeneratedDate
        End Get
        Set(ByVal value As Date)
            _GeneratedDate = value
        End Set
    End Property

    Private _ServerName As String
    <DataMember()> _
    Public Overridable Property ServerName As String
        Get
            Return _ServerName
        End Get
        Set(ByVal value As String)
            _ServerName = value
        End Set
    End Property

    ''' <summary>
    ''' Save(Byte()) fills this with the directory part of the path the service returns, without a
    ''' trailing backslash.
    ''' </summary>
    Private _PathName As String
    <DataMember()> _
    Public Overridable Property PathName As String
        Get
            Return _PathName
        End Get
        Set(ByVal value As String)
            _PathName = value
        End Set
    End Property

    ''' <summary>
    ''' A relative folder that ends in a backslash, so a file name can be appended directly. It is
    ''' shared and fixed, not stored per record.
    ''' </summary>
    Public Shared ReadOnly Property ReportFolder() As String
        Get
            Return "Finance\FNS798Report\"
        End Get
    End Property

    ''' <summary>
    ''' Save(Byte()) fills this with the part of the returned path after the last backslash.
    ''' </summary>
    Private _Filename As String
    <DataMember()> _
    Public Overridable Property Filename As String
        Get
            Return _Filename
        End Get
        Set(ByVal value As String)
            _Filename = value
        End Set
    End Property

    Private _Comment As String
    <DataMember()> _
    Public Overridable Property Comment As String
        Get
            Return _Comment
        End Get
        Set(ByVal value As String)
            _Comment = value
        End Set
    End Property


    ''' <summary>
    ''' Navigation object for ForecastModelID. Only the setter keeps the two consistent; setting
    ''' ForecastModelID alone leaves this object as it was.
    ''' </summary>
    Private m_ForecastModel As ForecastModel
    <DataMember()>
    Public Overridable Property ForecastModel As ForecastModel
        Get
            Return m_ForecastModel
        End Get
        Set(ByVal value As ForecastModel)
            m_ForecastModel = value
            ' A Nothing value clears the object but leaves ForecastModelID unchanged, so removing
            ' the navigation does not remove the foreign key.
            If value IsNot Nothing Then ForecastModelID = value.ID
        End Set
    End Property


    ''' <summary>
    ''' Navigation object for GeneratedByAppUserID, linked the same way as ForecastModel.
    ''' </summary>
    Private m_GeneratedByAppUser As AppUser
    <DataMember()>
    Public Overridable Property GeneratedByAppUser As AppUser
        Get
            Return m_GeneratedByAppUser
        End Get
        Set(ByVal value As AppUser)
            m_GeneratedByAppUser = value
            ' As with ForecastModel, assigning Nothing keeps the previous GeneratedByAppUserID.
            If value IsNot Nothing Then GeneratedByAppUserID = value.ID
        End Set
    End Property

#End Region

#Region "Public Methods"


    ''' <summary>
    ''' Saves the record together with the file bytes, then takes the new ID and the stored file
    ''' location from the service.
    ''' </summary>
    Public Sub Save(ByVal File As Byte())
        Dim rtnPath As String = String.Empty
        ' The service call takes a List(Of Byte), so the array is copied one byte at a time. An
        ' empty array gives an empty list, and a Nothing array throws in the For Each.
        Dim fileContents As New List(Of Byte)
        For Each b As Byte In File
            fileContents.Add(b)
        Next
        ' The returned value replaces ID, so a new record gets its database ID here.
        ID = DataServicesFactory.GetFinanceDataService.SaveFNS798ReportWithFile(Me, fileContents, rtnPath)
        ' The path is split at its last backslash. For "C:\data\r.xlsx", PathName becomes
        ' "C:\data" and Filename "r.xlsx". A path with no backslash makes LastIndexOf return -1,
        ' and Substring(0, -1) throws.
        PathName = rtnPath.Substring(0, rtnPath.LastIndexOf("\"))

        Filename = rtnPath.Substring(rtnPath.LastIndexOf("\") + 1)

    End Sub

    ''' <summary>
    ''' Saves only the record fields. PathName and Filename are not touched, so an earlier file
    ''' location stays on the object.
    ''' </summary>
    Public Sub Save()
        ID = DataServicesFactory.GetFinanceDataService.SaveFNS798Report(Me)
    End Sub

    Public Shared Function RetriveFNS798ReportbyID(ID As Integer) As FNS798Report
        Return DataServicesFactory.GetFinanceDataService.RetriveFNS798ReportbyID(ID)
    End Function

    Public Shared Function GetFNS798ReportByParticipationMonthID(ParticipationMonthID As Integer) As List(Of FNS798Report)
        ' The agency filter comes from the logged-in user through AppUser.GetStateAgencyID, not
        ' from this object's StateAgencyID.
        Return DataServicesFactory.GetFinanceDataService.GetFNS798ReportByParticipationMonthID(ParticipationMonthID, AppUser.GetStateAgencyID())
    End Function

    Public Shared Function GetGrantAmountforFoodandNSA(ByVal ParticipationMonth As ParticipationMonth, StateAgencyID As Integer) As List(Of Decimal)
        ' The service decides what the list holds and in what order. Nothing here indexes into it.
        Return DataServicesFactory.GetFinanceDataService().GetGrantAmountforFoodandNSA(ParticipationMonth, StateAgencyID)

    End Function


    ''' <summary>
    ''' The page builder relies on the order of the returned tables: tables 0 to 3 go to page 1 and
    ''' table 4 to page 2, so the DataSet needs at least five tables.
    ''' </summary>
    Public Function GenerateReport(ByVal stateagencyID As Integer, ByVal ParticipationMonth As ParticipationMonth) As DataSet

        Return DataServicesFactory.GetFinanceDataService().GenerateReport(stateagencyID, ParticipationMonth)

    End Function


#End Region
#Region "FNS798"

    ''' <summary>
    ''' The application, workbook and sheet references are created in DefineStyles and shared by
    ''' every private builder below. The catch blocks release them and set them to Nothing.
    ''' </summary>
    Private xlApp As Microsoft.Office.Interop.Excel.Application
    Private xlWorkBook As Microsoft.Office.Interop.Excel.Workbook
    Private xlWorkSheet As Microsoft.Office.Interop.Excel.Worksheet
    ''' <summary>
    ''' sheet2 and Sheet3 are set only when the workbook has enough sheets, so each method that
    ''' writes to them first checks for Nothing.
    ''' </summary>
    Private sheet2 As Microsoft.Office.Interop.Excel.Worksheet
    Private Sheet3 As Microsoft.Office.Interop.Excel.Worksheet
    Private HeaderStyle As Microsoft.Office.Interop.Excel.Style
    Private ColumnHeaderStyle As Microsoft.Office.Interop.Excel.Style
    ''' <summary>
    ''' Set at the start of Generate798Report and read later by GenerateAddendum and
    ''' CalculateAddendumValues, which take no parameters.
    ''' </summary>
    Private m_ParticipationMonth As ParticipationMonth
    Private m_StateAgencyID As Integer

    ''' <summary>
    ''' Starts a new Excel process and workbook, makes sure there are three sheets, and registers
    ''' the two named styles. It must run before any other builder, because they all use the fields
    ''' it sets.
    ''' </summary>
    Private Sub DefineStyles()
        ' Missing.Value fills the optional template argument of Workbooks.Add, so Excel creates
        ' its default blank workbook.
        Dim missing2 = System.Reflection.Missing.Value
        ' Instantiate an Excel application object
        xlApp = New Microsoft.Office.Interop.Excel.Application()
        ' Instantiate a workbook object
        xlWorkBook = xlApp.Workbooks.Add(missing2)
        ' Instantiate a worksheet (worksheets start at 1 not 0)
        xlWorkSheet = DirectCast(xlWorkBook.Sheets("sheet1"), Excel.Worksheet)
        'multi-sheet workbook
        If xlWorkBook.Sheets.Count = 1 Then
            ' These two checks bring a workbook that starts with one or two sheets up to three.
            ' Each new sheet goes after the last one, so the lookups below can find the second and
            ' third sheets by their default names.
            xlWorkBook.Sheets.Add(After:=xlWorkBook.Sheets(1))
        End If
        If xlWorkBook.Sheets.Count = 2 Then
            xlWorkBook.Sheets.Add(After:=xlWorkBook.Sheets(2))
        End If
        ' A name lookup that finds no match raises a COM error, so these lookups depend on the
        ' added sheets keeping Excel's default names.
        If xlWorkBook.Sheets.Count > 1 Then
            sheet2 = DirectCast(xlWorkBook.Sheets("sheet2"), Excel.Worksheet)
        End If
        If xlWorkBook.Sheets.Count > 2 Then
            Sheet3 = DirectCast(xlWorkBook.Sheets("sheet3"), Excel.Worksheet)
        End If
        ' Styles.Add registers a named style in this workbook. Each call to DefineStyles builds a
        ' new workbook, so the names do not already exist there.
        ColumnHeaderStyle = xlWorkBook.Styles.Add("ColumnHeaderStyle")
        DefineFont(ColumnHeaderStyle)
        HeaderStyle = xlWorkBook.Styles.Add("HeaderStyle")
        ' HeaderStyle differs from ColumnHeaderStyle only in its top vertical alignment. Both get
        ' the same font from DefineFont.
        HeaderStyle.VerticalAlignment = Excel.XlVAlign.xlVAlignTop

        DefineFont(HeaderStyle)

    End Sub

    ''' <summary>
    ''' Applies the shared font settings to a style: Arial, 8 point, bold and left aligned. Any cell
    ''' that later uses the style inherits these unless it overrides them.
    ''' </summary>
    Private Sub DefineFont(ByVal Style As Microsoft.Office.Interop.Excel.Style)
        Style.Font.Name = "Arial"
        Style.Font.Size = 8
        Style.Font.Bold = True
        Style.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
    End Sub

    ' Header 
    Private Sub GenerateHeader(ByVal ParticipationMonth As ParticipationMonth, ByVal MonthlyReport As Boolean)
        ' Turning alerts off lets the many Merge calls below run without an Excel prompt about
        ' discarding the values in non-top-left cells. Without it, an automated session could stop
        ' at a dialog.
        If Not xlApp Is Nothing Then
            xlApp.DisplayAlerts = False
        End If


        'Fill headers from specification input (StartColumn/numRows)
        Dim multiDimensionalArray(3, 6) As [Object]

        ' Only rows 0 and 2 of the array are written to the sheet. Row 1 is set to empty strings,
        ' and row 3 and column 6 are never assigned.
        multiDimensionalArray(0, 0) = "STATE"
        multiDimensionalArray(0, 1) = "LOC"
        multiDimensionalArray(0, 2) = "FEDERAL FISCAL YEAR"
        multiDimensionalArray(0, 3) = "REPORT MONTH/CALENDAR YEAR"
        multiDimensionalArray(0, 4) = "DATE SUBMITTED"
        multiDimensionalArray(0, 5) = "Page 1"

        multiDimensionalArray(1, 0) = String.Empty
        multiDimensionalArray(1, 1) = String.Empty
        multiDimensionalArray(1, 2) = String.Empty
        multiDimensionalArray(1, 3) = String.Empty
        multiDimensionalArray(1, 4) = String.Empty
        multiDimensionalArray(1, 5) = String.Empty
        multiDimensionalArray(2, 0) = "SEVEN DIGIT CODE"
        multiDimensionalArray(2, 1) = String.Empty
        multiDimensionalArray(2, 2) = "DATE RECEIVED in R/O"
        multiDimensionalArray(2, 3) = "DATE ENTERED IN SYSTEM"
        multiDimensionalArray(2, 4) = "MONTHLY REPORT      ANNUAL CLOSEOUT REPORT"
        multiDimensionalArray(2, 5) = String.Empty


        ' Renames the first sheet. The number formats and formulas later reach it through the
        ' xlWorkSheet field, not by this name.
        xlWorkSheet.Name = "798 - Page 1"
        With xlWorkSheet

            ' The title spans columns A to N, the same 14 columns the data tables use.
            Dim r As Excel.Range = .Range("A1", "N1")

            ' vbCrLf splits the title into two lines, and RowHeight 30 leaves room for both.
            r.Value = "U. S. DEPARTMENT OF AGRICULTURE - FOOD AND NUTRITION SERVICE" + vbCrLf + "WIC FINANCIAL MANAGEMENT AND PARTICIPATION REPORT"
            r.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            r.Font.Bold = True
            r.Font.Name = "Arial"
            r.RowHeight = 30
            r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            ' Assigning Value to a multi-cell range writes it into every cell. Merge then keeps
            ' only the top-left copy, which is why alerts were turned off above.
            r.Merge()


            ' A2:N3 becomes one merged block. WrapText is set after the merge, so the long text
            ' wraps inside the combined width.
            r = .Range("A2:N3")
            r.Value = "According to the Paperwork Reduction Act of 1995, no persons are required to respond to a collection unless it displays a valid OMB control number for this information collection is 0584-0045." + vbCrLf + "The time required to complete this collection is estimated to average 3.1 hours per response, including the time to review instructions, search existing data sources, gather the data needed, and complete and review the information collection."

            r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            r.Borders.LineStyle = Excel.XlLineStyle.xlContinuous
            r.RowHeight = 15
            r.Font.Bold = True
            r.Font.Size = 8
            r.Merge()
            r.WrapText = True
            ' AutoFit resizes columns A to N here, but FormatCells later sets fixed widths for
            ' those columns, so those widths are the ones that remain.
            r.EntireColumn.AutoFit()

            ' Gives rows 10 to 51, where the four page 1 tables and their formulas go, a uniform
            ' 15-point height.
            r = .Range("A10:A51")
            r.RowHeight = 15
            'state/state agency info
            r = .Range("A5:B5")
            r.Value = multiDimensionalArray(0, 0)
            r.Merge()
            r = .Range("A6:B6")
            ' Looks up the name among the logged-in user's agencies using the current agency ID.
            ' If none matches, FirstOrDefault returns Nothing and reading StateAgencyName throws a
            ' NullReferenceException.
            r.Value = AppUser.LoggedInUser.StateAgencies.Where(Function(_item) _item.ID = AppUser.GetStateAgencyID()).FirstOrDefault.StateAgencyName
            r.Merge()

            r = .Range("A8", "B8")
            ' The configured state code goes in A8:B8, below the label placed in A7.
            r.Value = SystemConfiguration.Current.StateFipsCode

            r.Merge()


            'local agency info
            r = .Range("C5", "D5")
            r.Value = multiDimensionalArray(0, 1)
            r.Merge()

            r = .Range("E5", "G5")
            r.Value = multiDimensionalArray(0, 2)
            r.Merge()

            r = .Range("E6", "G6")
            r.Merge()

            ' Day 2 gives a date inside the participation month for the federal fiscal-year
            ' lookup. The cell shows the year part of that fiscal year's end date.
            r.Value = FiscalYear.GetByDate(New Date(ParticipationMonth.Year, CInt(ParticipationMonth.Month), 2), YearTypeEnum.Federal).EndDate.Year
            r.NumberFormatLocal = "yyyy"

            r = .Range("H5", "J5")
            r.Value = multiDimensionalArray(0, 3)
            r.Merge()

            r = .Range("H6", "J6")
            ' MonthName with False returns the full month name, for example "March" for month 3.
            Dim Condition = MonthName(CInt(ParticipationMonth.Month), False).ToString
            r.Merge()
            ' The text format is set before the value, so a string such as "March/" plus the year
            ' is stored as text and not turned into a date.
            r.NumberFormat = "@"
            r.Value = Condition & "/" & ParticipationMonth.Year


            r = .Range("H8", "J8")
            r.Merge()
            r.NumberFormat = "@"
            ' The text format is set first here as well, so today's date is written as text.
            r.Value = TormevoDate.Today

            r = .Range("K5", "M5")
            r.Value = multiDimensionalArray(0, 4)
            r.Merge()


            r = .Range("N5")
            r.Value = multiDimensionalArray(0, 5)

            r = .Range("A7", "B7")
            r.Value = multiDimensionalArray(2, 0)
            r.Merge()

            r = .Range("E7", "G7")
            r.Value = multiDimensionalArray(2, 2)
            r.Merge()
            r = .Range("H7", "J7")
            r.Value = multiDimensionalArray(2, 3)
            r.Merge()

            r = .Range("K7", "N7")
            r.Value = multiDimensionalArray(2, 4)
            r.Merge()
            ' Marks one of the two report-type boxes under the label in K7:N7: K8 for a monthly
            ' report, otherwise L8.
            If MonthlyReport = True Then

                .Range("K8").Value = "X"
            Else

                .Range("L8").Value = "X"
            End If


            ' Called from inside GenerateHeader, so page 1 and page 2 are formatted before any
            ' data is written. The formats stay on the cells when values arrive later.
            FormatCells()

        End With


    End Sub

    ''' <summary>
    ''' Sets fonts, alignment, widths and a page break for the page 1 table areas, then for the page
    ''' 2 rows when sheet2 exists. The rows here match the start rows Generate798Report uses for the
    ''' data tables.
    ''' </summary>
    Private Sub FormatCells()

        With xlWorkSheet
            Dim r As Excel.Range
            ' Headers
            .Range("A5:N8").Style = HeaderStyle
            'Display outline of Header table
            .Range("A5", "N8").Borders.LineStyle = Excel.XlLineStyle.xlContinuous

            ' ColumnWidth applies to whole columns, and the settings at the end of this block
            ' override these. The final widths are 22 for column A and 9.86 for B to N.
            .Range("B5", "N5").ColumnWidth = 16
            .Range("A5").ColumnWidth = 22

            ' Row 10 is where DataTableToExcelSheet writes the column names of table 0. Rows 15,
            ' 28 and 41 below are the header rows of tables 1, 2 and 3.
            r = .Range("A10")
            r.Font.Size = 8
            r.Font.Bold = True
            r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            r = .Range("B10", "N10")
            r.Font.FontStyle = "Arial"
            r.Font.Size = 8
            r.Font.Bold = True
            r.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

            r = .Range("A15")
            r.Font.Size = 8
            r.Font.Bold = True
            r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            r = .Range("B15", "N15")
            r.Font.FontStyle = "Arial"
            r.Font.Size = 8
            r.Font.Bold = True

            r.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

            r = .Range("A27")
            ' A manual page break above row 27 starts the printed second page, which holds the
            ' header row of table 2 at row 28, on a new page.
            .HPageBreaks.Add(r)
            r = .Range("A28")
            r.Font.Size = 8
            r.Font.Bold = True
            r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            r = .Range("B28", "N28")
            r.Font.Size = 8
            r.Font.FontStyle = "Arial"
            r.Font.Bold = True
            r.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

            r = .Range("A41")
            r.Font.Size = 8
            r.Font.Bold = True
            r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            r = .Range("B41", "N41")
            r.Font.Size = 8
            r.Font.FontStyle = "Arial"
            r.Font.Bold = True
            r.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            ' These ranges cover the data rows under each header: 11–13, 16–26, 28–39 and 41–51.
            ' Labels in column A stay left aligned and numbers in B to N are right aligned.
            r = .Range("A11", "A13")
            r.Font.Size = 8
            r = .Range("B11", "N13")
            r.Font.Size = 8
            r.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

            r = .Range("A16", "A26")
            r.Font.Size = 8
            r = .Range("B16", "N26")
            r.Font.Size = 8
            r.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

            r = .Range("A28", "A39")
            r.Font.Size = 8
            r = .Range("B28", "N39")
            r.Font.Size = 8
            r.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

            r = .Range("A41", "A51")
            r.Font.Size = 8
            r = .Range("B41", "N51")
            r.Font.Size = 8
            r.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

            ' These are the last width settings, so they are the ones that remain.
            r = .Range("A1", "A1")
            r.ColumnWidth = 22


            r = .Range("B1", "N1")
            r.ColumnWidth = 9.86

        End With
        ' Page 2 formatting is skipped when there is no second sheet. The rows touched here match
        ' the label rows that table 4 fills, starting at row 4.
        If Not sheet2 Is Nothing Then
            With sheet2
                Dim r As Excel.Range
                r = .Range("A4", "A33")
                r.Font.Size = 8
                r.Font.Bold = False
                r.Font.FontStyle = "Arial"

                r = .Range("A5")
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop

                r = .Range("B5")

                ' B5, B15 and B24 get a solid fill with palette index 16. A later formula still
                ' writes values into B15 on this sheet, but not into B5 or B24.
                r.Interior.Pattern = Microsoft.Office.Interop.Excel.XlPattern.xlPatternSolid
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                r.RowHeight = 20
                r.Interior.ColorIndex = 16

                r = .Range("A9")
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                r.RowHeight = 20

                r = .Range("A12")
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                r.RowHeight = 20

                r = .Range("A15")
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                r.RowHeight = 20

                r = .Range("A17")
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                r.RowHeight = 20

                r = .Range("A18")
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                r.RowHeight = 20

                r = .Range("B15")

                r.Interior.Pattern = Microsoft.Office.Interop.Excel.XlPattern.xlPatternSolid
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                r.RowHeight = 20
                r.Interior.ColorIndex = 16
                r = .Range("A21")
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                r.RowHeight = 20

                r = .Range("A22")
                ' A22 and A27 are set to bold 11 point. A27 later receives the "Remarks" label.
                r.Font.Bold = True
                r.Font.Size = 11

                r = .Range("A24")
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                r.RowHeight = 20

                r = .Range("B24")

                r.Interior.Pattern = Microsoft.Office.Interop.Excel.XlPattern.xlPatternSolid
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                r.RowHeight = 20
                r.Interior.ColorIndex = 16
                r = .Range("A27")

                r.Font.Bold = True
                r.Font.Size = 11

            End With
        End If
    End Sub
    ''' <summary>
    ''' Builds the whole workbook and returns the running Excel application. The caller then owns it
    ''' and must save, close and quit it and release the COM objects. The steps run in a fixed order
    ''' because each later step writes over or reads cells that an earlier step placed.
    ''' </summary>
    Public Function Generate798Report(ByVal stateagencyID As Integer, ByVal ParticipationMonth As ParticipationMonth, ByVal IncludeAddendum As Boolean, ByVal MonthlyReport As Boolean) As Microsoft.Office.Interop.Excel.Application
        ' Stored first, because the addendum methods called at the end read these fields instead
        ' of taking parameters.
        m_ParticipationMonth = ParticipationMonth
        m_StateAgencyID = stateagencyID
        'Setup Excel definitions & settings
        Try
            ' DefineStyles must come first; every later step uses the application, workbook and
            ' sheet fields it sets.
            DefineStyles()
            'generate Header
            GenerateHeader(ParticipationMonth, MonthlyReport)
            'generate Report
            Dim rtnDS = GenerateReport(stateagencyID, ParticipationMonth)
            ' Each table takes its column names on the start row and its data rows below it. Table
            ' 0 at row 10 fills rows 11 onward, which is where InsertFormulas later expects rows
            ' 11 and 12.
            DataTableToExcelSheet(rtnDS.Tables(0), xlWorkSheet, 10, 1)
            DataTableToExcelSheet(rtnDS.Tables(1), xlWorkSheet, 15, 1)
            DataTableToExcelSheet(rtnDS.Tables(2), xlWorkSheet, 28, 1)
            DataTableToExcelSheet(rtnDS.Tables(3), xlWorkSheet, 41, 1)
            ' Table 4 goes to page 2 with its header on row 3, so its data starts at row 4.
            ' DataTableToExcelSheet does nothing if sheet2 is Nothing.
            DataTableToExcelSheet(rtnDS.Tables(4), sheet2, 3, 1)
            ' Counts the leading months that have data in the first data row of table 2. Only the
            ' row 39 formulas use the count.
            Dim NumberOfReportingMonths = DetermineNumberOfReportingMonths(rtnDS.Tables(2))
            ' Formulas are inserted after the data, because they overwrite some cells the tables
            ' wrote, such as row 13, and refer to the data positions.
            InsertFormulas(NumberOfReportingMonths)
            ' Run after the data and formulas because its number-format loops only apply a format
            ' when they find a non-empty cell.
            GenerateHeaderandFooterForSheet2()
            If IncludeAddendum = True Then
                ' GenerateAddendum lays out page 3 before CalculateAddendumValues writes into its
                ' row 8 cells. Both do nothing on the sheet when Sheet3 is Nothing.
                GenerateAddendum()
                CalculateAddendumValues()
            End If
            ' The workbook is neither saved nor made visible here. What happens next is up to the
            ' caller.
            Return xlApp
        Catch e As Exception
            ' On failure the workbook is closed without an explicit save and Excel is quit, so no
            ' orphan process remains. Each COM reference is then released. If
            ' GenerateHeaderandFooterForSheet2 already closed things, the IsNot Nothing checks
            ' skip the calls, and releaseObject swallows errors on Nothing.
            If xlWorkBook IsNot Nothing Then xlWorkBook.Close()
            If xlApp IsNot Nothing Then xlApp.Quit()
            releaseObject(xlApp)
            releaseObject(xlWorkBook)
            releaseObject(xlWorkSheet)
            releaseObject(sheet2)
            releaseObject(Sheet3)
            releaseObject(HeaderStyle)
            releaseObject(ColumnHeaderStyle)
            ' Set object references to nothing
            xlWorkSheet = Nothing
            sheet2 = Nothing
            Sheet3 = Nothing
            HeaderStyle = Nothing
            ColumnHeaderStyle = Nothing
            xlWorkBook = Nothing
            xlApp = Nothing
            ' Send the exception back up the calling stack to the caller
            Throw e


        End Try


    End Function


    ''' <summary>
    ''' Names and labels page 2 and applies number formats to pages 1 and 2. All of it,
    ''' including the page 1 formats, runs only when sheet2 exists. On an exception the
    ''' workbook is saved, closed and Excel quit, and the exception is passed to the caller.
    ''' </summary>
    Private Sub GenerateHeaderandFooterForSheet2()
        ' This catch handles only failures in this method. It closes and quits Excel itself before
        ' rethrowing, so the outer catch in Generate798Report then finds those fields already
        ' cleared.
        Try
            If Not sheet2 Is Nothing Then
                ' Page 2 is renamed only inside this check. If sheet2 is missing, the page 1
                ' number formats below are skipped as well.
                sheet2.Name = "798 - Page 2"
                ' Headers
                Dim r As Excel.Range = sheet2.Range("A1", "C1")
                r.Value = "WIC FINANCIAL MANAGEMENT AND PARTICIPATION REPORT"
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                r.RowHeight = 15
                r.Merge()
                ' AutoFit runs on columns A to C, but column A's width is then set to 40 and B to
                ' D to 15, so those fixed widths remain.
                r.EntireColumn.AutoFit()

                ' A2:A3 is merged before its value is set, so the label ends up once in the merged
                ' block.
                r = sheet2.Range("A2:A3")
                r.Merge()
                r.Value = "TRANSACTION"
                r.ColumnWidth = 40
                r.Font.Bold = True
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop

                r = sheet2.Range("D1")
                r.Value = "Page 2"
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                r = sheet2.Range("B2", "D2")
                r.Value = "COST CATEGORY"
                r.Font.Bold = True

                r.Merge()
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                ' New Object(1, 3) is a 2-by-4 array. Only the first three cells of row 0 are
                ' filled.
                Dim B As Object(,) = New Object(1, 4 - 1) {}
                B(0, 0) = "(A) FOOD"
                B(0, 1) = "(B) NSA"
                B(0, 2) = "(C) TOTAL"

                r = sheet2.Range("B3", "D3")
                ' Assigning an array to a one-row, three-cell range fills it from the array's
                ' top-left corner. The three headings land in B3, C3 and D3, and the rest of the
                ' array is not used.
                r.Value = B
                r.ColumnWidth = 15
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                r.Font.Bold = True


                'headers and remarks
                For h = 27 To 38

                    ' The loop runs for rows 27 to 38, but only 27, 28 and 29 have a case. The
                    ' other passes do nothing, and row 29's case lays out the whole certification
                    ' block down to row 33.
                    Select Case h
                        Case 27
                            sheet2.Cells(h, 1) = "Remarks"
                        Case 28
                            r = sheet2.Range("A28", "D28")
                            ' A 100-point merged box with a border across A to D, below the
                            ' Remarks label, left empty for free text.
                            r.RowHeight = 100
                            r.Merge()
                            r.Borders.LineStyle = Excel.XlLineStyle.xlContinuous
                            r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                        Case 29
                            ' A29:A33 holds the certification text. The labels on its right sit in
                            ' rows 29, 31 and 32 of columns B to D, and row 30 is left empty.
                            Dim MergedRanged = sheet2.Range("A29", "A33")
                            Dim MergedRangedadjacent = sheet2.Range("B29", "D29")
                            Dim secondNumber = sheet2.Range("B31", "D31")

                            Dim thirdNumber = sheet2.Range("B32", "D32")

                            MergedRanged.Merge()
                            MergedRanged.Font.Name = "Arial"
                            MergedRanged.Font.Size = 8
                            MergedRanged.Value = "Certification:" + vbCrLf + vbCrLf + vbCrLf + "I Certify to the best of my knowledge and belief that this report" + vbCrLf + "is correct and that all outlayed unliquidated obligations are" + vbCrLf + "for the purposes set forth in the award document"
                            MergedRanged.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                            ' Setting RowHeight on the five-row range gives each of rows 29 to 33
                            ' a height of 18.
                            MergedRanged.RowHeight = 18
                            MergedRanged.WrapText = True

                            MergedRangedadjacent.Value = "Typed Name and Title of certifying Officer"
                            MergedRangedadjacent.Font.Name = "Arial"
                            MergedRangedadjacent.Font.Size = 8
                            MergedRangedadjacent.Merge()

                            secondNumber.Value = "Signature"
                            secondNumber.Merge()
                            secondNumber.Font.Size = 8
                            secondNumber.Font.Name = "Arial"

                            thirdNumber.Value = "Telephone Number"
                            thirdNumber.Merge()
                            thirdNumber.Font.Size = 8
                            thirdNumber.Font.Name = "Arial"

                    End Select

                Next

                ' Each loop below sets the format on the whole range as soon as it finds one
                ' non-empty cell, so the result is one format for the whole range if any cell has
                ' a value. A completely empty range keeps its previous format.
                Dim r1 As Excel.Range
                r1 = xlWorkSheet.Range("B11:N51")

                For Each cell As Excel.Range In r1
                    If Not IsNothing(cell.Value()) Then
                        ' With this format, 1234 shows as "1,234" and -1234 as "(1,234)" in red.
                        ' The "_)" pads positive numbers so they line up with the parenthesised
                        ' negatives.
                        r1.NumberFormatLocal = "#,##0_);[Red](#,##0)"
                    End If

                Next

                ' These ranges are inside B11:N51, so the hidden format set here replaces the
                ' number format above for those cells.
                r1 = xlWorkSheet.Range("B43", "M44")
                For Each cell As Excel.Range In r1
                    If Not IsNothing(cell.Value()) Then
                        ' ";;;" leaves all three format sections empty. The cells display nothing,
                        ' but their values still feed any formula that refers to them.
                        r1.NumberFormatLocal = ";;;"
                    End If

                Next
                r1 = xlWorkSheet.Range("B49", "M51")
                For Each cell As Excel.Range In r1
                    If Not IsNothing(cell.Value()) Then
                        r1.NumberFormatLocal = ";;;"
                    End If

                Next
                ' For example, B17 is hidden but still adds into B18, which InsertFormulas set to
                ' =(B16+B17). Column M and N of row 17 are outside this range and stay visible.
                r1 = xlWorkSheet.Range("B17", "L17")
                For Each cell As Excel.Range In r1
                    If Not IsNothing(cell.Value()) Then
                        r1.NumberFormatLocal = ";;;"
                    End If

                Next
                ' Applies the same number format to the page 2 amount area, rows 4 to 25 of
                ' columns B to D, which includes the D column formulas.
                r1 = sheet2.Range("B4:D25")
                For Each cell As Excel.Range In r1
                    If Not IsNothing(cell.Value()) Then
                        r1.NumberFormatLocal = "#,##0_);[Red](#,##0)"
                    End If

                Next
            End If

        Catch ex As Exception
            ' Saves the workbook to its current location before closing, then quits Excel and
            ' releases only the application, workbook and first sheet. sheet2 and Sheet3 keep
            ' their references here.
            xlWorkBook.Save()
            xlWorkBook.Close()
            xlApp.Quit()
            releaseObject(xlApp)
            releaseObject(xlWorkBook)
            releaseObject(xlWorkSheet)
            xlWorkSheet = Nothing
            xlWorkBook = Nothing
            xlApp = Nothing
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Lays out the page 3 form: header text, identifying boxes, column headings for state and
    ''' local spending, certification boxes and a footer. No amounts are written here;
    ''' CalculateAddendumValues fills row 8 afterwards.
    ''' </summary>
    Private Sub GenerateAddendum()

        If Not Sheet3 Is Nothing Then
            ' Skipped when there is no third sheet, and CalculateAddendumValues makes the same
            ' check before it writes.
            Sheet3.Name = "798 - Page 3"
            With Sheet3

                Dim r As Excel.Range = .Range("A1", "L1")

                r.Value = "U.S. DEPARTMENT OF AGRICULTURE - Food and Nutrition Service"
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                ' A thick gray top edge over A1:L1 starts the page. Columns A to L are the form's
                ' full width on this sheet.
                r.Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeTop).Weight = Excel.XlBorderWeight.xlThick
                r.Borders(Excel.XlBordersIndex.xlEdgeTop).Color = Color.Gray

                r.Font.Bold = False
                r.Font.Name = "Arial"
                r.Font.Size = 8
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                r.Merge()

                r = .Range("A2", "L2")

                r.Value = "ADDENDUM TO WIC FINANCIAL MANAGEMENT AND PARTICIPATION REPORT - NSA EXPENDITURES"
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                r.Font.Bold = True
                r.Font.Name = "Arial"
                r.Font.Size = 8
                r.RowHeight = 22
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop

                r.Merge()

                r = .Range("A3", "L3")

                ' Three lines joined by vbCrLf. A 6-point font, a 35-point row height and WrapText
                ' keep the text inside the merged A3:L3 block.
                r.Value = "According to the Paperwork Reduction Act of 1995, no persons are required to respond to a collection of information unless it displays a valid OMB Control Number. The valid OMB Control" + vbCrLf + "Number for this information collection is 0584 - 0045. The time required to complete this information collection is estimated to average 1.7 hours per response, including the time to review" + vbCrLf + "instructions, search existing data resources, gather the data needed, and complete and review the information collection."
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop

                r.Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeTop).Weight = Excel.XlBorderWeight.xlMedium
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlThin
                r.Borders(Excel.XlBordersIndex.xlEdgeTop).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Color = Color.Gray
                r.Font.Name = "Arial"

                r.RowHeight = 35

                r.Font.Bold = True
                r.Font.Size = 6

                r.Merge()
                r.WrapText = True
                r.EntireColumn.AutoFit()

                r = .Range("A4", "D4")


                ' ChrW(160) is a non-breaking space, so the item number stays with its label when
                ' the text wraps. Unlike page 1, the agency name comes from
                ' StateAgency.GetStateAgencyByID with the stored agency ID, not from the logged-in
                ' user's list.
                r.Value = "1." + ChrW(160) + "STATE AGENCY NAME" + vbCrLf + StateAgency.GetStateAgencyByID(m_StateAgencyID).StateAgencyName
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                r.Font.Name = "Arial"
                r.Font.Size = 6
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop

                ' Range(Range, Range) covers the block from A4 to D5. Its right border is drawn
                ' and then the whole block is merged, so item 1 fills two rows.
                .Range(.Range("A4", "D4"), .Range("A5", "D5")).Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                .Range(.Range("A4", "D4"), .Range("A5", "D5")).Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlThin
                .Range(.Range("A4", "D4"), .Range("A5", "D5")).Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray

                .Range(.Range("A4", "D4"), .Range("A5", "D5")).Merge()

                r = .Range("E4", "J4")

                ' Item 2 takes the same configured state code that page 1 writes in A8.
                r.Value = "2." + ChrW(160) + "7" + ChrW(160) + "-" + ChrW(160) + "DIGIT CODE" + vbCrLf & SystemConfiguration.Current.StateFipsCode
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlThin
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlThin
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                r.Font.Name = "Arial"
                r.Font.Size = 6
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                r.Merge()

                r = .Range("K4", "L4")

                ' The description of the federal fiscal year comes from the stored participation
                ' month, with the fixed text ", Revision 1" added after it. K4:L5 is then merged
                ' into one two-row box.
                r.Value = "3." + ChrW(160) + "PERIOD COVERED" + vbCrLf + FiscalYear.GetFiscalYearByParticipationMonth(m_ParticipationMonth.ID, YearTypeEnum.Federal).Description + ", Revision 1"
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                r.Font.Name = "Arial"
                r.Font.Size = 6
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop

                .Range(.Range("K4", "L4"), .Range("K5", "L5")).Merge()

                r = .Range("E5", "J5")
                ' Looks up the same fiscal year again and shows the year of its end date, like
                ' page 1's fiscal-year cell.
                r.Value = "4." + ChrW(160) + "FISCAL YEAR" + vbCrLf + FiscalYear.GetFiscalYearByParticipationMonth(m_ParticipationMonth.ID, YearTypeEnum.Federal).EndDate.Year.ToString
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlThin
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                r.Font.Name = "Arial"
                r.Font.Size = 6
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                r.Merge()

                ' Row 6 splits the table into two bands: A to F for state level and G to L for
                ' local level. They line up with the state columns C–F and local columns G–J in
                ' row 7.
                r = .Range("A6", "F6")
                r.Value = "STATE LEVEL EXPENDITURES"
                r.Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeTop).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeTop).Weight = Excel.XlBorderWeight.xlThin
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlThin
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlMedium
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                r.Font.Name = "Arial"
                r.Font.Size = 8
                r.Font.Bold = True
                r.Merge()

                r = .Range("G6", "L6")

                r.Value = "LOCAL LEVEL EXPENDITURES"
                r.Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeTop).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeTop).Weight = Excel.XlBorderWeight.xlThin
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlMedium

                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                r.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                r.Font.Name = "Arial"
                r.Font.Size = 8

                r.Font.Bold = True
                r.Merge()

                ' Row 7 headings: A7:B7 labels the row titles, C7 to F7 are state columns 01 to
                ' 04, G7 to J7 are local columns 05 to 08, and K7:L7 is the total 09.
                ' CalculateAddendumValues writes row 8 in this same column order.
                r = .Range("A7", "B7")
                r.Value = "5." + ChrW(160) + "FUNCTIONS/" + vbCrLf + "ACTIVITIES"
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlMedium
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlThin
                r.Font.Name = "Arial"
                r.Font.Size = 6
                r.Font.Bold = True
                r.Merge()


                r = .Range("C7")
                r.Value = "01" + vbCrLf + "GENERAL" + vbCrLf + "ADMIN"
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                r.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlMedium

                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlThin

                r.Font.Name = "Arial"
                r.Font.Size = 6
                r.Font.Bold = True


                r = .Range("D7")

                r.Value = "02" + vbCrLf + "CLIENT" + vbCrLf + "SERVICES"
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                r.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlMedium

                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlThin

                r.Font.Name = "Arial"
                r.Font.Size = 6
                r.Font.Bold = True


                r = .Range("E7")
                r.Value = "03" + vbCrLf + "NUTRITION" + vbCrLf + "EDUCATION"
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                r.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlMedium

                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlThin

                r.Font.Name = "Arial"
                r.Font.Size = 6
                r.Font.Bold = True

                r = .Range("F7")
                r.Value = "04" + vbCrLf + "BREAST" + vbCrLf + "FEEDING"
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                r.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlMedium

                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlThin
                r.Font.Name = "Arial"
                r.Font.Size = 6
                r.Font.Bold = True


                r = .Range("G7")
                r.Value = "05" + vbCrLf + "GENERAL" + vbCrLf + "ADMIN"
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                r.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlMedium

                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlThin

                r.Font.Name = "Arial"
                r.Font.Size = 6
                r.Font.Bold = True

                r = .Range("H7")
                r.Value = "06" + vbCrLf + "CLIENT" + vbCrLf + "SERVICES"
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                r.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlMedium

                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlThin

                r.Font.Name = "Arial"
                r.Font.Size = 6
                r.Font.Bold = True


                r = .Range("I7")


                r.Value = "07" + vbCrLf + "NUTRITION" + vbCrLf + "EDUCATION"
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                r.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlMedium

                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlThin

                r.Font.Name = "Arial"
                r.Font.Size = 6
                r.Font.Bold = True
                r = .Range("J7")
                r.Value = "08" + vbCrLf + "BREAST" + vbCrLf + "FEEDING"
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                r.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlMedium
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlThin

                r.Font.Name = "Arial"
                r.Font.Size = 6
                r.Font.Bold = True
                r = .Range("K7", "L7")
                r.Value = "09" + vbCrLf + vbCrLf + "TOTAL"
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                r.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlThin
                r.Font.Name = "Arial"
                r.Font.Size = 6
                r.Font.Bold = True
                r.Merge()

                ' Row 8 is the only row that gets amounts, and CalculateAddendumValues writes them
                ' into C8 to L8.
                r = .Range("A8", "B8")
                r.Value = "a." + ChrW(160) + "TOTAL FEDERAL" + vbCrLf + "OUTLAYS"
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlMedium
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlThin

                r.Font.Name = "Arial"
                r.Font.Size = 6
                r.Merge()

                ' The medium right borders on C8 to J8 separate the eight amount columns. The
                ' total in K8:L8 has no right border of its own.
                r = .Range("C8")
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlMedium

                r = .Range("D8")
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlMedium

                r = .Range("E8")
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlMedium

                r = .Range("F8")
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlMedium

                r = .Range("G8")
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlMedium

                r = .Range("H8")
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlMedium

                r = .Range("I8")
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlMedium

                r = .Range("J8")
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlMedium


                ' A thin bottom border along all of row 8 separates it from the optional state
                ' row.
                r = .Range("A8", "L8")

                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlThin


                ' Row 9 gets its label and borders only. No code writes amounts into it.
                r = .Range("A9", "B9")
                r.Value = "a." + ChrW(160) + "TOTAL STATE" + vbCrLf + "OUTLAYS" + vbCrLf + "(OPTIONAL)"

                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter


                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlMedium

                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlThin
                r.Font.Name = "Arial"
                r.Font.Size = 6
                r.Merge()


                r = .Range("C9")
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlMedium

                r = .Range("D9")


                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlMedium

                r = .Range("E9")

                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlMedium

                r = .Range("F9")

                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlMedium

                r = .Range("G9")

                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlMedium

                r = .Range("H9")

                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlMedium

                r = .Range("I9")

                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlMedium

                r = .Range("J9")

                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlMedium

                ' A medium bottom border closes the amounts table after row 9.
                r = .Range("A9", "L9")

                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlMedium

                ' Item 6 is a gray-filled label only. No amount is written next to it.
                r = .Range("A10", "C10")
                r.Value = "6." + ChrW(160) + "INDIRECT EXPENSE AMOUNT"
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

                r.Interior.Color = Color.LightGray
                r.Font.Name = "Arial"
                r.Font.Size = 6
                r.Merge()

                'Signature of certifying officer box on right side of indirect expense

                r = .Range("H10", "L10")
                ' The certifying official block runs from H10 to L16. Each box has a left border
                ' and, from row 13 on, a top border, so the boxes stack down the right side.
                r.Value = "Signature of Certifying Official"
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                r.Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeLeft).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = Excel.XlBorderWeight.xlThin

                r.Font.Name = "Arial"
                r.Font.Size = 6
                r.Merge()


                r = .Range("H13", "L13")

                r.Value = "Name and Title"
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                r.Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeLeft).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = Excel.XlBorderWeight.xlThin

                r.Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeTop).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeTop).Weight = Excel.XlBorderWeight.xlThin

                r.Font.Name = "Arial"
                r.Font.Size = 6
                r.Merge()


                r = .Range("H16", "I16")

                r.Value = "Date Report Submitted"
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                r.Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeLeft).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = Excel.XlBorderWeight.xlThin

                r.Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeTop).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeTop).Weight = Excel.XlBorderWeight.xlThin

                r.Font.Name = "Arial"
                r.Font.Size = 6
                ' Setting RowHeight on H16:I16 changes the whole of row 16, which the telephone
                ' box below shares.
                r.RowHeight = 25
                r.Merge()


                r = .Range("J16", "L16")
                r.Value = "Telephone Number" + vbCrLf + "(Include Area Code)"
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                r.Borders(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeLeft).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = Excel.XlBorderWeight.xlThin

                r.Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeTop).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeTop).Weight = Excel.XlBorderWeight.xlThin

                r.Font.Name = "Arial"
                r.Font.Size = 6
                r.RowHeight = 25
                r.Merge()

                'vertical column after the certifiying officer box
                r = .Range("G11", "G18")
                ' The right edge of G11:G18 draws the line between the left area and the signature
                ' block.
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlThin

                'Top of footer
                r = .Range("A16", "G16")
                ' A top border on A16:G16 starts the lower part of the left area, level with the
                ' date and telephone boxes.
                r.Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeTop).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeTop).Weight = Excel.XlBorderWeight.xlThin

                r = .Range("A19", "L19")
                ' The remarks line is fixed text written into every generated addendum. It does
                ' not depend on the report data.
                r.Value = "REMARKS: Concern with totals being calculated within FPRS for lines 4, 6, and 14. Per our source document created within Excel totals differ from FPRS, thus creating a different sum total on" + vbCrLf + "the 798, which effects page 2. The monthly data is accurate based on the source document, there appears to be a problem with the total calculation within FPRS."


                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                r.Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeTop).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeTop).Weight = Excel.XlBorderWeight.xlThin
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlThin

                r.Font.Name = "Arial"
                r.Font.Size = 6
                r.Font.Bold = True
                r.RowHeight = 35
                r.Merge()

                r = .Range("A20", "C20")

                ' Today's date from the application's date helper. ToString uses the current
                ' culture's date format, so the text depends on the server's culture settings.
                r.Value = "STAMP/CERTIFY DATE" + vbCrLf + TormevoDate.Today.Date.ToString
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlThin


                r.Font.Name = "Arial"
                r.Font.Size = 6
                r.RowHeight = 20

                r.Merge()

                r = .Range("D20", "G20")
                ' Shows the full name of the logged-in user who generates the workbook.
                r.Value = "LAST UPDATED BY" + vbCrLf + AppUser.LoggedInUser.FullName
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlThin


                r.Font.Name = "Arial"
                r.Font.Size = 6
                r.RowHeight = 20
                r.Merge()

                r = .Range("H20", "L20")
                r.Value = "LAST UPDATED ON" + vbCrLf + TormevoDate.Today.Date.ToString
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlThin


                r.Font.Name = "Arial"
                r.Font.Size = 6
                r.RowHeight = 20
                r.Merge()


                r = .Range("A21", "G21")

                r.Value = "FORM FNS-798 (9-08)"
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                r.Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeTop).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeTop).Weight = Excel.XlBorderWeight.xlMedium


                r.Font.Name = "Arial"
                r.Font.Size = 6
                r.RowHeight = 20
                r.Merge()


                r = .Range("H21", "L21")
                ' The current date and time, written as text when the workbook is built.
                r.Value = "Printed on " + TormevoDateTime.Now.ToString
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                r.Borders(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
                r.Borders(Excel.XlBordersIndex.xlEdgeTop).Color = Color.Gray
                r.Borders(Excel.XlBordersIndex.xlEdgeTop).Weight = Excel.XlBorderWeight.xlMedium


                r.Font.Name = "Arial"
                r.Font.Size = 6
                r.RowHeight = 20
                r.Merge()


                r = .Range("A22", "G22")

                r.Value = "FPRS Electronic Version"
                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignBottom

                r.Font.Name = "Arial"
                r.Font.Size = 6
                r.Merge()


                r = .Range("H22", "L22")
                ' The page count is fixed at 3, so it matches only when page 3 is the last page in
                ' the workbook.
                r.Value = "Page 3 of 3"

                r.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                r.VerticalAlignment = Excel.XlVAlign.xlVAlignTop

                r.Font.Name = "Arial"
                r.Font.Size = 6
                r.Merge()

            End With
        End If
    End Sub

    ''' <summary>
    ''' Counts how many months at the start of the row hold data. It reads columns 1 to 12 of the
    ''' table's first row and stops at the first value that is not numeric or not positive.
    ''' </summary>
    Private Function DetermineNumberOfReportingMonths(ByVal dt As DataTable) As Integer
        'Determine how many months of data has been input based on the State Agency Reporting header row
        Dim numMonths As Integer = 0
        ' The table needs at least one row, or Rows(0) throws. It also needs at least 13 columns
        ' for the loop below, since column 0 is skipped.
        Dim dr As DataRow = dt.Rows(0)
        For n As Integer = 1 To 12
            Dim d = dr(n)
            If IsNumeric(d) Then
                ' CInt rounds with banker's rounding, so 0.5 becomes 0 and stops the count, while
                ' 0.6 becomes 1 and counts. For example, 5, 7, 3, 0, 9 gives 3; the 9 after the
                ' zero is never reached. A DBNull fails IsNumeric and also stops the count.
                If CInt(d) > 0 Then
                    numMonths = numMonths + 1
                Else
                    Exit For
                End If
            Else
                Exit For
            End If
        Next
        Return numMonths
    End Function

    ''' <summary>
    ''' Copies a DataTable onto a sheet: column names on nStartRow, then one sheet row per data row.
    ''' A Nothing sheet makes the call a no-op, so callers need not check sheet2 first.
    ''' </summary>
    Private Sub DataTableToExcelSheet(ByVal dt As DataTable, ByVal excelsheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal nStartRow As Integer, ByVal nStartCol As Integer)
        If Not excelsheet Is Nothing Then
            ' Column names go across the start row from nStartCol. For example, a three-column
            ' table started at row 10 fills A10:C10 with names and its first data row goes into
            ' row 11.
            For Each dc As DataColumn In dt.Columns
                'Add Column Header
                excelsheet.Cells(nStartRow, nStartCol) = dc.ColumnName
                nStartCol += 1
            Next
            nStartRow += 1
            For Each dr As DataRow In dt.Rows
                ' Data rows always restart at column 1, not at nStartCol. Every caller passes 1,
                ' so the header and data columns line up.
                nStartCol = 1
                'Add Data on this row
                For Each dc As DataColumn In dt.Columns
                    ' Assigning to Cells sets each cell's value one COM call at a time, so larger
                    ' tables take noticeably longer.
                    excelsheet.Cells(nStartRow, nStartCol) = dr(dc)
                    nStartCol += 1
                Next
                nStartRow += 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes formulas into page 1 rows that were first filled from the data tables, then row
    ''' totals into column N, then page 2 formulas. It must run after DataTableToExcelSheet, because
    ''' it writes over cells the tables filled.
    ''' </summary>
    Private Sub InsertFormulas(ByVal NumberOfReportingMonths As Integer)
        Dim r, r2 As Excel.Range
        'State State Addition

        Dim nStartRow As Integer = 13
        Dim nStartCol As Integer = 2

        ' Row 13 becomes row 11 minus row 12 in columns B to N. For example, B11 = 100 and B12 =
        ' 40 gives B13 = 60. Column N's formula here is replaced later by the column N total.
        For nStartCol = 2 To 14
            r = xlWorkSheet.Cells(nStartRow - (2), nStartCol)
            r2 = xlWorkSheet.Cells(nStartRow - 1, nStartCol)
            xlWorkSheet.Cells(nStartRow, nStartCol) = "=(" & r.Address(False, False) _
                & "-" & r2.Address(False, False) & ")"
        Next nStartCol

        nStartRow = 18
        nStartCol = 2

        ' Row 18 adds rows 16 and 17 in columns B to M. Row 17 is shown blank by the ";;;" format
        ' but still counts here.
        For nStartCol = 2 To 13
            r = xlWorkSheet.Cells(nStartRow - (2), nStartCol)
            r2 = xlWorkSheet.Cells(nStartRow - 1, nStartCol)
            xlWorkSheet.Cells(nStartRow, nStartCol) = "=(" & r.Address(False, False) _
                & "+" & r2.Address(False, False) & ")"
        Next nStartCol


        nStartRow = 24
        nStartCol = 2

        ' Row 24 is row 18 minus rows 19 to 23. For example, 500 − 100 − 50 − 25 − 0 − 25 gives
        ' 300.
        For nStartCol = 2 To 13
            xlWorkSheet.Cells(nStartRow, nStartCol) = "=(" + DirectCast(xlWorkSheet.Cells(nStartRow - 6, nStartCol), Excel.Range).Address(False, False) _
                + "-" + DirectCast(xlWorkSheet.Cells(nStartRow - 5, nStartCol), Excel.Range).Address(False, False) _
                + "-" + DirectCast(xlWorkSheet.Cells(nStartRow - 4, nStartCol), Excel.Range).Address(False, False) _
                + "-" + DirectCast(xlWorkSheet.Cells(nStartRow - 3, nStartCol), Excel.Range).Address(False, False) _
                + "-" + DirectCast(xlWorkSheet.Cells(nStartRow - 2, nStartCol), Excel.Range).Address(False, False) _
                + "-" + DirectCast(xlWorkSheet.Cells(nStartRow - 1, nStartCol), Excel.Range).Address(False, False) & ")"
        Next nStartCol

        nStartRow = 26
        nStartCol = 2
        'picks out the yes answer and places the appropriate cell content in Fiscal Year Beginning or Federal Fiscal year beginning 
        For nStartCol = 2 To 14
            ' Column by column, this picks the row 24 cell when the displayed text in row 25
            ' starts with a capital "Y", otherwise the row 13 cell. The choice is made once, when
            ' this method runs, so a later edit to row 25 does not switch the result.
            r = xlWorkSheet.Cells(nStartRow - 2, nStartCol)
            r2 = xlWorkSheet.Cells(nStartRow - 13, nStartCol)
            xlWorkSheet.Cells(nStartRow, nStartCol) = If(DirectCast(xlWorkSheet.Cells(nStartRow - 1, nStartCol), Excel.Range).Text.ToString.StartsWith("Y"), r, r2)
        Next nStartCol
        nStartRow = 33
        nStartCol = 2
        ' Total outlays
        For nStartCol = 2 To 13
            ' Row 33 adds rows 29 to 32, the first four data rows of table 2, in columns B to M.
            xlWorkSheet.Cells(nStartRow, nStartCol) = "=(" + DirectCast(xlWorkSheet.Cells(nStartRow - 4, nStartCol), Excel.Range).Address(False, False) _
                       + "+" + DirectCast(xlWorkSheet.Cells(nStartRow - 3, nStartCol), Excel.Range).Address(False, False) _
                       + "+" + DirectCast(xlWorkSheet.Cells(nStartRow - 2, nStartCol), Excel.Range).Address(False, False) _
                       + "+" + DirectCast(xlWorkSheet.Cells(nStartRow - 1, nStartCol), Excel.Range).Address(False, False) _
                       + ")"
        Next nStartCol
        nStartRow = 37
        nStartCol = 2

        For nStartCol = 2 To 13
            ' Row 37 adds rows 34 to 36 in columns B to M.
            xlWorkSheet.Cells(nStartRow, nStartCol) = "=(" + DirectCast(xlWorkSheet.Cells(nStartRow - 3, nStartCol), Excel.Range).Address(False, False) _
               + "+" + DirectCast(xlWorkSheet.Cells(nStartRow - 2, nStartCol), Excel.Range).Address(False, False) _
               + "+" + DirectCast(xlWorkSheet.Cells(nStartRow - 1, nStartCol), Excel.Range).Address(False, False) _
               + ")"
        Next nStartCol
        'Monthly total
        nStartRow = 39
        nStartCol = 2
        Dim lastcol As Integer
        ' Only the month columns that have data get the row 39 formula. For example, 3 reporting
        ' months gives lastcol 4, so B39 to D39 get formulas and E39 to M39 keep the table values.
        ' Zero months gives lastcol 1, and the loop does not run.
        lastcol = 1 + NumberOfReportingMonths
        For nStartCol = 2 To lastcol
            ' Row 39 adds rows 38, 37 and 33 in each month column that gets the formula.
            xlWorkSheet.Cells(nStartRow, nStartCol) = "=(" _
                + DirectCast(xlWorkSheet.Cells(nStartRow - 1, nStartCol), Excel.Range).Address(False, False) _
                + "+" + DirectCast(xlWorkSheet.Cells(nStartRow - 2, nStartCol), Excel.Range).Address(False, False) _
                + "+" + DirectCast(xlWorkSheet.Cells(nStartRow - 6, nStartCol), Excel.Range).Address(False, False) _
                + ")"


        Next nStartCol

        nStartRow = 44
        nStartCol = 2

        ' Row 44 adds rows 42 and 43. Rows 43 and 44 are later hidden by the ";;;" format, but the
        ' values remain in the sheet.
        For nStartCol = 2 To 13
            r = xlWorkSheet.Cells(nStartRow - (2), nStartCol)
            r2 = xlWorkSheet.Cells(nStartRow - 1, nStartCol)
            xlWorkSheet.Cells(nStartRow, nStartCol) = "=(" & r.Address(False, False) _
                & "+" & r2.Address(False, False) & ")"
        Next nStartCol
        ' local share
        nStartRow = 51
        nStartCol = 2

        ' Row 51 adds rows 49 and 50, and both rows sit in the B49:M51 range that is later hidden.
        For nStartCol = 2 To 13
            r = xlWorkSheet.Cells(nStartRow - (2), nStartCol)
            r2 = xlWorkSheet.Cells(nStartRow - 1, nStartCol)
            xlWorkSheet.Cells(nStartRow, nStartCol) = "=(" & r.Address(False, False) _
                & "+" & r2.Address(False, False) & ")"
        Next nStartCol


        ' Column N (14) gets the total of columns B to M (14 − 12 = 2 through 14 − 1 = 13). For
        ' example, N11 becomes =SUM(B11:M11).
        nStartCol = 14
        ' These totals replace the earlier N13 subtraction with SUM(B13:M13).
        For nStartRow = 11 To 13
            r = xlWorkSheet.Cells(nStartRow, nStartCol - 12)
            r2 = xlWorkSheet.Cells(nStartRow, nStartCol - 1)
            xlWorkSheet.Cells(nStartRow, nStartCol) = "=SUM(" & r.Address(False, False) _
                & ":" & r2.Address(False, False) & ")"
        Next nStartRow

        ' Rows 16 to 24 get totals. Row 15 is the table 1 header row, and row 25 holds the text
        ' that picks row 26, so neither is totalled.
        For nStartRow = 16 To 24
            r = xlWorkSheet.Cells(nStartRow, nStartCol - 12)
            r2 = xlWorkSheet.Cells(nStartRow, nStartCol - 1)
            xlWorkSheet.Cells(nStartRow, nStartCol) = "=SUM(" & r.Address(False, False) _
                & ":" & r2.Address(False, False) & ")"
        Next nStartRow

        ' Only row 26 gets a total in this section. This replaces the copied value the row 26 loop
        ' put into N26.
        nStartRow = 26
        'total sub total
        r = xlWorkSheet.Cells(nStartRow, nStartCol - 12)
        r2 = xlWorkSheet.Cells(nStartRow, nStartCol - 1)
        xlWorkSheet.Cells(nStartRow, nStartCol) = "=SUM(" & r.Address(False, False) _
            & ":" & r2.Address(False, False) & ")"


        ' Rows 27 and 28 are skipped: 27 holds the page break and 28 is the table 2 header. The
        ' range includes N39 even when row 39 has formulas only in the month columns.
        For nStartRow = 29 To 39
            r = xlWorkSheet.Cells(nStartRow, nStartCol - 12)
            r2 = xlWorkSheet.Cells(nStartRow, nStartCol - 1)
            xlWorkSheet.Cells(nStartRow, nStartCol) = "=SUM(" & r.Address(False, False) _
                & ":" & r2.Address(False, False) & ")"
        Next nStartRow

        ' Rows 40 and 41 are skipped; row 41 is the table 3 header.
        For nStartRow = 42 To 51
            r = xlWorkSheet.Cells(nStartRow, nStartCol - 12)
            r2 = xlWorkSheet.Cells(nStartRow, nStartCol - 1)
            xlWorkSheet.Cells(nStartRow, nStartCol) = "=SUM(" & r.Address(False, False) _
                & ":" & r2.Address(False, False) & ")"
        Next nStartRow
        ' Page 2 formulas. In most rows D is set to C plus B. The B and C cells in rows 7, 9, 11,
        ' 14, 17 and 21 are subtotals of the rows above.
        If Not sheet2 Is Nothing Then
            'sheet 2
            nStartRow = 4
            nStartCol = 4
            r = sheet2.Cells(nStartRow, nStartCol - 1)
            r2 = sheet2.Cells(nStartRow, nStartCol - 2)
            ' D4 becomes =(C4+B4). For example, B4 = 10 and C4 = 5 gives D4 = 15.
            sheet2.Cells(nStartRow, nStartCol) = "=(" & r.Address(False, False) _
                & "+" & r2.Address(False, False) & ")"

            nStartRow = 5
            nStartCol = 4
            r = sheet2.Cells(nStartRow, nStartCol - 1)
            r2 = sheet2.Cells(nStartRow, nStartCol - 2)
            sheet2.Cells(nStartRow, nStartCol) = "=(" & r.Address(False, False) _
                & "+" & r2.Address(False, False) & ")"

            nStartRow = 6
            nStartCol = 4
            r = sheet2.Cells(nStartRow, nStartCol - 1)
            r2 = sheet2.Cells(nStartRow, nStartCol - 2)
            sheet2.Cells(nStartRow, nStartCol) = "=(" & r.Address(False, False) _
                & "+" & r2.Address(False, False) & ")"

            nStartRow = 7

            For nStartCol = 2 To 3
                ' The addresses come from xlWorkSheet cells, but Address(False, False) has no
                ' sheet name, so the formula placed on sheet2 refers to sheet2's own cells. B7
                ' becomes =(B6+B5+B4). For example, 30 + 20 + 10 gives 60.
                sheet2.Cells(nStartRow, nStartCol) = "=(" _
                + DirectCast(xlWorkSheet.Cells(nStartRow - 1, nStartCol), Excel.Range).Address(False, False) _
                + "+" + DirectCast(xlWorkSheet.Cells(nStartRow - 2, nStartCol), Excel.Range).Address(False, False) _
                + "+" + DirectCast(xlWorkSheet.Cells(nStartRow - 3, nStartCol), Excel.Range).Address(False, False) _
                + ")"
            Next nStartCol
            nStartCol = 4
            r = sheet2.Cells(nStartRow, nStartCol - 1)
            r2 = sheet2.Cells(nStartRow, nStartCol - 2)
            sheet2.Cells(nStartRow, nStartCol) = "=(" & r.Address(False, False) _
                & "+" & r2.Address(False, False) & ")"

            nStartRow = 8
            nStartCol = 4
            r = sheet2.Cells(nStartRow, nStartCol - 1)
            r2 = sheet2.Cells(nStartRow, nStartCol - 2)
            sheet2.Cells(nStartRow, nStartCol) = "=(" & r.Address(False, False) _
                & "+" & r2.Address(False, False) & ")"

            nStartRow = 9

            For nStartCol = 2 To 3
                ' Row 9 is row 7 minus row 8 on page 2. For example, 60 − 15 gives 45.
                sheet2.Cells(nStartRow, nStartCol) = "=(" _
                + DirectCast(xlWorkSheet.Cells(nStartRow - 2, nStartCol), Excel.Range).Address(False, False) _
                + "-" + DirectCast(xlWorkSheet.Cells(nStartRow - 1, nStartCol), Excel.Range).Address(False, False) _
                + ")"
            Next nStartCol
            nStartCol = 4
            r = sheet2.Cells(nStartRow, nStartCol - 1)
            r2 = sheet2.Cells(nStartRow, nStartCol - 2)
            sheet2.Cells(nStartRow, nStartCol) = "=(" & r.Address(False, False) _
                & "+" & r2.Address(False, False) & ")"

            nStartRow = 10
            nStartCol = 4
            r = sheet2.Cells(nStartRow, nStartCol - 1)
            r2 = sheet2.Cells(nStartRow, nStartCol - 2)
            sheet2.Cells(nStartRow, nStartCol) = "=(" & r.Address(False, False) _
                & "+" & r2.Address(False, False) & ")"

            nStartRow = 11

            For nStartCol = 2 To 3
                ' Row 11 adds rows 9 and 10 on page 2.
                sheet2.Cells(nStartRow, nStartCol) = "=(" _
                    + DirectCast(xlWorkSheet.Cells(nStartRow - 2, nStartCol), Excel.Range).Address(False, False) _
                    + "+" + DirectCast(xlWorkSheet.Cells(nStartRow - 1, nStartCol), Excel.Range).Address(False, False) _
                    + ")"
            Next nStartCol
            nStartCol = 4
            r = sheet2.Cells(nStartRow, nStartCol - 1)
            r2 = sheet2.Cells(nStartRow, nStartCol - 2)
            sheet2.Cells(nStartRow, nStartCol) = "=(" & r.Address(False, False) _
                & "+" & r2.Address(False, False) & ")"

            nStartRow = 12
            nStartCol = 4
            r = sheet2.Cells(nStartRow, nStartCol - 1)
            r2 = sheet2.Cells(nStartRow, nStartCol - 2)
            sheet2.Cells(nStartRow, nStartCol) = "=(" & r.Address(False, False) _
                & "+" & r2.Address(False, False) & ")"

            nStartRow = 13
            nStartCol = 4
            r = sheet2.Cells(nStartRow, nStartCol - 1)
            r2 = sheet2.Cells(nStartRow, nStartCol - 2)
            sheet2.Cells(nStartRow, nStartCol) = "=(" & r.Address(False, False) _
                & "+" & r2.Address(False, False) & ")"

            nStartRow = 14

            For nStartCol = 2 To 3
                ' Row 14 adds rows 11, 12 and 13 on page 2.
                sheet2.Cells(nStartRow, nStartCol) = "=(" _
                    + DirectCast(xlWorkSheet.Cells(nStartRow - 3, nStartCol), Excel.Range).Address(False, False) _
                    + "+" + DirectCast(xlWorkSheet.Cells(nStartRow - 2, nStartCol), Excel.Range).Address(False, False) _
                    + "+" + DirectCast(xlWorkSheet.Cells(nStartRow - 1, nStartCol), Excel.Range).Address(False, False) _
                    + ")"
            Next nStartCol
            nStartCol = 4
            r = sheet2.Cells(nStartRow, nStartCol - 1)
            r2 = sheet2.Cells(nStartRow, nStartCol - 2)
            sheet2.Cells(nStartRow, nStartCol) = "=(" & r.Address(False, False) _
                & "+" & r2.Address(False, False) & ")"

            nStartRow = 15
            nStartCol = 4
            r = sheet2.Cells(nStartRow, nStartCol - 1)
            r2 = sheet2.Cells(nStartRow, nStartCol - 2)
            ' D15 takes only column B, r2, and leaves out C15. r is computed but not used in the
            ' formula.
            sheet2.Cells(nStartRow, nStartCol) = "=(" & r2.Address(False, False) _
                 & ")"

            nStartRow = 16
            nStartCol = 4
            r = sheet2.Cells(nStartRow, nStartCol - 1)
            r2 = sheet2.Cells(nStartRow, nStartCol - 2)
            sheet2.Cells(nStartRow, nStartCol) = "=(" & r.Address(False, False) _
                & "+" & r2.Address(False, False) & ")"

            nStartRow = 17
            nStartCol = 4

            For nStartCol = 2 To 3
                ' Row 17 adds rows 14, 15 and 16 on page 2.
                sheet2.Cells(nStartRow, nStartCol) = "=(" _
                    + DirectCast(xlWorkSheet.Cells(nStartRow - 3, nStartCol), Excel.Range).Address(False, False) _
                    + "+" + DirectCast(xlWorkSheet.Cells(nStartRow - 2, nStartCol), Excel.Range).Address(False, False) _
                    + "+" + DirectCast(xlWorkSheet.Cells(nStartRow - 1, nStartCol), Excel.Range).Address(False, False) _
                    + ")"
            Next nStartCol
            nStartCol = 4
            r = sheet2.Cells(nStartRow, nStartCol - 1)
            r2 = sheet2.Cells(nStartRow, nStartCol - 2)
            sheet2.Cells(nStartRow, nStartCol) = "=(" & r.Address(False, False) _
                & "+" & r2.Address(False, False) & ")"

            nStartRow = 18
            nStartCol = 4
            r = sheet2.Cells(nStartRow, nStartCol - 1)
            r2 = sheet2.Cells(nStartRow, nStartCol - 2)
            sheet2.Cells(nStartRow, nStartCol) = "=(" & r.Address(False, False) _
                & "+" & r2.Address(False, False) & ")"

            nStartRow = 19
            nStartCol = 4
            r = sheet2.Cells(nStartRow, nStartCol - 1)
            r2 = sheet2.Cells(nStartRow, nStartCol - 2)
            sheet2.Cells(nStartRow, nStartCol) = "=(" & r.Address(False, False) _
                & "+" & r2.Address(False, False) & ")"

            nStartRow = 20
            nStartCol = 4
            r = sheet2.Cells(nStartRow, nStartCol - 1)
            r2 = sheet2.Cells(nStartRow, nStartCol - 2)
            sheet2.Cells(nStartRow, nStartCol) = "=(" & r.Address(False, False) _
                & "+" & r2.Address(False, False) & ")"

            nStartRow = 21
            nStartCol = 4

            For nStartCol = 2 To 3
                ' Row 21 adds rows 17 and 20, skipping 18 and 19.
                sheet2.Cells(nStartRow, nStartCol) = "=(" _
                    + DirectCast(xlWorkSheet.Cells(nStartRow - 4, nStartCol), Excel.Range).Address(False, False) _
                    + "+" + DirectCast(xlWorkSheet.Cells(nStartRow - 1, nStartCol), Excel.Range).Address(False, False) _
                    + ")"
            Next nStartCol
            nStartCol = 4
            r = sheet2.Cells(nStartRow, nStartCol - 1)
            r2 = sheet2.Cells(nStartRow, nStartCol - 2)
            sheet2.Cells(nStartRow, nStartCol) = "=(" & r.Address(False, False) _
                & "+" & r2.Address(False, False) & ")"

            ' Row 22 gets no formula on page 2; the D column sums continue at rows 23 and 24.
            nStartRow = 23
            nStartCol = 4
            r = sheet2.Cells(nStartRow, nStartCol - 1)
            r2 = sheet2.Cells(nStartRow, nStartCol - 2)
            sheet2.Cells(nStartRow, nStartCol) = "=(" & r.Address(False, False) _
                & "+" & r2.Address(False, False) & ")"

            nStartRow = 24
            nStartCol = 4
            r = sheet2.Cells(nStartRow, nStartCol - 1)
            r2 = sheet2.Cells(nStartRow, nStartCol - 2)
            sheet2.Cells(nStartRow, nStartCol) = "=(" & r.Address(False, False) _
                & "+" & r2.Address(False, False) & ")"

        End If
    End Sub


    ''' <summary>
    ''' Releases one COM reference and swallows any error, so a Nothing or already released object
    ''' does not raise an exception.
    ''' </summary>
    Public Shared Sub releaseObject(ByVal obj As Object)
        Try
            ' ReleaseComObject lowers the runtime wrapper's reference count. Excel can only exit
            ' cleanly once the references held here have been released.
            Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            ' obj is passed ByVal, so these assignments clear only the parameter. Callers set
            ' their own fields to Nothing afterwards, as the catch blocks do.
            obj = Nothing

        Catch ex As Exception
            obj = Nothing

        Finally
            obj = Nothing

        End Try
    End Sub

    ''' <summary>
    ''' Adds up NSA spending for the fiscal year of the stored participation month: per local agency
    ''' in a loop, and per state agency when page 3 exists. It writes the eight category amounts and
    ''' their total into row 8 of page 3.
    ''' </summary>
    Private Sub CalculateAddendumValues()
        Dim FiscalYear As FiscalYear
        Dim TotalNsa As Decimal
        Dim StateAdminTotal, StateNutritionEdTotal, StateBreastfeedingTotal, StateClientServicesTotal As Decimal
        Dim AdminTotal, NutritionEdTotal, BreastfeedingTotal, LocalClientServicesTotal As Decimal
        Dim ClientServicesPayments As Decimal

        ' Inside this method the name FiscalYear means the local variable, which is still Nothing
        ' here. In Visual Basic, calling a Shared member through an instance expression does not
        ' evaluate that expression, so this call works and its result fills the variable.
        FiscalYear = FiscalYear.GetFiscalYearByParticipationMonth(m_ParticipationMonth.ID, YearTypeEnum.Federal)

        ' TotalNsa only decides whether D8 gets a value.
        TotalNsa = StateAccountingTransaction.GetSpendingNsaByStateAgency(m_StateAgencyID, FiscalYear.StartDate, FiscalYear.EndDate)

        ' Each local agency costs four or five service calls, and the loop runs even when Sheet3
        ' is Nothing, though the totals are then never written.
        For Each la In LocalAgency.GetLocalAgenciesByStateAgencyID(m_StateAgencyID)
            ' This is reassigned on every pass, not accumulated. It only decides whether the
            ' current agency is counted.
            ClientServicesPayments = StateAccountingTransaction.GetSpendingNsaByLocalAgency(la.ID, FiscalYear.StartDate, FiscalYear.EndDate)
            ' Admin, nutrition education and breastfeeding amounts are added for every local
            ' agency, whatever that agency's overall NSA spending is. The Decimal totals start at
            ' 0.
            AdminTotal += StateAccountingTransaction.GetSpendingNsaAdminByLocalAgency(la.ID, FiscalYear.StartDate, FiscalYear.EndDate)
            NutritionEdTotal += StateAccountingTransaction.GetSpendingNsaNutritionEdByLocalAgency(la.ID, FiscalYear.StartDate, FiscalYear.EndDate)
            BreastfeedingTotal += StateAccountingTransaction.GetSpendingNsaBreastfeedingByLocalAgency(la.ID, FiscalYear.StartDate, FiscalYear.EndDate)
            ' Client services is added as each local agency's dollar amount. Agencies with
            ' zero or negative NSA spending are skipped.
            If ClientServicesPayments > 0 Then
                LocalClientServicesTotal += StateAccountingTransaction.GetSpendingNsaClientServicesByLocalAgency(la.ID, FiscalYear.StartDate, FiscalYear.EndDate)
            End If
        Next

        ' The state-level calls are made only inside this check, so without a third sheet only the
        ' local loop above has run.
        If Not Sheet3 Is Nothing Then
            'Insert totals into first cells (state level expenditures)
            Dim r As Excel.Range

            ' Goes in C8, under heading 01 in row 7. The blue font marks the filled-in amounts
            ' among the gray form text.
            StateAdminTotal = StateAccountingTransaction.GetSpendingNsaAdminByStateAgency(m_StateAgencyID, FiscalYear.StartDate, FiscalYear.EndDate)

            r = Sheet3.Range("C8")
            r.Value = StateAdminTotal
            r.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            r.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            r.Font.Name = "Arial"
            r.Font.Size = 6
            r.Font.Color = Color.Blue

            ' The state client services dollar amount is used when TotalNsa is positive. When
            ' TotalNsa is zero or negative the cell gets 0.
            If TotalNsa > 0 Then StateClientServicesTotal = StateAccountingTransaction.GetSpendingNsaClientServicesByStateAgency(m_StateAgencyID, FiscalYear.StartDate, FiscalYear.EndDate) Else StateClientServicesTotal = 0
            r = Sheet3.Range("D8")
            r.Value = StateClientServicesTotal
            r.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            r.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            r.Font.Name = "Arial"
            r.Font.Size = 6
            r.Font.Color = Color.Blue
            StateNutritionEdTotal = StateAccountingTransaction.GetSpendingNsaNutritionEdByStateAgency(m_StateAgencyID, FiscalYear.StartDate, FiscalYear.EndDate)

            r = Sheet3.Range("E8")
            r.Value = StateNutritionEdTotal
            r.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            r.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            r.Font.Name = "Arial"
            r.Font.Size = 6
            r.Font.Color = Color.Blue

            StateBreastfeedingTotal = StateAccountingTransaction.GetSpendingNsaBreastfeedingByStateAgency(m_StateAgencyID, FiscalYear.StartDate, FiscalYear.EndDate)

            r = Sheet3.Range("F8")
            r.Value = StateBreastfeedingTotal
            r.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            r.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            r.Font.Name = "Arial"
            r.Font.Size = 6
            r.Font.Color = Color.Blue

            ' G8 to J8 hold the local totals added up in the loop, in the same order as the state
            ' columns: admin, client services, nutrition education, breastfeeding.
            r = Sheet3.Range("G8")
            r.Value = AdminTotal
            r.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            r.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            r.Font.Name = "Arial"
            r.Font.Size = 6
            r.Font.Color = Color.Blue
            r = Sheet3.Range("H8")
            r.Value = LocalClientServicesTotal
            r.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            r.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            r.Font.Name = "Arial"
            r.Font.Size = 6
            r.Font.Color = Color.Blue

            r = Sheet3.Range("I8")
            r.Value = NutritionEdTotal
            r.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            r.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            r.Font.Name = "Arial"
            r.Font.Size = 6
            r.Font.Color = Color.Blue

            r = Sheet3.Range("J8")
            r.Value = BreastfeedingTotal
            r.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            r.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            r.Font.Name = "Arial"
            r.Font.Size = 6
            r.Font.Color = Color.Blue
            ' For example, state amounts 100, 0, 50 and 25 plus local amounts 200, 300, 40 and 10
            ' give 725.
            r = Sheet3.Range("K8", "L8")

            ' The total adds the eight row 8 values exactly as computed above. The value is
            ' written to both K8 and L8 before
            ' merging, and the merge keeps the top-left cell.
            r.Value = StateAdminTotal + StateClientServicesTotal + StateNutritionEdTotal + StateBreastfeedingTotal + AdminTotal + LocalClientServicesTotal + NutritionEdTotal + BreastfeedingTotal
            r.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            r.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            r.Font.Name = "Arial"
            r.Font.Size = 6
            r.Merge()

        End If
    End Sub

#End Region


End Class

#End Region
