' Records the stock of one product at one warehouse: on-hand, on-order and reserved quantities,
' with the product and the warehouse each held both as an object and as an ID. The Warehouse
' object is loaded from WarehouseID on first read and held until WarehouseID changes, while
' Product and ProductID are stored independently of each other. Shared functions read and save
' rows through the inventory data service, and UpdateOnHand combines a lookup, a change and a
' Save.
#Region "Using"

Imports System.Runtime.Serialization

#End Region

<DataContract()> _
Public Class ProductInventory
    Inherits ModelBase

    ''' <summary>
    ''' Kept separately from ProductID; setting either one does not change the other.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property Product() As Product
        Get
            Return Me.m_Product
        End Get
        Set(ByVal value As Product)
            Me.m_Product = value
        End Set
    End Property
    Private m_Product As Product


    <DataMember()> _
    Public Property WarehouseID As Integer
        Get
            Return m_WarehouseID
        End Get
        Set(value As Integer)
            ' Only a change away from an existing positive ID drops the held Warehouse. Going from
            ' 0 to 5 keeps any object set earlier, going from 5 to 7 clears it so the next read
            ' loads warehouse 7, and setting 5 again keeps it.
            If (m_WarehouseID > 0 AndAlso value <> m_WarehouseID) Then
                m_Warehouse = Nothing
            End If
            m_WarehouseID = value
        End Set
    End Property
    Private m_WarehouseID As Integer

    <DataMember()> _
    Public Overridable Property Warehouse() As Warehouse
        Get
            ' Loaded once and then kept. Setting the Warehouse object does not change WarehouseID,
            ' so the two can disagree; changing WarehouseID to another value drops the kept one so it is read again.
            If (m_Warehouse Is Nothing And m_WarehouseID > 0) Then
                m_Warehouse = DataServicesFactory.GetInventoryDataservice().GetWarehouseByWarehouseID(m_WarehouseID)
            End If
            Return Me.m_Warehouse
        End Get
        Set(ByVal value As Warehouse)
            Me.m_Warehouse = value
        End Set
    End Property
    Private m_Warehouse As Warehouse

    <DataMember()> _
    Public Overridable Property QuantityOnHand() As Integer
        Get
            Return Me.m_QuantityOnHand
        End Get
        Set(ByVal value As Integer)
            Me.m_QuantityOnHand = value
        End Set
    End Property
    Private m_QuantityOnHand As Integer

    <DataMember()> _
    Public Overridable Property QuantityOnOrder() As Integer
        Get
            Return Me.m_QuantityOnOrder
        End Get
        Set(ByVal value As Integer)
            Me.m_QuantityOnOrder = value
        End Set
    End Property
    Private m_QuantityOnOrder As Integer

    <DataMember()> _
    Public Overridable Property QuantityReserved() As Integer
        Get
            Return Me.m_QuantityReserved
        End Get
        Set(ByVal value As Integer)
            Me.m_QuantityReserved = value
        End Set
    End Property
    Private m_QuantityReserved As Integer

    <DataMember()> _
    Public Property ProductID As Integer
        Get
            Return m_ProductID
        End Get
        Set(value As Integer)
            m_ProductID = value
        End Set
    End Property
    Private m_ProductID As Integer

    Public Sub New()

    End Sub
    Public Shared Function GetProductInventories(ByVal ProductID As Integer) As IList(Of ProductInventory)

        Return DataServicesFactory.GetInventoryDataservice().GetProductInventories(ProductID)

    End Function
    Public Shared Function GetProductInventoryByProductID(ByVal ProductID As Integer, WareHouseID As Integer) As ProductInventory

        Return DataServicesFactory.GetInventoryDataservice().GetProductInventoryByProductID(ProductID, WareHouseID)

    End Function
    Public Shared Function GetProductInventory(ByVal ProductInventoryID As Integer) As ProductInventory

        Return DataServicesFactory.GetInventoryDataservice().GetProductInventory(ProductInventoryID)

    End Function
    Public Shared Function SaveOrUpdateProductInventory(ProductInventory As ProductInventory) As ProductInventory

        Return DataServicesFactory.GetInventoryDataservice.SaveOrUpdateProductInventory(ProductInventory)

    End Function
    Public Shared Function GetProductInventoriesByWarehouseID(ByVal WarehouseID As Integer) As List(Of ProductInventory)

        Return DataServicesFactory.GetInventoryDataservice().GetProductInventoriesByWarehouseID(WarehouseID)

    End Function

    ''' <summary>
    ''' Writes the ID from the service back onto this instance and returns it.
    ''' </summary>
    Public Function Save() As Integer

        Me.ID = DataServicesFactory.GetInventoryDataservice().AddOrUpdateProductInventory(Me)

        Return Me.ID

    End Function
    ''' <summary>
    ''' Loads the row for the product and warehouse pair, replaces its on-hand quantity and saves
    ''' it. The row must already exist, because the code creates none and a missing row leaves PI as
    ''' Nothing, so the assignment throws. The value returned is the OnHand passed in, read back
    ''' from the same object.
    ''' </summary>
    Public Shared Function UpdateOnHand(ProductID As Integer, WarehouseID As Integer, OnHand As Integer) As Integer
        Dim PI As ProductInventory = DataServicesFactory.GetInventoryDataservice().GetProductInventoryByProductID(ProductID, WarehouseID)
        PI.QuantityOnHand = OnHand
        PI.Save()
        Return PI.QuantityOnHand
    End Function
End Class
