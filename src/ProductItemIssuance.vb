' Records the issuing of one inventory item, tied to an inventory transaction and to a family or
' an individual, with quantity, comment thread, issue date and return dates. The shared methods
' pass requests to the inventory data service. InsertOrUpdateProductItemIssuance first rejects a
' record that has neither a family nor an individual. An issuance can be found by its own ID, its
' item ID or its inventory transaction ID. A family's current items come back either as issuance
' records or as inventory search results.
Imports System.Runtime.Serialization

<DataContract()> _
Public Class ProductItemIssuance
    Inherits ModelBase


#Region "Data Members"


    ''' <summary>
    ''' Every data member is Overridable, so a subclass can replace any getter or setter, including
    ''' the FamilyID and IndividualID reads used by the save check.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property ItemID() As Integer
        Get
            Return _ItemID
        End Get
        Set(Value As Integer)
            _ItemID = Value
        End Set
    End Property
    Private _ItemID As Integer

    <DataMember()> _
    Public Overridable Property InventoryTransactionID() As Integer
        Get
            Return _InventoryTransactionID
        End Get
        Set(Value As Integer)
            _InventoryTransactionID = Value
        End Set
    End Property
    Private _InventoryTransactionID As Integer

    <DataMember()> _
    Public Overridable Property IndividualID() As Integer?
        Get
            Return _IndividualID
        End Get
        Set(Value As Integer?)
            _IndividualID = Value
        End Set
    End Property
    ''' <summary>
    ''' IndividualID and FamilyID are both nullable, and the save check treats 0 the same as
    ''' Nothing.
    ''' </summary>
    Private _IndividualID As Integer?

    <DataMember()> _
    Public Overridable Property FamilyID() As Integer?
        Get
            Return _FamilyID
        End Get
        Set(Value As Integer?)
            _FamilyID = Value
        End Set
    End Property
    Private _FamilyID As Integer?

    <DataMember()> _
    Public Overridable Property Quantity() As Integer
        Get
            Return _Quantity
        End Get
        Set(Value As Integer)
            _Quantity = Value
        End Set
    End Property
    Private _Quantity As Integer

    <DataMember()> _
    Public Overridable Property CommentThreadID() As Integer?
        Get
            Return _CommentThreadID
        End Get
        Set(Value As Integer?)
            _CommentThreadID = Value
        End Set
    End Property
    Private _CommentThreadID As Integer?

    <DataMember()> _
    Public Overridable Property IssuedDate() As Date
        Get
            Return _IssuedDate
        End Get
        Set(Value As Date)
            _IssuedDate = Value
        End Set
    End Property
    Private _IssuedDate As Date


    ''' <summary>
    ''' ExpectedReturnDate and ActualReturnDate are nullable, and nothing here checks them against
    ''' IssuedDate or against each other.
    ''' </summary>
    <DataMember()> _
    Public Overridable Property ExpectedReturnDate() As Date?
        Get
            Return _ExpectedReturnDate
        End Get
        Set(Value As Date?)
            _ExpectedReturnDate = Value
        End Set
    End Property
    Private _ExpectedReturnDate As Date?

    <DataMember()> _
    Public Overridable Property ActualReturnDate() As Date?
        Get
            Return _ActualReturnDate
        End Get
        Set(Value As Date?)
            _ActualReturnDate = Value
        End Set
    End Property
    Private _ActualReturnDate As Date?
#End Region


#Region "Methods"

    Public Shared Function InsertOrUpdateProductItemIssuance(ProductItemIssuance As ProductItemIssuance) As ProductItemIssuance
        ' A record passes when at least one of the two IDs is set and nonzero. For example,
        ' FamilyID Nothing with IndividualID 0 throws, while FamilyID 12 with IndividualID Nothing
        ' passes. The exception is a plain Exception, so callers can tell it apart only by its
        ' message.
        If (ProductItemIssuance.FamilyID Is Nothing OrElse ProductItemIssuance.FamilyID = 0) AndAlso (ProductItemIssuance.IndividualID Is Nothing OrElse ProductItemIssuance.IndividualID = 0) Then
            Throw New Exception("Either FamilyID or IndividualID is required to save a ProductItemIssuance.")
        End If

        ' This point is reached only after the check above, so nothing invalid is sent to the data
        ' service.
        Return DataServicesFactory.GetInventoryDataservice().InsertOrUpdateProductItemIssuance(ProductItemIssuance)
    End Function


    Public Shared Function GetProductItemIssuance(ProductItemIssuanceID As Integer) As ProductItemIssuance
        Return DataServicesFactory.GetInventoryDataservice().GetProductItemIssuance(ProductItemIssuanceID)
    End Function

    Public Shared Function GetProductItemIssuanceByItemID(ItemID As Integer) As ProductItemIssuance
        Return DataServicesFactory.GetInventoryDataservice().GetProductItemIssuanceByItemID(ItemID)
    End Function

    Public Shared Function GetItemsCurrentlyIssued(FamilyID As Integer) As List(Of ProductInventoryItemSearchResult)
        ' Returns search-result rows for a family's issued items, whereas
        ' GetCurrentProductItemIssuancesForFamily returns the issuance records themselves.
        Return DataServicesFactory.GetInventoryDataservice.GetItemsCurrentlyIssued(FamilyID)
    End Function

    Public Shared Function GetCurrentProductItemIssuancesForFamily(FamilyID As Integer) As List(Of ProductItemIssuance)
        Return DataServicesFactory.GetInventoryDataservice.GetCurrentProductItemIssuancesForFamily(FamilyID)
    End Function

    Public Shared Function GetAllIssuedFormulaByWarehouses(WarehouseIDs As List(Of Integer), WICFamilyID As String, StartDate As Date, EndDate As Date) As List(Of FormulaIssued)
        ' WICFamilyID is a String here, while the other family lookups take an Integer. It is
        ' passed on unchanged with the warehouse list and the date range.
        Return DataServicesFactory.GetInventoryDataservice.GetAllIssuedFormulaByWarehouses(WarehouseIDs, WICFamilyID, StartDate, EndDate)
    End Function

    Public Shared Function GetProductItemIssuanceByInventoryTransactionID(InventoryTransactionID As Integer) As ProductItemIssuance
        Return DataServicesFactory.GetInventoryDataservice().GetProductItemIssuanceByInventoryTransactionID(InventoryTransactionID)
    End Function

#End Region
End Class
