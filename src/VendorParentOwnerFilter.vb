Imports System.Runtime.Serialization
Imports Tormevo.Framework

<Serializable>
<DataContract>
Partial Public Class VendorParentOwnerFilter

#Region "PROPERTIES"

    ''' <summary>
    ''' Each ID collection filters only when it is not Nothing; an empty collection still filters,
    ''' and it matches no rows because Contains on an empty list is always False.
    ''' </summary>
    <DataMember>
    Public Property IDs As IEnumerable(Of Integer)

    <DataMember>
    Public Property VendorParentIDs As IEnumerable(Of Integer)

    <DataMember>
    Public Property PersonIDs As IEnumerable(Of Integer)

    ''' <summary>
    ''' Nullable, so active state can be left unset, which is distinct from False.
    ''' </summary>
    <DataMember>
    Public Property IsActive As Boolean?

    <DataMember>
    Public Property PhoneIDs As IEnumerable(Of Integer)

    ''' <summary>
    ''' Matched against ResidentialAddressID, not a field named after addresses in general.
    ''' </summary>
    <DataMember>
    Public Property AddressIDs As IEnumerable(Of Integer)

#End Region

#Region "METHODS"

    ''' <summary>
    ''' The ParamArray form lets callers list owners inline. Both overloads convert with
    ''' AsSafeQueryable and pass to the IQueryable overload.
    ''' </summary>
    Public Function Search(ParamArray values As VendorParentOwner()) As IQueryable(Of VendorParentOwner)
        Return Search(values.AsSafeQueryable())
    End Function

    Public Function Search(values As IEnumerable(Of VendorParentOwner)) As IQueryable(Of VendorParentOwner)
        Return Search(values.AsSafeQueryable())
    End Function

    ''' <summary>
    ''' Applies the criteria that are set to the query; Nothing gives Nothing.
    ''' </summary>
    Public Function Search(values As IQueryable(Of VendorParentOwner)) As IQueryable(Of VendorParentOwner)
        If values Is Nothing Then Return Nothing
        ' Each set criterion adds another Where to the same query, so the criteria combine with
        ' AND.
        Dim result As IQueryable(Of VendorParentOwner) = values
        If IDs IsNot Nothing Then
            ' The collection is copied into a local list here, so it is enumerated once, and the
            ' query keeps this snapshot even if the property changes before the query runs.
            Dim idList As List(Of Integer) = IDs.ToList()
            result = result.Where(Function(a) idList.Contains(a.ID))
        End If
        If VendorParentIDs IsNot Nothing Then
            Dim vendorParentIDList As List(Of Integer) = VendorParentIDs.ToList()
            result = result.Where(Function(a) vendorParentIDList.Contains(a.VendorParentID))
        End If
        If PersonIDs IsNot Nothing Then
            Dim personIDList As List(Of Integer) = PersonIDs.ToList()
            result = result.Where(Function(a) personIDList.Contains(a.PersonID))
        End If
        If IsActive.HasValue Then
            ' The Boolean is copied to a local, so the lambda does not read the property when the
            ' query later runs.
            Dim isActiveValue = IsActive.Value
            result = result.Where(Function(a) a.IsActive = isActiveValue)
        End If
        If PhoneIDs IsNot Nothing Then
            Dim phoneIDList As List(Of Integer) = PhoneIDs.ToList()
            result = result.Where(Function(a) phoneIDList.Contains(a.PhoneID))
        End If
        If AddressIDs IsNot Nothing Then
            Dim addressIDList As List(Of Integer) = AddressIDs.ToList()
            ' The HasValue test comes before Value. With AddressIDs = {5}, a row with no
            ' residential address is dropped, and a row with address 5 is kept.
            result = result.Where(Function(a) a.ResidentialAddressID.HasValue AndAlso addressIDList.Contains(a.ResidentialAddressID.Value))
        End If
        ' Nothing has run yet; the query executes only when the caller enumerates it.
        Return result
    End Function

#End Region

End Class
