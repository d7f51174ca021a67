' Renders a list of FoodInstrumentOverpayment records as a five-column PDF table with a bold
' header row, one row per record and a closing totals row. The private constructor sets the fonts
' and adds the header. The public constructor chains to it, then calls AddRow for each record.
' Each call adds to the paid, price survey and over-price-survey sums that the last row prints.
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports System.Collections.Generic
Imports System.Linq
Imports System.Drawing.Printing

Public Class PDFPriceSurveyOverpaymentTable
    Inherits iTextSharp.text.pdf.PdfPTable

    Private Property ColumnFont As Font
    Private Property CellFont As Font

    Private Property TotalPaidAmount As Decimal
    Private Property TotalPeerGroupMaxAmount As Decimal
    Private Property TotalPriceSurveyAmount As Decimal
    Private Property TotalOverPaidAmount As Decimal

    Private Sub New()
        ' Five columns, matching the five cells built in both AddColumns and AddRow.
        MyBase.New(5)
        Me.SetDefaults()
        ColumnFont = Me.CreateFont("Helvetica", 8, PdfFontStyle.Bold)
        CellFont = Me.CreateFont("Helvetica", 8, PdfFontStyle.Normal)
        TotalPaidAmount = 0.0D
        TotalOverPaidAmount = 0.0D
        AddColumns()
    End Sub
    Public Sub New(ByVal Items As List(Of FoodInstrumentOverpayment))
        Me.New()

        ' With Items Nothing the table holds only the header, while an empty list still gets a
        ' totals row showing zero amounts.
        If Items IsNot Nothing Then
            For Each i As FoodInstrumentOverpayment In Items
                AddRow(i.SerialNumber, i.PaidDate, i.PaidAmount, i.PresentmentAmount, i.PeerGroupMaxAmount, i.PriceSurveyAmount, i.AmountOverPS)
            Next
            ' Passes False so the totals row does not add itself to the sums; for example, records
            ' paid 10.00 and 12.50 give a totals Amount Paid of 22.50.
            AddRow("Totals", Nothing, TotalPaidAmount, Nothing, Nothing, TotalPriceSurveyAmount, TotalOverPaidAmount, False)
        End If

    End Sub

    Private Sub AddColumns()
        Dim Cells As New List(Of PdfPCell)

        Cells.Add(Me.CreateCell("Serial #", PdfAnchor.BottomLeft, ColumnFont))
        Cells.Add(Me.CreateCell("FI Vendor Redemption Date", PdfAnchor.BottomCenter, ColumnFont))
        Cells.Add(Me.CreateCell("Amount Paid", PdfAnchor.BottomRight, ColumnFont))
        Cells.Add(Me.CreateCell("Price Survey", PdfAnchor.BottomRight, ColumnFont))
        Cells.Add(Me.CreateCell("Amount Over Price Survey", PdfAnchor.BottomRight, ColumnFont))
        Me.Rows.Add(New PdfPRow(Cells.ToArray))

    End Sub

    Private Sub AddRow(ByVal SerialNumber As String, ByVal PaidDate As Date?, ByVal PaidAmount As Decimal?, ByVal PresentmentAmount As Decimal?, ByVal PeerGroupMaxAmount As Decimal?, ByVal PriceSurveyAmount As Decimal?, ByVal AmountOverPS As Decimal?, Optional ByVal bUpdateTotals As Boolean = True)
        Dim Cells As New List(Of PdfPCell)

        Cells.Add(Me.CreateCell(SerialNumber, PdfAnchor.TopLeft, CellFont))
        Cells.Add(Me.CreateCell(PaidDate, "MM/dd/yyyy", PdfAnchor.TopCenter, CellFont))
        Cells.Add(Me.CreateCell(PaidAmount, "C", PdfAnchor.TopRight, CellFont))
        Cells.Add(Me.CreateCell(PriceSurveyAmount, "C", PdfAnchor.TopRight, CellFont))
        Cells.Add(Me.CreateCell(AmountOverPS, "C", PdfAnchor.TopRight, CellFont))

        Me.Rows.Add(New PdfPRow(Cells.ToArray))

        If bUpdateTotals Then
            ' GetValueOrDefault treats a missing amount as zero, so a Nothing value leaves the
            ' totals unchanged instead of failing.
            TotalPaidAmount += PaidAmount.GetValueOrDefault()
            TotalPriceSurveyAmount += PriceSurveyAmount.GetValueOrDefault()
            TotalOverPaidAmount += AmountOverPS.GetValueOrDefault()
        End If

    End Sub
End Class
