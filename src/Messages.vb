' Defines two inventory models: an item-level search result that extends a product-level search
' result, and a set of search criteria. The item result keeps its on-hand quantity and its WIC
' serial number consistent: whichever side is set, on-hand is capped at 1 once a non-blank serial
' is present. It can build a fresh product-level result that copies the inherited product,
' location and quantity fields with an empty item list. It can also deep-copy itself through
' binary serialization. The criteria are mostly nullable so each filter can be left unset, and
' they start with an empty product-type list.
Imports System
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows
Imports System.Windows.Threading

Imports Tormevo.Framework
Imports Tormevo.Framework.ExtensionMethods
Imports Tormevo.Framework.Logging


''' <summary>
''' The Serializable attribute is needed by the BinaryFormatter in DeepClone, which throws for any
''' type in the object graph that lacks it, including the inherited base type.
''' </summary>
<Serializable()>
<DataContract()>
Public Class ProductInventoryItemSearchResult
    Inherits ProductInventorySearchResult
    <DataMember()>
    Public Property WarehouseItemInventoryStatus_ID As String
        Get

            ' The getter rebuilds the key on every read from WarehouseID, ItemID and
            ' InventoryStatusID joined by a pipe. For example, 3, 42 and 2 give "3|42|2". A value
            ' assigned through the setter is replaced by the next read.
            Me.m_WarehouseItemInventoryStatus_ID = String.Concat(WarehouseID, "|", ItemID, "|", InventoryStatusID)
            Return Me.m_WarehouseItemInventoryStatus_ID
        End Get
        Set(value As String)
            Me.m_WarehouseItemInventoryStatus_ID = value
        End Set
    End Property
    Private m_WarehouseItemInventoryStatus_ID As String
    <DataMember()> Public Property ItemID As Integer
        Get
            Return Me.m_ItemID
        End Get
        Set(value As Integer)
            Me.m_ItemID = value
        End Set
    End Property
    Private m_ItemID As Integer
    <DataMember()> Public Property ItemName As String
        Get
            Return Me.m_ItemName
        End Get
        Set(value As String)
            Me.m_ItemName = value
        End Set
    End Property
    Private m_ItemName As String
    <DataMember()> Public Property WICSerialNumber As String
        Get
            Return Me.m_WICSerialNumber
        End Get
        Set(value As String)
            Me.m_WICSerialNumber = value
            ' A non-blank serial caps an existing on-hand quantity above 1 down to 1; for example,
            ' on-hand 5 becomes 1. A blank or whitespace serial leaves the quantity alone, and
            ' clearing the serial later does not restore the old count. The assignment goes
            ' through the ItemQuantityOnHand setter, which applies the same cap.
            If Not (String.IsNullOrWhiteSpace(value)) AndAlso ItemQuantityOnHand > 1 Then
                ItemQuantityOnHand = 1
            End If
        End Set
    End Property
    Private m_WICSerialNumber As String
    <DataMember()> Public Property ManufacturerSerialNumber As String
        Get
            Return Me.m_ManufacturerSerialNumber
        End Get
        Set(value As String)
            Me.m_ManufacturerSerialNumber = value
        End Set
    End Property
    Private m_ManufacturerSerialNumber As String
    <DataMember()> Public Property ManufacturerExpirationDate As DateTime?
        Get
            Return Me.m_ManufacturerExpirationDate
        End Get
        Set(value As DateTime?)
            Me.m_ManufacturerExpirationDate = value
        End Set
    End Property
    Private m_ManufacturerExpirationDate As DateTime?
    <DataMember()> Public Property ItemQuantityCurrent As Integer
        Get
            Return Me.m_ItemQuantityCurrent
        End Get
        Set(value As Integer)
            Me.m_ItemQuantityCurrent = value
        End Set
    End Property
    Private m_ItemQuantityCurrent As Integer
    <DataMember()> Public Property ItemQuantityOnHand As Integer
        Get
            Return Me.m_ItemQuantityOnHand
        End Get
        Set(value As Integer)
            ' This mirrors the rule in the WICSerialNumber setter: 5 becomes 1 when a serial is
            ' present, while 0, 1 and negative values pass through. Whichever of the two
            ' properties is assigned first, the pair ends with on-hand at most 1 whenever the
            ' serial is non-blank.
            If value > 1 AndAlso Not (String.IsNullOrWhiteSpace(WICSerialNumber)) Then
                value = 1
            End If
            Me.m_ItemQuantityOnHand = value
        End Set
    End Property
    Private m_ItemQuantityOnHand As Integer
    <DataMember()> Public Property ItemQuantityIssued As Integer
        Get
            Return Me.m_ItemQuantityIssued
        End Get
        Set(value As Integer)
            Me.m_ItemQuantityIssued = value
        End Set
    End Property
    Private m_ItemQuantityIssued As Integer
    <DataMember()> Public Property ItemQuantityReserved As Integer
        Get
            Return Me.m_ItemQuantityReserved
        End Get
        Set(value As Integer)
            Me.m_ItemQuantityReserved = value
        End Set
    End Property
    Private m_ItemQuantityReserved As Integer
    <DataMember()> Public Property ItemQuantityOutForMaintenance As Integer
        Get
            Return Me.m_ItemQuantityOutForMaintenance
        End Get
        Set(value As Integer)
            Me.m_ItemQuantityOutForMaintenance = value
        End Set
    End Property
    Private m_ItemQuantityOutForMaintenance As Integer
    ''' <summary>
    ''' InventoryStatusID has no DataMember attribute, so data-contract serialization leaves it out,
    ''' even though it feeds the composite key and the status name. DeepClone still copies it,
    ''' because binary serialization works on fields.
    ''' </summary>
    Public Property InventoryStatusID As Integer
        Get
            Return Me.m_InventoryStatusID
        End Get
        Set(value As Integer)
            Me.m_InventoryStatusID = value
        End Set
    End Property
    Private m_InventoryStatusID As Integer
    Public ReadOnly Property InventoryStatusName As String
        Get
            ' Zero means no status and yields an empty name. Any other value is cast to the
            ' InventoryStatus enum and read through StringValue.
            If (Me.InventoryStatusID = 0) Then
                Return String.Empty
            Else
                Return (CType(Me.InventoryStatusID, InventoryStatus)).StringValue
            End If
        End Get
    End Property
    ''' <summary>
    ''' Like the status ID, this date is not a data member: it survives DeepClone but not
    ''' data-contract serialization.
    ''' </summary>
    Public Property InventoryStatusDate As DateTime
        Get
            Return Me.m_InventoryStatusDate
        End Get
        Set(value As DateTime)
            Me.m_InventoryStatusDate = value
        End Set
    End Property
    Private m_InventoryStatusDate As DateTime
    <DataMember()> Public Property InventoryStatusQuantity As Integer
        Get
            Return Me.m_InventoryStatusQuantity
        End Get
        Set(value As Integer)
            Me.m_InventoryStatusQuantity = value
        End Set
    End Property
    Private m_InventoryStatusQuantity As Integer
    <DataMember()> Public Property ProductIssuanceID As Integer?
        Get
            Return Me.m_ProductIssuanceID
        End Get
        Set(value As Integer?)
            Me.m_ProductIssuanceID = value
        End Set
    End Property
    Private m_ProductIssuanceID As Integer?
    <DataMember()> Public Property ExpectedReturnDate As DateTime?
        Get
            Return Me.m_ExpectedReturnDate
        End Get
        Set(value As DateTime?)
            Me.m_ExpectedReturnDate = value
        End Set
    End Property
    Private m_ExpectedReturnDate As DateTime?
    ''' <summary>
    ''' This flag is also not a data member, so it lives only on the in-memory instance and on
    ''' copies made by DeepClone.
    ''' </summary>
    Public Property IsProductItemChecked As Boolean
        Get
            Return Me.m_IsProductItemChecked
        End Get
        Set(value As Boolean)
            Me.m_IsProductItemChecked = value
        End Set
    End Property
    Private m_IsProductItemChecked As Boolean
    ''' <summary>
    ''' Builds a new product-level result by copying the ID, the clinic, local agency and state
    ''' agency names and IDs, the warehouse, and the product and quantity fields. Item-level fields
    ''' are not copied. ItemSearchResults starts empty rather than holding this item, so a caller
    ''' that wants the item under its product must add it.
    ''' </summary>
    Public Function CreateProductInventorySearchResultFromMe() As ProductInventorySearchResult
        Dim _psr = New ProductInventorySearchResult
        _psr.ID = Me.ID
        'ProductInventorySearchResult
        _psr.ClinicID = Me.ClinicID
        _psr.ClinicName = Me.ClinicName
        _psr.ClinicAlternateId = Me.ClinicAlternateId
        _psr.LocalAgencyID = Me.LocalAgencyID
        _psr.LocalAgencyName = Me.LocalAgencyName
        _psr.LocalAgencyAlternateId = Me.LocalAgencyAlternateId

        _psr.ProductID = Me.ProductID
        _psr.ProductInventoryID = Me.ProductInventoryID
        _psr.ProductProductTypeIsSerialized = Me.ProductProductTypeIsSerialized
        _psr.ProductProductTypeName = Me.ProductProductTypeName
        _psr.ProductName = Me.ProductName
        _psr.ProductManufacturerModel = Me.ProductManufacturerModel
        ' The product-level QuantityOnHand is copied, not ItemQuantityOnHand, so the serial-number
        ' cap on the item quantity has no effect here.
        _psr.QuantityOnHand = Me.QuantityOnHand
        _psr.QuantityOnOrder = Me.QuantityOnOrder
        _psr.QuantityReserved = Me.QuantityReserved
        _psr.StateAgencyID = Me.StateAgencyID
        _psr.StateAgencyName = Me.StateAgencyName
        _psr.WarehouseID = Me.WarehouseID
        _psr.ReorderPoint = Me.ReorderPoint
        _psr.ItemSearchResults = New List(Of ProductInventoryItemSearchResult)
        Return _psr
    End Function
    ''' <summary>
    ''' Writes the whole object graph to a memory stream and reads it back, so the copy shares no
    ''' object references with the original. Because fields are restored directly, the property
    ''' setters do not run on the clone; the on-hand cap is not reapplied, but the copied values
    ''' already satisfy it.
    ''' </summary>
    Public Function DeepClone() As ProductInventoryItemSearchResult
        Using _mstream = New System.IO.MemoryStream()
            Dim _formatter = New BinaryFormatter()
            _formatter.Serialize(_mstream, Me)
            ' The stream must be rewound to the start, or Deserialize would begin reading at the
            ' end of the written data and fail.
            _mstream.Position = 0
            Return CType(_formatter.Deserialize(_mstream), ProductInventoryItemSearchResult)
        End Using
    End Function
End Class
''' <summary>
''' Value-type filters are nullable, so an unset filter is Nothing rather than 0 or False.
''' </summary>
<DataContract()>
Public Class ProductInventorySearchCriteria
    Inherits ModelBase

    <DataMember()> Public Property ProductID() As Integer?
        Get
            Return m_ProductID
        End Get
        Set(ByVal value As Integer?)
            m_ProductID = value
        End Set
    End Property
    Private m_ProductID As Integer?
    <DataMember()> Public Property ProductName() As String
        Get
            Return m_ProductName
        End Get
        Set(ByVal value As String)
            m_ProductName = value
        End Set
    End Property
    Private m_ProductName As String

    ''' <summary>
    ''' The getter's Integer and the setter's Int32 are the same type. The constructor fills this
    ''' list, so it is non-null unless a caller assigns Nothing.
    ''' </summary>
    <DataMember()> Public Property ProductTypeIDs() As List(Of Integer)
        Get
            Return Me.m_ProductTypeIDs
        End Get
        Set(value As List(Of Int32))
            Me.m_ProductTypeIDs = value
        End Set
    End Property
    Private m_ProductTypeIDs As List(Of Integer)
    <DataMember()> Public Property WarehouseID() As Integer?
        Get
            Return m_WarehouseID
        End Get
        Set(ByVal value As Integer?)
            m_WarehouseID = value
        End Set
    End Property
    Private m_WarehouseID As Integer?
    <DataMember()> Public Property ItemQuantityCurrent As Integer?
        Get
            Return Me.m_ItemQuantityCurrent
        End Get
        Set(value As Integer?)
            Me.m_ItemQuantityCurrent = value
        End Set
    End Property
    Private m_ItemQuantityCurrent As Integer?
    <DataMember()> Public Property ItemQuantityOnHand As Integer?
        Get
            Return Me.m_ItemQuantityOnHand
        End Get
        Set(value As Integer?)
            Me.m_ItemQuantityOnHand = value
        End Set
    End Property
    Private m_ItemQuantityOnHand As Integer?
    <DataMember()> Public Property ItemQuantityIssued As Integer?
        Get
            Return Me.m_ItemQuantityIssued
        End Get
        Set(value As Integer?)
            Me.m_ItemQuantityIssued = value
        End Set
    End Property
    Private m_ItemQuantityIssued As Integer?
    <DataMember()> Public Property ItemQuantityReserved As Integer?
        Get
            Return Me.m_ItemQuantityReserved
        End Get
        Set(value As Integer?)
            Me.m_ItemQuantityReserved = value
        End Set
    End Property
    Private m_ItemQuantityReserved As Integer?
    <DataMember()> Public Property ItemQuantityOutForMaintenance As Integer?
        Get
            Return Me.m_ItemQuantityOutForMaintenance
        End Get
        Set(value As Integer?)
            Me.m_ItemQuantityOutForMaintenance = value
        End Set
    End Property
    Private m_ItemQuantityOutForMaintenance As Integer?

    <DataMember()> Public Property ItemID As Integer?
        Get
            Return Me.m_ItemID
        End Get
        Set(value As Integer?)
            Me.m_ItemID = value
        End Set
    End Property
    Private m_ItemID As Integer?

    <DataMember()> Public Property StateAgencyID As Integer?
        Get
            Return Me.m_StateAgencyID
        End Get
        Set(value As Integer?)
            Me.m_StateAgencyID = value
        End Set
    End Property
    Private m_StateAgencyID As Integer?
    <DataMember()> Public Property LocalAgencyID As Integer?
        Get
            Return Me.m_LocalAgencyID
        End Get
        Set(value As Integer?)
            Me.m_LocalAgencyID = value
        End Set
    End Property
    Private m_LocalAgencyID As Integer?
    <DataMember()> Public Property ClinicID As Integer?
        Get
            Return Me.m_ClinicID
        End Get
        Set(value As Integer?)
            Me.m_ClinicID = value
        End Set
    End Property
    Private m_ClinicID As Integer?

    <DataMember()> Public Property IsAllLocation As Boolean?
        Get
            Return Me.m_IsAllLocation
        End Get
        Set(value As Boolean?)
            Me.m_IsAllLocation = value
        End Set
    End Property
    Private m_IsAllLocation As Boolean?

    <DataMember()> Public Property IsSerialized As Boolean?
        Get
            Return Me.m_IsSerialized
        End Get
        Set(value As Boolean?)
            Me.m_IsSerialized = value
        End Set
    End Property
    Private m_IsSerialized As Boolean?

    <DataMember()> Public Property NotIsSerialized As Boolean?
        Get
            Return Me.m_NotIsSerialized
        End Get
        Set(value As Boolean?)
            Me.m_NotIsSerialized = value
        End Set
    End Property
    Private m_NotIsSerialized As Boolean?

    <DataMember()> Public Property IsBothSearchType As Boolean?
        Get
            Return Me.m_IsBothSearchType
        End Get
        Set(value As Boolean?)
            Me.m_IsBothSearchType = value
        End Set
    End Property
    Private m_IsBothSearchType As Boolean?

    <DataMember()> Public Property InventoryStatusID As Integer?
        Get
            Return Me.m_InventoryStatusID
        End Get
        Set(value As Integer?)
            Me.m_InventoryStatusID = value
        End Set
    End Property
    Private m_InventoryStatusID As Integer?

    <DataMember()> Public Property ItemName As String
        Get
            Return Me.m_ItemName
        End Get
        Set(value As String)
            Me.m_ItemName = value
        End Set
    End Property
    Private m_ItemName As String
    <DataMember()> Public Property WICSerialNumber As String
        Get
            Return Me.m_WICSerialNumber
        End Get
        Set(value As String)
            Me.m_WICSerialNumber = value
        End Set
    End Property
    Private m_WICSerialNumber As String
    <DataMember()> Public Property ManufacturerSerialNumber As String
        Get
            ' A stored value that is empty or whitespace reads back as Nothing, so "" and "  "
            ' behave like an unset filter. The stored field itself is not changed.
            If String.IsNullOrWhiteSpace(Me.m_ManufacturerSerialNumber) Then
                Return Nothing
            Else
                Return Me.m_ManufacturerSerialNumber
            End If


        End Get
        Set(value As String)
            Me.m_ManufacturerSerialNumber = value
        End Set
    End Property
    Private m_ManufacturerSerialNumber As String
    <DataMember()> Public Property ManufacturerExpirationDate As DateTime?
        Get
            Return Me.m_ManufacturerExpirationDate
        End Get
        Set(value As DateTime?)
            Me.m_ManufacturerExpirationDate = value
        End Set
    End Property
    Private m_ManufacturerExpirationDate As DateTime?
    <DataMember()> Public Property IsOnlyLowInventory As Boolean?
        Get
            Return Me.m_IsOnlyLowInventory
        End Get
        Set(value As Boolean?)
            Me.m_IsOnlyLowInventory = value
        End Set
    End Property
    Private m_IsOnlyLowInventory As Boolean?

    ''' <summary>
    ''' The list is created here so callers can add type IDs without a null check. Data-contract
    ''' deserialization does not call constructors, so a deserialized instance gets whatever list
    ''' the payload carried.
    ''' </summary>
    Public Sub New()
        Me.m_ProductTypeIDs = New List(Of Integer)
    End Sub

End Class
