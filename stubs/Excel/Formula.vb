' Stand-in for Microsoft Excel (Office interop), a host program that is not here: calculates the formulas the
' project's callers write, such as "=(B11-B12)" and "=SUM(B11:M11)": numbers, cell references, + - * /,
' parentheses and SUM over cells and ranges. Written from the callers.

Namespace Microsoft.Office.Interop.Excel

  ''' <summary>
  ''' Reads one A1 formula. Empty cells count as 0; text that is no number gives #VALUE!, an unknown name #NAME?,
  ''' a zero divisor #DIV/0!, and an error in a referenced cell passes on.
  ''' </summary>
  Friend Class FormulaEvaluator

    Private ReadOnly m_Sheet As Worksheet
    Private ReadOnly m_Text As String
    Private m_Pos As Integer

    Private Class FormulaError
      Inherits Exception
      Public Sub New(code As String)
        MyBase.New(code)
      End Sub
    End Class

    Private Sub New(sheet As Worksheet, text As String)
      m_Sheet = sheet
      m_Text = text
    End Sub

    ''' <summary>
    ''' The result as a Double, or the error text such as "#VALUE!".
    ''' </summary>
    Friend Shared Function Evaluate(sheet As Worksheet, formula As String) As Object
      Dim reader As New FormulaEvaluator(sheet, formula.Substring(1))
      Try
        Dim result = reader.Expression()
        If reader.Peek() <> ControlChars.NullChar Then Throw New FormulaError("#NAME?")
        Return result
      Catch ex As FormulaError
        Return ex.Message
      End Try
    End Function

    Private Function Expression() As Double
      Dim result = Term()
      Do
        Select Case Peek()
          Case "+"c
            m_Pos += 1
            result += Term()
          Case "-"c
            m_Pos += 1
            result -= Term()
          Case Else
            Return result
        End Select
      Loop
    End Function

    Private Function Term() As Double
      Dim result = Factor()
      Do
        Select Case Peek()
          Case "*"c
            m_Pos += 1
            result *= Factor()
          Case "/"c
            m_Pos += 1
            Dim divisor = Factor()
            If divisor = 0 Then Throw New FormulaError("#DIV/0!")
            result /= divisor
          Case Else
            Return result
        End Select
      Loop
    End Function

    Private Function Factor() As Double
      Select Case Peek()
        Case "-"c
          m_Pos += 1
          Return -Factor()
        Case "+"c
          m_Pos += 1
          Return Factor()
        Case "("c
          m_Pos += 1
          Dim result = Expression()
          Expect(")"c)
          Return result
      End Select
      Dim name = Word()
      Dim number As Double
      If Double.TryParse(name, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, number) Then Return number
      If Peek() = "("c Then
        If Not name.Equals("SUM", StringComparison.OrdinalIgnoreCase) Then Throw New FormulaError("#NAME?")
        m_Pos += 1
        Dim total As Double = 0
        Do
          total += SumArgument()
        Loop While Accept(","c)
        Expect(")"c)
        Return total
      End If
      Dim place = Worksheet.ParseCell(name)
      If place Is Nothing Then Throw New FormulaError("#NAME?")
      Return ToNumber(m_Sheet.CellValue(place(0), place(1)))
    End Function

    ''' <summary>
    ''' A range adds its numbers and skips text and empty cells; any other argument is an expression.
    ''' </summary>
    Private Function SumArgument() As Double
      Dim start = m_Pos
      Dim first = Worksheet.ParseCell(Word())
      If first Is Nothing OrElse Not Accept(":"c) Then
        m_Pos = start
        Return Expression()
      End If
      Dim last = Worksheet.ParseCell(Word())
      If last Is Nothing Then Throw New FormulaError("#NAME?")
      Dim total As Double = 0
      For row = Math.Min(first(0), last(0)) To Math.Max(first(0), last(0))
        For column = Math.Min(first(1), last(1)) To Math.Max(first(1), last(1))
          Dim value = m_Sheet.CellValue(row, column)
          If TypeOf value Is Double OrElse TypeOf value Is Date OrElse (TypeOf value Is String AndAlso CStr(value).StartsWith("#")) Then total += ToNumber(value)
        Next
      Next
      Return total
    End Function

    Private Shared Function ToNumber(value As Object) As Double
      If value Is Nothing Then Return 0
      If TypeOf value Is Double Then Return CDbl(value)
      If TypeOf value Is Date Then Return CDate(value).ToOADate()
      If TypeOf value Is Boolean Then Return If(CBool(value), 1, 0)
      Dim text = value.ToString()
      If text.StartsWith("#") Then Throw New FormulaError(text)
      Dim number As Double
      If Double.TryParse(text, Globalization.NumberStyles.Float, Globalization.CultureInfo.CurrentCulture, number) Then Return number
      Throw New FormulaError("#VALUE!")
    End Function

    ''' <summary>
    ''' The next non-blank character, or NullChar at the end.
    ''' </summary>
    Private Function Peek() As Char
      While m_Pos < m_Text.Length AndAlso Char.IsWhiteSpace(m_Text(m_Pos))
        m_Pos += 1
      End While
      Return If(m_Pos < m_Text.Length, m_Text(m_Pos), ControlChars.NullChar)
    End Function

    Private Function Accept(expected As Char) As Boolean
      If Peek() <> expected Then Return False
      m_Pos += 1
      Return True
    End Function

    Private Sub Expect(expected As Char)
      If Not Accept(expected) Then Throw New FormulaError("#NAME?")
    End Sub

    ''' <summary>
    ''' A run of letters, digits, "$" and "." (a name, a cell address or a number).
    ''' </summary>
    Private Function Word() As String
      Peek()
      Dim start = m_Pos
      While m_Pos < m_Text.Length AndAlso (Char.IsLetterOrDigit(m_Text(m_Pos)) OrElse m_Text(m_Pos) = "$"c OrElse m_Text(m_Pos) = "."c)
        m_Pos += 1
      End While
      Return m_Text.Substring(start, m_Pos - start)
    End Function

  End Class

End Namespace
