Imports System
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices

''' <summary>
''' Shared helpers that start, configure and shut down Excel instances.
''' </summary>
<CLSCompliant(False)>
Public Class OfficeAutomation

  ' Local WindowsAPI Declarations
  Private Declare Ansi Function PostMessage Lib "user32" Alias "PostMessageA" (hwnd As Integer, wMsg As Integer, wParam As Integer, lParam As Integer) As Integer

  Private Class Constants
    Public Const WM_QUIT As Integer = &H12
  End Class

  ''' <summary>
  ''' When both flags are true, the COM wrapper is released before it is returned.
  ''' </summary>
  Public Shared Function CreateExcel(Optional bVisible As Boolean = False, Optional bReleaseIfVisible As Boolean = False) As Microsoft.Office.Interop.Excel.Application

    ' Excel Application handle
    Dim xlApp As New Microsoft.Office.Interop.Excel.Application

    ' Set additional properties based on bVisible
    SetExcelVisible(xlApp, bVisible, bReleaseIfVisible)

    ' Return reference to the instance of the application
    Return xlApp

  End Function

  Public Shared Sub CloseExcel(ByRef oExcel As Microsoft.Office.Interop.Excel.Application)

    ' Every shutdown step is attempted even if an earlier one fails.
    On Error Resume Next

    If oExcel IsNot Nothing Then

      ' Open workbooks are closed without saving.
      For Each xlFile As Workbook In oExcel.Workbooks
        xlFile.Close(False)
      Next

      ' The window handle is read before Quit and release, because the object cannot be asked
      ' for it afterwards.
      Dim hWnd As Integer = oExcel.Hwnd
      oExcel.Quit()
      System.Runtime.InteropServices.Marshal.ReleaseComObject(oExcel)
      ' WM_QUIT ends Excel's message loop even if Quit left the process running.
      PostQuitMessage(hWnd)

    End If


  End Sub

  Private Shared Sub PostQuitMessage(hWnd As Integer)

    PostMessage(hWnd, Constants.WM_QUIT, Nothing, Nothing)

  End Sub

  ''' <summary>
  ''' Alerts, events, animation and sound all follow visibility, so a hidden instance never waits
  ''' on a prompt. This default releases the wrapper, unlike CreateExcel.
  ''' </summary>
  Public Shared Sub SetExcelVisible(ByRef oExcel As Microsoft.Office.Interop.Excel.Application, bVisible As Boolean, Optional bReleaseIfVisible As Boolean = True)

    If oExcel IsNot Nothing Then
      With oExcel
        .Visible = bVisible
        .DisplayAlerts = bVisible
        .EnableAnimations = bVisible
        .EnableEvents = bVisible
        .EnableLargeOperationAlert = bVisible
        .EnableSound = bVisible
      End With
      If bVisible AndAlso bReleaseIfVisible Then
        '--The following statements release the created excel process, which
        '--otherwise sits waiting for the user to interact with the Excel interface
        '--AIM:  Release only those visible processes created by this method.
        System.Runtime.InteropServices.Marshal.ReleaseComObject(oExcel)
      End If
    End If

  End Sub

  ''' <summary>
  ''' .xls formats allow 65536 rows and Open XML allows 1048576. Any other format returns 0.
  ''' </summary>
  Public Shared Function GetExcelMaximumRows(XlFileFormat As XlFileFormat) As Integer

    Select Case XlFileFormat

      Case Microsoft.Office.Interop.Excel.XlFileFormat.xlWorkbookNormal,
           Microsoft.Office.Interop.Excel.XlFileFormat.xlExcel8
        Return 65536

      Case Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbook
        Return 1048576

    End Select

    Return 0

  End Function

End Class
