' Names a product, an item, a quantity and a transaction type for one inventory movement.
Imports System.Runtime.Serialization

Public Class ProductInventoryTransportObject
    <DataMember()> Public Property ProductID As Integer
    <DataMember()> Public Property ItemID As Integer
    <DataMember()> Public Property Quantity As Integer
    <DataMember()> Public Property TransactionType As TransactionTypes
End Class
