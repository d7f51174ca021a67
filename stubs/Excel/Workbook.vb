' Stand-in for Microsoft Excel (Office interop), a host program that is not here: workbooks, their sheets and
' styles. Written from the project's callers. Save and SaveAs write a plain text file: a header line, then per sheet
' a "sheet" line followed by tab-separated lines for its rows, columns, merges, page breaks and cells (value or
' formula, then the formats set on the cell as key=kind:value). Workbooks.Open reads that file back.
Imports System.Globalization
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Excel

  ''' <summary>
  ''' A workbook: named sheets and styles, saved under FullName once it has one.
  ''' </summary>
  Public Class Workbook

    Friend Const FileHeader As String = "Excel stand-in workbook 1"

    Private ReadOnly m_Workbooks As Workbooks
    Private ReadOnly m_Sheets As Sheets
    Private ReadOnly m_Styles As New Styles
    Private m_Name As String
    Private m_FullName As String

    Friend Sub New(workbooks As Workbooks, name As String)
      m_Workbooks = workbooks
      m_Name = name
      m_Sheets = New Sheets(Me)
    End Sub

    Public ReadOnly Property Sheets As Sheets
      Get
        Return m_Sheets
      End Get
    End Property

    ''' <summary>
    ''' The same collection as Sheets: the stand-in has no chart sheets.
    ''' </summary>
    Public ReadOnly Property Worksheets As Sheets
      Get
        Return m_Sheets
      End Get
    End Property

    Public ReadOnly Property Styles As Styles
      Get
        Return m_Styles
      End Get
    End Property

    ''' <summary>
    ''' Writes the workbook to its file. A workbook never saved goes to "BookN.xlsx" in the user's documents folder.
    ''' </summary>
    Public Sub Save()
      If m_FullName Is Nothing Then
        m_FullName = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), m_Name & ".xlsx")
      End If
      Using writer As New IO.StreamWriter(m_FullName, False, New Text.UTF8Encoding(False))
        writer.WriteLine(FileHeader)
        For Each sheet As Worksheet In m_Sheets
          sheet.Write(writer)
        Next
      End Using
    End Sub

    Public Sub SaveAs(Filename As String)
      m_FullName = IO.Path.GetFullPath(Filename)
      m_Name = IO.Path.GetFileName(m_FullName)
      Save()
    End Sub

    ''' <summary>
    ''' Saves first only when SaveChanges is True; otherwise changes are dropped.
    ''' </summary>
    Public Sub Close(Optional SaveChanges As Object = Nothing)
      If TypeOf SaveChanges Is Boolean AndAlso CBool(SaveChanges) Then Save()
      m_Workbooks.Remove(Me)
    End Sub

    Friend Shared Function Load(workbooks As Workbooks, fullName As String) As Workbook
      Dim lines = IO.File.ReadAllLines(fullName, Text.Encoding.UTF8)
      If lines.Length = 0 OrElse lines(0) <> FileHeader Then
        Throw New COMException("'" & fullName & "' is not a workbook that this Excel stand-in wrote.")
      End If
      Dim book As New Workbook(workbooks, IO.Path.GetFileName(fullName))
      book.m_FullName = fullName
      Dim sheet As Worksheet = Nothing
      For Each line In lines.Skip(1)
        Dim fields = line.Split(ControlChars.Tab).Select(AddressOf CellText.Unescape).ToArray()
        If fields(0) = "sheet" Then
          sheet = book.Sheets.Append(fields(1))
        ElseIf sheet IsNot Nothing Then
          sheet.Read(fields)
        End If
      Next
      Return book
    End Function

  End Class

  ''' <summary>
  ''' The sheets of a workbook in tab order. Item takes a 1-based index or a name (matched case-insensitively).
  ''' </summary>
  Public Class Sheets
    Implements IEnumerable

    Private ReadOnly m_Workbook As Workbook
    Private ReadOnly m_List As New List(Of Worksheet)
    Private m_SheetNumber As Integer

    Friend Sub New(workbook As Workbook)
      m_Workbook = workbook
    End Sub

    Default Public ReadOnly Property Item(Index As Object) As Worksheet
      Get
        If TypeOf Index Is String Then
          Dim found = m_List.Find(Function(s) String.Equals(s.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
          If found Is Nothing Then Throw New COMException("The workbook has no sheet named '" & CStr(Index) & "'.")
          Return found
        End If
        Return m_List(CInt(Index) - 1)
      End Get
    End Property

    Public ReadOnly Property Count As Integer
      Get
        Return m_List.Count
      End Get
    End Property

    ''' <summary>
    ''' A new empty sheet "SheetN", placed after After, before Before, or else first.
    ''' </summary>
    Public Function Add(Optional Before As Object = Nothing, Optional After As Object = Nothing) As Worksheet
      m_SheetNumber += 1
      Dim sheet As New Worksheet(m_Workbook, "Sheet" & m_SheetNumber)
      If After IsNot Nothing Then
        m_List.Insert(m_List.IndexOf(DirectCast(After, Worksheet)) + 1, sheet)
      ElseIf Before IsNot Nothing Then
        m_List.Insert(m_List.IndexOf(DirectCast(Before, Worksheet)), sheet)
      Else
        m_List.Insert(0, sheet)
      End If
      Return sheet
    End Function

    Friend Function Append(name As String) As Worksheet
      m_SheetNumber += 1
      Dim sheet As New Worksheet(m_Workbook, name)
      m_List.Add(sheet)
      Return sheet
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
      Return m_List.GetEnumerator()
    End Function

  End Class

  ''' <summary>
  ''' The named styles of a workbook.
  ''' </summary>
  Public Class Styles

    Private ReadOnly m_List As New List(Of Style)

    ''' <summary>
    ''' Style names are unique within a workbook; adding a name again throws.
    ''' </summary>
    Public Function Add(Name As String) As Style
      If Find(Name) IsNot Nothing Then Throw New COMException("The workbook already has a style named '" & Name & "'.")
      Dim style As New Style(Name)
      m_List.Add(style)
      Return style
    End Function

    Friend Function Find(name As String) As Style
      Return m_List.Find(Function(s) String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase))
    End Function

  End Class

  ''' <summary>
  ''' A named set of formats. Assigning it to Range.Style copies its formats onto the cells.
  ''' </summary>
  Public Class Style

    Private ReadOnly m_Name As String
    Friend ReadOnly Props As New Dictionary(Of String, Object)

    Friend Sub New(name As String)
      m_Name = name
    End Sub

    Public ReadOnly Property Name As String
      Get
        Return m_Name
      End Get
    End Property

    Public ReadOnly Property Font As Font
      Get
        Return New Font(AddressOf GetProp, AddressOf SetProp)
      End Get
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

    Private Function GetProp(key As String) As Object
      Dim value As Object = Nothing
      Props.TryGetValue(key, value)
      Return value
    End Function

    Private Sub SetProp(key As String, value As Object)
      Props(key) = value
    End Sub

  End Class

  ''' <summary>
  ''' The text form of the saved file: escaped fields and values written as kind:text (s string, n number,
  ''' d date, b boolean, f formula).
  ''' </summary>
  Friend Module CellText

    Friend Function Escape(text As String) As String
      Return text.Replace("\", "\\").Replace(ControlChars.Tab, "\t").Replace(ControlChars.Cr, "\r").Replace(ControlChars.Lf, "\n")
    End Function

    Friend Function Unescape(text As String) As String
      Dim result As New Text.StringBuilder
      Dim i = 0
      While i < text.Length
        If text(i) = "\"c AndAlso i + 1 < text.Length Then
          i += 1
          Select Case text(i)
            Case "t"c : result.Append(ControlChars.Tab)
            Case "r"c : result.Append(ControlChars.Cr)
            Case "n"c : result.Append(ControlChars.Lf)
            Case Else : result.Append(text(i))
          End Select
        Else
          result.Append(text(i))
        End If
        i += 1
      End While
      Return result.ToString()
    End Function

    Friend Function Encode(value As Object) As String
      If value Is Nothing Then Return ""
      If TypeOf value Is Date Then Return "d:" & CDate(value).ToString("o", CultureInfo.InvariantCulture)
      If TypeOf value Is Boolean Then Return "b:" & CBool(value).ToString(CultureInfo.InvariantCulture)
      If TypeOf value Is [Enum] OrElse IsNumber(value) Then Return "n:" & Convert.ToDouble(value).ToString("R", CultureInfo.InvariantCulture)
      Return "s:" & value.ToString()
    End Function

    Friend Function Decode(text As String) As Object
      If text.Length < 2 Then Return Nothing
      Dim body = text.Substring(2)
      Select Case text(0)
        Case "d"c : Return Date.Parse(body, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind)
        Case "b"c : Return Boolean.Parse(body)
        Case "n"c : Return Double.Parse(body, CultureInfo.InvariantCulture)
        Case Else : Return body
      End Select
    End Function

    Friend Function IsNumber(value As Object) As Boolean
      Select Case Type.GetTypeCode(value.GetType())
        Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
             TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
          Return True
      End Select
      Return False
    End Function

  End Module

End Namespace
