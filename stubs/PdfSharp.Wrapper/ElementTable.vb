' Stand-in for the PdfSharp.Wrapper flow-document library (not served), written from the project's callers:
' tables of styled columns and rows, whose cells hold text, nested tables, page numbers and check or radio marks.

Namespace PdfSharp.Wrapper

    Public Interface IElementTable
        ReadOnly Property ColumnCount As Integer
        Sub AddColumn(styleID As String)
        Function AddRow(styleID As String) As ElementTableRow
    End Interface

    Public Interface IElementTableRow
        ReadOnly Property CellCount As Integer
        Function AddCell(styleID As String, Optional text As String = Nothing, Optional columnSpan As Integer? = Nothing) As ElementTableCell
        Sub Add(cell As ElementTableCell)
    End Interface

    Public Interface IElementTableCell
        Sub Add(table As IElementTable)
        Sub Add(paragraph As ElementParagraph)
    End Interface

    <Serializable>
    Public Class ElementTable
        Implements IElementTable

        Private ReadOnly m_ColumnStyleIDs As New List(Of String)
        Private ReadOnly m_Rows As New List(Of ElementTableRow)

        Friend Sub New(styleID As String)
            Me.StyleID = styleID
        End Sub

        Friend ReadOnly Property StyleID As String

        Friend ReadOnly Property ColumnStyleIDs As IList(Of String)
            Get
                Return m_ColumnStyleIDs
            End Get
        End Property

        Friend ReadOnly Property Rows As IList(Of ElementTableRow)
            Get
                Return m_Rows
            End Get
        End Property

        Public ReadOnly Property ColumnCount As Integer Implements IElementTable.ColumnCount
            Get
                Return m_ColumnStyleIDs.Count
            End Get
        End Property

        ''' <summary>Adds a column to the right of the others; its style gives its width.</summary>
        Public Sub AddColumn(styleID As String) Implements IElementTable.AddColumn
            m_ColumnStyleIDs.Add(styleID)
        End Sub

        ''' <summary>Adds an empty row below the others and returns it.</summary>
        Public Function AddRow(styleID As String) As ElementTableRow Implements IElementTable.AddRow
            Dim row As New ElementTableRow(styleID)
            m_Rows.Add(row)
            Return row
        End Function
    End Class

    <Serializable>
    Public Class ElementTableRow
        Implements IElementTableRow

        Private ReadOnly m_Cells As New List(Of ElementTableCell)

        Friend Sub New(styleID As String)
            Me.StyleID = styleID
        End Sub

        Friend ReadOnly Property StyleID As String

        Friend ReadOnly Property Cells As IList(Of ElementTableCell)
            Get
                Return m_Cells
            End Get
        End Property

        Public ReadOnly Property CellCount As Integer Implements IElementTableRow.CellCount
            Get
                Return m_Cells.Count
            End Get
        End Property

        ''' <summary>
        ''' Adds a cell to the right of the others, styled by the paragraph style styleID, holding text when
        ''' given and spanning columnSpan columns (one when not given or not positive).
        ''' </summary>
        Public Function AddCell(styleID As String, Optional text As String = Nothing, Optional columnSpan As Integer? = Nothing) As ElementTableCell Implements IElementTableRow.AddCell
            Dim cell As New ElementTableCell(styleID, If(columnSpan > 0, columnSpan.Value, 1))
            If text IsNot Nothing Then cell.Add(New ElementParagraph(styleID, text, False))
            m_Cells.Add(cell)
            Return cell
        End Function

        ''' <summary>Adds a cell made elsewhere; a cell the row already holds keeps its place.</summary>
        Public Sub Add(cell As ElementTableCell) Implements IElementTableRow.Add
            If Not m_Cells.Contains(cell) Then m_Cells.Add(cell)
        End Sub
    End Class

    <Serializable>
    Public Class ElementTableCell
        Implements IElementTableCell

        Private ReadOnly m_Content As New List(Of Object)

        Friend Sub New(styleID As String, columnSpan As Integer)
            Me.StyleID = styleID
            Me.ColumnSpan = columnSpan
        End Sub

        Friend ReadOnly Property StyleID As String
        Friend ReadOnly Property ColumnSpan As Integer

        ''' <summary>Paragraphs, nested tables and marks, in the order they were added.</summary>
        Friend ReadOnly Property Content As IList(Of Object)
            Get
                Return m_Content
            End Get
        End Property

        ''' <summary>Nests a table in the cell, below what the cell already holds.</summary>
        Public Sub Add(table As IElementTable) Implements IElementTableCell.Add
            m_Content.Add(table)
        End Sub

        Public Sub Add(paragraph As ElementParagraph) Implements IElementTableCell.Add
            m_Content.Add(paragraph)
        End Sub

        ''' <summary>Draws a round radio button, filled when selected.</summary>
        Public Sub AddRadioButton(styleID As String, isSelected As Boolean)
            m_Content.Add(New ElementMark(styleID, True, isSelected))
        End Sub

        ''' <summary>Draws a square check box, crossed when selected.</summary>
        Public Sub AddCheckBox(styleID As String, isSelected As Boolean)
            m_Content.Add(New ElementMark(styleID, False, isSelected))
        End Sub
    End Class

    ''' <summary>A line of text in a paragraph style, or the number of the page it is printed on.</summary>
    <Serializable>
    Public Class ElementParagraph
        Friend Sub New(styleID As String, text As String, isPageNumber As Boolean)
            Me.StyleID = styleID
            Me.Text = text
            Me.IsPageNumber = isPageNumber
        End Sub

        Friend ReadOnly Property StyleID As String
        Friend ReadOnly Property Text As String
        Friend ReadOnly Property IsPageNumber As Boolean
    End Class

    ''' <summary>A check box or radio button, drawn with lines in the cell that holds it.</summary>
    <Serializable>
    Friend Class ElementMark
        Friend Sub New(styleID As String, isRadioButton As Boolean, isSelected As Boolean)
            Me.StyleID = styleID
            Me.IsRadioButton = isRadioButton
            Me.IsSelected = isSelected
        End Sub

        Friend ReadOnly Property StyleID As String
        Friend ReadOnly Property IsRadioButton As Boolean
        Friend ReadOnly Property IsSelected As Boolean
    End Class

End Namespace
