' Builds a one-column borderless iTextSharp table at full page width, with the front image of a
' check in the first row and the back image in the second. Each image sits in its own cell.
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Public Class PDFRedeemedCheckPreviewTable
	Inherits PdfPTable

#Region "Properties"

	Private mImages As List(Of PDFImage)
	Private ReadOnly Property Images As List(Of PDFImage)
		Get
			' The list is created on first use, so AddImage can run before anything else touches
			' it.
			If mImages Is Nothing Then mImages = New List(Of PDFImage)
			Return mImages
		End Get
	End Property

#End Region

#Region "Constructor"

	Private Sub New()
		MyBase.New(1)
		'Set the padding and borders
		Me.DefaultCell.Border = PdfPCell.NO_BORDER
		Me.DefaultCell.BorderWidth = 0
		Me.WidthPercentage = 100
	End Sub

	Public Sub New(ByVal frontImage As Byte(), ByVal backImage As Byte())
		Me.New()
		AddImage(frontImage)
		AddImage(backImage)
	End Sub

#End Region

#Region "Methods"

	Private Sub AddImage(ByVal content As Byte())
		Images.Add(New PDFImage(content))
		' Passing True to PdfPCell scales the image to fit the cell width, not its natural size.
		Dim cell = New PdfPCell(Images(Images.Count - 1), True)
		Rows.Add(New PdfPRow({cell}))
	End Sub

#End Region

End Class
