Imports System.Runtime.Serialization
Imports Tormevo.Framework

<Serializable>
<DataContract>
Partial Public Class VendorParentOwnerFilter

#Region "PROPERTIES"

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

#End Region

End Class
