' Builds a report PDF from a full-width PdfPTable subclass, then adds a header and a footer to
' every page. CreatePDF wraps each PdfPTable item in a centered cell of this table, adds the table
' to a PDFDocumentStream and calls Paginate. Paginate snapshots the rendered bytes, clears the
' stream and imports them again, and OnPageImported adds a header table and a footer table for
' each page. When ReportRDD is blank, the header is a simple two-row title block; otherwise it is
' a three-column grid with dates and the ReportRDD text. The composite format strings below drive
' all header and footer text and can be replaced per instance.
Imports System.IO
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Windows

Public Class PDFReportTable
	Inherits PdfPTable

    ''' <summary>
    ''' Values are in PDF points, where 72 is one inch; MarginBottomDefault sets the height of the
    ''' footer's filler cell.
    ''' </summary>
    Public Const MarginTopDefault As Single = 72
    Public Const MarginBottomDefault As Single = 36

	''' <summary>
	''' The fonts and the color are created on first access and then shared by every instance, so
	''' changing one of them changes every report.
	''' </summary>
	Private Shared mDefaultFont As Font
	Public Shared ReadOnly Property DefaultFont() As Font
		Get
			If mDefaultFont Is Nothing Then
				mDefaultFont = FontFactory.GetFont("Helvetica", 9)
			End If
			Return mDefaultFont
		End Get
	End Property

	Private Shared mHeaderBackgroundColor As BaseColor
	Public Shared ReadOnly Property HeaderBackgroundColor() As BaseColor
		Get
			If mHeaderBackgroundColor Is Nothing Then
				mHeaderBackgroundColor = New BaseColor(240, 240, 240)
			End If
			Return mHeaderBackgroundColor
		End Get
	End Property

	Private Shared mLargeHeadingFont As Font
	Public Shared ReadOnly Property LargeHeadingFont() As Font
		Get
			If mLargeHeadingFont Is Nothing Then
				mLargeHeadingFont = FontFactory.GetFont("Helvetica", 12, Font.BOLD)
			End If
			Return mLargeHeadingFont
		End Get
	End Property
	Private Shared mSmallHeadingFont As Font
	Public Shared ReadOnly Property SmallHeadingFont() As Font
		Get
			If mSmallHeadingFont Is Nothing Then
				mSmallHeadingFont = FontFactory.GetFont("Helvetica", 9, Font.BOLD)
			End If
			Return mSmallHeadingFont
		End Get
	End Property

	''' <summary>
	''' Null or blank values decide which header and footer rows appear and which Empty… format
	''' stands in for a missing date.
	''' </summary>
	Public Property ReportRDD As String
	Public Property ReportTitle() As String
	Public Property StateTitle() As String
	Public Property ReportSubTitle() As String
	Public Property RunDate() As Date?
	Public Property ReplicationDate() As Date?
	Public Property StartDate() As Date?
	Public Property EndDate() As Date?

	Public Property Landscape() As Boolean


	''' <summary>
	''' {0} receives the RunDate value, shown as a zero-padded month, day and four-digit year.
	''' </summary>
	Private mRunDateFormat As String = "Report Date: {0:MM/dd/yyyy}"
	Public Property RunDateFormat() As String
		Get
			Return mRunDateFormat
		End Get
		Set
			mRunDateFormat = Value
		End Set
	End Property

	''' <summary>
	''' The Empty… variants are used as literal text when the matching date is Nothing, so they must
	''' not contain placeholders.
	''' </summary>
	Private mEmptyRunDateFormat As String = "Report Date:"
	Public Property EmptyRunDateFormat() As String
		Get
			Return mEmptyRunDateFormat
		End Get
		Set
			mEmptyRunDateFormat = Value
		End Set
	End Property

	Private mDataUpdatedFormat As String = "Data Updated: {0:MM/dd/yyyy}"
	Public Property DataUpdatedFormat() As String
		Get
			Return mDataUpdatedFormat
		End Get
		Set
			mDataUpdatedFormat = Value
		End Set
	End Property

	Private mEmptyDataUpdatedFormat As String = "Data Updated: "
	Public Property EmptyDataUpdatedFormat() As String
		Get
			Return mEmptyDataUpdatedFormat
		End Get
		Set
			mEmptyDataUpdatedFormat = Value
		End Set
	End Property

	''' <summary>
	''' {0} is StartDate and {1} is EndDate; it is used only when both have values.
	''' </summary>
	Private mDateRangeFormat As String = "Date Range: {0:MM/dd/yyyy} - {1:MM/dd/yyyy}"
	Public Property DateRangeFormat() As String
		Get
			Return mDateRangeFormat
		End Get
		Set
			mDateRangeFormat = Value
		End Set
	End Property

	Private mStartDateRangeFormat As String = "Dates Starting Or After: {0:MM/dd/yyyy}"
	Public Property StartDateRangeFormat() As String
		Get
			Return mStartDateRangeFormat
		End Get
		Set
			mStartDateRangeFormat = Value
		End Set
	End Property

	Private mEndDateRangeFormat As String = "Dates Ending Or Before: {0:MM/dd/yyyy}"
	Public Property EndDateRangeFormat() As String
		Get
			Return mEndDateRangeFormat
		End Get
		Set
			mEndDateRangeFormat = Value
		End Set
	End Property

	Private mRDDFormat As String = "RDD: {0}"
	Public Property RDDFormat() As String
		Get
			Return mRDDFormat
		End Get
		Set
			mRDDFormat = Value
		End Set
	End Property


	''' <summary>
	''' hh:mm:ss tt prints a 12-hour time with an AM/PM marker.
	''' </summary>
	Private mRunDateTimeFormat As String = "Run Date/Time: {0:MM/dd/yyyy hh:mm:ss tt}"
	Public Property RunDateTimeFormat() As String
		Get
			Return mRunDateTimeFormat
		End Get
		Set
			mRunDateTimeFormat = Value
		End Set
	End Property


	''' <summary>
	''' {0} is the pageIndex and {1} is the pageCount exactly as PDFDocumentStream passes them to
	''' the page callback.
	''' </summary>
	Private mPaginatorFormat As String = "Page {0} of {1}"
	Public Property PaginatorFormat() As String
		Get
			Return mPaginatorFormat
		End Get
		Set
			mPaginatorFormat = Value
		End Set
	End Property


	''' <summary>
	''' WidthPercentage 100 makes the table span the full width between the page margins.
	''' </summary>
	Public Sub New(numColumns As Integer)
		MyBase.New(numColumns)
		WidthPercentage = 100.0F
	End Sub
	Public Sub New(RelativeWidths() As Single)
		MyBase.New(RelativeWidths)
		WidthPercentage = 100.0F
	End Sub
	''' <summary>
	''' ReportID is stored in ReportRDD, which decides the header layout through
	''' UsePrintDocumentHeaderTable.
	''' </summary>
	Public Sub New(numColumns As Integer, ReportID As String, ReportTitle As String, StateTitle As String, ReportSubTitle As String, RunDate As Nullable(Of DateTime), ReplicationDate As Nullable(Of DateTime), StartDate As Nullable(Of DateTime), EndDate As Nullable(Of DateTime))
		Me.New(numColumns)
		Me.ReportRDD = ReportID
		Me.ReportTitle = ReportTitle
		Me.StateTitle = StateTitle
		Me.ReportSubTitle = ReportSubTitle
		Me.RunDate = RunDate
		Me.ReplicationDate = ReplicationDate
		Me.StartDate = StartDate
		Me.EndDate = EndDate
	End Sub
	Public Sub New(RelativeWidths() As Single, ReportID As String, ReportTitle As String, StateTitle As String, ReportSubTitle As String, RunDate As Nullable(Of DateTime), ReplicationDate As Nullable(Of DateTime), StartDate As Nullable(Of DateTime), EndDate As Nullable(Of DateTime))
		Me.New(RelativeWidths)
		Me.ReportRDD = ReportID
		Me.ReportTitle = ReportTitle
		Me.StateTitle = StateTitle
		Me.ReportSubTitle = ReportSubTitle
		Me.RunDate = RunDate
		Me.ReplicationDate = ReplicationDate
		Me.StartDate = StartDate
		Me.EndDate = EndDate
	End Sub

	''' <summary>
	''' The base version only sets HeaderRows to 0, so no rows of this table repeat at the top of
	''' continued pages.
	''' </summary>
	Public Overridable Sub AddColumns()
		HeaderRows = 0
	End Sub

	''' <summary>
	''' Only items that are PdfPTable instances become cells; other items are skipped, and a null
	''' Items adds nothing. The table must be added to Pdf before Paginate runs, because Paginate
	''' re-imports only what has already been rendered.
	''' </summary>
	Public Overridable Function CreatePDF(Items As IEnumerable) As PDFDocumentStream
		Dim Pdf As New PDFDocumentStream()
		Pdf.Landscape = Landscape
        If Items IsNot Nothing Then
            For Each item In Items
                If TypeOf (item) Is PdfPTable Then
                    Dim Cell = PDFExtensions.CreateCell(CType(Me, PdfPTable), CType(item, PdfPTable), PdfAnchor.MiddleCenter)
                    MyBase.AddCell(Cell)
                End If
            Next
        End If

        Pdf.Add(Me)

        Me.Paginate(Pdf)

        Return Pdf
    End Function


    Protected Overridable Function HasPrintDocumentHeaderData() As Boolean
        Return Not String.IsNullOrWhiteSpace(ReportTitle) OrElse Not String.IsNullOrWhiteSpace(StateTitle)
    End Function
    ''' <summary>
    ''' Builds a one-column table with the report title above the state title; both page-size
    ''' branches give the same 90 width.
    ''' </summary>
    Protected Overridable Function GetPrintDocumentHeaderTable(pdf As PDFDocumentStream, pageIndex As Integer, pageCount As Integer) As PdfPTable
        If HasPrintDocumentHeaderData() Then
            Dim PageSize = pdf.GetPageSize()
            Dim Table = If(PageSize.Width > PageSize.Height, New PdfPTable(New Single() {90}), New PdfPTable(New Single() {90}))
            PDFExtensions.AddCell(Table, PDFExtensions.CreateCell(Table, ReportTitle, PdfAnchor.MiddleCenter, LargeHeadingFont), 0, Nothing, Nothing)
            PDFExtensions.AddCell(Table, PDFExtensions.CreateCell(Table, StateTitle, PdfAnchor.MiddleCenter, LargeHeadingFont), 0, Nothing, Nothing)
            Return Table
        End If
        Return Nothing
    End Function


	Protected Overridable Function HasReportDocumentHeaderData() As Boolean
		Return Not String.IsNullOrWhiteSpace(ReportTitle) OrElse Not String.IsNullOrWhiteSpace(StateTitle) OrElse RunDate IsNot Nothing OrElse ReplicationDate IsNot Nothing OrElse StartDate IsNot Nothing OrElse EndDate IsNot Nothing OrElse Not String.IsNullOrWhiteSpace(ReportRDD)
	End Function
	''' <summary>
	''' Builds a three-column grid filled row by row: blank, title, run date; blank, state title,
	''' data updated; blank, range or subtitle, ReportRDD. Landscape pages widen the middle column
	''' (20/60/20 against 25/50/25). Every row must get exactly three cells, or later cells shift
	''' into the wrong columns.
	''' </summary>
	Protected Overridable Function GetReportDocumentHeaderTable(pdf As PDFDocumentStream, pageIndex As Integer, pageCount As Integer) As PdfPTable
		If HasReportDocumentHeaderData() Then
            Dim PageSize = pdf.GetPageSize()
            Dim Table = If(PageSize.Width > PageSize.Height, New PdfPTable(New Single() {20, 60, 20}), New PdfPTable(New Single() {25, 50, 25}))
            Table.WidthPercentage = 100.0F
            PDFExtensions.AddCell(Table, PDFExtensions.CreateCell(Table, String.Empty, PdfAnchor.TopLeft, Nothing), 0, Nothing, Nothing)
            PDFExtensions.AddCell(Table, PDFExtensions.CreateCell(Table, ReportTitle, PdfAnchor.MiddleCenter, LargeHeadingFont), 0, Nothing, Nothing)
            If RunDate.HasValue Then
                PDFExtensions.AddCell(Table, PDFExtensions.CreateCell(Table, String.Format(RunDateFormat, RunDate.Value), PdfAnchor.MiddleRight, DefaultFont), 0, Nothing, Nothing)
            Else
                PDFExtensions.AddCell(Table, PDFExtensions.CreateCell(Table, EmptyRunDateFormat, PdfAnchor.MiddleRight, DefaultFont), 0, Nothing, Nothing)
            End If
            PDFExtensions.AddCell(Table, PDFExtensions.CreateCell(Table, String.Empty, PdfAnchor.TopLeft, Nothing), 0, Nothing, Nothing)
            PDFExtensions.AddCell(Table, PDFExtensions.CreateCell(Table, StateTitle, PdfAnchor.MiddleCenter, LargeHeadingFont), 0, Nothing, Nothing)
            If ReplicationDate.HasValue Then
                PDFExtensions.AddCell(Table, PDFExtensions.CreateCell(Table, String.Format(DataUpdatedFormat, ReplicationDate.Value), PdfAnchor.MiddleRight, DefaultFont), 0, Nothing, Nothing)
            Else
                PDFExtensions.AddCell(Table, PDFExtensions.CreateCell(Table, EmptyDataUpdatedFormat, PdfAnchor.MiddleRight, DefaultFont), 0, Nothing, Nothing)
            End If

            PDFExtensions.AddCell(Table, PDFExtensions.CreateCell(Table, String.Empty, PdfAnchor.TopLeft, Nothing), 0, Nothing, Nothing)
            ' Dates take priority over the subtitle. With only StartDate set, StartDateRangeFormat
            ' is used and ReportSubTitle is ignored; the subtitle appears only when neither date
            ' is set.
            If StartDate.HasValue OrElse EndDate.HasValue Then
                If StartDate.HasValue AndAlso EndDate.HasValue Then
                    Dim Title = String.Format(DateRangeFormat, StartDate.Value, EndDate.Value)
                    PDFExtensions.AddCell(Table, PDFExtensions.CreateCell(Table, Title, PdfAnchor.MiddleCenter, LargeHeadingFont), 0, Nothing, Nothing)
                ElseIf StartDate.HasValue Then
                    Dim Title = String.Format(StartDateRangeFormat, StartDate.Value)
                    PDFExtensions.AddCell(Table, PDFExtensions.CreateCell(Table, Title, PdfAnchor.MiddleCenter, LargeHeadingFont), 0, Nothing, Nothing)
                ElseIf EndDate.HasValue Then
                    Dim Title = String.Format(EndDateRangeFormat, EndDate.Value)
                    PDFExtensions.AddCell(Table, PDFExtensions.CreateCell(Table, Title, PdfAnchor.MiddleCenter, LargeHeadingFont), 0, Nothing, Nothing)
                End If
			ElseIf Not String.IsNullOrWhiteSpace(ReportSubTitle) Then
				PDFExtensions.AddCell(Table, PDFExtensions.CreateCell(Table, ReportSubTitle, PdfAnchor.MiddleCenter, LargeHeadingFont), 0, Nothing, Nothing)
			Else
				PDFExtensions.AddCell(Table, PDFExtensions.CreateCell(Table, String.Empty, PdfAnchor.MiddleCenter, LargeHeadingFont), 0, Nothing, Nothing)
			End If
			If Not String.IsNullOrWhiteSpace(ReportRDD) Then
				PDFExtensions.AddCell(Table, PDFExtensions.CreateCell(Table, String.Format(RDDFormat, ReportRDD), PdfAnchor.MiddleRight, DefaultFont), 0, Nothing, Nothing)
			Else
				PDFExtensions.AddCell(Table, PDFExtensions.CreateCell(Table, String.Empty, PdfAnchor.MiddleRight, DefaultFont), 0, Nothing, Nothing)
			End If
			Return Table
		End If
		Return Nothing
	End Function


	''' <summary>
	''' With the base implementations, the report header is used only when ReportRDD is non-blank,
	''' so HasReportDocumentHeaderData is always true when GetReportDocumentHeaderTable is reached.
	''' </summary>
	Protected Overridable Function UsePrintDocumentHeaderTable() As Boolean
		Return String.IsNullOrWhiteSpace(ReportRDD)
	End Function
    Protected Overridable Function GetHeaderTable(pdf As PDFDocumentStream, pageIndex As Integer, pageCount As Integer) As PdfPTable
        If UsePrintDocumentHeaderTable() Then
            Return GetPrintDocumentHeaderTable(pdf, pageIndex, pageCount)
        Else
            Return GetReportDocumentHeaderTable(pdf, pageIndex, pageCount)
        End If
    End Function

	''' <summary>
	''' A footer appears only when RunDate is set, so under this base check the empty-date branch in
	''' GetFooterTable is never taken.
	''' </summary>
	Protected Overridable Function HasFooterTableData() As Boolean
		Return RunDate IsNot Nothing
	End Function
    Protected Overridable Function GetFooterTable(pdf As PDFDocumentStream, pageIndex As Integer, pageCount As Integer) As PdfPTable
        If HasFooterTableData() Then
            ' A two-column spacer row comes first, followed by the run time on the left and the
            ' page counter on the right. The spacer's height is VerticalPosition less the 36-point
            ' bottom margin, truncated by CInt. For example, 500.4 gives 464.4 and then 464, which
            ' pushes the text row down the page.
            Dim Table As New PdfPTable(New Single() {50, 50})
            Table.WidthPercentage = 100.0F
            Dim FillerCell = PDFExtensions.CreateCell(Table, String.Empty, PdfAnchor.TopLeft, Nothing)
            FillerCell.Colspan = 2
            PDFExtensions.AddCell(Table, FillerCell, New Integer?(0), New Single?(CInt(pdf.VerticalPosition - PDFReportTable.MarginBottomDefault)), Nothing)
            If RunDate.HasValue Then
                PDFExtensions.AddCell(Table, PDFExtensions.CreateCell(Table, String.Format(RunDateTimeFormat, RunDate.Value), PdfAnchor.MiddleLeft, DefaultFont), 0, Nothing, Nothing)
            Else
                PDFExtensions.AddCell(Table, PDFExtensions.CreateCell(Table, String.Empty, PdfAnchor.MiddleLeft, DefaultFont), 0, Nothing, Nothing)
            End If
            PDFExtensions.AddCell(Table, PDFExtensions.CreateCell(Table, String.Format(PaginatorFormat, pageIndex, pageCount), PdfAnchor.MiddleRight, DefaultFont), 0, Nothing, Nothing)
            Return Table
        End If
        Return Nothing
    End Function

	''' <summary>
	''' Paginate must copy the bytes out before SetLength(0) clears the stream, or the content is
	''' lost. It then sets an 18-point margin and re-imports the snapshot through AddPDF, which
	''' calls OnPageImported for each imported page.
	''' </summary>
	Public Overridable Sub Paginate(Pdf As PDFDocumentStream)
		Using ms As New MemoryStream
            Pdf.WriteTo(ms)
            Pdf.SetLength(0)
            Pdf.Margin = New Thickness(18.0)
            Pdf.AddPDF(ms, New PDFDocumentStream.PageImported(AddressOf OnPageImported))
        End Using
    End Sub

    ''' <summary>
    ''' Adds the header before the footer, so the footer's filler height is measured below the
    ''' header.
    ''' </summary>
    Protected Overridable Sub OnPageImported(pdf As PDFDocumentStream, pageIndex As Integer, pageCount As Integer)

        Dim HeaderTable = GetHeaderTable(pdf, pageIndex, pageCount)
        If HeaderTable IsNot Nothing Then
            pdf.Add(HeaderTable)
        End If
        Dim FooterTable = GetFooterTable(pdf, pageIndex, pageCount)
        If FooterTable IsNot Nothing Then
            pdf.Add(FooterTable)
        End If
    End Sub
End Class
