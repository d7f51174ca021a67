' Holds one line of an inventory transaction: quantity, item, and an optional comment thread,
' return status, dispose reason and maintenance flag, all as DataContract members. Shared methods
' pass loading and saving to the inventory data service. Object references and their ID properties
' are stored separately and are not kept in step.
Imports System.Runtime.Serialization

<DataContract()>
Public Class InventoryTransactionDetail
	Inherits ModelBase

#Region "Properites"
	<DataMember()>
	Public Overridable Property InventoryTransaction As InventoryTransaction
		Get
			Return Me.m_InventoryTransaction
		End Get
		Set(ByVal Value As InventoryTransaction)
			Me.m_InventoryTransaction = Value
		End Set
	End Property
	Private m_InventoryTransaction As InventoryTransaction

	''' <summary>
	''' Quantity is a signed Integer with no range check here.
	''' </summary>
	<DataMember()>
	Public Overridable Property Quantity As Integer
		Get
			Return Me.m_Quantity
		End Get
		Set(ByVal Value As Integer)
			Me.m_Quantity = Value
		End Set
	End Property
	Private m_Quantity As Integer

	<DataMember()>
	Public Overridable Property Item As Item
		Get
			Return Me.m_Item
		End Get
		Set(ByVal Value As Item)
			Me.m_Item = Value
		End Set
	End Property
	Private m_Item As Item

	<DataMember()>
	Public Overridable Property ItemID() As Integer
		Get
			Return Me.m_ItemID
		End Get
		Set(ByVal Value As Integer)
			Me.m_ItemID = Value
		End Set
	End Property
	Private m_ItemID As Integer

	<DataMember()>
	Public Overridable Property InventoryTransactionID() As Integer
		Get
			Return Me.m_InventoryTransactionID
		End Get
		Set(ByVal Value As Integer)
			Me.m_InventoryTransactionID = Value
		End Set
	End Property
	Private m_InventoryTransactionID As Integer

	<DataMember()>
	Public Property CommentThreadID() As Integer?
		Get
			Return Me.m_CommentThreadID
		End Get
		Set(ByVal Value As Integer?)
			Me.m_CommentThreadID = Value
		End Set
	End Property
	Private m_CommentThreadID As Integer?


	''' <summary>
	''' The lk-prefixed IDs are nullable, so Nothing means no return status or dispose reason was
	''' given.
	''' </summary>
	<DataMember()>
	Public Property lkInventoryReturnStatusID() As Integer?
		Get
			Return Me.m_lkInventoryReturnStatusID
		End Get
		Set(ByVal Value As Integer?)
			Me.m_lkInventoryReturnStatusID = Value
		End Set
	End Property
	Private m_lkInventoryReturnStatusID As Integer?

	<DataMember()>
	Public Property lkDisposeReasonID() As Integer?
		Get
			Return Me.m_lkDisposeReasonID
		End Get
		Set(ByVal Value As Integer?)
			Me.m_lkDisposeReasonID = Value
		End Set
	End Property
	Private m_lkDisposeReasonID As Integer?

	''' <summary>
	''' A nullable Boolean lets the maintenance flag be unknown as well as True or False.
	''' </summary>
	<DataMember()>
	Public Property IsMaintenanceRequiredNow() As Boolean?
		Get
			Return Me.m_IsMaintenanceRequiredNow
		End Get
		Set(ByVal Value As Boolean?)
			Me.m_IsMaintenanceRequiredNow = Value
		End Set
	End Property
	Private m_IsMaintenanceRequiredNow As Boolean?
#End Region

#Region "S.M.P. Methods"
	Sub New()

	End Sub

	''' <summary>
	''' Returns one detail, not a list, for the given transaction ID.
	''' </summary>
	Public Shared Function GetInventoryTransactionDetailByInventoryTransactionID(InventoryTransactionID As Integer) As InventoryTransactionDetail
		Return DataServicesFactory.getInventoryDataservice.GetInventoryTransactionDetailByInventoryTransactionID(InventoryTransactionID)
	End Function

	''' <summary>
	''' Unlike SaveOrUpdateInventoryTransaction, the argument is not updated here. The saved result
	''' is whatever object the service returns.
	''' </summary>
	Public Shared Function SaveOrUpdateInventoryTransactionDetail(ByVal InventoryTransactionDetail As InventoryTransactionDetail) As InventoryTransactionDetail
		Return DataServicesFactory.GetInventoryDataservice().SaveOrUpdateInventoryTransactionDetail(InventoryTransactionDetail)
	End Function
#End Region
End Class
