' Stand-in for Microsoft Excel (Office interop), a host program that is not here: an in-memory workbook.
' Written from the project's callers. There is no COM: New Application, or CreateObject("Excel.Application"),
' which Mono's VB runtime resolves through the ProgId attribute, gives this class.
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Excel

  ''' <summary>
  ''' One Excel instance: its open workbooks and the switches the callers set. It has no window.
  ''' </summary>
  <ProgId("Excel.Application")>
  Public Class Application

    Private ReadOnly m_Workbooks As New Workbooks

    Public ReadOnly Property Workbooks As Workbooks
      Get
        Return m_Workbooks
      End Get
    End Property

    Public Property Visible As Boolean = False
    Public Property DisplayAlerts As Boolean = True
    Public Property EnableAnimations As Boolean = True
    Public Property EnableEvents As Boolean = True
    Public Property EnableLargeOperationAlert As Boolean = True
    Public Property EnableSound As Boolean = True

    ''' <summary>
    ''' The handle of the main window: 0, since the stand-in shows none.
    ''' </summary>
    Public ReadOnly Property Hwnd As Integer
      Get
        Return 0
      End Get
    End Property

    ''' <summary>
    ''' Ends the instance: open workbooks are dropped without saving, as no one is there to answer a prompt.
    ''' </summary>
    Public Sub Quit()
      For Each book As Workbook In m_Workbooks
        book.Close(False)
      Next
    End Sub

  End Class

  ''' <summary>
  ''' The open workbooks of an Application. Enumerates a snapshot, so a workbook may close itself inside a For Each.
  ''' </summary>
  Public Class Workbooks
    Implements IEnumerable

    Private ReadOnly m_Books As New List(Of Workbook)
    Private m_BookNumber As Integer

    ''' <summary>
    ''' A new workbook "BookN" with one empty sheet "Sheet1".
    ''' </summary>
    Public Function Add(Optional Template As Object = Nothing) As Workbook
      m_BookNumber += 1
      Dim book As New Workbook(Me, "Book" & m_BookNumber)
      book.Sheets.Add()
      m_Books.Add(book)
      Return book
    End Function

    ''' <summary>
    ''' Opens a file that Workbook.Save or SaveAs wrote.
    ''' </summary>
    Public Function Open(Filename As String) As Workbook
      Dim book As Workbook = Workbook.Load(Me, IO.Path.GetFullPath(Filename))
      m_Books.Add(book)
      Return book
    End Function

    Friend Sub Remove(book As Workbook)
      m_Books.Remove(book)
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
      Return m_Books.ToArray().GetEnumerator()
    End Function

  End Class

End Namespace
