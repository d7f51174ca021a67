' Builds a landscape Letter PDF listing minimum inventory requirements for one peer group as a
' five-column table. The constructor sets the titles and run date and adds the single header row.
' CreatePDF turns each InventorySurveyDetail into a RowData, sorts the rows by category and then
' sub category, and appends five cells per row. After the data, the table is padded with
' AppendMinimumNumberOfRows, added to a new PDFDocumentStream and paginated into it, and that
' stream is returned.
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports System.Collections.Generic
Imports System.Linq
Imports System.Drawing.Printing


Public Class PDFMinimumInventoryDefinition
    Inherits PDFReportTable
    Public Sub New(ByVal PeerGroupName As String)
        ' Five relative column widths, one for each header cell added in AddColumns and in the
        ' same order, so changing the column count means changing both.
        MyBase.New(New Single() {25, 25, 8, 12, 30})
        ReportTitle = $"Minimum Inventory Definition for Peer Group: {PeerGroupName}"
        StateTitle = AppUser.StateAgencyName
        Me.RunDate = TormevoDateTime.Now
        AddColumns()
    End Sub

    Public Overrides Sub AddColumns()
        MyBase.HeaderRows = 1
        ' Every header cell passes the same SmallHeadingFont.Size * 3.75 value and the header
        ' background colour, so the header row stays uniform.
        Me.AddCell(Me.CreateCell("Category", PdfAnchor.MiddleLeft, SmallHeadingFont), , SmallHeadingFont.Size * 3.75, HeaderBackgroundColor)
        Me.AddCell(Me.CreateCell("Sub Category", PdfAnchor.MiddleLeft, SmallHeadingFont), , SmallHeadingFont.Size * 3.75, HeaderBackgroundColor)
        Me.AddCell(Me.CreateCell("Required Minimum Quantity", PdfAnchor.MiddleCenter, SmallHeadingFont), , SmallHeadingFont.Size * 3.75, HeaderBackgroundColor)
        Me.AddCell(Me.CreateCell("Unit", PdfAnchor.MiddleCenter, SmallHeadingFont), , SmallHeadingFont.Size * 3.75, HeaderBackgroundColor)
        Me.AddCell(Me.CreateCell("Variety Requirements", PdfAnchor.MiddleLeft, SmallHeadingFont), , SmallHeadingFont.Size * 3.75, HeaderBackgroundColor)
    End Sub

    Private Class RowData
        Public Property Category As String
        Public Property SubCategory As String
        Public Property Quantity As Integer
        Public Property Unit As String
        Public Property VarietyRequirements As String
    End Class

    Public Overrides Function CreatePDF(Items As IEnumerable) As PDFDocumentStream

        Dim PdfStream As New PDFDocumentStream(PaperKind.Letter, 18, 72, 18, 36) With {.Landscape = True}
        If Items IsNot Nothing Then
            Dim rowList As New List(Of RowData)
            ' Cast throws InvalidCastException if any element is not an InventorySurveyDetail.
            Dim items2 As List(Of InventorySurveyDetail) = Items.Cast(Of InventorySurveyDetail)().ToList()
            For Each i As InventorySurveyDetail In items2
                Dim fsc = FoodSubcategory.GetFoodSubcategory(i.FoodSubCategoryID)
                rowList.Add(New RowData() With {.Category = fsc.FoodCategory.Description, _
                                                .SubCategory = fsc.Description, _
                                                .Quantity = i.MinimumRequiredQty, _
                                                .Unit = i.GetUnitOfMeasureString, _
                                                .VarietyRequirements = i.VarietyComment})
            Next
            ' Sorts by category text, then by sub category text; OrderBy is stable, so two details
            ' with the same pair keep their input order.
            rowList = rowList.OrderBy(Function(i) i.Category).ThenBy(Function(i) i.SubCategory).ToList

            For Each row As RowData In rowList
                Me.AddCell(Me.CreateCell(row.Category, PdfAnchor.TopLeft, DefaultFont), 0)
                Me.AddCell(Me.CreateCell(row.SubCategory, PdfAnchor.TopLeft, DefaultFont), 0)
                Me.AddCell(Me.CreateCell(row.Quantity, , PdfAnchor.TopRight, DefaultFont), 0)
                Me.AddCell(Me.CreateCell(row.Unit, PdfAnchor.TopCenter, DefaultFont), 0)
                Me.AddCell(Me.CreateCell(row.VarietyRequirements, PdfAnchor.TopLeft, DefaultFont), 0)
            Next

        End If
        ' Runs whether or not Items is Nothing, so a report with no items still holds the header
        ' and the rows this call appends.
        Me.AppendMinimumNumberOfRows()
        PdfStream.Add(Me)

        Me.Paginate(PdfStream)

        Return PdfStream
    End Function

End Class
