' Filters County queries by an optional set of IDs. The array and enumerable overloads convert
' their input with AsSafeQueryable and pass it to the IQueryable overload, which does the
' filtering.
Imports Tormevo.Framework

Imports System.Runtime.Serialization
<Serializable(), DataContract()>
Partial Public Class CountyFilter
    <DataMember()>
    Public Property IDs As IEnumerable(Of Integer)

    Public Function Search(ParamArray values() As County) As IQueryable(Of County)
        Return Search(values.AsSafeQueryable())
    End Function

    Public Function Search(values As IEnumerable(Of County)) As IQueryable(Of County)
        Return Search(values.AsSafeQueryable())
    End Function

    ''' <summary>
    ''' Applies the criteria that are set to the query; Nothing gives Nothing.
    ''' </summary>
    Public Function Search(values As IQueryable(Of County)) As IQueryable(Of County)
        If values Is Nothing Then Return Nothing
        Dim result As IQueryable(Of County) = values
        ' When IDs is Nothing the query is left unfiltered. An empty IDs collection matches no
        ' counties, because Contains is false for every ID.
        If IDs IsNot Nothing Then
            ' Enumerates IDs once into a list, so the deferred query uses that fixed snapshot.
            Dim idList As List(Of Integer) = IDs.ToList()
            result = result.Where(Function(a) idList.Contains(a.ID))
        End If
        Return result
    End Function
End Class
