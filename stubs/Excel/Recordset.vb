' Stand-in for ADODB (ActiveX Data Objects), which is not here: an in-memory Recordset of appended fields and added
' rows, as the project's callers build one for Range.CopyFromRecordset. Written from the callers; CreateObject
' ("ADODB.Recordset") reaches it through the ProgId attribute.
Imports System.Runtime.InteropServices

Namespace ADODB

  ''' <summary>
  ''' Rows of field values. AddNew adds a row and makes it current; Fields(i).Value reads or writes the current row.
  ''' </summary>
  <ProgId("ADODB.Recordset")>
  Public Class Recordset

    Friend ReadOnly Records As New List(Of Object())
    Private ReadOnly m_Fields As Fields
    Private m_Current As Integer = -1

    Public Sub New()
      m_Fields = New Fields(Me)
    End Sub

    Public Property CursorLocation As Object

    Public ReadOnly Property Fields As Fields
      Get
        Return m_Fields
      End Get
    End Property

    Public ReadOnly Property RecordCount As Integer
      Get
        Return Records.Count
      End Get
    End Property

    ''' <summary>
    ''' Without a Source or connection the recordset lives only in memory and starts empty.
    ''' </summary>
    Public Sub Open(Optional Source As Object = Nothing, Optional ActiveConnection As Object = Nothing, Optional CursorType As Object = Nothing, Optional LockType As Object = Nothing, Optional Options As Object = Nothing)
      Records.Clear()
      m_Current = -1
    End Sub

    Public Sub AddNew(Optional FieldList As Object = Nothing, Optional Values As Object = Nothing)
      Records.Add(New Object(m_Fields.Count - 1) {})
      m_Current = Records.Count - 1
    End Sub

    Public Sub MoveFirst()
      m_Current = If(Records.Count > 0, 0, -1)
    End Sub

    Public Sub Close()
      Records.Clear()
      m_Current = -1
    End Sub

    Friend Property CurrentValue(index As Integer) As Object
      Get
        Return Records(m_Current)(index)
      End Get
      Set(value As Object)
        Records(m_Current)(index) = value
      End Set
    End Property

  End Class

  ''' <summary>
  ''' The fields of a recordset, by 0-based position.
  ''' </summary>
  Public Class Fields

    Private ReadOnly m_Recordset As Recordset
    Private ReadOnly m_List As New List(Of Field)

    Friend Sub New(recordset As Recordset)
      m_Recordset = recordset
    End Sub

    Public Sub Append(Name As String, Type As Object, Optional DefinedSize As Object = Nothing, Optional Attrib As Object = Nothing, Optional FieldValue As Object = Nothing)
      m_List.Add(New Field(m_Recordset, m_List.Count))
    End Sub

    Public ReadOnly Property Count As Integer
      Get
        Return m_List.Count
      End Get
    End Property

    Default Public ReadOnly Property Item(Index As Object) As Field
      Get
        Return m_List(CInt(Index))
      End Get
    End Property

  End Class

  ''' <summary>
  ''' One field: its value in the current row. The callers' name, type, size and attributes are not kept.
  ''' </summary>
  Public Class Field

    Private ReadOnly m_Recordset As Recordset
    Private ReadOnly m_Index As Integer

    Friend Sub New(recordset As Recordset, index As Integer)
      m_Recordset = recordset
      m_Index = index
    End Sub

    Public Property Value As Object
      Get
        Return m_Recordset.CurrentValue(m_Index)
      End Get
      Set(value As Object)
        m_Recordset.CurrentValue(m_Index) = value
      End Set
    End Property

  End Class

End Namespace
