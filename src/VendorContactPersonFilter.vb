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

End Class ' VendorContactPersonFilter
