Imports System.Runtime.Serialization

''' <summary>
''' A single serialized stock unit of a Product, identified by its WIC and manufacturer serial
''' numbers.
''' </summary>
<DataContract()>
Public Class Item
	Inherits ModelBase

#Region "Properies"
	<DataMember()>
	Public Overridable Property Product As Product
		Get
			Return Me.m_Product
		End Get
		Set(ByVal Value As Product)
			Me.m_Product = Value
		End Set
	End Property
	Private m_Product As Product

	<DataMember()>
	Public Property WICSerialNumber() As String
		Get
			Return Me.m_WICSerialNumber
		End Get
		Set(ByVal Value As String)
			Me.m_WICSerialNumber = Value
		End Set
	End Property
	Private m_WICSerialNumber As String

	<DataMember()>
	Public Property ManufacturerSerialNumber() As String
		Get
			Return Me.m_ManufacturerSerialNumber
		End Get
		Set(ByVal Value As String)
			Me.m_ManufacturerSerialNumber = Value
		End Set
	End Property
	Private m_ManufacturerSerialNumber As String

	<DataMember()>
	Public Property ManufacturerBatchInformation() As String
		Get
			Return Me.m_ManufacturerBatchInformation
		End Get
		Set(ByVal Value As String)
			Me.m_ManufacturerBatchInformation = Value
		End Set
	End Property
	Private m_ManufacturerBatchInformation As String

	<DataMember()>
	Public Property ManufacturerExpirationDate() As Date?
		Get
			Return Me.m_ManufacturerExpirationDate
		End Get
		Set(ByVal Value As Date?)
			Me.m_ManufacturerExpirationDate = Value
		End Set
	End Property
	Private m_ManufacturerExpirationDate As Date?

	<DataMember()>
	Public Overridable Property Name() As String
		Get
			Return Me.m_Name
		End Get
		Set(ByVal Value As String)
			Me.m_Name = Value
		End Set
	End Property
	Private m_Name As String

	<DataMember()>
	Public Property ProductID() As Integer
		Get
			Return Me.m_ProductID
		End Get
		Set(ByVal Value As Integer)
			Me.m_ProductID = Value
		End Set
	End Property
	Private m_ProductID As Integer

#End Region

#Region "Shared Methods"

	Public Sub New()

	End Sub

	Public Shared Function GetItems(ProductID As Integer) As IList(Of Item)
		Return (DataServicesFactory.getInventoryDataservice.GetItems(ProductID))
	End Function

	Public Shared Function GetItem(ItemID As Integer) As Item
		Return DataServicesFactory.getInventoryDataservice.GetItem(ItemID)
	End Function

	''' <summary>
	''' Gets the next list of items, skipping already reserved.
	''' </summary>
	Public Shared Function GetAvailableSerialNumbersCount(warehouseID As Integer, count As Integer) As IList(Of Item)
		'For FM Booklets, We need to not use only the active products assigned directly to a warehouse
		If SystemConfiguration.Current.IsFMBooklets = True Then
			Dim lproducts As IList(Of Product) = Product.GetProducts(ProductTypes.FarmersMarketBooklets)
			' The first active farmers market booklet product is used, whichever warehouse it
			' is assigned to. Other active booklet products are ignored.
			Dim lSelectedProduct As Product = lproducts.FirstOrDefault(Function(m) m.Active = True AndAlso m.ProductTypeID = ProductTypes.FarmersMarketBooklets)
			If lSelectedProduct IsNot Nothing Then
				Return DataServicesFactory.getInventoryDataservice.UpdateWarehouseSerializedProduct(warehouseID, lSelectedProduct.ID, 7, count)
			End If
		Else
			Return DataServicesFactory.getInventoryDataservice.GetAllAvailableSerialNumbers(warehouseID, count)
		End If
		' Reached only when the booklet setting is on and no booklet product is active. That
		' path returns an empty list, not Nothing.
		Return New List(Of Item)
	End Function

	''' <summary>
	''' Gets all items that are not currently issued nor reserved for the current warehouse.
	''' </summary>
	Public Shared Function GetAllAvailableFarmersMarketBookletSerialNumbers(warehouseID As Integer) As IList(Of Item)
		Return DataServicesFactory.getInventoryDataservice.GetAllAvailableFarmersMarketBookletSerialNumbers(warehouseID)
	End Function

	''' <summary>
	''' Gets an item by it's serialNr
	''' </summary>
	Public Shared Function GetItembySerialNumber(SerialNr As String, ProductID As Integer) As Item
		Return DataServicesFactory.getInventoryDataservice.GetItembySerialNumber(SerialNr, ProductID)
	End Function

	''' <summary>
	''' Checks for Existing Serial Number range exists
	''' </summary>
	Public Shared Function CheckforExsistingSerialNumber(ByVal startingSerialnr As String, ByVal endingSerialnr As String, ByVal ProductID As Integer) As Boolean
		Return DataServicesFactory.getInventoryDataservice.CheckforExsistingSerialNumber(startingSerialnr, endingSerialnr, ProductID)
	End Function

	''' <summary>
	''' Gets a single Item record based on serial number and product id. Note that this should only be used with certain product types where the serial number is unique for a product type like voucher.  It should not be used if a serial number is unique only to a product.
	''' </summary>
	Public Shared Function GetItemByProductType(SerialNumber As String, ProductTypeID As Integer) As Item
		Return DataServicesFactory.getInventoryDataservice.GetItemByProductType(SerialNumber, ProductTypeID)
	End Function

	''' <summary>
	''' Stores the ID the service returns, so a new item receives its key here.
	''' </summary>
	Public Function Save() As Integer
		Me.ID = DataServicesFactory.getInventoryDataservice().AddOrUpdateItem(Me)
		Return Me.ID
	End Function

	''' <summary>
	''' Returns items to the warehouse.
	''' </summary>
	Public Shared Function ReturnWarehouseSerializedItems(ByVal WarehouseID As Integer, ByVal Items As IEnumerable(Of Item)) As Boolean
		' Missing or empty input returns False without calling the service. Repeated items are
		' reduced to distinct IDs, so each item is returned once.
		If Items IsNot Nothing AndAlso Items.Any Then
			Return DataServicesFactory.GetInventoryDataservice().ReturnWarehouseSerializedItems(WarehouseID, Items.Select(Function(i) i.ID).Distinct.ToList)
		Else
			Return False
		End If
	End Function

	''' <summary>
	''' Lowers the warehouse reservation counts for Items that are being voided/disposed.
	''' </summary>
	Public Shared Function LowerWarehouseReservationCounts(ByVal WarehouseID As Integer, ByVal Items As IEnumerable(Of Item)) As Boolean
		If Items IsNot Nothing AndAlso Items.Any Then
			' Groups by ProductID so each product's reservation is lowered in one call by its
			' item count. For example, 3 items of product A and 1 of product B give two calls,
			' with counts 3 and 1. Items are not made distinct here, so an item listed twice
			' is counted twice.
			Dim lItemCounts = (From i In Items Group i By ProductID = i.ProductID Into g = Group Select ProductID, ItemCount = g.Count).ToList
			For Each lItemCount In lItemCounts
				Dim lProductID As Integer = lItemCount.ProductID, lItemCountToRemove As Integer = lItemCount.ItemCount

				DataServicesFactory.GetInventoryDataservice().UpdateWarehouseInventorySummary(WarehouseID, lProductID, Integer.MinValue, lItemCountToRemove)
			Next
			Return True
		Else
			Return False
		End If
	End Function

#End Region

End Class
