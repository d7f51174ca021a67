' Narrows vendor-to-owner link records to those that meet every criterion that is set, joining the
' criteria with AND; criteria left as Nothing add no condition. IDs, VendorIDs and IsActive test
' the link itself, while PersonIDs, PhoneIDs and AddressIDs reach through the linked VendorOwner.
' The array and enumerable overloads pass their input through AsSafeQueryable and forward to the
' IQueryable overload, which appends one Where clause per criterion.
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

    ''' <summary>
    ''' This criterion and PhoneIDs and AddressIDs match fields of the linked owner, not the link.
    ''' When any of them is set, links without a VendorOwner are dropped.
    ''' </summary>
    <DataMember()>
    Public Property PersonIDs As IEnumerable(Of Integer)

    <DataMember()>
    Public Property IsActive As Boolean?

    <DataMember()>
    Public Property PhoneIDs As IEnumerable(Of Integer)

    <DataMember()>
    Public Property AddressIDs As IEnumerable(Of Integer)

    Public Function Search(ParamArray values() As VendorToVendorOwner) As IQueryable(Of VendorToVendorOwner)
        Return Search(values.AsSafeQueryable)
    End Function ' Search(ParamArray values() As VendorToVendorOwner) As IQueryable(Of VendorToVendorOwner)

    Public Function Search(values As IEnumerable(Of VendorToVendorOwner)) As IQueryable(Of VendorToVendorOwner)
        Return Search(values.AsSafeQueryable)
    End Function ' Search(values As IEnumerable(Of VendorToVendorOwner)) As IQueryable(Of VendorToVendorOwner)

    ''' <summary>
    ''' Applies the criteria that are set to the query; Nothing gives Nothing.
    ''' </summary>
    Public Function Search(values As IQueryable(Of VendorToVendorOwner)) As IQueryable(Of VendorToVendorOwner)
        ' A Nothing source gives Nothing rather than an empty query.
        If values Is Nothing Then Return Nothing
        Dim result As IQueryable(Of VendorToVendorOwner) = values
        If IDs IsNot Nothing Then
            ' An empty list matches nothing, whereas Nothing leaves this criterion out.
            Dim idList As List(Of Integer) = IDs.ToList()
            result = result.Where(Function(a) idList.Contains(a.ID))
        End If
        If VendorIDs IsNot Nothing Then
            Dim vendorIDList As List(Of Integer) = VendorIDs.ToList()
            result = result.Where(Function(a) vendorIDList.Contains(a.VendorID))
        End If
        If PersonIDs IsNot Nothing Then
            Dim personIDList As List(Of Integer) = PersonIDs.ToList()
            ' Testing VendorOwner first keeps in-memory queries from throwing on a missing owner.
            result = result.Where(Function(a) a.VendorOwner IsNot Nothing AndAlso personIDList.Contains(a.VendorOwner.PersonID))
        End If
        If IsActive.HasValue Then
            Dim isActiveValue = IsActive.Value
            ' True keeps active links and False keeps inactive ones.
            result = result.Where(Function(a) a.IsActive = isActiveValue)
        End If
        If PhoneIDs IsNot Nothing Then
            Dim phoneIDList As List(Of Integer) = PhoneIDs.ToList()
            result = result.Where(Function(a) a.VendorOwner IsNot Nothing AndAlso phoneIDList.Contains(a.VendorOwner.PhoneID))
        End If
        If AddressIDs IsNot Nothing Then
            Dim addressIDList As List(Of Integer) = AddressIDs.ToList()
            ' Owners with no residential address are excluded whenever this criterion is set. For
            ' example, with {7}, an owner whose ResidentialAddressID is Nothing is dropped, and
            ' one with 7 is kept.
            result = result.Where(Function(a) a.VendorOwner IsNot Nothing AndAlso a.VendorOwner.ResidentialAddressID.HasValue AndAlso addressIDList.Contains(a.VendorOwner.ResidentialAddressID.Value))
        End If
        Return result
    End Function

End Class ' VendorToVendorOwnerFilter
