' Data contract that pairs one inventory transaction with one of its details as two plain
' field-backed members, plus a list type for passing several such pairs together.
Imports System.Runtime.Serialization

<DataContract()>
Public Class InventoryTransactionAndDetail
    Inherits ModelBase

#Region " Properties "

    Private m_inventoryTransaction As InventoryTransaction
    <DataMember()>
    Public Property inventoryTransaction As InventoryTransaction
        Get
            Return m_inventoryTransaction
        End Get
        Set(value As InventoryTransaction)
            m_inventoryTransaction = value
        End Set
    End Property

    Private m_inventoryTransactionDetail As InventoryTransactionDetail
    <DataMember()>
    Public Property inventoryTransactionDetail As InventoryTransactionDetail
        Get
            Return m_inventoryTransactionDetail
        End Get
        Set(value As InventoryTransactionDetail)
            m_inventoryTransactionDetail = value
        End Set
    End Property


#End Region

End Class

''' <summary>
''' Adds nothing to List(Of InventoryTransactionAndDetail); it only gives the collection its own
''' named type.
''' </summary>
Public Class MultipleInventoryTransactionAndDetail
    Inherits List(Of InventoryTransactionAndDetail)

End Class
