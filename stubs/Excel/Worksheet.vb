' Stand-in for Microsoft Excel (Office interop), a host program that is not here: a worksheet keeping its cells
' (value or formula, and formats), row and column formats, merged areas and manual page breaks in memory.
' Written from the project's callers.
Imports System.Text.RegularExpressions

Namespace Microsoft.Office.Interop.Excel

  ''' <summary>
  ''' One sheet. Only cells that were given a value or a format are stored.
  ''' </summary>
  Public Class Worksheet

    Friend Const MaxRows As Integer = 1048576
    Friend Const MaxColumns As Integer = 16384
    Private Const DefaultRowHeight As Double = 15
    Private Const DefaultColumnWidth As Double = 8.43

    Friend ReadOnly Workbook As Workbook
    Private ReadOnly m_Cells As New Dictionary(Of Long, Cell)
    Private ReadOnly m_RowProps As New SortedDictionary(Of Integer, Dictionary(Of String, Object))
    Private ReadOnly m_ColumnProps As New SortedDictionary(Of Integer, Dictionary(Of String, Object))
    Private ReadOnly m_Merges As New List(Of Integer())
    Private ReadOnly m_HPageBreaks As New HPageBreaks
    Private ReadOnly m_Evaluating As New HashSet(Of Long)

    Friend Sub New(workbook As Workbook, name As String)
      Me.Workbook = workbook
      Me.Name = name
    End Sub

    Public Property Name As String

    ''' <summary>
    ''' Cell1 is an A1 address ("B5", "A2:N3") or a Range; with Cell2 the result spans the rectangle of both.
    ''' </summary>
    Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
      Get
        Dim first = ToRange(Cell1)
        If Cell2 Is Nothing Then Return first
        Dim second = ToRange(Cell2)
        Return New Range(Me, Math.Min(first.Row1, second.Row1), Math.Min(first.Column1, second.Column1),
                         Math.Max(first.Row2, second.Row2), Math.Max(first.Column2, second.Column2))
      End Get
    End Property

    ''' <summary>
    ''' The sheet indexed directly is its Range: sheet("B3") or sheet(cell1, cell2).
    ''' </summary>
    Default Public ReadOnly Property Item(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
      Get
        Return Range(Cell1, Cell2)
      End Get
    End Property

    ''' <summary>
    ''' Every cell of the sheet; Cells(row, column) is one cell.
    ''' </summary>
    Public ReadOnly Property Cells As Range
      Get
        Return New Range(Me, 1, 1, MaxRows, MaxColumns)
      End Get
    End Property

    ''' <summary>
    ''' Whole columns by letters ("D", "D:F") or by number.
    ''' </summary>
    Public ReadOnly Property Columns(ColumnIndex As Object) As Range
      Get
        Dim first, last As Integer
        If TypeOf ColumnIndex Is String Then
          Dim parts = CStr(ColumnIndex).Split(":"c)
          first = ColumnNumber(parts(0))
          last = ColumnNumber(parts(parts.Length - 1))
        Else
          first = CInt(ColumnIndex)
          last = first
        End If
        Return New Range(Me, 1, first, MaxRows, last)
      End Get
    End Property

    ''' <summary>
    ''' The smallest rectangle holding every stored cell; A1 on an empty sheet.
    ''' </summary>
    Public ReadOnly Property UsedRange As Range
      Get
        If m_Cells.Count = 0 Then Return New Range(Me, 1, 1, 1, 1)
        Dim rows = m_Cells.Keys.Select(Function(k) CInt(k >> 15)).ToList()
        Dim columns = m_Cells.Keys.Select(Function(k) CInt(k And &H7FFF)).ToList()
        Return New Range(Me, rows.Min(), columns.Min(), rows.Max(), columns.Max())
      End Get
    End Property

    Public ReadOnly Property HPageBreaks As HPageBreaks
      Get
        Return m_HPageBreaks
      End Get
    End Property

