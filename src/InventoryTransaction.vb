' Represents an inventory transaction for an item and warehouse as DataContract members, with
' shared helpers that pass queries and saves to the inventory data service from
' DataServicesFactory. The transaction type is loaded lazily from Configuration.Current by
' ctTransactionTypeID. The set link keeps InventoryTransactionSet and InventoryTransactionSetID in
' step through a fixup routine guarded by a flag. Cached lists of type IDs map each transaction
' type to a +1, -1 or 0 effect on on-hand and reserved stock. The reservation and ordering checks
' re-read an item's whole transaction history and compare type counts or transaction IDs.
Imports System.Runtime.Serialization

<DataContract()>
Public Class InventoryTransaction
	Inherits ModelBase
	#Region "Properites"
	''' <summary>
	''' Like TransferToWarehouse and its ID, this object is stored apart from WarehouseID, and
	''' setting one leaves the other unchanged.
	''' </summary>
	<DataMember()>
	Public Overridable Property Warehouse As Warehouse
		Get
			Return Me.m_Warehouse
		End Get
		Set(ByVal Value As Warehouse)
			Me.m_Warehouse = Value
		End Set
	End Property
	Private m_Warehouse As Warehouse

	<DataMember()>
	Public Overridable Property TransactionType As Lookup.TransactionType
		Get
			' Comparing an Integer with Nothing compares it with 0, so a zero type ID leaves the
			' property Nothing. Otherwise the matching lookup is cached, and Single throws unless
			' exactly one configured type has that ID.
			If Me.m_TransactionType Is Nothing AndAlso Me.ctTransactionTypeID <> Nothing Then
				Me.m_TransactionType = Configuration.Current.TransactionTypes.Where(Function(_Item As Lookup.TransactionType) _Item.ID = Me.ctTransactionTypeID).Single
			End If

			Return Me.m_TransactionType
		End Get
		Set(ByVal Value As Lookup.TransactionType)
			Me.m_TransactionType = Value

			' Clearing the type resets ctTransactionTypeID to 0, which the getter then treats as
			' having no type.
			If Value Is Nothing Then
				Me.ctTransactionTypeID = Nothing
			Else
				Me.ctTransactionTypeID = Value.ID
			End If
		End Set
	End Property
	Private m_TransactionType As Lookup.TransactionType

	<DataMember()>
	Public Overridable Property TransferToWarehouse As Warehouse
		Get
			Return Me.m_TransferToWarehouse
		End Get
		Set(ByVal Value As Warehouse)
			Me.m_TransferToWarehouse = Value
		End Set
	End Property
	Private m_TransferToWarehouse As Warehouse

	<DataMember()>
	Public Overridable Property TransactionDatetime As Date?
		Get
			Return Me.m_TransactionDateTime
		End Get
		Set(ByVal Value As Date?)
			Me.m_TransactionDateTime = Value
		End Set
	End Property
	Private m_TransactionDateTime As Date?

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
	Public Property ItemID() As Integer
		Get
			Return Me.m_ItemID
		End Get
		Set(ByVal Value As Integer)
			Me.m_ItemID = Value
		End Set
	End Property
	Private m_ItemID As Integer

	<DataMember()>
	Public Property WarehouseID() As Integer
		Get
			Return Me.m_WarehouseID
		End Get
		Set(ByVal Value As Integer)
			Me.m_WarehouseID = Value
		End Set
	End Property
	Private m_WarehouseID As Integer

	<DataMember()>
	Public Property ctTransactionTypeID() As Integer
		Get
			Return Me.m_ctTransactionTypeID
		End Get
		Set(ByVal Value As Integer)
			Me.m_ctTransactionTypeID = Value
		End Set
	End Property
	Private m_ctTransactionTypeID As Integer

	<DataMember()>
	Public Property TransferToWarehouseID() As Integer?
		Get
			Return Me.m_TransferToWarehouseID
		End Get
		Set(ByVal Value As Integer?)
			Me.m_TransferToWarehouseID = Value
		End Set
	End Property
	Private m_TransferToWarehouseID As Integer?

	<DataMember()>
	Public Overridable Property InventoryTransactionSetID As Integer?
		Get
			Return Me.m_InventoryTransactionSetID
		End Get
		Set(value As Integer?)
			' The flag marks that the key itself is being set, so the fixup run by clearing a
			' mismatched set below leaves the new key alone instead of resetting it to Nothing.
			' Example: the key is 5 and the set's ID is 5, then the key is set to 8. The set is
			' dropped, the fixup skips, and the key becomes 8.
			Try
				Me._settingFK = True
				' Object.Equals on the nullables treats two Nothing values as equal, so assigning
				' the same key again changes nothing.
				If Not Object.Equals(Me.m_InventoryTransactionSetID, value) Then
					If Me.InventoryTransactionSet IsNot Nothing AndAlso Not Object.Equals(Me.InventoryTransactionSet.ID, value) Then
						Me.InventoryTransactionSet = Nothing
					End If
					Me.m_InventoryTransactionSetID = value
				End If
			Finally
				Me._settingFK = False
			End Try
		End Set
	End Property
	Private m_InventoryTransactionSetID As Integer?

	Public Overridable Property InventoryTransactionSet As InventoryTransactionSet
		Get
			Return Me._inventoryTransactionSet
		End Get
		Set(value As InventoryTransactionSet)
			' Only a different instance, compared by reference, triggers the fixup. Assigning the
			' same object again does nothing.
			If Not Me._inventoryTransactionSet Is value Then
				Dim previousValue As InventoryTransactionSet = Me._inventoryTransactionSet
				Me._inventoryTransactionSet = value
				Me.FixupInventoryTransactionSet(previousValue)
			End If
		End Set
	End Property
	Private _inventoryTransactionSet As InventoryTransactionSet

	Private _settingFK As Boolean = False

	''' <summary>
	''' A non-Nothing set pushes its ID into the key through the key's setter, which keeps this set
	''' because the IDs match. A set cleared directly, rather than through the key setter, also
	''' clears the key.
	''' </summary>
	Private Sub FixupInventoryTransactionSet(ByVal previousValue As InventoryTransactionSet)
		If Me.InventoryTransactionSet IsNot Nothing Then
			If Not Object.Equals(Me.InventoryTransactionSetID, Me.InventoryTransactionSet.ID) Then
				Me.InventoryTransactionSetID = Me.InventoryTransactionSet.ID
			End If
		ElseIf Not Me._settingFK Then
			Me.InventoryTransactionSetID = Nothing
		End If
	End Sub

#End Region

#Region "S.M.P. Methods"
	Sub New()

	End Sub

	Public Shared Function GetInventoryTransactionByItemID(ItemID As Integer) As IList(Of InventoryTransaction)
		Return DataServicesFactory.getInventoryDataservice.GetInventoryTransactionByItemID(ItemID)
	End Function

	Public Shared Function GetInventoryTransaction(InventoryTransactionID As Integer) As InventoryTransaction
		Return DataServicesFactory.getInventoryDataservice.GetInventoryTransaction(InventoryTransactionID)
	End Function

	''' <summary>
	''' The ID returned by the data service is written onto the passed object, so a new transaction
	''' carries its assigned key afterward.
	''' </summary>
	Public Shared Function SaveOrUpdateInventoryTransaction(ByRef InventoryTransaction As InventoryTransaction) As Integer

		Dim llID As Integer = DataServicesFactory.getInventoryDataservice.SaveOrUpdateInventoryTransaction(InventoryTransaction)

		InventoryTransaction.ID = llID

		Return llID

	End Function

	Public Shared Function TransactNonSerializedProduct(ByVal productID As Integer, ByVal clinicID As Integer, ByVal transactionTypeID As Integer, ByVal quantity As Integer) As Boolean
		Return DataServicesFactory.getInventoryDataservice.TransactNonSerializedProduct(productID, clinicID, transactionTypeID, quantity)
	End Function

	Public Shared Function ISSerialNumberAvailable(serialNr As String) As Boolean
		Return DataServicesFactory.getInventoryDataservice.ISSerialNumberAvailable(serialNr)
	End Function

	Public Shared Sub UpdateInventoryTransaction(ByVal items As IList(Of Item), ByVal warehouseID As Integer)
		DataServicesFactory.getInventoryDataservice().UpdateInventoryTransaction(items, warehouseID)
	End Sub

	''' <summary>
	''' The caller's variable is replaced by the transaction the data service returns, which is also
	''' the return value.
	''' </summary>
	Public Shared Function WareHouseInventoryTransaction(ByRef InventoryTransaction As InventoryTransaction, ByVal InventoryTransactionDetail As InventoryTransactionDetail, ByVal wareHoseID As Integer, DoNotModifyOnHand As Boolean) As InventoryTransaction

		Dim oInventoryTransaction As InventoryTransaction = DataServicesFactory.getInventoryDataservice.WareHouseInventoryTransactionDataService(InventoryTransaction, InventoryTransactionDetail, DoNotModifyOnHand)

		InventoryTransaction = oInventoryTransaction
		Return oInventoryTransaction
	End Function

	''' <summary>
	''' Built on first call and cached in a shared field. Every caller then gets the same List
	''' instance, so changes made to a returned list affect later coefficient lookups.
	''' </summary>
	Private Shared _AddToOnHandTransactionTypes As List(Of Integer)
	Public Shared Function GetAddToOnHandTransactionTypes() As List(Of Integer)
		If _AddToOnHandTransactionTypes Is Nothing Then
			_AddToOnHandTransactionTypes = New List(Of Integer)
			_AddToOnHandTransactionTypes.MergeRange(New Integer() {TransactionTypes.Inventory_Debit, TransactionTypes.Available, 10})
		End If
		Return _AddToOnHandTransactionTypes
	End Function

	Private Shared _SubtractFromOnHandTransactionTypes As List(Of Integer)
	Public Shared Function GetSubtractFromOnHandTransactionTypes() As List(Of Integer)
		If _SubtractFromOnHandTransactionTypes Is Nothing Then
			_SubtractFromOnHandTransactionTypes = New List(Of Integer)
			' The literal 7 also sits in the reserved add list, so it moves stock the same way as
			' Issued.
			_SubtractFromOnHandTransactionTypes.MergeRange(New Integer() {TransactionTypes.Transfer_Debit, 7, TransactionTypes.Issued, 9})
		End If
		Return _SubtractFromOnHandTransactionTypes
	End Function

	''' <summary>
	''' The add list is checked before the subtract list. For example, Inventory_Debit returns
	''' 1, Transfer_Debit returns -1, and a type in neither list returns 0.
	''' </summary>
	Public Shared Function GetOnHandTransactionCoefficient(ByVal TransactionTypeID As Integer) As Integer
		If GetAddToOnHandTransactionTypes().Contains(TransactionTypeID) Then
			Return 1
		ElseIf GetSubtractFromOnHandTransactionTypes().Contains(TransactionTypeID) Then
			Return -1
		Else
			Return 0
		End If
	End Function

	Private Shared _AddToReservedTransactionTypes As List(Of Integer)
	Public Shared Function GetAddToReservedTransactionTypes() As List(Of Integer)
		If _AddToReservedTransactionTypes Is Nothing Then
			_AddToReservedTransactionTypes = New List(Of Integer)
			_AddToReservedTransactionTypes.MergeRange(New Integer() {TransactionTypes.Issued, 7})
		End If
		Return _AddToReservedTransactionTypes
	End Function

	Private Shared _SubtractFromReservedTransactionTypes As List(Of Integer)
	Public Shared Function GetSubtractFromReservedTransactionTypes() As List(Of Integer)
		If _SubtractFromReservedTransactionTypes Is Nothing Then
			_SubtractFromReservedTransactionTypes = New List(Of Integer)
			_SubtractFromReservedTransactionTypes.MergeRange(New Integer() {Integer.MinValue, TransactionTypes.Available})
		End If
		Return _SubtractFromReservedTransactionTypes
	End Function

	''' <summary>
	''' Issued returns 1 here but -1 for on-hand, so issuing moves stock from on-hand to
	''' reserved. Available returns -1 here and 1 for on-hand.
	''' </summary>
	Public Shared Function GetReservedTransactionCoefficient(ByVal TransactionTypeID As Integer) As Integer
		If GetAddToReservedTransactionTypes().Contains(TransactionTypeID) Then
			Return 1
		ElseIf GetSubtractFromReservedTransactionTypes().Contains(TransactionTypeID) Then
			Return -1
		Else
			Return 0
		End If
	End Function

	''' <summary>
	''' The item counts as reserved only while Issued transactions outnumber Available
	''' ones. For example, 2 issuances and 1 release count as reserved,
	''' while 1 and 1 return 0. An item with no transactions also returns 0.
	''' </summary>
	Public Shared Function GetCurrentlyReservedFamilyID(ByVal ItemID As Integer) As Integer
		' The service result must not be Nothing, since ToList is called on it directly.
		Dim InventoryTransactions As List(Of InventoryTransaction) = GetInventoryTransactionByItemID(ItemID).ToList

		' Only Available and Issued are counted here, and every other type is ignored for this
		' test.
		If InventoryTransactions.Where(Function(x) x.ctTransactionTypeID = TransactionTypes.Available).Count >= InventoryTransactions.Where(Function(x) x.ctTransactionTypeID = TransactionTypes.Issued).Count Then
			Return 0
		Else
			' The family comes from the item's issuance record, not from the transactions.
			Dim ProductIssuanceItem As ProductItemIssuance = ProductItemIssuance.GetProductItemIssuanceByItemID(ItemID)

			If ProductIssuanceItem Is Nothing OrElse Not ProductIssuanceItem.FamilyID.HasValue Then
				Return 0
			Else
				Return ProductIssuanceItem.FamilyID.Value
			End If
		End If
	End Function

	''' <summary>
	''' Later is judged by a larger transaction ID, not by TransactionDatetime. For example, with
	''' Issued at ID 10 and Available at ID 12, asking about Available after 10 gives True and after
	''' 12 gives False. Any argument of 0 or less, or a Nothing list, gives False.
	''' TransactionType.ID is read through the lazy getter, so each listed transaction needs a type
	''' that resolves.
	''' </summary>
	Private Function IsTypeAfterItemTransaction(ByVal InventoryTransactionID As Integer, ByVal ItemIDToCheck As Integer, ByVal TransactionTypeToCheck As TransactionTypes) As Boolean
		If (InventoryTransactionID > 0 And ItemIDToCheck > 0 And TransactionTypeToCheck > 0) Then
			Dim lInventoryTransaction As IList(Of InventoryTransaction) = GetInventoryTransactionByItemID(ItemIDToCheck)


			If lInventoryTransaction IsNot Nothing Then
				Return (From a As InventoryTransaction In lInventoryTransaction Where a.ID > InventoryTransactionID AndAlso a.TransactionType.ID = TransactionTypeToCheck).Any
			End If
		End If
		Return False
	End Function

	''' <summary>
	''' A new instance is made only to reach the private instance method, which uses none of its
	''' state. Nothing input gives False.
	''' </summary>
	Public Shared Function IsTypeAfterIssuanceTransaction(ByVal ProductItemIssuanceIn As ProductItemIssuance, ByVal TransactionTypeToCheck As TransactionTypes) As Boolean
		If ProductItemIssuanceIn IsNot Nothing Then
			Dim lInventoryTransaction As New InventoryTransaction
			Return lInventoryTransaction.IsTypeAfterItemTransaction(ProductItemIssuanceIn.InventoryTransactionID, ProductItemIssuanceIn.ItemID, TransactionTypeToCheck)
		End If
		Return False
	End Function

	''' <summary>
	''' Uses the passed transaction's own ID and ItemID, so an unsaved transaction with ID 0 gives
	''' False.
	''' </summary>
	Public Shared Function IsTypeAfterInventoryTransaction(ByVal InventoryTransactionIn As InventoryTransaction, ByVal TransactionTypeToCheck As TransactionTypes) As Boolean
		If InventoryTransactionIn IsNot Nothing Then
			Dim lInventoryTransaction As New InventoryTransaction
			Return lInventoryTransaction.IsTypeAfterItemTransaction(InventoryTransactionIn.ID, InventoryTransactionIn.ItemID, TransactionTypeToCheck)
		End If
		Return False
	End Function

#End Region
End Class
