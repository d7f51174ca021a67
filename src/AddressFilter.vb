Imports System.Runtime.Serialization

''' <summary>
''' Object represents a set of values to be filtered by when querying the <see cref="Address"/> entity.
''' </summary>
<Serializable(), DataContract>
Partial Public Class AddressFilter
    ''' <summary>
    ''' Nothing leaves the ID unfiltered.
    ''' </summary>
    <DataMember>
    Public Property IDs As IEnumerable(Of Integer)

    Public Function Search(values As IQueryable(Of Address)) As IQueryable(Of Address)
        If values Is Nothing Then Return Nothing
        Dim result As IQueryable(Of Address) = values
        If IDs IsNot Nothing Then
            Dim idList As List(Of Integer) = IDs.ToList()
            result = result.Where(Function(a) idList.Contains(a.ID))
        End If
        Return result
    End Function
End Class
