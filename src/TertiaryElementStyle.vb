Imports PdfSharp.Wrapper
''' <summary>
''' Groups three element styles for left, middle and right positions.
''' </summary>
Public Class TertiaryElementStyle

#Region "Properties"
	Public Property Left As ElementStyle
	Public Property Middle As ElementStyle
	Public Property Right As ElementStyle
#End Region


End Class
