Imports System.Runtime.Serialization
Imports Tormevo.Framework

''' <summary>
''' Object represents a set of values to be filtered by when querying the <see cref="VendorToVendorOwner"/> entity.
''' </summary>
<Serializable>
<DataContract>
Partial Public Class VendorToVendorOwnerFilter

    <DataMember()>
    Public Property IDs As IEnumerable(Of Integer)

    <DataMember()>
    Public Property VendorIDs As IEnumerable(Of Integer)

    <DataMember()>
    Public Property PersonIDs As IEnumerable(Of Integer)

    ''' <summary>
    ''' Nullable so that Nothing stays distinct from False. A filter built without setting it
    ''' carries Nothing, not False.
    ''' </summary>
    <DataMember()>
    Public Property IsActive As Boolean?

    <DataMember()>
    Public Property PhoneIDs As IEnumerable(Of Integer)

    <DataMember()>
    Public Property AddressIDs As IEnumerable(Of Integer)

    ''' <summary>
    ''' Both overloads wrap their input with AsSafeQueryable and pass it on to Search, so an
    ''' array or a list is matched by the same criteria.
    ''' </summary>
    Public Function Search(ParamArray values() As VendorToVendorOwner) As IQueryable(Of VendorToVendorOwner)
        Return Search(values.AsSafeQueryable)
    End Function ' Search(ParamArray values() As VendorToVendorOwner) As IQueryable(Of VendorToVendorOwner)

    Public Function Search(values As IEnumerable(Of VendorToVendorOwner)) As IQueryable(Of VendorToVendorOwner)
        Return Search(values.AsSafeQueryable)
    End Function ' Search(values As IEnumerable(Of VendorToVendorOwner)) As IQueryable(Of VendorToVendorOwner)

End Class ' VendorToVendorOwnerFilter
