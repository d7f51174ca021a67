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

    End Class
End Namespace