#Region "Cells"

    Private Shared Function Key(row As Integer, column As Integer) As Long
      Return (CLng(row) << 15) Or column
    End Function

    Friend Function GetCell(row As Integer, column As Integer) As Cell
      Dim found As Cell = Nothing
      m_Cells.TryGetValue(Key(row, column), found)
      Return found
    End Function

    Friend Function CellFor(row As Integer, column As Integer) As Cell
      Dim found = GetCell(row, column)
      If found Is Nothing Then
        found = New Cell
        m_Cells(Key(row, column)) = found
      End If
      Return found
    End Function

    ''' <summary>
    ''' Stored cells inside the rectangle, with their row and column.
    ''' </summary>
    Friend Function StoredCells(row1 As Integer, column1 As Integer, row2 As Integer, column2 As Integer) As IEnumerable(Of Tuple(Of Integer, Integer, Cell))
      Return From entry In m_Cells
             Let row = CInt(entry.Key >> 15), column = CInt(entry.Key And &H7FFF)
             Where row >= row1 AndAlso row <= row2 AndAlso column >= column1 AndAlso column <= column2
             Select Tuple.Create(row, column, entry.Value)
    End Function

    ''' <summary>
    ''' The value shown in a cell: a formula is calculated (a circular reference gives 0, as in Excel).
    ''' </summary>
    Friend Function CellValue(row As Integer, column As Integer) As Object
      Dim found = GetCell(row, column)
      If found Is Nothing Then Return Nothing
      If found.Formula Is Nothing Then Return found.Value
      If Not m_Evaluating.Add(Key(row, column)) Then Return 0.0
      Try
        Return FormulaEvaluator.Evaluate(Me, found.Formula)
      Finally
        m_Evaluating.Remove(Key(row, column))
      End Try
    End Function

    ''' <summary>
    ''' Stores a value as Excel would: numbers become Double, Nothing and DBNull clear the cell, a Range gives its
    ''' value. With parse, text starting with "=" is a formula and numeric text a number, unless the cell is
    ''' formatted as text ("@").
    ''' </summary>
    Friend Sub SetValue(row As Integer, column As Integer, value As Object, parse As Boolean)
      If TypeOf value Is Range Then value = DirectCast(value, Range).Value
      Dim target = If(value Is Nothing OrElse TypeOf value Is DBNull, GetCell(row, column), CellFor(row, column))
      If target Is Nothing Then Return
      target.Formula = Nothing
      target.Value = Nothing
      If value Is Nothing OrElse TypeOf value Is DBNull Then Return
      If TypeOf value Is String OrElse TypeOf value Is Char Then
        Dim text = value.ToString()
        If parse AndAlso Not "@".Equals(GetProp(row, column, "NumberFormat")) Then
          Dim number As Double
          If text.Length > 1 AndAlso text.StartsWith("=") Then
            target.Formula = text
            Return
          ElseIf Double.TryParse(text, Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Globalization.CultureInfo.CurrentCulture, number) Then
            target.Value = number
            Return
          End If
        End If
        target.Value = text
      ElseIf TypeOf value Is Date OrElse TypeOf value Is Boolean Then
        target.Value = value
      ElseIf CellText.IsNumber(value) Then
        target.Value = Convert.ToDouble(value)
      Else
        target.Value = value.ToString()
      End If
    End Sub

    ''' <summary>
    ''' A cell's format: its own, else its column's.
    ''' </summary>
    Friend Function GetProp(row As Integer, column As Integer, name As String) As Object
      Dim value As Object = Nothing
      Dim found = GetCell(row, column)
      If found IsNot Nothing AndAlso found.Props.TryGetValue(name, value) Then Return value
      If m_ColumnProps.ContainsKey(column) Then m_ColumnProps(column).TryGetValue(name, value)
      Return value
    End Function

    ''' <summary>
    ''' Whole columns keep the format at column level (and on their stored cells); other ranges on each cell.
    ''' </summary>
    Friend Sub SetProp(area As Range, name As String, value As Object)
      If area.Row1 = 1 AndAlso area.Row2 = MaxRows Then
        For column = area.Column1 To area.Column2
          ColumnProps(column)(name) = value
        Next
        For Each stored In StoredCells(area.Row1, area.Column1, area.Row2, area.Column2)
          stored.Item3.Props(name) = value
        Next
      Else
        For row = area.Row1 To area.Row2
          For column = area.Column1 To area.Column2
            CellFor(row, column).Props(name) = value
          Next
        Next
      End If
    End Sub

    Private Function ColumnProps(column As Integer) As Dictionary(Of String, Object)
      If Not m_ColumnProps.ContainsKey(column) Then m_ColumnProps(column) = New Dictionary(Of String, Object)
      Return m_ColumnProps(column)
    End Function

    Private Function RowProps(row As Integer) As Dictionary(Of String, Object)
      If Not m_RowProps.ContainsKey(row) Then m_RowProps(row) = New Dictionary(Of String, Object)
      Return m_RowProps(row)
    End Function

    Friend Property RowHeight(row As Integer) As Object
      Get
        Dim value As Object = Nothing
        If m_RowProps.ContainsKey(row) AndAlso m_RowProps(row).TryGetValue("RowHeight", value) Then Return value
        Return DefaultRowHeight
      End Get
      Set(value As Object)
        RowProps(row)("RowHeight") = value
      End Set
    End Property

    Friend Property ColumnWidth(column As Integer) As Object
      Get
        Dim value As Object = Nothing
        If m_ColumnProps.ContainsKey(column) AndAlso m_ColumnProps(column).TryGetValue("ColumnWidth", value) Then Return value
        Return DefaultColumnWidth
      End Get
      Set(value As Object)
        ColumnProps(column)("ColumnWidth") = value
      End Set
    End Property

    Friend Sub AddMerge(area As Range)
      m_Merges.Add({area.Row1, area.Column1, area.Row2, area.Column2})
    End Sub

    ''' <summary>
    ''' True when the cell lies in a merged area of more than one cell.
    ''' </summary>
    Friend Function IsMerged(row As Integer, column As Integer) As Boolean
      Return m_Merges.Any(Function(m) row >= m(0) AndAlso row <= m(2) AndAlso column >= m(1) AndAlso column <= m(3) AndAlso (m(0) <> m(2) OrElse m(1) <> m(3)))
    End Function

