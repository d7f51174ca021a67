' One product line of a transfer request. It holds the requested quantity and the item lines that
' carry approvals and receipts. ProductID and Product are kept consistent the same way as on the
' item line. The items collection stamps this product's ID on each item added to it.
Imports System.Runtime.Serialization
Imports Tormevo.Framework

<DataContract()>
Public Class InventoryTransferRequestProduct

    Inherits ModelBase

    <DataMember()>
    Public Overridable Property InventoryTransferRequestID As Integer

    Private _productID As Integer
    <DataMember()>
    Public Overridable Property ProductID As Integer
        Get
            Return _productID
        End Get
        Set(value As Integer)
            If Not Equals(_productID, value) Then
                If (Product IsNot Nothing AndAlso Not Equals(Product.ID, value)) Then
                    Product = Nothing
                End If
                _productID = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Added to the destination's on-order count when a new request is saved. CloseOutOnOrderCounts
    ''' subtracts it in full only when the product has no stored items.
    ''' </summary>
    <DataMember()>
    Public Overridable Property QuantityRequested As Integer


    Private _inventoryTransferRequestItems As ICollection(Of InventoryTransferRequestItem)
    <DataMember()>
    Public Overridable Property InventoryTransferRequestItems As ICollection(Of InventoryTransferRequestItem)
        Get
            ' Lazily creates a FixupCollection with its handler, so items added through the getter
            ' get this product's ID.
            If _inventoryTransferRequestItems Is Nothing Then
                Dim newCollection = New FixupCollection(Of InventoryTransferRequestItem)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupInventoryTransferRequestItems
                _inventoryTransferRequestItems = newCollection
            End If

            Return _inventoryTransferRequestItems
        End Get
        Set(value As ICollection(Of InventoryTransferRequestItem))
            ' Moves the handler from the old FixupCollection to the new one. Other collection
            ' types get no handler, and items added to them are not stamped.
            If Not ReferenceEquals(_inventoryTransferRequestItems, value) Then
                Dim previousValue = TryCast(_inventoryTransferRequestItems, FixupCollection(Of InventoryTransferRequestItem))

                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupInventoryTransferRequestItems
                End If

                _inventoryTransferRequestItems = value

                Dim newValue = TryCast(value, FixupCollection(Of InventoryTransferRequestItem))

                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupInventoryTransferRequestItems
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Not marked DataMember, so only ProductID is serialized. The Product object is not
    ''' serialized.
    ''' </summary>
    Private _product As Product
    Public Overridable Property Product As Product
        Get
            Return _product
        End Get
        Set(value As Product)
            If Not ReferenceEquals(_product, value) Then
                Dim previousValue = _product
                _product = value
                FixupProduct(previousValue)
            End If
        End Set
    End Property

    Private Sub FixupProduct(ByVal previousValue As Product)

        If (Product IsNot Nothing) Then
            If (ProductID <> Product.ID) Then
                ProductID = Product.ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stamps the current ID on each added item. A product that is not yet saved stamps 0.
    ''' </summary>
    Private Sub FixupInventoryTransferRequestItems(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs)

        If (e.NewItems IsNot Nothing) Then
            For Each item As InventoryTransferRequestItem In e.NewItems
                item.InventoryTransferRequestProductID = Me.ID
            Next
        End If

        If (e.OldItems IsNot Nothing) Then
            For Each item As InventoryTransferRequestItem In e.OldItems
            Next
        End If
    End Sub
End Class
