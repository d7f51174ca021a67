' Holds an inventory item's ID together with its quantity on hand.
Option Explicit On
Option Strict On

Imports System.Runtime.Serialization

Public Class InventoryItemSearchResult

#Region "Properties"
    <DataMember()>
    Property ItemID As Integer
    <DataMember()>
    Property QuantityOnHand As Integer
#End Region

End Class
