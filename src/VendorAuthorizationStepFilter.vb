' Narrows a set of vendor authorization step records to those that meet every criterion that is
' set, joining the criteria with AND. A list property left as Nothing, or IsCompleted with no
' value, adds no condition. The array and enumerable overloads pass their input through
' AsSafeQueryable and then forward to the IQueryable overload, which appends one Where clause per
' set criterion. Because the result stays an IQueryable, the conditions are evaluated only when
' the caller enumerates it.
Imports System.Runtime.Serialization
Imports Tormevo.Framework

''' <summary>
''' Object represents a set of values to be filtered by when querying the <see cref="VendorAuthorizationStep"/> entity.
''' </summary>
<Serializable>
<DataContract>
Partial Public Class VendorAuthorizationStepFilter

    ''' <summary>
    ''' An empty list is different from Nothing: an empty list matches no rows, because Contains on
    ''' an empty list is always false. This holds for every ID list in this filter.
    ''' </summary>
    <DataMember()>
    Public Property IDs As IEnumerable(Of Integer)

    <DataMember()>
    Public Property VendorAuthorizationIDs As IEnumerable(Of Integer)

    <DataMember()>
    Public Property SystemDefinedVendorAuthorizationStepIDs As IEnumerable(Of Integer)

    <DataMember()>
    Public Property UserDefinedVendorAuthorizationStepIDs As IEnumerable(Of Integer)

    <DataMember()>
    Public Property IsCompleted As Boolean?

    Public Function Search(ParamArray values() As VendorAuthorizationStep) As IQueryable(Of VendorAuthorizationStep)
        Return Search(values.AsSafeQueryable)
    End Function ' Search(ParamArray values() As VendorAuthorizationStep) As IQueryable(Of VendorAuthorizationStep)

    Public Function Search(values As IEnumerable(Of VendorAuthorizationStep)) As IQueryable(Of VendorAuthorizationStep)
        Return Search(values.AsSafeQueryable)
    End Function ' Search(values As IEnumerable(Of VendorAuthorizationStep)) As IQueryable(Of VendorAuthorizationStep)

    ''' <summary>
    ''' Applies the criteria that are set to the query; Nothing gives Nothing.
    ''' </summary>
    Public Function Search(values As IQueryable(Of VendorAuthorizationStep)) As IQueryable(Of VendorAuthorizationStep)
        ' A Nothing source gives Nothing rather than an empty query, so callers must check the
        ' result before enumerating it.
        If values Is Nothing Then Return Nothing
        Dim result As IQueryable(Of VendorAuthorizationStep) = values
        If IDs IsNot Nothing Then
            ' ToList always builds a new list, so the lambda captures a fixed copy. Later changes
            ' to IDs do not alter a query that has already been returned.
            Dim idList As List(Of Integer) = IDs.ToList()
            result = result.Where(Function(a) idList.Contains(a.ID))
        End If
        If VendorAuthorizationIDs IsNot Nothing Then
            Dim vendorAuthorizationIDList As List(Of Integer) = VendorAuthorizationIDs.ToList()
            result = result.Where(Function(a) vendorAuthorizationIDList.Contains(a.VendorAuthorizationID))
        End If
        If SystemDefinedVendorAuthorizationStepIDs IsNot Nothing Then
            Dim systemDefinedVendorAuthorizationStepIDList As List(Of Integer) = SystemDefinedVendorAuthorizationStepIDs.ToList()
            ' Rows with no system-defined step ID are dropped whenever this criterion is set. For
            ' example, with the list {3}, a row whose ID is Nothing fails HasValue and is
            ' excluded, and one with 3 is kept.
            result = result.Where(Function(a) a.SystemDefinedVendorAuthorizationStepID.HasValue AndAlso systemDefinedVendorAuthorizationStepIDList.Contains(a.SystemDefinedVendorAuthorizationStepID.Value))
        End If
        If UserDefinedVendorAuthorizationStepIDs IsNot Nothing Then
            Dim userDefinedVendorAuthorizationStepIDList As List(Of Integer) = UserDefinedVendorAuthorizationStepIDs.ToList()
            result = result.Where(Function(a) a.UserDefinedVendorAuthorizationStepID.HasValue AndAlso userDefinedVendorAuthorizationStepIDList.Contains(a.UserDefinedVendorAuthorizationStepID.Value))
        End If
        If IsCompleted.HasValue Then
            ' The value is copied into a local so the lambda captures a plain Boolean rather than
            ' the nullable property.
            Dim isCompletedValue = IsCompleted.Value
            ' True keeps rows that have a CompletedDatetime, and False keeps rows where it is
            ' Nothing.
            result = result.Where(Function(a) a.CompletedDatetime.HasValue = isCompletedValue)
        End If
        Return result
    End Function

End Class ' VendorAuthorizationStepFilter
