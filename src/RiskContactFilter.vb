Imports Tormevo.Framework
<Serializable, Runtime.Serialization.DataContract>
Partial Public Class RiskContactFilter

    <Runtime.Serialization.DataMember>
    Public Property IDs As IEnumerable(Of Integer)

    <Runtime.Serialization.DataMember>
    Public Property IndividualIDs As IEnumerable(Of Integer)

    <Runtime.Serialization.DataMember>
    Public Property ContactStartDate As Date?

    <Runtime.Serialization.DataMember>
    Public Property ContactEndDate As Date?

    ''' <summary>
    ''' Both overloads wrap the values with AsSafeQueryable and pass them to the Search overload
    ''' that takes a queryable, so the filtering lives in one place.
    ''' </summary>
    Public Overloads Function Search(ParamArray values() As RiskContact) As IQueryable(Of RiskContact)
        Return Search(values.AsSafeQueryable)
    End Function

    Public Overloads Function Search(values As IEnumerable(Of RiskContact)) As IQueryable(Of RiskContact)
        Return Search(values.AsSafeQueryable)
    End Function

End Class
