' Describes one sort key as a field name and a direction, compares keys by value, and turns a list
' of keys into sort text of "field ASC/DESC" pairs joined by commas. The FieldName setter rejects
' blank names, including when the data contract serializer fills the property.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Text

<DataContract()>
Public Class SortDescription
    'fields
    Private m_FieldName As String

    'constructor
    Public Sub New()
    End Sub

    Public Sub New(ByVal fieldName As String, ByVal direction As ListSortDirection)
        Me.FieldName = fieldName
        Me.Direction = direction
    End Sub

    <DataMember()>
    Public Property FieldName As String
        Get
            Return Me.m_FieldName
        End Get
        Set(ByVal value As String)
            If Not String.IsNullOrWhiteSpace(value) Then
                Me.m_FieldName = value
            Else
                Throw New ArgumentNullException("FieldName", "FieldName cannot be null or empty.")
            End If
        End Set
    End Property

    <DataMember()>
    Public Property Direction As ListSortDirection

    ''' <summary>
    ''' Both operands must be non-Nothing, since each operator reads FieldName directly.
    ''' </summary>
    Public Shared Operator =(ByVal first As SortDescription, ByVal second As SortDescription) As Boolean
        Return first.FieldName = second.FieldName And first.Direction = second.Direction
    End Operator

    Public Shared Operator <>(ByVal first As SortDescription, ByVal second As SortDescription) As Boolean
        Return first.FieldName <> second.FieldName Or first.Direction <> second.Direction
    End Operator

    ''' <summary>
    ''' Compares the two arguments and ignores the instance it is called on.
    ''' </summary>
    Public Shadows Function Equals(ByVal x As SortDescription, ByVal y As SortDescription) As Boolean
        Return x = y
    End Function

    Public Shared Shadows Function GetSortString(ByVal sortFields As List(Of SortDescription)) As String
        Dim sb As New StringBuilder
        Dim sortString As String
        Dim res As String = Nothing

        If sortFields IsNot Nothing AndAlso sortFields.Count > 0 Then
            For Each mSortField As SortDescription In sortFields
                sb.Append(mSortField.FieldName + " ")
                sb.Append(If(mSortField.Direction = ListSortDirection.Ascending, "ASC", "DESC") + " , ")
            Next
            ' Trimming drops the final space so that Remove cuts the trailing comma. For example,
            ' Name Ascending and Date Descending give "Name ASC , Date DESC " with one space left
            ' at the end. A Nothing or empty list returns Nothing.
            sortString = sb.ToString.Trim
            res = sortString.Remove(sortString.Length - 1, 1)
        End If
        Return res
    End Function
End Class
