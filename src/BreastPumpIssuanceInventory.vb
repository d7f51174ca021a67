''' <summary>
''' Carries one inventory row for breast pump issuance: the product with its manufacturer and
''' product type, flags for serialized items, pumps and pump supplies, and the on-hand and reserved
''' quantities, all serializable through the data contract. The shared function returns the
''' inventory service's list for one warehouse.
''' </summary>
<Runtime.Serialization.DataContract()>
Public Class BreastPumpIssuanceInventory
    Inherits ModelBase

    <Runtime.Serialization.DataMember()>
    Public Property ProductID As Integer

    <Runtime.Serialization.DataMember()>
    Public Property ProductName As String
    
    <Runtime.Serialization.DataMember()>
    Public Property ManufacturerID As Integer

    <Runtime.Serialization.DataMember()>
    Public Property ManufacturerName As String

    <Runtime.Serialization.DataMember()>
    Public Property ProductTypeID As Integer

    <Runtime.Serialization.DataMember()>
    Public Property ProductTypeName As String
    
    <Runtime.Serialization.DataMember()>
    Public Property IsSerialized As Boolean

    <Runtime.Serialization.DataMember()>
    Public Property IsBreastPump As Boolean

    <Runtime.Serialization.DataMember()>
    Public Property IsBreastPumpSupplies As Boolean

    ''' <summary>
    ''' On-hand and reserved are kept as separate counts; this class derives nothing from them, such
    ''' as how many remain free.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property QuantityOnHand As Integer

    <Runtime.Serialization.DataMember()>
    Public Property QuantityReserved As Integer

    Public Sub New()
    End Sub

    Public Shared Function GetBreastPumpIssuanceInventoryByWarehouseID(ByVal WarehouseID As Integer) As List(Of BreastPumpIssuanceInventory)
    Return DataServicesFactory.GetInventoryDataservice.GetBreastPumpIssuanceInventoryByWarehouseID(WarehouseID)
    End Function

End Class
