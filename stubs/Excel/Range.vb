' Stand-in for Microsoft Excel (Office interop), a host program that is not here: ranges of cells with their values,
' formulas and formats (number format, alignment, font, fill, borders, style), and the Font, Interior, Borders and
' Border views onto them. Written from the project's callers.

Namespace Microsoft.Office.Interop.Excel

  ''' <summary>
  ''' A rectangle of cells on one sheet. Reading a property gives the top-left cell's; setting it sets every cell.
  ''' For Each gives the single cells, row by row.
  ''' </summary>
  Public Class Range
    Implements IEnumerable

    Friend ReadOnly Sheet As Worksheet
    Friend ReadOnly Row1, Column1, Row2, Column2 As Integer
    Private ReadOnly m_CountRows As Boolean

    Friend Sub New(sheet As Worksheet, row1 As Integer, column1 As Integer, row2 As Integer, column2 As Integer, Optional countRows As Boolean = False)
      Me.Sheet = sheet
      Me.Row1 = row1
      Me.Column1 = column1
      Me.Row2 = row2
      Me.Column2 = column2
      m_CountRows = countRows
    End Sub

    ''' <summary>
    ''' The cell at RowIndex, ColumnIndex counted from this range's top-left cell (1, 1). Setting it sets that
    ''' cell's value.
    ''' </summary>
    Default Public Property Item(RowIndex As Object, ColumnIndex As Object) As Object
      Get
        Dim row = Row1 + CInt(RowIndex) - 1, column = Column1 + CInt(ColumnIndex) - 1
        Return New Range(Sheet, row, column, row, column)
      End Get
      Set(value As Object)
        Sheet.SetValue(Row1 + CInt(RowIndex) - 1, Column1 + CInt(ColumnIndex) - 1, value, True)
      End Set
    End Property

    ''' <summary>
    ''' One cell gives its value (a formula's result); more cells give a 1-based two-dimensional array. Setting a
    ''' two-dimensional array fills the cells from it (#N/A where it runs short); anything else goes to every cell.
    ''' </summary>
    Public Property Value As Object
      Get
        Return Values(False)
      End Get
      Set(value As Object)
        If TypeOf value Is Range Then value = DirectCast(value, Range).Value
        Dim grid = TryCast(value, Array)
        For row = Row1 To Row2
          For column = Column1 To Column2
            If grid IsNot Nothing AndAlso grid.Rank = 2 Then
              Dim i = grid.GetLowerBound(0) + row - Row1, j = grid.GetLowerBound(1) + column - Column1
              Sheet.SetValue(row, column, If(i <= grid.GetUpperBound(0) AndAlso j <= grid.GetUpperBound(1), grid.GetValue(i, j), "#N/A"), True)
            Else
              Sheet.SetValue(row, column, value, True)
            End If
          Next
        Next
      End Set
    End Property

    ''' <summary>
    ''' As Value, but dates come as their serial number (Double).
    ''' </summary>
    Public ReadOnly Property Value2 As Object
      Get
        Return Values(True)
      End Get
    End Property

    Private Function Values(serialDates As Boolean) As Object
      If Row1 = Row2 AndAlso Column1 = Column2 Then Return CellValue(Row1, Column1, serialDates)
      Dim grid = Array.CreateInstance(GetType(Object), {Row2 - Row1 + 1, Column2 - Column1 + 1}, {1, 1})
      For row = Row1 To Row2
        For column = Column1 To Column2
          grid.SetValue(CellValue(row, column, serialDates), row - Row1 + 1, column - Column1 + 1)
        Next
      Next
      Return grid
    End Function

    Private Function CellValue(row As Integer, column As Integer, serialDates As Boolean) As Object
      Dim result = Sheet.CellValue(row, column)
      If serialDates AndAlso TypeOf result Is Date Then Return CDate(result).ToOADate()
      Return result
    End Function

    ''' <summary>
    ''' The top-left cell's value as text ("" when empty).
    ''' </summary>
    Public ReadOnly Property Text As Object
      Get
        Return Convert.ToString(Sheet.CellValue(Row1, Column1))
      End Get
    End Property

    ''' <summary>
    ''' Sets the cells as Value does. The callers pass constants only, so R1C1 references in a formula are not
    ''' translated.
    ''' </summary>
    Public WriteOnly Property FormulaR1C1 As Object
      Set(value As Object)
        Me.Value = value
      End Set
    End Property

    Public Property NumberFormat As Object
      Get
        Return GetProp("NumberFormat")
      End Get
      Set(value As Object)
        SetProp("NumberFormat", value)
      End Set
    End Property

    ''' <summary>
    ''' The stand-in has one locale, so this is the same format as NumberFormat.
    ''' </summary>
    Public Property NumberFormatLocal As Object
      Get
        Return NumberFormat
      End Get
      Set(value As Object)
        NumberFormat = value
      End Set
    End Property

    Public Property HorizontalAlignment As Object
      Get
        Return GetProp("HorizontalAlignment")
      End Get
      Set(value As Object)
        SetProp("HorizontalAlignment", value)
      End Set
    End Property

    Public Property VerticalAlignment As Object
      Get
        Return GetProp("VerticalAlignment")
      End Get
      Set(value As Object)
        SetProp("VerticalAlignment", value)
      End Set
    End Property

    Public Property WrapText As Object
      Get
        Return GetProp("WrapText")
      End Get
      Set(value As Object)
        SetProp("WrapText", value)
      End Set
    End Property

    ''' <summary>
    ''' Setting a Style (or a style's name) copies its formats onto the cells and records its name.
    ''' </summary>
    Public Property Style As Object
      Get
        Return Sheet.Workbook.Styles.Find(Convert.ToString(GetProp("Style")))
      End Get
      Set(value As Object)
        Dim applied = If(TryCast(value, Style), Sheet.Workbook.Styles.Find(Convert.ToString(value)))
        For Each prop In applied.Props
          SetProp(prop.Key, prop.Value)
        Next
        SetProp("Style", applied.Name)
      End Set
    End Property

    Public Property RowHeight As Object
      Get
        Return Sheet.RowHeight(Row1)
      End Get
      Set(value As Object)
        For row = Row1 To Row2
          Sheet.RowHeight(row) = value
        Next
      End Set
    End Property

    Public Property ColumnWidth As Object
      Get
        Return Sheet.ColumnWidth(Column1)
      End Get
      Set(value As Object)
        For column = Column1 To Column2
          Sheet.ColumnWidth(column) = value
        Next
      End Set
    End Property

    Public ReadOnly Property Font As Font
      Get
        Return New Font(AddressOf GetProp, AddressOf SetProp)
      End Get
    End Property

    Public ReadOnly Property Interior As Interior
      Get
        Return New Interior(AddressOf GetProp, AddressOf SetProp)
      End Get
    End Property

    Public ReadOnly Property Borders As Borders
      Get
        Return New Borders(Me)
      End Get
    End Property

    ''' <summary>
    ''' Merges the cells into one; only the top-left value is kept.
    ''' </summary>
    Public Sub Merge()
      For row = Row1 To Row2
        For column = Column1 To Column2
          If row <> Row1 OrElse column <> Column1 Then Sheet.SetValue(row, column, Nothing, False)
        Next
      Next
      Sheet.AddMerge(Me)
    End Sub

    ''' <summary>
    ''' The A1 address, "$B$11" by default, "B11" with both flags False, "B11:M11" for more cells.
    ''' </summary>
    Public ReadOnly Property Address(Optional RowAbsolute As Boolean = True, Optional ColumnAbsolute As Boolean = True) As String
      Get
        Dim topLeft = CellAddress(Row1, Column1, RowAbsolute, ColumnAbsolute)
        If Row1 = Row2 AndAlso Column1 = Column2 Then Return topLeft
        Return topLeft & ":" & CellAddress(Row2, Column2, RowAbsolute, ColumnAbsolute)
      End Get
    End Property

    Private Shared Function CellAddress(row As Integer, column As Integer, rowAbsolute As Boolean, columnAbsolute As Boolean) As String
      Return If(columnAbsolute, "$", "") & Worksheet.ColumnLetters(column) & If(rowAbsolute, "$", "") & row.ToString()
    End Function

    Public ReadOnly Property EntireColumn As Range
      Get
        Return New Range(Sheet, 1, Column1, Worksheet.MaxRows, Column2)
      End Get
    End Property

    ''' <summary>
    ''' The same cells counted by rows: Rows.Count is the number of rows.
    ''' </summary>
    Public ReadOnly Property Rows As Range
      Get
        Return New Range(Sheet, Row1, Column1, Row2, Column2, True)
      End Get
    End Property

    Public ReadOnly Property Count As Integer
      Get
        If m_CountRows Then Return Row2 - Row1 + 1
        Return CInt(Math.Min(Integer.MaxValue, CLng(Row2 - Row1 + 1) * (Column2 - Column1 + 1)))
      End Get
    End Property

    ''' <summary>
    ''' Sets each column's width to its longest text line among the range's cells; merged cells are left out, and a
    ''' column without text keeps its width.
    ''' </summary>
    Public Sub AutoFit()
      Dim widths = Sheet.StoredCells(Row1, Column1, Row2, Column2).
        Where(Function(c) Not Sheet.IsMerged(c.Item1, c.Item2)).
        GroupBy(Function(c) c.Item2, Function(c) Convert.ToString(Sheet.CellValue(c.Item1, c.Item2)).Split({vbCrLf, vbLf}, StringSplitOptions.None).Max(Function(line) line.Length))
      For Each column In widths
        If column.Max() > 0 Then Sheet.ColumnWidth(column.Key) = CDbl(column.Max())
      Next
    End Sub

    ''' <summary>
    ''' Writes every record of an ADODB.Recordset stand-in, field by field, from the top-left cell down. Returns
    ''' the number of records.
    ''' </summary>
    Public Function CopyFromRecordset(Data As Object) As Integer
      Dim records = DirectCast(Data, Global.ADODB.Recordset).Records
      For i = 0 To records.Count - 1
        For j = 0 To records(i).Length - 1
          Sheet.SetValue(Row1 + i, Column1 + j, records(i)(j), False)
        Next
      Next
      Return records.Count
    End Function

    Friend Function GetProp(name As String) As Object
      Return Sheet.GetProp(Row1, Column1, name)
    End Function

    Friend Sub SetProp(name As String, value As Object)
      Sheet.SetProp(Me, name, value)
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
      Return Cells().GetEnumerator()
    End Function

    Private Iterator Function Cells() As IEnumerable(Of Range)
      For row = Row1 To Row2
        For column = Column1 To Column2
          Yield New Range(Sheet, row, column, row, column)
        Next
      Next
    End Function

  End Class

  ''' <summary>
  ''' The font formats of a range or a style.
  ''' </summary>
  Public Class Font

    Private ReadOnly m_Get As Func(Of String, Object)
    Private ReadOnly m_Set As Action(Of String, Object)

    Friend Sub New(getter As Func(Of String, Object), setter As Action(Of String, Object))
      m_Get = getter
      m_Set = setter
    End Sub

    Public Property Name As Object
      Get
        Return m_Get("Font.Name")
      End Get
      Set(value As Object)
        m_Set("Font.Name", value)
      End Set
    End Property

    Public Property Size As Object
      Get
        Return m_Get("Font.Size")
      End Get
      Set(value As Object)
        m_Set("Font.Size", value)
      End Set
    End Property

    Public Property Bold As Object
      Get
        Return m_Get("Font.Bold")
      End Get
      Set(value As Object)
        m_Set("Font.Bold", value)
      End Set
    End Property

    Public Property FontStyle As Object
      Get
        Return m_Get("Font.FontStyle")
      End Get
      Set(value As Object)
        m_Set("Font.FontStyle", value)
      End Set
    End Property

    Public Property Color As Object
      Get
        Return m_Get("Font.Color")
      End Get
      Set(value As Object)
        m_Set("Font.Color", value)
      End Set
    End Property

  End Class

  ''' <summary>
  ''' The fill of a range.
  ''' </summary>
  Public Class Interior

    Private ReadOnly m_Get As Func(Of String, Object)
    Private ReadOnly m_Set As Action(Of String, Object)

    Friend Sub New(getter As Func(Of String, Object), setter As Action(Of String, Object))
      m_Get = getter
      m_Set = setter
    End Sub

    Public Property Pattern As Object
      Get
        Return m_Get("Interior.Pattern")
      End Get
      Set(value As Object)
        m_Set("Interior.Pattern", value)
      End Set
    End Property

    Public Property ColorIndex As Object
      Get
        Return m_Get("Interior.ColorIndex")
      End Get
      Set(value As Object)
        m_Set("Interior.ColorIndex", value)
      End Set
    End Property

    Public Property Color As Object
      Get
        Return m_Get("Interior.Color")
      End Get
      Set(value As Object)
        m_Set("Interior.Color", value)
      End Set
    End Property

  End Class

  ''' <summary>
  ''' The borders of a range. Borders(edge) is the line along one outer edge; LineStyle on the whole collection
  ''' draws every edge of every cell.
  ''' </summary>
  Public Class Borders

    Private Shared ReadOnly Edges As XlBordersIndex() = {XlBordersIndex.xlEdgeLeft, XlBordersIndex.xlEdgeTop, XlBordersIndex.xlEdgeBottom, XlBordersIndex.xlEdgeRight}
    Private ReadOnly m_Range As Range

    Friend Sub New(range As Range)
      m_Range = range
    End Sub

    Default Public ReadOnly Property Item(Index As XlBordersIndex) As Border
      Get
        Dim r = m_Range
        Dim edge As Range
        Select Case Index
          Case XlBordersIndex.xlEdgeLeft : edge = New Range(r.Sheet, r.Row1, r.Column1, r.Row2, r.Column1)
          Case XlBordersIndex.xlEdgeTop : edge = New Range(r.Sheet, r.Row1, r.Column1, r.Row1, r.Column2)
          Case XlBordersIndex.xlEdgeBottom : edge = New Range(r.Sheet, r.Row2, r.Column1, r.Row2, r.Column2)
          Case Else : edge = New Range(r.Sheet, r.Row1, r.Column2, r.Row2, r.Column2)
        End Select
        Return New Border(edge, "Borders(" & Index.ToString() & ").")
      End Get
    End Property

    Public Property LineStyle As Object
      Get
        Return m_Range.GetProp("Borders(" & XlBordersIndex.xlEdgeTop.ToString() & ").LineStyle")
      End Get
      Set(value As Object)
        For Each edge In Edges
          m_Range.SetProp("Borders(" & edge.ToString() & ").LineStyle", value)
        Next
      End Set
    End Property

  End Class

  ''' <summary>
  ''' One border line of the cells along an edge.
  ''' </summary>
  Public Class Border

    Private ReadOnly m_Edge As Range
    Private ReadOnly m_Prefix As String

    Friend Sub New(edge As Range, prefix As String)
      m_Edge = edge
      m_Prefix = prefix
    End Sub

    Public Property LineStyle As Object
      Get
        Return m_Edge.GetProp(m_Prefix & "LineStyle")
      End Get
      Set(value As Object)
        m_Edge.SetProp(m_Prefix & "LineStyle", value)
      End Set
    End Property

    Public Property Weight As Object
      Get
        Return m_Edge.GetProp(m_Prefix & "Weight")
      End Get
      Set(value As Object)
        m_Edge.SetProp(m_Prefix & "Weight", value)
      End Set
    End Property

    Public Property Color As Object
      Get
        Return m_Edge.GetProp(m_Prefix & "Color")
      End Get
      Set(value As Object)
        m_Edge.SetProp(m_Prefix & "Color", value)
      End Set
    End Property

  End Class

End Namespace
