Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports Tormevo.Framework.Attributes

Namespace Global.Tormevo.Framework
    ''' <summary>
    ''' Extension methods of the framework. The module sits in Tormevo.Framework, so both
    ''' "Imports Tormevo.Framework" and "Imports Tormevo.Framework.ExtensionMethods" bring them
    ''' into scope.
    ''' </summary>
    Public Module ExtensionMethods

        ''' <summary>
        ''' The StringEnumValue text of an enum member, or the member name when it has none. A
        ''' value with no named member gives its number.
        ''' </summary>
        <Extension()>
        Public Function StringValue(ByVal value As [Enum]) As String
            Dim fi As FieldInfo = value.GetType().GetField(value.ToString())
            If fi IsNot Nothing Then
                Dim attribute As StringEnumValue = CType(System.Attribute.GetCustomAttribute(fi, GetType(StringEnumValue)), StringEnumValue)
                If attribute IsNot Nothing Then Return attribute.Value
            End If
            Return value.ToString()
        End Function

        ''' <summary>
        ''' A time of day as display text, for example 09:30 AM or 02:15 PM.
        ''' </summary>
        <Extension()>
        Public Function StringValue(ByVal value As TimeSpan) As String
            Return New DateTime(0).Add(value).ToString("hh:mm tt")
        End Function

        ''' <summary>
        ''' The values as an IQueryable. Nothing gives an empty query, and a source that is
        ''' already an IQueryable is returned as it is.
        ''' </summary>
        <Extension()>
        Public Function AsSafeQueryable(Of T)(ByVal values As IEnumerable(Of T)) As IQueryable(Of T)
            If values Is Nothing Then Return Enumerable.Empty(Of T)().AsQueryable()
            Return values.AsQueryable()
        End Function

        ''' <summary>
        ''' Each byte's number written one after another, for example {1, 1, 0} gives "110".
        ''' </summary>
        <Extension()>
        Public Function ToStringValue(ByVal value As Byte()) As String
            Return String.Concat(value.Select(Function(b) b.ToString()))
        End Function

        ''' <summary>
        ''' Runs action on every item in parallel and returns one result per item, in the order
        ''' of the items.
        ''' </summary>
        <Extension()>
        Public Function ParallelExecute(Of TItem, TResult)(ByVal items As IEnumerable(Of TItem), ByVal action As Func(Of TItem, TResult)) As List(Of TResult)
            Return items.AsParallel().AsOrdered().Select(action).ToList()
        End Function

    End Module
End Namespace
