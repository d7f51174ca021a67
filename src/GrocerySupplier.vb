' Holds a grocery supplier whose Address and Phone objects, when assigned, copy their IDs into
' AddressID and PhoneID. Shared methods list suppliers sorted by name, fetch one by ID or save one
' through the vendor data service. CopyValuesFrom overwrites this instance from another one.
Imports System.Runtime.Serialization

Partial Public Class GrocerySupplier
    Inherits ModelBase

    <DataMember()> Public Property Name As String
    <DataMember()> Public Property AddressID As Integer?
    <DataMember()> Public Property PhoneID As Integer?

    Private m_Address As Address
    <DataMember()> Public Property Address As Address
        Get
            Return m_Address
        End Get
        Set(value As Address)
            m_Address = value

            ' Nothing clears AddressID; otherwise the Address's ID at assignment time is copied.
            ' Setting AddressID directly does not touch m_Address.
            If value Is Nothing Then
                AddressID = Nothing
            Else
                AddressID = m_Address.ID
            End If
        End Set
    End Property

    Private m_Phone As Phone
    <DataMember()> Public Property Phone As Phone
        Get
            Return m_Phone
        End Get
        Set(value As Phone)
            m_Phone = value

            If value Is Nothing Then
                PhoneID = Nothing
            Else
                PhoneID = m_Phone.ID
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reports whether an Address object is attached, regardless of AddressID.
    ''' </summary>
    Public ReadOnly Property IsAddressRequired() As Boolean
        Get
            Return m_Address IsNot Nothing
        End Get
    End Property


    Public Shared Function GetAllGrocerySuppliers() As IList(Of GrocerySupplier)
        Return DataServicesFactory.GetVendorDataservice().GetAllGrocerySuppliers.OrderBy(Function(x) x.Name).ToList
    End Function
    Public Shared Function GetGrocerySupplierByID(GrocerySupplier As Integer) As GrocerySupplier
        Return DataServicesFactory.GetVendorDataservice().GetGrocerySupplierByID(GrocerySupplier)
    End Function
    Public Shared Function InsertOrUpdateGrocerySupplier(GrocerySupplier As GrocerySupplier) As GrocerySupplier
        Return DataServicesFactory.GetVendorDataservice().InsertOrUpdateGrocerySupplier(GrocerySupplier)
    End Function

    Public Sub CopyValuesFrom(gs As GrocerySupplier)
        If Not gs Is Nothing Then
            Me.ID = gs.ID
            Me.CreatedByAppUserID = gs.CreatedByAppUserID
            Me.CreatedByUser = gs.CreatedByUser
            Me.CreatedDate = gs.CreatedDate
            Me.LastModifiedByAppUserID = gs.LastModifiedByAppUserID
            Me.LastModifiedByUser = gs.LastModifiedByUser
            Me.LastModifiedDate = gs.LastModifiedDate
            Me.Name = gs.Name
            Me.AddressID = gs.AddressID
            Me.PhoneID = gs.PhoneID

            ' Backing fields are set directly, skipping the setters' ID sync, so the copied
            ' AddressID and PhoneID stay as they were. Both instances then share the same Address
            ' and Phone objects. A Nothing source changes nothing.
            Me.m_Address = gs.m_Address
            Me.m_Phone = gs.m_Phone
        End If

    End Sub

End Class