#End Region

#Region "Addresses"

    Private Shared ReadOnly CellPattern As New Regex("^\$?([A-Za-z]{1,3})\$?([0-9]+)$")

    ''' <summary>
    ''' "B11" or "$B$11" as {row, column}; Nothing when the text is no cell address.
    ''' </summary>
    Friend Shared Function ParseCell(text As String) As Integer()
      Dim match = CellPattern.Match(text.Trim())
      If Not match.Success Then Return Nothing
      Return {Integer.Parse(match.Groups(2).Value), ColumnNumber(match.Groups(1).Value)}
    End Function

    Friend Shared Function ColumnNumber(letters As String) As Integer
      Dim number = 0
      For Each letter In letters.Trim().Replace("$", "").ToUpperInvariant()
        number = number * 26 + (AscW(letter) - AscW("A"c) + 1)
      Next
      Return number
    End Function

    Friend Shared Function ColumnLetters(column As Integer) As String
      Dim letters = ""
      While column > 0
        letters = ChrW(AscW("A"c) + (column - 1) Mod 26) & letters
        column = (column - 1) \ 26
      End While
      Return letters
    End Function

    Private Function ToRange(cell As Object) As Range
      If TypeOf cell Is Range Then Return DirectCast(cell, Range)
      Dim parts = CStr(cell).Split(":"c)
      Dim first = ParseCell(parts(0))
      Dim last = ParseCell(parts(parts.Length - 1))
      If first Is Nothing OrElse last Is Nothing Then Throw New System.Runtime.InteropServices.COMException("'" & CStr(cell) & "' is not a cell address.")
      Return New Range(Me, Math.Min(first(0), last(0)), Math.Min(first(1), last(1)), Math.Max(first(0), last(0)), Math.Max(first(1), last(1)))
    End Function

#End Region

#Region "File"

    Private Shared Function PropFields(props As Dictionary(Of String, Object)) As IEnumerable(Of String)
      Return props.Select(Function(p) p.Key & "=" & CellText.Encode(p.Value))
    End Function

    Private Shared Sub ReadProps(fields As String(), first As Integer, props As Dictionary(Of String, Object))
      For Each field In fields.Skip(first)
        Dim split = field.IndexOf("="c)
        props(field.Substring(0, split)) = CellText.Decode(field.Substring(split + 1))
      Next
    End Sub

    Private Shared Sub WriteLine(writer As IO.TextWriter, fields As IEnumerable(Of String))
      writer.WriteLine(String.Join(ControlChars.Tab, fields.Select(AddressOf CellText.Escape)))
    End Sub

    Friend Sub Write(writer As IO.TextWriter)
      WriteLine(writer, {"sheet", Name})
      For Each row In m_RowProps
        WriteLine(writer, {"row", row.Key.ToString()}.Concat(PropFields(row.Value)))
      Next
      For Each column In m_ColumnProps
        WriteLine(writer, {"column", ColumnLetters(column.Key)}.Concat(PropFields(column.Value)))
      Next
      For Each m In m_Merges
        WriteLine(writer, {"merge", New Range(Me, m(0), m(1), m(2), m(3)).Address(False, False)})
      Next
      For Each row In m_HPageBreaks.Rows
        WriteLine(writer, {"pagebreak", row.ToString()})
      Next
      For Each entry In m_Cells.Where(Function(e) e.Value.Value IsNot Nothing OrElse e.Value.Formula IsNot Nothing OrElse e.Value.Props.Count > 0).OrderBy(Function(e) e.Key)
        Dim address = ColumnLetters(CInt(entry.Key And &H7FFF)) & (entry.Key >> 15).ToString()
        Dim content = If(entry.Value.Formula IsNot Nothing, "f:" & entry.Value.Formula, CellText.Encode(entry.Value.Value))
        WriteLine(writer, {"cell", address, content}.Concat(PropFields(entry.Value.Props)))
      Next
    End Sub

    Friend Sub Read(fields As String())
      Select Case fields(0)
        Case "row"
          ReadProps(fields, 2, RowProps(Integer.Parse(fields(1))))
        Case "column"
          ReadProps(fields, 2, ColumnProps(ColumnNumber(fields(1))))
        Case "merge"
          AddMerge(ToRange(fields(1)))
        Case "pagebreak"
          m_HPageBreaks.Add(ToRange("A" & fields(1)))
        Case "cell"
          Dim place = ParseCell(fields(1))
          Dim target = CellFor(place(0), place(1))
          If fields(2).StartsWith("f:") Then target.Formula = fields(2).Substring(2) Else target.Value = CellText.Decode(fields(2))
          ReadProps(fields, 3, target.Props)
      End Select
    End Sub

#End Region

  End Class

  ''' <summary>
  ''' A stored cell: a constant value or a formula, and the formats set on it.
  ''' </summary>
  Friend Class Cell
    Public Value As Object
    Public Formula As String
    Public ReadOnly Props As New Dictionary(Of String, Object)
  End Class

  ''' <summary>
  ''' The manual page breaks of a sheet, each above the row of the range it was given.
  ''' </summary>
  Public Class HPageBreaks

    Friend ReadOnly Rows As New SortedSet(Of Integer)

    Public Sub Add(Before As Object)
      Rows.Add(DirectCast(Before, Range).Row1)
    End Sub

  End Class

End Namespace
