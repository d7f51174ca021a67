Imports System.Runtime.Serialization
Imports Tormevo.Framework

''' <summary>
''' Object represents a set of values to be filtered by when querying the <see cref="VendorContactPerson"/> entity.
''' </summary>
<Serializable>
<DataContract>
Partial Public Class VendorContactPersonFilter

    <DataMember()>
    Public Property IDs As IEnumerable(Of Integer)

    <DataMember()>
    Public Property VendorIDs As IEnumerable(Of Integer)

    <DataMember()>
    Public Property VendorParentIDs As IEnumerable(Of Integer)

    ''' <summary>
    ''' Nullable so that leaving it unset stays distinct from asking for False.
    ''' </summary>
    <DataMember()>
    Public Property IsPrimary As Boolean?

    ''' <summary>
    ''' Arrays and lists are both converted with AsSafeQueryable and passed to Search, keeping
    ''' one set of matching rules for all inputs.
    ''' </summary>
    Public Function Search(ParamArray values() As VendorContactPerson) As IQueryable(Of VendorContactPerson)
        Return Search(values.AsSafeQueryable)
    End Function ' Search(ParamArray values() As VendorContactPerson) As IQueryable(Of VendorContactPerson)

    Public Function Search(values As IEnumerable(Of VendorContactPerson)) As IQueryable(Of VendorContactPerson)
        Return Search(values.AsSafeQueryable)
    End Function ' Search(values As IEnumerable(Of VendorContactPerson)) As IQueryable(Of VendorContactPerson)

    ''' <summary>
    ''' Applies the criteria that are set to the query; Nothing gives Nothing.
    ''' </summary>
    Public Function Search(values As IQueryable(Of VendorContactPerson)) As IQueryable(Of VendorContactPerson)
        If values Is Nothing Then Return Nothing
        Dim result As IQueryable(Of VendorContactPerson) = values
        If IDs IsNot Nothing Then
            Dim idList As List(Of Integer) = IDs.ToList()
            result = result.Where(Function(a) idList.Contains(a.ID))
        End If
        If VendorIDs IsNot Nothing Then
            Dim vendorIDList As List(Of Integer) = VendorIDs.ToList()
            result = result.Where(Function(a) a.VendorID.HasValue AndAlso vendorIDList.Contains(a.VendorID.Value))
        End If
        If VendorParentIDs IsNot Nothing Then
            Dim vendorParentIDList As List(Of Integer) = VendorParentIDs.ToList()
            result = result.Where(Function(a) a.VendorParentID.HasValue AndAlso vendorParentIDList.Contains(a.VendorParentID.Value))
        End If
        If IsPrimary.HasValue Then
            Dim isPrimaryValue = IsPrimary.Value
            result = result.Where(Function(a) If(a.IsPrimary, False) = isPrimaryValue)
        End If
        Return result
    End Function

End Class ' VendorContactPersonFilter
