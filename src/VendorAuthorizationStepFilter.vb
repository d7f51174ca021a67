Imports System.Runtime.Serialization
Imports Tormevo.Framework

''' <summary>
''' Object represents a set of values to be filtered by when querying the <see cref="VendorAuthorizationStep"/> entity.
''' </summary>
<Serializable>
<DataContract>
Partial Public Class VendorAuthorizationStepFilter

    <DataMember()>
    Public Property IDs As IEnumerable(Of Integer)

    <DataMember()>
    Public Property VendorAuthorizationIDs As IEnumerable(Of Integer)

    <DataMember()>
    Public Property SystemDefinedVendorAuthorizationStepIDs As IEnumerable(Of Integer)

    <DataMember()>
    Public Property UserDefinedVendorAuthorizationStepIDs As IEnumerable(Of Integer)

    ''' <summary>
    ''' Nullable, so leaving it unset (Nothing) is a different filter value from setting it to
    ''' False.
    ''' </summary>
    <DataMember()>
    Public Property IsCompleted As Boolean?

    ''' <summary>
    ''' Lets callers pass steps directly as arguments. Like the IEnumerable overload, it
    ''' converts them with AsSafeQueryable and reuses Search.
    ''' </summary>
    Public Function Search(ParamArray values() As VendorAuthorizationStep) As IQueryable(Of VendorAuthorizationStep)
        Return Search(values.AsSafeQueryable)
    End Function ' Search(ParamArray values() As VendorAuthorizationStep) As IQueryable(Of VendorAuthorizationStep)

    Public Function Search(values As IEnumerable(Of VendorAuthorizationStep)) As IQueryable(Of VendorAuthorizationStep)
        Return Search(values.AsSafeQueryable)
    End Function ' Search(values As IEnumerable(Of VendorAuthorizationStep)) As IQueryable(Of VendorAuthorizationStep)

End Class ' VendorAuthorizationStepFilter
