Imports Tormevo.Framework

Imports System.Runtime.Serialization
<Serializable(), DataContract()>
Partial Public Class CountyFilter
    <DataMember()>
    Public Property IDs As IEnumerable(Of Integer)

    ''' <summary>
    ''' ParamArray lets callers list counties directly; the values are wrapped with AsSafeQueryable
    ''' before searching.
    ''' </summary>
    Public Function Search(ParamArray values() As County) As IQueryable(Of County)
        Return Search(values.AsSafeQueryable())
    End Function

    Public Function Search(values As IEnumerable(Of County)) As IQueryable(Of County)
        Return Search(values.AsSafeQueryable())
    End Function
End Class
