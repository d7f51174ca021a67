' Fills an Excel workbook, opened from a temporary .xlsx copy of a template, through COM interop,
' and returns the finished file as bytes. Tabular data is staged in a client-side ADODB recordset:
' AddColumns defines its fields, AddRowValues appends rows, and SaveRows copies them onto the
' selected sheet from a starting cell, then discards them. SelectSheet must run first, because
' writes and formatting are skipped while no sheet is selected. Selecting a different sheet or
' closing also drops any pending rows. ToArray saves and closes the workbook before reading the
' file, and Dispose shuts Excel down and optionally deletes the file.
Imports System
Imports System.IO
Imports Tormevo.Framework

<CLSCompliant(False)>
Public Class ExcelAutomation
  Implements IDisposable

  ''' <summary>
  ''' Field types handed to ADODB when fields are appended; TranslateType picks one from each .NET
  ''' column type.
  ''' </summary>
  Private Enum DataTypeEnum
    adArray = &H2000
    adBigInt = 20
    adBinary = 128
    adBoolean = 11
    adBSTR = 8
    adChapter = 136
    adChar = 129
    adCurrency = 6
    adDate = 7
    adDBDate = 133
    adDBTime = 134
    adDBTimeStamp = 135
    adDecimal = 14
    adDouble = 5
    adEmpty = 0
    adError = 10
    adFileTime = 64
    adGUID = 72
    adIDispatch = 9
    adInteger = 3
    adIUnknown = 13
    adLongVarBinary = 205
    adLongVarChar = 201
    adLongVarWChar = 203
    adNumeric = 131
    adPropVariant = 138
    adSingle = 4
    adSmallInt = 2
    adTinyInt = 16
    adUnsignedBigInt = 21
    adUnsignedInt = 19
    adUnsignedSmallInt = 18
    adUnsignedTinyInt = 17
    adUserDefined = 132
    adVarBinary = 204
    adVarChar = 200
    adVariant = 12
    adVarNumeric = 139
    adVarWChar = 202
    adWChar = 130
  End Enum

  Private Enum CursorLocationEnum
    adUseClient = 3
    adUseNone = 1
    adUseServer = 2
  End Enum

  Private Enum CursorTypeEnum
    adOpenDynamic = 2
    adOpenForwardOnly = 0
    adOpenKeyset = 1
    adOpenStatic = 3
    adOpenUnspecified = -1
  End Enum

  Private Enum FieldAttributeEnum
    adFldCacheDeferred = &H1000
    adFldFixed = &H10
    adFldIsChapter = &H2000
    adFldIsCollection = &H40000
    adFldKeyColumn = &H8000
    adFldIsDefaultStream = &H20000
    adFldIsNullable = &H20
    adFldIsRowURL = &H10000
    adFldLong = &H80
    adFldMayBeNull = &H40
    adFldMayDefer = &H2
    adFldNegativeScale = &H4000
    adFldRowID = &H100
    adFldRowVersion = &H200
    adFldUnknownUpdatable = &H8
    adFldUnspecified = -1
    adFldUpdatable = &H4
  End Enum

  Private Enum LockTypeEnum
    adLockBatchOptimistic = 4
    adLockOptimistic = 3
    adLockPessimistic = 2
    adLockReadOnly = 1
    adLockUnspecified = -1
  End Enum

  ''' <summary>
  ''' In these Excel number formats, the section after the semicolon applies to negative values,
  ''' which are shown in red and in parentheses.
  ''' </summary>
  Protected Const DefaultFormat As String = "General"
  Protected Const DefaultIntegerFormat As String = "#,##0;[Red](#,##0)"
  Protected Const DefaultNumberFormat As String = "#,##0.00;[Red](#,##0.00)"
  Protected Const DefaultCurrencyFormat As String = "$#,##0.00;[Red]($#,##0.00)"
  Protected Const DefaultDateFormat As String = "mm/dd/yyyy"
  Protected Const DefaultTimeFormat As String = "hh:mm:ss AM/PM"
  Protected Const DefaultDateTimeFormat As String = "mm/dd/yyyy hh:mm:ss AM/PM"

  Public Property AutoDeleteFile As Boolean = False
  Public Property FileName As String

  Private Property xlApp As Microsoft.Office.Interop.Excel.Application = Nothing
  Private Property xlWorkbook As Microsoft.Office.Interop.Excel.Workbook = Nothing
  Private Property xlWorkSheet As Microsoft.Office.Interop.Excel.Worksheet = Nothing
  ''' <summary>
  ''' Starts at Integer.MinValue so that the first SelectSheet call with any real index never
  ''' matches it and always loads a sheet.
  ''' </summary>
  Private Property xlSheetIndex As Integer = Integer.MinValue
  Private Property ColumnCount As Integer
  Private Property RowCount As Integer
