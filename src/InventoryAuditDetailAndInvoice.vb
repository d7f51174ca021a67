' Holds one audit line's first and second sets of shelf and storage quantities, its invoiced and
' redeemed totals and a price factor, and derives net amounts and prices from them. Invoices
' attach to a detail through InventoryAuditInvoice.InventoryAuditDetail. That setter moves the
' invoice between the details' lazily created InventoryAuditInvoices lists and copies the detail's
' ID into InventoryAuditDetailID, and the calculated invoice functions read that list.
' InventoryAuditToScannedDocument pairs a scanned document with an audit by ID and by reference.
' Only members marked DataMember take part in data contract serialization, so the parent
' references travel only as IDs.
Imports System.Runtime.Serialization

<DataContract()> Partial Public Class InventoryAuditDetail
    Inherits ModelBase

#Region "Constructors"
    ''' <summary>
    ''' Starts the nullable second-set quantities, the counts, PriceFactor and the totals at 0
    ''' rather than Nothing, so a new detail reports zeros. ShelfQuantity1 and StorageQuantity1 are
    ''' plain Decimals and are already 0.
    ''' </summary>
    Sub New()
        Price2 = 0
        PriceFactor = 0
        ShelfQuantity2 = 0
        StorageQuantity2 = 0
        UnRedeemedFICount1 = 0
        UnRedeemedFICount2 = 0
        Price1 = 0
        InvoicedTotal = 0
        InvoiceQuantity = 0
        RedeemedTotal = 0

    End Sub
    ''' <summary>
    ''' Runs the parameterless constructor first so the zero defaults are in place before the
    ''' references are assigned.
    ''' </summary>
    Sub New(InventoryAuditID As Integer, FoodCategory As FoodCategory, FoodSubcategory As FoodSubcategory, UPC As UPC)
        Me.New
        Me.InventoryAuditID = InventoryAuditID
        Me.InventoryAuditID = InventoryAuditID
        Me.FoodCategory = FoodCategory
        ' When a UPC is passed it wins: the subcategory is taken from UPC.FoodSubcategory and the
        ' FoodSubcategory argument is ignored. The argument is used only when no UPC is given, and
        ' then UPCID stays Nothing. Callers must pass at least one of the two, and a passed UPC
        ' must have its FoodSubcategory loaded, because the Else branch reads it.
        If (UPC Is Nothing AndAlso FoodSubcategory IsNot Nothing) Then
            FoodSubCategoryID = FoodSubcategory.ID
            Me.FoodSubcategory = FoodSubcategory
        Else
            FoodSubCategoryID = UPC.FoodSubcategory.ID
            Me.FoodSubcategory = UPC.FoodSubcategory
            UPCID = UPC.ID
            Me.UPC = UPC
        End If
    End Sub
#End Region

#Region "PrimitiveProperties"
    Private _InventoryAuditID As Int32
    <DataMember()> Public Overloads Property InventoryAuditID As Int32
        Get
            Return _InventoryAuditID
        End Get
        Set(value As Int32)
            Me._InventoryAuditID = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing when the line was built from a subcategory alone; the constructor sets it only in
    ''' the UPC branch.
    ''' </summary>
    Private _UPCID As Int32?
    <DataMember()> Public Overloads Property UPCID As Int32?
        Get
            Return _UPCID
        End Get
        Set(Value As Int32?)
            _UPCID = Value
        End Set
    End Property

    Private _FoodSubCategoryID As Int32
    <DataMember()> Public Overloads Property FoodSubCategoryID As Int32
        Get
            Return _FoodSubCategoryID
        End Get
        Set(Value As Int32)
            _FoodSubCategoryID = Value
        End Set
    End Property

    Private _Price1 As Decimal
    <DataMember()> Public Overloads Property Price1 As Decimal
        Get
            Return _Price1
        End Get
        Set(value As Decimal)
            Me._Price1 = value
        End Set
    End Property

    ''' <summary>
    ''' Multiplier used by every price function below, which all use GetValueOrDefault, so a Nothing
    ''' factor makes every price 0. Price1 and Price2 are not used by any of those calculations.
    ''' </summary>
    Private _PriceFactor As Decimal?
    <DataMember()> Public Overloads Property PriceFactor As Decimal?
        Get
            Return _PriceFactor
        End Get
        Set(value As Decimal?)
            _PriceFactor = value
        End Set
    End Property

    Private _ShelfQuantity1 As System.Decimal
    <DataMember()> Public Overloads Property ShelfQuantity1 As System.Decimal
        Get
            Return _ShelfQuantity1
        End Get
        Set(value As System.Decimal)
            _ShelfQuantity1 = value
        End Set
    End Property


    Private _StorageQuantity1 As System.Decimal
    <DataMember()> Public Overloads Property StorageQuantity1 As System.Decimal
        Get
            Return _StorageQuantity1
        End Get
        Set(value As System.Decimal)
            _StorageQuantity1 = value
        End Set
    End Property

    Private _UnRedeemedFICount1 As Decimal?
    <DataMember()> Public Overloads Property UnRedeemedFICount1 As Decimal?
        Get
            Return _UnRedeemedFICount1
        End Get
        Set(value As Decimal?)
            _UnRedeemedFICount1 = value
        End Set
    End Property

    Private _Price2 As System.Decimal?
    <DataMember()> Public Overloads Property Price2 As System.Decimal?
        Get
            Return _Price2
        End Get
        Set(value As System.Decimal?)
            _Price2 = value
        End Set
    End Property

    Private _ShelfQuantity2 As System.Decimal?
    <DataMember()> Public Overloads Property ShelfQuantity2 As System.Decimal?
        Get
            Return _ShelfQuantity2
        End Get
        Set(value As System.Decimal?)
            _ShelfQuantity2 = value
        End Set
    End Property

    Private _StorageQuantity2 As System.Decimal?
    <DataMember()> Public Overloads Property StorageQuantity2 As System.Decimal?
        Get
            Return _StorageQuantity2
        End Get
        Set(value As System.Decimal?)
            _StorageQuantity2 = value
        End Set
    End Property

    Private _UnRedeemedFICount2 As System.Decimal?
    <DataMember()> Public Overloads Property UnRedeemedFICount2 As System.Decimal?
        Get
            Return _UnRedeemedFICount2
        End Get
        Set(value As System.Decimal?)
            _UnRedeemedFICount2 = value
        End Set
    End Property

    ''' <summary>
    ''' Stored value, separate from CalculatedInvoiceQuantity; nothing in this class copies one into
    ''' the other.
    ''' </summary>
    Private _InvoiceQuantity As Decimal?
    <DataMember()> Public Overloads Property InvoiceQuantity As Decimal?
        Get
            Return _InvoiceQuantity
        End Get
        Set(value As Decimal?)
            _InvoiceQuantity = value
        End Set
    End Property

    Private _InvoicedTotal As Decimal?
    <DataMember()> Public Overloads Property InvoicedTotal As Decimal?
        Get
            Return _InvoicedTotal
        End Get
        Set(value As Decimal?)
            _InvoicedTotal = value
        End Set
    End Property


    Private _RedeemedTotal As Decimal?
    <DataMember()> Public Overloads Property RedeemedTotal As Decimal?
        Get
            Return _RedeemedTotal
        End Get
        Set(value As Decimal?)
            _RedeemedTotal = value
        End Set
    End Property
#End Region

#Region "Reference Navigation"
    Private m_FoodCategory As FoodCategory
    <DataMember()> Public Overloads Property FoodCategory As FoodCategory
        Get
            Return m_FoodCategory
        End Get
        Set(value As FoodCategory)
            m_FoodCategory = value
        End Set
    End Property

    Private m_FoodSubcategory As FoodSubcategory
    <DataMember()> Public Overloads Property FoodSubcategory As FoodSubcategory
        Get
            Return m_FoodSubcategory
        End Get
        Set(value As FoodSubcategory)
            m_FoodSubcategory = value
        End Set
    End Property

    Private m_UPC As UPC
    <DataMember()> Public Overloads Property UPC As UPC
        Get
            Return m_UPC
        End Get
        Set(value As UPC)
            m_UPC = value
        End Set
    End Property
#End Region

#Region "Child Navigation"
    ''' <summary>
    ''' Not marked DataMember, so it is not serialized; only InventoryAuditID travels.
    ''' </summary>
    Public Overloads Property InventoryAudit As InventoryAudit
    Private m_InventoryAuditInvoices As List(Of InventoryAuditInvoice)
    ''' <summary>
    ''' The getter creates an empty list on first read, so callers never get Nothing, and the
    ''' calculated functions and the invoice fixup rely on this. Assigning Nothing only means a
    ''' fresh empty list is created on the next read.
    ''' </summary>
    <DataMember()> Public Overloads Property InventoryAuditInvoices() As List(Of InventoryAuditInvoice)
        Get
            If (m_InventoryAuditInvoices Is Nothing) Then
                m_InventoryAuditInvoices = New List(Of InventoryAuditInvoice)
            End If
            Return m_InventoryAuditInvoices
        End Get
        Set(value As List(Of InventoryAuditInvoice))
            m_InventoryAuditInvoices = value
        End Set
    End Property
#End Region

#Region "Calculated Properties"
    ''' <summary>
    ''' Counts invoices, not quantities: three attached invoices give 3 whatever each
    ''' QuantityReceived is. An empty list gives 0.
    ''' </summary>
    Public Function CalculatedInvoiceQuantity() As Nullable(Of Decimal)
        If (InventoryAuditInvoices.Any) Then Return CDec(InventoryAuditInvoices.Count) Else Return CDec(0)
    End Function

    ''' <summary>
    ''' Sums QuantityReceived over the attached invoices, so invoices receiving 5 and 7.5 give 12.5.
    ''' With no invoices it returns 0.
    ''' </summary>
    Public Function CalculatedInvoicedTotal() As Nullable(Of Decimal)
        If (InventoryAuditInvoices.Any) Then Return InventoryAuditInvoices.Sum(Function(iai) iai.QuantityReceived) Else Return CDec(0)
    End Function
#End Region

    Function TotalQuantity1() As Decimal
        Return ShelfQuantity1 + StorageQuantity1
    End Function

    Function TotalQuantity2() As Decimal
        ' Missing second-set quantities count as 0, so shelf 8 with no storage figure gives 8.
        Return ShelfQuantity2.GetValueOrDefault + StorageQuantity2.GetValueOrDefault
    End Function

    Function TotalPrice1() As Decimal
        ' Uses PriceFactor, not Price1: a factor of 1.5 and a total quantity of 15 give 22.5.
        Return PriceFactor.GetValueOrDefault * TotalQuantity1()
    End Function

    Function TotalPrice2() As Decimal
        Return PriceFactor.GetValueOrDefault * TotalQuantity2()
    End Function


    Function InvoicedPrice() As Decimal
        Return PriceFactor.GetValueOrDefault * InvoicedTotal.GetValueOrDefault
    End Function

    Function RedeemedPrice() As Decimal
        Return PriceFactor.GetValueOrDefault * RedeemedTotal.GetValueOrDefault
    End Function

    Function NetAmount() As Decimal
        ' Adds the first-set quantity and the invoiced total, then subtracts the second-set
        ' quantity and the redeemed total, with missing totals as 0. Example: shelf1 10, storage1
        ' 5 and invoiced 20 give 35; shelf2 8, storage2 2 and redeemed 30 give 40; the result is
        ' -5.
        Return (TotalQuantity1() + InvoicedTotal.GetValueOrDefault) - (TotalQuantity2() + RedeemedTotal.GetValueOrDefault)
    End Function

    Function NetPrice() As Decimal
        Return PriceFactor.GetValueOrDefault * NetAmount()
    End Function

    Function IsOverRedeemed() As Boolean
        ' True only when NetAmount is strictly negative, so a net of exactly 0 is not
        ' over-redeemed.
        Return (NetAmount() < 0)
    End Function
    Function OverRedeemedAmount() As Decimal
        ' Returns the size of a negative net and 0 otherwise, so the -5 example gives 5 and a
        ' positive net never shows here.
        Return If(IsOverRedeemed, Math.Abs(NetAmount()), 0)
    End Function

    Function OverRedeemedPrice() As Decimal
        ' With PriceFactor 1.5, the -5 example prices at 7.5; with no factor the result is 0.
        Return PriceFactor.GetValueOrDefault * OverRedeemedAmount()
    End Function

    ''' <summary>
    ''' Calls the base reset first, then empties the invoice list in place, checking the backing
    ''' field so that no list is created just to be cleared. Because the list is cleared rather than
    ''' replaced, any other reference to the same list also sees it empty. The invoices' own
    ''' InventoryAuditDetail references are left as they were. InventoryAuditID is zeroed only when
    ''' TreatAsNew is True.
    ''' </summary>
    Public Overrides Sub ClearModelFields(Optional TreatAsNew As Boolean = True)
        MyBase.ClearModelFields(TreatAsNew)
        If (Not m_InventoryAuditInvoices Is Nothing) Then m_InventoryAuditInvoices.Clear()
        If (TreatAsNew) Then
            InventoryAuditID = 0
        End If
    End Sub

