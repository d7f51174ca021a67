' Keeps the InventoryTransactionSet side of two associations consistent in memory. The first is
' the optional ProductItemIssuance reference and its ProductItemIssuanceID key, and the second is
' the InventoryTransactions collection, whose items point back to the set. Setting the reference
' updates the key, and changing the key drops a reference whose ID no longer matches. The
' _settingFK flag stops a reference cleared by a key change from clearing the key in turn. Adds
' and removes on a FixupCollection set or clear each item's InventoryTransactionSet.
Imports System.Runtime.Serialization

Partial Public Class InventoryTransactionSet

    Inherits ModelBase

    Private _productItemIssuanceID As Integer?
    ''' <summary>
    ''' True only while the ProductItemIssuanceID setter runs; it tells FixupProductItemIssuance not
    ''' to write Nothing back into the key.
    ''' </summary>
    Private _settingFK As Boolean
    <DataMember()>
    Public Overridable Property ProductItemIssuanceID As Integer?
        Get
            Return Me._productItemIssuanceID
        End Get
        Set(value As Integer?)
            ' Example: the reference has ID 7 and the key is set to 9. The reference is dropped,
            ' and its fixup sees _settingFK and leaves the key alone. The key then becomes 9.
            Try
                _settingFK = True
                ' An equal value, including Nothing replacing Nothing, leaves both the key and the
                ' reference untouched.
                If Not Object.Equals(_productItemIssuanceID, value) Then
                    If Me.ProductItemIssuance IsNot Nothing AndAlso Not Object.Equals(Me.ProductItemIssuance.ID, value) Then
                        Me.ProductItemIssuance = Nothing
                    End If
                    _productItemIssuanceID = value
                End If
            Finally
                ' Finally clears the flag even if a nested setter throws, so later reference
                ' changes still update the key.
                _settingFK = False
            End Try
        End Set
    End Property
    Public Sub New()
        _settingFK = False
    End Sub


#Region "Navigation properties"

    Private m_InventoryTransactions As ICollection(Of InventoryTransaction)
    ''' <summary>
    ''' On first read the getter creates an empty FixupCollection and subscribes to it, so reading
    ''' never returns Nothing, even after Nothing was assigned.
    ''' </summary>
    Public Overridable Property InventoryTransactions As ICollection(Of InventoryTransaction)
        Get
            If Me.m_InventoryTransactions Is Nothing Then
                Me.m_InventoryTransactions = New FixupCollection(Of InventoryTransaction)()
                AddHandler DirectCast(Me.m_InventoryTransactions, FixupCollection(Of InventoryTransaction)).CollectionChanged, AddressOf FixupInventoryTransactions
            End If
            Return Me.m_InventoryTransactions
        End Get
        Set(ByVal value As ICollection(Of InventoryTransaction))
            ' Replacing the collection moves the subscription from the old FixupCollection to the
            ' new one. A collection that is not a FixupCollection is stored with no handler, so
            ' its changes do not update the items' back references.
            If Not Object.ReferenceEquals(Me.m_InventoryTransactions, value) Then
                Dim existingCollection = TryCast(Me.m_InventoryTransactions, FixupCollection(Of InventoryTransaction))
                If existingCollection IsNot Nothing Then
                    RemoveHandler existingCollection.CollectionChanged, AddressOf FixupInventoryTransactions
                End If
                Me.m_InventoryTransactions = value
                Dim newCollection = TryCast(value, FixupCollection(Of InventoryTransaction))
                If newCollection IsNot Nothing Then
                    AddHandler newCollection.CollectionChanged, AddressOf FixupInventoryTransactions
                End If
            End If
        End Set
    End Property

    Private _productItemIssuance As ProductItemIssuance
    Public Overridable Property ProductItemIssuance As ProductItemIssuance
        Get
            Return Me._productItemIssuance
        End Get
        Set(value As ProductItemIssuance)
            ' Assigning the same object does nothing. Otherwise the field changes first, so the
            ' fixup reads the new reference.
            If Not Object.ReferenceEquals(Me._productItemIssuance, value) Then
                Dim previousValue = Me._productItemIssuance
                Me._productItemIssuance = value
                FixupProductItemIssuance(previousValue)
            End If
        End Set
    End Property

#End Region

#Region "Association fixup"

    ''' <summary>
    ''' With a reference set, its ID is copied into the key when they differ, so an issuance with ID
    ''' 12 makes the key 12. With Nothing, the key is cleared unless the key setter is the caller.
    ''' </summary>
    Private Sub FixupProductItemIssuance(ByVal previousValue As ProductItemIssuance)
        If Me.ProductItemIssuance IsNot Nothing Then
            If Not Object.Equals(Me.ProductItemIssuanceID, Me.ProductItemIssuance.ID) Then
                Me.ProductItemIssuanceID = Me.ProductItemIssuance.ID
            End If
        ElseIf Not _settingFK Then
            Me.ProductItemIssuanceID = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Added items are pointed at this set. Removed items are detached only if they still point
    ''' here, so an item already moved to another set keeps its new owner.
    ''' </summary>
    Private Sub FixupInventoryTransactions(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As InventoryTransaction In e.NewItems
                item.InventoryTransactionSet = Me
            Next
        End If
        If e.OldItems IsNot Nothing Then
            For Each item As InventoryTransaction In e.OldItems
                If Object.ReferenceEquals(item.InventoryTransactionSet, Me) Then
                    item.InventoryTransactionSet = Nothing
                End If
            Next
        End If
    End Sub

#End Region

End Class
