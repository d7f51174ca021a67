Imports System.IO
Imports System.Reflection
Imports System.Text

Namespace Global.Tormevo.Framework.File
    ''' <summary>
    ''' CSV in the RFC 4180 form: fields separated by commas, and a field holding a comma, a double
    ''' quote or a line break is put in double quotes with its quotes doubled.
    ''' </summary>
    Public Module FileFunctions

        ''' <summary>
        ''' Writes one field, then terminator ("," between fields, a line break after the last).
        ''' alwaysQuote puts every value in quotes; otherwise only values that need them get them.
        ''' Nothing is written as an empty field.
        ''' </summary>
        Public Sub WriteCSVValue(ByVal writer As TextWriter, ByVal value As String, ByVal alwaysQuote As Boolean, ByVal terminator As String)
            Dim text As String = If(value, String.Empty)
            If alwaysQuote OrElse text.IndexOfAny({","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
                text = """" & text.Replace("""", """""") & """"
            End If
            writer.Write(text)
            writer.Write(terminator)
        End Sub

        ''' <summary>
        ''' Reads a CSV file whose first row is the header, and makes one T per later row: the
        ''' n-th field goes to the property named by the n-th of propertyNames (any letter case),
        ''' converted to that property's type. Empty rows are skipped; an empty field leaves a
        ''' nullable or reference property Nothing.
        ''' </summary>
        Public Function ReadListFromCSVFile(Of T As New)(ByVal stream As Stream, ByVal ParamArray propertyNames As String()) As List(Of T)
            Dim properties As PropertyInfo() = propertyNames.Select(Function(name) GetType(T).GetProperty(name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)).ToArray()
            Dim result As New List(Of T)
            Using reader As New StreamReader(stream, Encoding.UTF8, True, 4096, True)
                Dim rows As List(Of List(Of String)) = ParseCSV(reader.ReadToEnd())
                For Each row As List(Of String) In rows.Skip(1)
                    If row.Count = 1 AndAlso row(0).Length = 0 Then Continue For
                    Dim item As New T
                    For i As Integer = 0 To Math.Min(row.Count, properties.Length) - 1
                        If properties(i) IsNot Nothing Then properties(i).SetValue(item, ConvertField(row(i), properties(i).PropertyType))
                    Next
                    result.Add(item)
                Next
            End Using
            Return result
        End Function

        Private Function ConvertField(ByVal field As String, ByVal targetType As Type) As Object
            If targetType Is GetType(String) Then Return field
            Dim underlying As Type = If(Nullable.GetUnderlyingType(targetType), targetType)
            If field.Trim().Length = 0 Then
                Return If(underlying Is targetType AndAlso targetType.IsValueType, Activator.CreateInstance(targetType), Nothing)
            End If
            If underlying.IsEnum Then Return [Enum].Parse(underlying, field.Trim(), True)
            Return Convert.ChangeType(field.Trim(), underlying)
        End Function

        ''' <summary>
        ''' Splits CSV text into rows of fields. Quoted fields may hold commas, doubled quotes and
        ''' line breaks; a row ends at CRLF, LF or CR outside quotes.
        ''' </summary>
        Private Function ParseCSV(ByVal text As String) As List(Of List(Of String))
            Dim rows As New List(Of List(Of String))
            Dim row As New List(Of String)
            Dim field As New StringBuilder()
            Dim inQuotes As Boolean = False
            Dim i As Integer = 0
            While i < text.Length
                Dim c As Char = text(i)
                If inQuotes Then
                    If c = """"c Then
                        If i + 1 < text.Length AndAlso text(i + 1) = """"c Then
                            field.Append(""""c)
                            i += 1
                        Else
                            inQuotes = False
                        End If
                    Else
                        field.Append(c)
                    End If
                ElseIf c = """"c Then
                    inQuotes = True
                ElseIf c = ","c Then
                    row.Add(field.ToString())
                    field.Clear()
                ElseIf c = ControlChars.Cr OrElse c = ControlChars.Lf Then
                    If c = ControlChars.Cr AndAlso i + 1 < text.Length AndAlso text(i + 1) = ControlChars.Lf Then i += 1
                    row.Add(field.ToString())
                    field.Clear()
                    rows.Add(row)
                    row = New List(Of String)
                Else
                    field.Append(c)
                End If
                i += 1
            End While
            If field.Length > 0 OrElse row.Count > 0 Then
                row.Add(field.ToString())
                rows.Add(row)
            End If
            Return rows
        End Function

    End Module
End Namespace