End Class
<DataContract()> Partial Public Class InventoryAuditInvoice
    Inherits ModelBase
    ''' <summary>
    ''' Kept in step by FixupInventoryAuditDetail when the navigation property is set; setting this
    ''' ID directly does not change InventoryAuditDetail.
    ''' </summary>
    Private _InventoryAuditDetailID As Int32
    <DataMember()> Public Overloads Property InventoryAuditDetailID As Int32
        Get
            Return _InventoryAuditDetailID
        End Get
        Set(value As Int32)
            Me._InventoryAuditDetailID = value
        End Set
    End Property

    Private _DateReceived As DateTime
    <DataMember()> Public Overloads Property DateReceived As DateTime
        Get
            Return _DateReceived
        End Get
        Set(value As DateTime)
            Me._DateReceived = value
        End Set
    End Property

    Private _GrocerySupplierID As Int32?
    <DataMember()> Public Overloads Property GrocerySupplierID As Int32?
        Get
            Return _GrocerySupplierID
        End Get
        Set(Value As Int32?)
            _GrocerySupplierID = Value
        End Set
    End Property

    Private _FormulaSupplierID As Int32?
    <DataMember()> Public Overloads Property FormulaSupplierID As Int32?
        Get
            Return _FormulaSupplierID
        End Get
        Set(Value As Int32?)
            _FormulaSupplierID = Value
        End Set
    End Property
    Private _UPC As [String]
    <DataMember()> Public Overloads Property UPC As [String]
        Get
            Return _UPC
        End Get
        Set(value As String)
            _UPC = value
        End Set
    End Property

    Private _PriceFactor As Decimal
    <DataMember()> Public Overloads Property PriceFactor As Decimal
        Get
            Return _PriceFactor
        End Get
        Set(value As Decimal)
            _PriceFactor = value
        End Set
    End Property

    Private _UPCDescription As [String]
    <DataMember()> Public Overloads Property UPCDescription As [String]
        Get
            Return _UPCDescription
        End Get
        Set(value As String)
            _UPCDescription = value
        End Set
    End Property

    Private _QuantityReceived As Decimal
    <DataMember()> Public Overloads Property QuantityReceived As Decimal
        Get
            Return _QuantityReceived
        End Get
        Set(value As Decimal)
            _QuantityReceived = value
        End Set
    End Property

    Private _WholeSalerName As [String]
    <DataMember()> Public Overloads Property WholeSalerName As [String]
        Get
            Return _WholeSalerName
        End Get
        Set(value As String)
            _WholeSalerName = value
        End Set
    End Property

    Private _UnitPricePaid As Decimal
    <DataMember()> Public Overloads Property UnitPricePaid As Decimal
        Get
            Return _UnitPricePaid
        End Get
        Set(value As Decimal)
            _UnitPricePaid = value
        End Set
    End Property

    Private _TotalPricePaid As Decimal
    <DataMember()> Public Overloads Property TotalPricePaid As Decimal
        Get
            Return _TotalPricePaid
        End Get
        Set(value As Decimal)
            _TotalPricePaid = value
        End Set
    End Property

    Private _CommentThreadID As Int32?
    <DataMember()> Public Overloads Property CommentThreadID As Int32?
        Get
            Return _CommentThreadID
        End Get
        Set(Value As Int32?)
            _CommentThreadID = Value
        End Set
    End Property

    Private _InventoryAuditDetail As InventoryAuditDetail
    ''' <summary>
    ''' Not a DataMember, so only InventoryAuditDetailID is serialized. The setter runs the fixup
    ''' only when a different instance is assigned, so assigning the same detail again does nothing.
    ''' </summary>
    Public Overridable Property InventoryAuditDetail As InventoryAuditDetail
        Get
            Return _InventoryAuditDetail
        End Get
        Set(value As InventoryAuditDetail)
            If Not (Object.ReferenceEquals(_InventoryAuditDetail, value)) Then
                Dim previousValue As InventoryAuditDetail = _InventoryAuditDetail
                _InventoryAuditDetail = value
                FixupInventoryAuditDetail(previousValue)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Removes this invoice from the previous detail's list, then adds it to the new detail's list
    ''' unless it is already there, so it never appears twice. It then copies the detail's ID into
    ''' InventoryAuditDetailID. Assigning Nothing only detaches the invoice from the old list, and
    ''' the ID keeps its last value.
    ''' </summary>
    Private Sub FixupInventoryAuditDetail(ByVal previousValue As InventoryAuditDetail)
        If Not (previousValue Is Nothing) AndAlso previousValue.InventoryAuditInvoices.Contains(Me) Then
            previousValue.InventoryAuditInvoices.Remove(Me)
        End If

        If (Me.InventoryAuditDetail IsNot Nothing) Then
            If Not (Me.InventoryAuditDetail.InventoryAuditInvoices.Contains(Me)) Then
                Me.InventoryAuditDetail.InventoryAuditInvoices.Add(Me)
            End If

            If (Not Object.Equals(Me.InventoryAuditDetailID, Me.InventoryAuditDetail.ID)) Then
                Me.InventoryAuditDetailID = Me.InventoryAuditDetail.ID
            End If
        End If
    End Sub


End Class
<DataContract()> Partial Public Class InventoryAuditToScannedDocument
    Inherits ScannedDocument
    ''' <summary>
    ''' Links this document to an audit by ID. The InventoryAudit reference below is set separately,
    ''' and neither setter updates the other.
    ''' </summary>
    Private _InventoryAuditID As Int32
    <DataMember()> Public Overloads Property InventoryAuditID As Int32
        Get
            Return _InventoryAuditID
        End Get
        Set(value As Int32)
            _InventoryAuditID = value
        End Set
    End Property

    Private m_InventoryAudit As InventoryAudit
    ''' <summary>
    ''' Not a DataMember, so only InventoryAuditID is serialized.
    ''' </summary>
    Public Overloads Property InventoryAudit As InventoryAudit
        Get
            Return m_InventoryAudit
        End Get
        Set(value As InventoryAudit)
            m_InventoryAudit = value
        End Set
    End Property

    Public Overloads Property Dummy As Boolean

End Class
