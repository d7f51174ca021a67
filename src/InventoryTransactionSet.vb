' Adds the optional inventory order key to InventoryTransactionSet, plus shared helpers that load
' and save sets through the inventory data service. The association fixup for this class is in
' InventoryTransactionSet.Navigation.vb.
Imports System.Runtime.Serialization

<DataContract()>
Partial Public Class InventoryTransactionSet

    Inherits ModelBase

    Private m_InventoryOrderID As Integer?
    <DataMember()>
    Public Property InventoryOrderID As Integer?
        Get
            Return m_InventoryOrderID
        End Get
        Set(value As Integer?)
            m_InventoryOrderID = value
        End Set
    End Property

    ''' <summary>
    ''' Each shared helper returns the inventory data service's result directly, without adding any
    ''' checks of its own.
    ''' </summary>
    Public Shared Function GetInventoryTransactionSet(ByVal InventoryTransactionSetID As Integer) As InventoryTransactionSet
        Return DataServicesFactory.GetInventoryDataservice.GetInventoryTransactionSet(InventoryTransactionSetID)
    End Function

    Public Shared Function GetInventoryTransactionSetByOrderId(ByVal InventoryTransferRequestID As Integer) As InventoryTransactionSet
        Return DataServicesFactory.GetInventoryDataservice.GetInventoryTransactionSetByOrderId(InventoryTransferRequestID)
    End Function

    ''' <summary>
    ''' The caller receives the set the service returns after saving.
    ''' </summary>
    Public Shared Function InsertOrUpdateInventoryTransactionSet(ByRef InventoryTransactionSet As InventoryTransactionSet) As InventoryTransactionSet
        Return DataServicesFactory.GetInventoryDataservice.InsertOrUpdateInventoryTransactionSet(InventoryTransactionSet)
    End Function


End Class
