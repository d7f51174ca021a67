' Gathers Entity Framework ObjectParameter values and turns them into SqlParameter arrays for raw
' SQL commands. The typed Add overloads drop values that count as unset and append the rest to the
' inherited list: null or empty strings, null or zero-length byte arrays, nullables without a
' value, Guid.Empty, and Date.MinValue or Date.MaxValue. ToStoreQueryArray walks the list in
' insertion order, prefixes each name with "@" and picks a SqlDbType from the value's type code.
' Dispose empties the list the first time it is called.
Imports System.Collections.Generic
Imports System.Data.Entity
Imports System.Data.Entity.Core.Objects
Imports System.Linq.Expressions
Imports System.Data.SqlClient

Public Class ObjectParameters
    Inherits List(Of ObjectParameter)
    Implements IDisposable

#Region " IDisposable Support "
    ''' <summary>
    ''' Becomes True on the first Dispose call, so later calls skip the Clear.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

#Region " Public Methods "
    ''' <summary>
    ''' Appends the parameter as given, with none of the filtering the typed overloads apply.
    ''' </summary>
    Public Overridable Sub Add(ByVal Parameter As ObjectParameter)
        MyBase.Add(Parameter)
    End Sub

    Public Overridable Sub Add(ByVal ParameterName As String, ByVal Value As Boolean)
        MyBase.Add(New ObjectParameter(ParameterName, Value))
    End Sub

    ''' <summary>
    ''' A nullable without a value adds nothing rather than a DBNull parameter; a set value is
    ''' passed on to the Boolean overload.
    ''' </summary>
    Public Overridable Sub Add(ByVal ParameterName As String, ByVal Value As Boolean?)
        If Value.HasValue Then
            If Value.HasValue Then
                Me.Add(ParameterName, Value.Value)
            End If
        End If
    End Sub

    Public Overridable Sub Add(ByVal ParameterName As String, ByVal Value As Byte)
        MyBase.Add(New ObjectParameter(ParameterName, Value))
    End Sub

    ''' <summary>
    ''' Null or zero-length arrays are dropped, so an empty blob never reaches the query.
    ''' </summary>
    Public Overridable Sub Add(ByVal ParameterName As String, ByVal Value As Byte())
        If Value IsNot Nothing Then
            If Value.Length > 0 Then
                MyBase.Add(New ObjectParameter(ParameterName, Value))
            End If
        End If
    End Sub

    Public Overridable Sub Add(ByVal ParameterName As String, ByVal Value As Char)
        If Not String.IsNullOrEmpty(Value) Then MyBase.Add(New ObjectParameter(ParameterName, Value))
    End Sub

    Public Overridable Sub Add(ByVal ParameterName As String, ByVal Value As Date)
        ' Both comparisons are strict, so Date.MinValue, which an unassigned Date holds, and
        ' Date.MaxValue both fail and add no parameter.
        If Date.MinValue < Value AndAlso Value < Date.MaxValue Then MyBase.Add(New ObjectParameter(ParameterName, Value))
    End Sub

    Public Overridable Sub Add(ByVal ParameterName As String, ByVal Value As Decimal)
        MyBase.Add(New ObjectParameter(ParameterName, Value))
    End Sub

    Public Overridable Sub Add(ByVal ParameterName As String, ByVal Value As Double)
        MyBase.Add(New ObjectParameter(ParameterName, Value))
    End Sub

    Public Overridable Sub Add(ByVal ParameterName As String, ByVal Value As Integer)
        MyBase.Add(New ObjectParameter(ParameterName, Value))
    End Sub

    Public Overridable Sub Add(ByVal ParameterName As String, ByVal Value As Long)
        MyBase.Add(New ObjectParameter(ParameterName, Value))
    End Sub

    ''' <summary>
    ''' Passes a set value on to the Integer overload; Nothing adds no entry.
    ''' </summary>
    Public Overridable Sub Add(ByVal ParameterName As String, ByVal Value As Integer?)
        If Value.HasValue Then Me.Add(ParameterName, Value.Value)
    End Sub

    ''' <summary>
    ''' Passes a set value on to the Long overload; Nothing adds no entry.
    ''' </summary>
    Public Overridable Sub Add(ByVal ParameterName As String, ByVal Value As Long?)
        If Value.HasValue Then Me.Add(ParameterName, Value.Value)
    End Sub

    Public Overridable Sub Add(ByVal ParameterName As String, ByVal Value As Short)
        MyBase.Add(New ObjectParameter(ParameterName, Value))
    End Sub

    Public Overridable Sub Add(ByVal ParameterName As String, ByVal Value As Single)
        MyBase.Add(New ObjectParameter(ParameterName, Value))
    End Sub

    Public Overridable Sub Add(ByVal ParameterName As String, ByVal Value As String)
        ' Nothing and "" are skipped, but whitespace-only strings are still added.
        If Not String.IsNullOrEmpty(Value) Then MyBase.Add(New ObjectParameter(ParameterName, Value))
    End Sub

    Public Overridable Sub Add(ByVal ParameterName As String, ByVal Value As Guid)
        ' Guid.Empty is treated as unset.
        If Not Value.Equals(Guid.Empty) Then MyBase.Add(New ObjectParameter(ParameterName, Value))
    End Sub

    ''' <summary>
    ''' Builds one SqlParameter per list entry whose type it can map; the others are left out, so
    ''' the array can be shorter than the list.
    ''' </summary>
    Public Overridable Function ToStoreQueryArray() As SqlParameter()
        Dim LResult As New List(Of SqlParameter)
        For Each LOParam As ObjectParameter In Me
            ' A name of "Id" becomes "@Id", while "@Id" is kept unchanged.
            Dim LName As String = If(LOParam.Name.StartsWith("@"), LOParam.Name, "@" & LOParam.Name)
            Dim LSParam As SqlParameter = Nothing
            Select Case Type.GetTypeCode(LOParam.ParameterType)
                Case TypeCode.Boolean
                    LSParam = New SqlParameter(LName, SqlDbType.Bit)
                    ' CByte(True) is 255 in Visual Basic, and masking with 1 turns it into 1,
                    ' while False stays 0.
                    LSParam.Value = CByte(LOParam.Value) And 1
                Case TypeCode.Byte
                    LSParam = New SqlParameter(LName, SqlDbType.TinyInt)
                    LSParam.Value = LOParam.Value
                Case TypeCode.Char
                    LSParam = New SqlParameter(LName, SqlDbType.VarChar)
                    LSParam.Value = LOParam.Value
                Case TypeCode.DateTime
                    LSParam = New SqlParameter(LName, SqlDbType.DateTime)
                    LSParam.Value = LOParam.Value
                Case TypeCode.Decimal
                    LSParam = New SqlParameter(LName, SqlDbType.Decimal)
                    LSParam.Value = LOParam.Value
                Case TypeCode.Double
                    LSParam = New SqlParameter(LName, SqlDbType.Float)
                    LSParam.Value = LOParam.Value
                Case TypeCode.Empty
                    'Silently discard entry
                Case TypeCode.Int16
                    LSParam = New SqlParameter(LName, SqlDbType.SmallInt)
                    LSParam.Value = LOParam.Value
                Case TypeCode.Int32
                    LSParam = New SqlParameter(LName, SqlDbType.Int)
                    LSParam.Value = LOParam.Value
                Case TypeCode.Int64
                    LSParam = New SqlParameter(LName, SqlDbType.BigInt)
                    LSParam.Value = LOParam.Value
                ' Only byte arrays are mapped here. Guid values also report TypeCode.Object and,
                ' not being byte arrays, get no SqlParameter.
                Case TypeCode.Object
                    If TypeOf LOParam.Value Is Byte() Then
                        LSParam = New SqlParameter(LName, SqlDbType.VarBinary)
                        LSParam.Value = LOParam.Value
                    End If
                ' SByte values also map to TinyInt, the same as Byte.
                Case TypeCode.SByte
                    LSParam = New SqlParameter(LName, SqlDbType.TinyInt)
                    LSParam.Value = LOParam.Value
                Case TypeCode.Single
                    LSParam = New SqlParameter(LName, SqlDbType.Real)
                    LSParam.Value = LOParam.Value
                Case TypeCode.String
                    LSParam = New SqlParameter(LName, SqlDbType.VarChar)
                    LSParam.Value = LOParam.Value
            End Select
            ' Cases that left LSParam as Nothing are skipped here.
            If LSParam IsNot Nothing Then LResult.Add(LSParam)
        Next
        Return LResult.ToArray
    End Function
#End Region



    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If

            ' Clear runs whether disposing is True or False, but only on the first call.
            Me.Clear()
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Prevents the finalizer from running for this instance.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
