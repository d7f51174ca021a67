' Filters RiskContact records by optional ID lists and an inclusive contact-date range, and the
' filter itself can be serialized as a data contract. The array and sequence overloads turn their
' input into a queryable with AsSafeQueryable and pass it to the IQueryable overload. That
' overload chains one Where for each criterion that is set, so the set criteria combine as AND. A
' criterion left as Nothing, or a date without a value, leaves that field unfiltered.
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

    Public Overloads Function Search(ParamArray values() As RiskContact) As IQueryable(Of RiskContact)
        Return Search(values.AsSafeQueryable)
    End Function

    Public Overloads Function Search(values As IEnumerable(Of RiskContact)) As IQueryable(Of RiskContact)
        Return Search(values.AsSafeQueryable)
    End Function

    ''' <summary>
    ''' Applies the criteria that are set to the query; Nothing gives Nothing.
    ''' </summary>
    Public Overloads Function Search(values As IQueryable(Of RiskContact)) As IQueryable(Of RiskContact)
        If values Is Nothing Then Return Nothing
        Dim result As IQueryable(Of RiskContact) = values
        If IDs IsNot Nothing Then
            ' The sequence is read into a list once before the query is built, and an empty list
            ' matches no rows rather than being ignored.
            Dim idList As List(Of Integer) = IDs.ToList()
            result = result.Where(Function(a) idList.Contains(a.ID))
        End If
        If IndividualIDs IsNot Nothing Then
            Dim individualIDList As List(Of Integer) = IndividualIDs.ToList()
            result = result.Where(Function(a) individualIDList.Contains(a.IndividualID))
        End If
        If ContactStartDate.HasValue Then
            ' Copying into a local means the deferred query keeps this value even if the property
            ' is changed later.
            Dim contactStartDateValue = ContactStartDate.Value
            ' Both bounds are inclusive: a start and end of the same day keep contacts whose
            ' ContactDate equals that value.
            result = result.Where(Function(a) a.ContactDate >= contactStartDateValue)
        End If
        If ContactEndDate.HasValue Then
            Dim contactEndDateValue = ContactEndDate.Value
            result = result.Where(Function(a) a.ContactDate <= contactEndDateValue)
        End If
        Return result
    End Function

End Class
