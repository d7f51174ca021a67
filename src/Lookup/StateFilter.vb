Imports Tormevo.Framework

Namespace Lookup
    ''' <summary>
    ''' Filter for searching states
    ''' </summary>
    <Serializable>
    <System.Runtime.Serialization.DataContract>
    Partial Public Class StateFilter

        ''' <summary>
        ''' Filter by multiple ID values.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()>
        Public Property IDs As IEnumerable(Of Integer)

        ''' <summary>
        ''' Search for values.
        ''' </summary>
        Public Function Search(ParamArray values() As State) As IQueryable(Of State)
            ' The ParamArray form lets callers pass states inline. The array goes through
            ' AsSafeQueryable before searching.
            Return Search(values.AsSafeQueryable)
        End Function

        ''' <summary>
        ''' Search for values.
        ''' </summary>
        Public Function Search(values As IEnumerable(Of State)) As IQueryable(Of State)
            ' Any enumerable also goes through AsSafeQueryable before searching.
            Return Search(values.AsSafeQueryable)
        End Function

        ''' <summary>
        ''' Applies the criteria that are set to the query; Nothing gives Nothing.
        ''' </summary>
        Public Function Search(values As IQueryable(Of State)) As IQueryable(Of State)
            If values Is Nothing Then Return Nothing
            Dim result As IQueryable(Of State) = values
            If IDs IsNot Nothing Then
                Dim idList As List(Of Integer) = IDs.ToList()
                result = result.Where(Function(a) idList.Contains(a.ID))
            End If
            Return result
        End Function

    End Class
End Namespace
