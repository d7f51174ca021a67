' One item line of a transfer request product. Its approved and received quantities are what
' InventoryTransferRequest.Save compares with stored values and CloseOutOnOrderCounts reverses.
' Setting Item copies its ID into ItemID, and changing ItemID to a value that differs from a
' loaded Item's ID drops that Item.
Imports System.Runtime.Serialization

<DataContract()>
Public Class InventoryTransferRequestItem

    Inherits ModelBase

    <DataMember()>
    Public Overridable Property InventoryTransferRequestProductID As Integer

    Private _itemID As Integer
    <DataMember()>
    Public Overridable Property ItemID As Integer
        Get
            Return _itemID
        End Get
        Set(value As Integer)
            If Not Equals(_itemID, value) Then
                ' The loaded Item is dropped only if its ID differs from the new value, so ItemID
                ' and Item never disagree.
                If (Item IsNot Nothing AndAlso Not Equals(Item.ID, value)) Then
                    Item = Nothing
                End If
                _itemID = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Save and CloseOutOnOrderCounts treat Nothing here and in QuantityReceived as 0.
    ''' </summary>
    <DataMember()>
    Public Overridable Property QuantityApproved As System.Nullable(Of Integer)

    <DataMember()>
    Public Overridable Property QuantityReceived As System.Nullable(Of Integer)

    Private _item As Item
    <DataMember()>
    Public Overridable Property Item As Item
        Get
            Return _item
        End Get
        Set(value As Item)
            If Not ReferenceEquals(_item, value) Then
                Dim previousValue = _item
                _item = value
                FixupItem(previousValue)
            End If
        End Set
    End Property

    Private Sub FixupItem(ByVal previousValue As Item)

        If (Item IsNot Nothing) Then
            If (ItemID <> Item.ID) Then
                ItemID = Item.ID
            End If
        End If
    End Sub

End Class