#Disable Warning IDE1006 ' Naming Styles
  ''' <summary>
  ''' Late-bound ADODB recordset holding rows not yet written; Nothing means no columns are defined,
  ''' which DefineColumns reports.
  ''' </summary>
  Private Property Rows As Object = Nothing
#Enable Warning IDE1006 ' Naming Styles

  ''' <summary>
  ''' The template is read from the file path given; GetTemplateFile throws NotImplementedException
  ''' when that path does not exist.
  ''' </summary>
  Protected Sub New(TemplateName As String)
    Me.New(GetTemplateFile(TemplateName))
  End Sub

  Protected Sub New(TemplateContent As Byte())
    If Not Environment.UserInteractive Then
      ' Programmatic Excel Automation in services has been deprecated by Microsoft.
      ' Reference: http://support.microsoft.com/kb/257757
      Throw New NotSupportedException("ExcelAutomation is not supported in service layer processes.")
    End If
    ' The temporary file exists before Excel starts, so on failure Excel is closed if it was
    ' created, the file is deleted best-effort, and the original exception is rethrown.
    Me.FileName = CreateTemporaryFile(TemplateContent)
    Try
      ' Excel is made visible only while a debugger is attached.
      Me.xlApp = OfficeAutomation.CreateExcel(Debugger.IsAttached)
      Me.xlWorkbook = Me.xlApp.Workbooks.Open(Me.FileName)
    Catch
      If Me.xlApp IsNot Nothing Then
        Close()
      End If
      Try
        File.Delete(Me.FileName)
      Catch
      End Try
      Throw
    End Try
  End Sub

  Private Shared Function CreateTemporaryFile(TemplateContent As Byte()) As String
    Dim FileStorage As New FileStorage
    Return FileStorage.ImportBytesToIsolatedStorageFile(TemplateContent, ".xlsx")
  End Function

  Private Shared Function GetTemplateFile(TemplateName As String) As Byte()
    If File.Exists(TemplateName) Then
      Return File.ReadAllBytes(TemplateName)
    Else
      Throw New NotImplementedException()
    End If
  End Function

  ''' <summary>
  ''' Save and Close end the Excel session, so the object cannot be edited after this; an empty
  ''' array is returned if the file is gone.
  ''' </summary>
  Public Function ToArray() As Byte()
    Save()
    Close()
    If File.Exists(FileName) Then
      Return File.ReadAllBytes(FileName)
    Else
      Return New Byte() {}
    End If
  End Function

  ''' <summary>
  ''' Nullable types are unwrapped first; any type code not listed, such as the one for Guid or
  ''' Object, falls to adVarChar and is stored as text.
  ''' </summary>
  Private Function TranslateType(columnType As Type) As Integer
    If IsNullable(columnType) Then
      columnType = columnType.GetGenericArguments()(0)
    End If
    Select Case Type.GetTypeCode(columnType)
      Case TypeCode.Boolean : Return DataTypeEnum.adBoolean
      Case TypeCode.Byte : Return DataTypeEnum.adUnsignedTinyInt
      Case TypeCode.Char : Return DataTypeEnum.adChar
      Case TypeCode.DateTime : Return DataTypeEnum.adDate
      Case TypeCode.Decimal : Return DataTypeEnum.adCurrency
      Case TypeCode.Double : Return DataTypeEnum.adDouble
      Case TypeCode.Int16 : Return DataTypeEnum.adSmallInt
      Case TypeCode.Int32 : Return DataTypeEnum.adInteger
      Case TypeCode.Int64 : Return DataTypeEnum.adBigInt
      Case TypeCode.SByte : Return DataTypeEnum.adTinyInt
      Case TypeCode.Single : Return DataTypeEnum.adSingle
      Case TypeCode.UInt16 : Return DataTypeEnum.adUnsignedSmallInt
      Case TypeCode.UInt32 : Return DataTypeEnum.adUnsignedInt
      Case TypeCode.UInt64 : Return DataTypeEnum.adUnsignedBigInt
      Case TypeCode.String : Return DataTypeEnum.adVarChar
      Case Else : Return DataTypeEnum.adVarChar
    End Select
  End Function

  ''' <summary>
  ''' DateTime is given the size of Long, 8 bytes; other types use Marshal.SizeOf, e.g. 4 for Int32.
  ''' </summary>
  Private Function SizeOf(columnType As Type) As Integer
    If IsNullable(columnType) Then
      columnType = columnType.GetGenericArguments()(0)
    End If
    If Type.GetTypeCode(columnType) = TypeCode.DateTime Then
      Return System.Runtime.InteropServices.Marshal.SizeOf(GetType(Long))
    Else
      Return System.Runtime.InteropServices.Marshal.SizeOf(columnType)
    End If
  End Function

  ''' <summary>
  ''' Tested by type name, which for Nullable(Of T) is "Nullable`1".
  ''' </summary>
  Private Function IsNullable(columnType As Type) As Boolean
    Return columnType.Name.StartsWith("Nullable")
  End Function

  ''' <summary>
  ''' Counters are reset and close errors are ignored; the reference is dropped in every case.
  ''' </summary>
  Private Sub ClearRows()
    If Rows IsNot Nothing Then
      Try
        Me.ColumnCount = 0
        Me.RowCount = 0
        Rows.Close()
      Catch ex As Exception
      Finally
        Rows = Nothing
      End Try
    End If
  End Sub

  ''' <summary>
  ''' Replaces any pending recordset. Fields are named Column1, Column2 and so on, in argument
  ''' order. Strings, and any type stored as text, get a 4096-character field.
  ''' </summary>
  Public Sub AddColumns(ParamArray columnTypes As Type())
    ClearRows()
    ' A client-side cursor lets the recordset be built and opened with no connection or source.
    Rows = Interaction.CreateObject("ADODB.Recordset")
    Rows.CursorLocation = CursorLocationEnum.adUseClient
    For Each item In columnTypes
      Me.ColumnCount += 1
      ' Example: AddColumns(GetType(String), GetType(Integer?)) gives Column1 as adVarChar of 4096
      ' and Column2 as adInteger of size 4, marked nullable.
      If TranslateType(item) = DataTypeEnum.adVarChar Then
        Rows.Fields.Append("Column" & Me.ColumnCount.ToString(), TranslateType(item), 4096, If(IsNullable(item), FieldAttributeEnum.adFldIsNullable, FieldAttributeEnum.adFldUnspecified), Nothing)
      Else
        Rows.Fields.Append("Column" & Me.ColumnCount.ToString(), TranslateType(item), SizeOf(item), If(IsNullable(item), FieldAttributeEnum.adFldIsNullable, FieldAttributeEnum.adFldUnspecified), Nothing)
      End If
    Next
    Rows.Open(, , CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockOptimistic, 0)
  End Sub

  ''' <summary>
  ''' Requires AddColumns first; values map to fields by position, and a Nothing value is skipped,
  ''' leaving that field unset.
  ''' </summary>
  Public Sub AddRowValues(ParamArray values As Object())
    Rows.AddNew(, )
    Me.RowCount = Me.RowCount + 1
    For i As Integer = 0 To values.Length - 1
      If values(i) IsNot Nothing Then
        Rows.Fields(i).Value = values(i)
      End If
    Next
  End Sub

  ''' <summary>
  ''' Column ids are Excel column references such as "B"; nothing happens when no sheet is selected.
  ''' </summary>
  Public Sub AutoFitColumns(ParamArray columnIds As String())
    If xlWorkSheet IsNot Nothing AndAlso columnIds IsNot Nothing AndAlso columnIds.Length > 0 Then
      For Each columnId In columnIds
        xlWorkSheet.Columns(columnId).AutoFit()
      Next
    End If
  End Sub

  ''' <summary>
  ''' True when no recordset is pending, so the caller must call AddColumns before adding rows.
  ''' </summary>
  Public Function DefineColumns() As Boolean
    Return (Rows Is Nothing)
  End Function

  ''' <summary>
  ''' The same string is set as both NumberFormat and NumberFormatLocal; the call does nothing
  ''' without a sheet or a format, and blank ids are skipped.
  ''' </summary>
  Public Sub FormatCellsByColumn(numberFormat As String, ParamArray columnIds As String())
    If xlWorkSheet IsNot Nothing AndAlso columnIds IsNot Nothing AndAlso columnIds.Length > 0 AndAlso Not String.IsNullOrWhiteSpace(numberFormat) Then
      For Each columnId In columnIds
        If Not String.IsNullOrWhiteSpace(columnId) Then
          xlWorkSheet.Columns(columnId).NumberFormat = numberFormat
          xlWorkSheet.Columns(columnId).NumberFormatLocal = numberFormat
        End If
      Next
    End If
  End Sub

  Public Sub FormatCellsByColumnAsGeneral(ParamArray columnIds As String())
    FormatCellsByColumn(DefaultFormat, columnIds)
  End Sub

  Public Sub FormatCellsByColumnAsCurrency(ParamArray columnIds As String())
    FormatCellsByColumn(DefaultCurrencyFormat, columnIds)
  End Sub

  Public Sub FormatCellsByColumnAsDate(ParamArray columnIds As String())
    FormatCellsByColumn(DefaultDateFormat, columnIds)
  End Sub

  Public Sub FormatCellsByColumnAsDateTime(ParamArray columnIds As String())
    FormatCellsByColumn(DefaultDateTimeFormat, columnIds)
  End Sub

  Public Sub FormatCellsByColumnAsInteger(ParamArray columnIds As String())
    FormatCellsByColumn(DefaultIntegerFormat, columnIds)
  End Sub

  Public Sub FormatCellsByColumnAsNumber(ParamArray columnIds As String())
    FormatCellsByColumn(DefaultNumberFormat, columnIds)
  End Sub

  Public Sub FormatCellsByColumnAsTime(ParamArray columnIds As String())
    FormatCellsByColumn(DefaultTimeFormat, columnIds)
  End Sub

  ''' <summary>
  ''' Builds a base-26 number from the uppercase letters only, wherever they appear. Example: "AB12"
  ''' gives A=1, then 1*26+2=28, returned as zero-based 27. Returns Nothing when there is no
  ''' uppercase letter.
  ''' </summary>
  Private Function GetColumnIndex(cellId As String) As Integer?
    Dim columnIndex = 0, hasLetter = False
    If Not String.IsNullOrWhiteSpace(cellId) Then
      For Each letter As Char In cellId
        If "A" <= letter AndAlso letter <= "Z" Then
          hasLetter = True
          columnIndex = columnIndex * 26
          columnIndex = columnIndex + Asc(letter) - Asc("A"c) + 1
        End If
      Next
    End If
    If Not hasLetter Then
      Return Nothing
    Else
      Return columnIndex - 1
    End If
  End Function

  ''' <summary>
  ''' Joins every digit in the id, so "AB12" gives 12, returned as zero-based 11; "A0" or no digits
  ''' gives Nothing.
  ''' </summary>
  Private Function GetRowIndex(cellId As String) As Integer?
    Dim rowIndex = 0
    If Not String.IsNullOrWhiteSpace(cellId) Then
      For Each digit As Char In cellId
        If "0" <= digit AndAlso digit <= "9" Then
          rowIndex = rowIndex * 10
          rowIndex = rowIndex + Asc(digit) - Asc("0"c)
        End If
      Next
    End If
    If rowIndex <= 0 Then
      Return Nothing
    Else
      Return rowIndex - 1
    End If
  End Function

  ''' <summary>
  ''' Close(True) writes changes to FileName and closes the workbook.
  ''' </summary>
  Public Sub Save()
    If xlWorkbook IsNot Nothing Then
      xlWorkbook.Close(True)
    End If
  End Sub

  Public Sub SaveRows(startingCellId As String)

    Dim rowIndex As Integer? = GetRowIndex(startingCellId)
    Dim columnIndex As Integer? = GetColumnIndex(startingCellId)

    ' A comparison with a Nothing index yields Nothing, which counts as false, so a bad address
    ' skips the write; the pending rows are still cleared below.
    If xlWorkSheet IsNot Nothing AndAlso rowIndex >= 0 AndAlso columnIndex >= 0 Then
      columnIndex += 1
      Dim rowMaximum = rowIndex + Rows.Recordcount
      Dim columnMaximum = columnIndex + Rows.Fields.Count
      ' Rewinds past the rows added by AddRowValues so that CopyFromRecordset starts at the first
      ' one; skipped when empty, since ADO cannot move to the first row of an empty recordset.
      If Rows.Recordcount > 0 Then
        Rows.MoveFirst()
      End If
      xlWorkSheet.Range(xlWorkSheet.Cells(rowIndex.Value + 1, columnIndex), xlWorkSheet.Cells(rowMaximum, columnMaximum)).CopyFromRecordset(Rows)
    End If

    ClearRows()

  End Sub

  ''' <summary>
  ''' The index is zero-based in the order the Sheets collection enumerates. Passing the current
  ''' index keeps pending rows. An index out of range clears the rows but leaves the previous sheet
  ''' selected.
  ''' </summary>
  Public Sub SelectSheet(sheetIndex As Integer)
    If sheetIndex <> xlSheetIndex Then
      ClearRows()
      If xlWorkbook IsNot Nothing Then
        Dim index = 0
        For Each sheet As Microsoft.Office.Interop.Excel.Worksheet In xlWorkbook.Sheets
          If sheet IsNot Nothing AndAlso index = sheetIndex Then
            xlSheetIndex = sheetIndex
            xlWorkSheet = sheet
            Return
          End If
          index = index + 1
        Next
      End If
    End If
  End Sub

  ''' <summary>
  ''' cellId is an A1-style address. The value is assigned to FormulaR1C1, so text starting with "="
  ''' is read as an R1C1 formula. A Nothing value leaves the content alone, which allows format-only
  ''' calls.
  ''' </summary>
  Public Sub SetCellValue(cellId As String, value As Object, Optional numberFormat As String = Nothing)
    If xlWorkSheet IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(cellId) Then
      Dim cell = xlWorkSheet.Range(cellId)
      If Not String.IsNullOrWhiteSpace(numberFormat) Then
        cell.NumberFormat = numberFormat
        cell.NumberFormatLocal = numberFormat
      End If
      If value IsNot Nothing Then
        cell.FormulaR1C1 = value
      End If
    End If
  End Sub

  ''' <summary>
  ''' CloseExcel closes any open workbooks without saving and quits Excel, so unsaved changes are
  ''' lost unless Save ran first.
  ''' </summary>
  Protected Sub Close()
    ClearRows()
    xlWorkSheet = Nothing
    xlWorkbook = Nothing
    OfficeAutomation.CloseExcel(xlApp)
    xlApp = Nothing
  End Sub

  ''' <summary>
  ''' disposedValue stops a second call from closing again; the file is deleted only when
  ''' AutoDeleteFile is set, and delete errors are ignored.
  ''' </summary>
  Protected Overridable Sub Dispose(disposing As Boolean)
    If Not disposedValue Then
      If disposing Then
        Me.Close()
        Try
          If AutoDeleteFile AndAlso File.Exists(FileName) Then
            IO.File.Delete(FileName)
          End If
        Catch
        End Try
      End If
    End If
    disposedValue = True
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
  End Sub


#Region "Local Declarations"

  Private disposedValue As Boolean

#End Region

End Class
