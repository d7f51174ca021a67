' Builds a landscape Letter PDF listing the UPCs on one peer group's price survey as a six-column
' table. The constructor fills in the titles and the header row. CreatePDF orders the
' PriceSurveyUpc items by category, sub category and UPC code, and writes six cells per item,
' choosing the unit from one of two UPC fields. As in the inventory definition report, the rows
' are then padded, and the table is added to the stream and paginated.
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports System.Collections.Generic
Imports System.Linq
Imports System.Drawing.Printing

Public Class PDFPriceSurveyDefinition
    Inherits PDFReportTable

    Public Sub New(ByVal PeerGroupName As String)
        ' Six relative widths, matching the six header cells added in AddColumns.
        MyBase.New(New Single() {25, 25, 13, 25, 8, 8})
        ReportTitle = $"Price Survey Definition for Peer Group: {PeerGroupName}"
        StateTitle = AppUser.StateAgencyName
        Me.RunDate = TormevoDateTime.Now
        AddColumns()
    End Sub
    Public Overrides Sub AddColumns()
        MyBase.HeaderRows = 1
        Me.AddCell(Me.CreateCell("Category", PdfAnchor.MiddleLeft, SmallHeadingFont), , SmallHeadingFont.Size * 2.75, HeaderBackgroundColor)
        Me.AddCell(Me.CreateCell("Sub Category", PdfAnchor.MiddleLeft, SmallHeadingFont), , SmallHeadingFont.Size * 2.75, HeaderBackgroundColor)
        Me.AddCell(Me.CreateCell("UPC", PdfAnchor.MiddleLeft, SmallHeadingFont), , SmallHeadingFont.Size * 2.75, HeaderBackgroundColor)
        Me.AddCell(Me.CreateCell("Product Description", PdfAnchor.MiddleLeft, SmallHeadingFont), , SmallHeadingFont.Size * 2.75, HeaderBackgroundColor)
        Me.AddCell(Me.CreateCell("Required", PdfAnchor.MiddleCenter, SmallHeadingFont), , SmallHeadingFont.Size * 2.75, HeaderBackgroundColor)
        Me.AddCell(Me.CreateCell("Unit", PdfAnchor.MiddleCenter, SmallHeadingFont), , SmallHeadingFont.Size * 2.75, HeaderBackgroundColor)
    End Sub
    Public Overrides Function CreatePDF(Items As IEnumerable) As PDFDocumentStream

        Dim PdfStream As New PDFDocumentStream(PaperKind.Letter, 18, 72, 18, 36) With {.Landscape = True}

        If Items IsNot Nothing Then
            Dim items2 As List(Of PriceSurveyUpc) = Items.Cast(Of PriceSurveyUpc)().ToList()
            ' Sorts on the descriptions reached through each UPC's subcategory and category, with
            ' the UPC code breaking ties inside a sub category.
            Dim orderedList = (From p In items2 Order By p.UPC.FoodSubcategory.FoodCategory.Description, p.UPC.FoodSubcategory.Description, p.UPC.Code).ToList

            For Each p As PriceSurveyUpc In orderedList
                Dim Unit As String = p.UPC.UPCPackageTypeUnitofMeasure
                ' Falls back to the package unit of measure only when the package type unit is
                ' empty, so the Unit column shows the package type unit whenever one is set.
                If Unit.IsEmpty Then Unit = p.UPC.UPCPackageUnitOfMeasure
                Me.AddCell(Me.CreateCell(p.UPC.FoodSubcategory.FoodCategory.Description, PdfAnchor.TopLeft, DefaultFont), 0)
                Me.AddCell(Me.CreateCell(p.UPC.FoodSubcategory.Description, PdfAnchor.TopLeft, DefaultFont), 0)
                Me.AddCell(Me.CreateCell(p.UPC.Code, PdfAnchor.TopLeft, DefaultFont), 0)
                Me.AddCell(Me.CreateCell(p.UPC.Description, PdfAnchor.TopLeft, DefaultFont), 0)
                ' Prints the boolean flag as Yes or No.
                Me.AddCell(Me.CreateCell(If(p.IsRequiredOnPriceSurvey, "Yes", "No"), PdfAnchor.TopCenter, DefaultFont), 0)
                Me.AddCell(Me.CreateCell(Unit, PdfAnchor.TopCenter, DefaultFont), 0)
            Next

        End If

        Me.AppendMinimumNumberOfRows()
        PdfStream.Add(Me)

        Me.Paginate(PdfStream)

        Return PdfStream
    End Function

End Class
