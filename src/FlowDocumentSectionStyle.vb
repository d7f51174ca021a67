' Holds the table, row and heading-row styles, plus four left/middle/right style groups that
' CreateSectionStyle fills and the row helpers read by ID.
Imports PdfSharp.Wrapper

Public Class FlowDocumentSectionStyle

#Region " Properties "

    Public Sub New()

    End Sub

    Public Property Table As ElementStyle

    Public Property Row As ElementStyle

    Public Property RowHeading As ElementStyle

    Public Property HeadingAnchor As TertiaryElementStyle

    Public Property ColumnAnchor As TertiaryElementStyle

    Public Property DataAnchor As TertiaryElementStyle

    Public Property SymbolStyle As TertiaryElementStyle

#End Region

End Class
