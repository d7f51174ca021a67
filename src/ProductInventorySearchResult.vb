' Holds one product inventory record for search results, with its holder (state agency, local
' agency or clinic) and the item rows found under it, all exposed through data-contract
' serialization. The shared search methods ask the inventory data service for flat item rows,
' group them by ProductInventoryID, and pass each group through a per-row splitter. The splitter
' turns each item into at most one row tagged with an InventoryStatusID and the matching quantity.
' Each non-empty group becomes a parent record built from its first row, with the split rows
' attached as ItemSearchResults. GetItems runs the same fetch-and-split for one existing record
' and replaces its item list.
Imports System.Runtime.Serialization

''' <summary>
''' Represents a search result record
''' </summary>
<Serializable, DataContract()>
Public Class ProductInventorySearchResult
    Inherits ModelBase

#Region "Properties"

    Private m_LocationName As String

    ''' <summary>
    ''' Gets or sets the ProductInventoryID property
    ''' </summary>
    <DataMember()>
    Public Property ProductInventoryID As Integer

    ''' <summary>
    ''' Gets or sets the ProductID property
    ''' </summary>
    <DataMember()>
    Public Property ProductID As Integer

    ''' <summary>
    ''' Gets or sets the ProductProductTypeIsSerialized property
    ''' </summary>
    <DataMember()>
    Public Property ProductProductTypeIsSerialized As Boolean

    ''' <summary>
    ''' Gets or sets the ProductProductTypeName property
    ''' </summary>
    <DataMember()>
    Public Property ProductProductTypeName As String

    ''' <summary>
    ''' Gets or sets the ProductName property
    ''' </summary>
    <DataMember()>
    Public Property ProductName As String

    ''' <summary>
    ''' Gets or sets the ProductManufacturerModel property
    ''' </summary>
    <DataMember()>
    Public Property ProductManufacturerModel As String

    ''' <summary>
    ''' Gets or sets the WarehouseID property
    ''' </summary>
    <DataMember()>
    Public Property WarehouseID As Integer

    ''' <summary>
    ''' Gets or sets the QuantityOnHand property.  This represents the number of items that physically exist.
    ''' </summary>
    <DataMember()>
    Public Overridable Property QuantityOnHand As Integer

    ''' <summary>
    ''' Gets or sets the QuantityOnOrder property.  This represenets the number of items which have been ordered but have not arrived from the manufacturer.
    ''' </summary>
    <DataMember()>
    Public Overridable Property QuantityOnOrder As Integer

    ''' <summary>
    ''' Gets or sets the ReorderPoint property.  The ReorderPoint is the number market reflecting the point in time at which a new item should be ordered.
    ''' </summary>
    <DataMember()>
    Public Property ReorderPoint As Integer

    ''' <summary>
    ''' This is a calculated value as connections are not tracked at the ProductInventory instance level, but rather at the ProductInventoryItem level.
    ''' </summary>
    <DataMember>
    Public Overridable Property QuantityReserved As Integer

    ''' <summary>
    ''' Gets or sets the StateAgencyID if the ProductInventory is held by a StateAgency.
    ''' </summary>
    <DataMember()>
    Public Property StateAgencyID As Integer?

    ''' <summary>
    ''' Gets or sets the StateAgencyName if the ProductInventory is held by a StateAgency.
    ''' </summary>
    <DataMember()>
    Public Property StateAgencyName As String

    ''' <summary>
    ''' Gets or sets the LocalAgencyID if the ProductInventory is held by a LocalAgency.
    ''' </summary>
    <DataMember()>
    Public Property LocalAgencyID As Integer?

    ''' <summary>
    ''' Gets or sets the LocalAgencyName if the ProductInventory is held by a LocalAgency.
    ''' </summary>
    <DataMember()>
    Public Property LocalAgencyName As String

    ''' <summary>
    ''' Gets or sets the LocalAgencyAlternateId if the ProductInventory is held by a LocalAgency.
    ''' </summary>
    <DataMember()>
    Public Property LocalAgencyAlternateId As String

    ''' <summary>
    ''' Gets or sets the ClinicID if the ProductInventory is held by a Clinic.
    ''' </summary>
    <DataMember()>
    Public Property ClinicID As Integer?

    ''' <summary>
    ''' Gets or sets the ClinicName if the ProductInventory is held by a Clinic.
    ''' </summary>
    <DataMember()>
    Public Property ClinicName As String

    ''' <summary>
    ''' Gets or sets the ClinicAlternateId if the ProductInventory is held by a Clinic.
    ''' </summary>
    <DataMember()>
    Public Property ClinicAlternateId As String

    ''' <summary>
    ''' Gets or sets the LocationName of this Product Inventory.  If this ProductInventory is owned by a StateAgencyID, this value is the StateAgencyName.
    ''' If this ProductInventory is owned by a LocalAgencyID, this value is the LocalAgencyAlternateID and LocalAgencyName.
    ''' If this ProductInventory is owned by a ClinicID, this value is the ClinicAlternateID and ClinicName.
    ''' </summary>
    <DataMember()>
    Public Property LocationName As String
        Get
            ' The holder IDs are Integer?, so an ID of Nothing compares to Nothing and counts as
            ' not set, as does 0 or a negative value. The state agency wins over the local agency,
            ' and the local agency wins over the clinic. For example, StateAgencyID Nothing,
            ' LocalAgencyID 7, LocalAgencyAlternateId "L7" and LocalAgencyName "North" give "L7 -
            ' North".
            If StateAgencyID > 0 Then
                Return "State:- " & StateAgencyName
            ElseIf LocalAgencyID > 0 Then
                Return $"{LocalAgencyAlternateId} - {LocalAgencyName}"
            ElseIf ClinicID > 0 Then
                Return $"{ClinicAlternateId} - {ClinicName}"
            Else
                Return "N/A"
            End If
        End Get
        Set(value As String)
            m_LocationName = value
        End Set
    End Property

    ''' <summary>
    ''' Not marked as a DataMember, so data-contract serialization leaves it out;
    ''' BreakProductInventoryItemSearchResults_ByInventoryStatusByIsSerilized assigns it on the
    ''' instance it runs on.
    ''' </summary>
    Public Property IsSerialized As Boolean


    ''' <summary>
    ''' Starts as an empty list so callers can add to it at once; the shared search methods append
    ''' split rows here, while GetItems replaces the whole list.
    ''' </summary>
    <DataMember()>
    Public Property ItemSearchResults As New List(Of ProductInventoryItemSearchResult)

#End Region

#Region "Methods"

    ''' <summary>
    ''' Re-reads this record's items from the data service and splits them by status. A positive
    ''' SelectedSearchInventoryStatusID is applied by the split after the query, not by the query
    ''' itself, and keeps only rows tagged with that status.
    ''' </summary>
    Public Sub GetItems(SelectedSearchInventoryStatusID As Integer?)
        ' ProductID and WarehouseID must already be set on this instance, since they are the only
        ' keys copied into the criteria; every search flag is turned off.
        Dim SearchCriteria As New ProductInventorySearchCriteria With {
            .ProductID = ProductID,
            .WarehouseID = WarehouseID,
            .IsSerialized = False,
            .NotIsSerialized = False,
            .IsBothSearchType = False,
            .IsAllLocation = False
        }
        Dim Results As List(Of ProductInventoryItemSearchResult) = DataServicesFactory.GetInventoryDataservice().SearchProductInventoryItems(SearchCriteria)

        ' The previous ItemSearchResults list is discarded, not merged with the new rows.
        ItemSearchResults = BreakProductInventoryItemSearchResults_ByInventoryStatus(SelectedSearchInventoryStatusID, Results)
    End Sub
    ''' <summary>
    ''' Splits every row in input order and concatenates the outputs. The returned list can be
    ''' shorter than the input when a row has no positive quantity or its status is filtered out.
    ''' </summary>
    Private Function BreakProductInventoryItemSearchResults_ByInventoryStatus(SelectedSearchInventoryStatusID As Integer?, ProductInventoryItemSearchResults As List(Of ProductInventoryItemSearchResult)) As List(Of ProductInventoryItemSearchResult)
        Dim newProductInventoryItemSearchResults As New List(Of ProductInventoryItemSearchResult)
        Dim DupTestList = ProductInventoryItemSearchResults _
            .GroupBy(Function(_Var) New With {_Var.WarehouseID, _Var.ProductID, _Var.ItemID},
                     Function(_Var) _Var,
                     Function(a, b) New With {a.WarehouseID, a.ProductID, a.ItemID, .VarGroup = b.Count()}).Where(Function(a) a.VarGroup > 1).ToList().Count
        If DupTestList > 0 Then
            Throw New Exception("BreakProductInventoryItemSearchResultsByInventoryStatus() method requires a list distinct on WarehouseID, ProductID, ItemID.  Duplicate found.")
        End If


        For Each ProductInventoryItemSearchResult In ProductInventoryItemSearchResults
            Dim StatusItemSearchResults = BreakProductInventoryItemSearchResult_ByInventoryStatus(SelectedSearchInventoryStatusID, ProductInventoryItemSearchResult)
            newProductInventoryItemSearchResults.AddRange(StatusItemSearchResults)
        Next ProductInventoryItemSearchResult

        Return newProductInventoryItemSearchResults

    End Function
    ''' <summary>
    ''' Produces the same rows as BreakProductInventoryItemSearchResults_ByInventoryStatus. The
    ''' IsSerilized argument is only stored in this instance's IsSerialized property and plays no
    ''' part in which rows come out.
    ''' </summary>
    Private Function BreakProductInventoryItemSearchResults_ByInventoryStatusByIsSerilized(IsSerilized As Boolean, SelectedSearchInventoryStatusID As Integer?, ProductInventoryItemSearchResults As List(Of ProductInventoryItemSearchResult)) As List(Of ProductInventoryItemSearchResult)
        Dim newProductInventoryItemSearchResults As New List(Of ProductInventoryItemSearchResult)
        IsSerialized = IsSerilized
        Dim DupTestList = ProductInventoryItemSearchResults _
            .GroupBy(Function(_Var) New With {_Var.WarehouseID, _Var.ProductID, _Var.ItemID},
                     Function(_Var) _Var,
                     Function(a, b) New With {a.WarehouseID, a.ProductID, a.ItemID, .VarGroup = b.Count()}).Where(Function(a) a.VarGroup > 1).ToList().Count
        If DupTestList > 0 Then
            Throw New Exception("BreakProductInventoryItemSearchResultsByInventoryStatus() method requires a list distinct on WarehouseID, ProductID, ItemID.  Duplicate found.")
        End If


        For Each ProductInventoryItemSearchResult In ProductInventoryItemSearchResults
            Dim StatusItemSearchResults = BreakProductInventoryItemSearchResult_ByInventoryStatus(SelectedSearchInventoryStatusID, ProductInventoryItemSearchResult)
            newProductInventoryItemSearchResults.AddRange(StatusItemSearchResults)
        Next ProductInventoryItemSearchResult

        Return newProductInventoryItemSearchResults

    End Function

    ''' <summary>
    ''' Turns one item row into a list of zero or one deep-cloned rows, each tagged with an
    ''' InventoryStatusID and the quantity that status stands for; the input row itself is not
    ''' changed. ProductInventoryItemAlreadyChecked lets the first matching step win, so later steps
    ''' cannot add a second row.
    ''' </summary>
    Private Function BreakProductInventoryItemSearchResult_ByInventoryStatus(SelectedSearchInventoryStatusID As Integer?, ProductInventoryItemSearchResult As ProductInventoryItemSearchResult) As List(Of ProductInventoryItemSearchResult)
        Dim newProductInventorySearchResults As New List(Of ProductInventoryItemSearchResult)
        Dim newProductInventoryItemSearchResult As ProductInventoryItemSearchResult
        Dim ProductInventoryItemAlreadyChecked As Boolean = False

        ' For serialized product types the selected status is not consulted here. The status is
        ' picked by fixed priority: maintenance (3), then issued (5 when a reservation also
        ' exists, otherwise 2), then reserved (4), then on hand (1). For example, maintenance 0,
        ' issued 1 and reserved 1 give status 5 with quantity 1.
        If ProductInventoryItemSearchResult.ProductProductTypeIsSerialized Then
            ' The clone is made before any quantity is checked, so when no quantity is positive it
            ' is simply dropped and the result is empty.
            newProductInventoryItemSearchResult = ProductInventoryItemSearchResult.DeepClone()

            If ProductInventoryItemSearchResult.ItemQuantityOutForMaintenance > 0 AndAlso ProductInventoryItemAlreadyChecked = False Then
                newProductInventoryItemSearchResult.InventoryStatusID = 3
                newProductInventoryItemSearchResult.InventoryStatusQuantity = ProductInventoryItemSearchResult.ItemQuantityOutForMaintenance
                newProductInventorySearchResults.Add(newProductInventoryItemSearchResult)
                ProductInventoryItemAlreadyChecked = True
            ElseIf ProductInventoryItemSearchResult.ItemQuantityIssued > 0 AndAlso ProductInventoryItemAlreadyChecked = False Then
                ' Status 5 takes its quantity from ItemQuantityReserved, while plain issued (2)
                ' uses ItemQuantityIssued.
                If ProductInventoryItemSearchResult.ItemQuantityReserved > 0 Then
                    newProductInventoryItemSearchResult.InventoryStatusID = 5
                    newProductInventoryItemSearchResult.InventoryStatusQuantity = ProductInventoryItemSearchResult.ItemQuantityReserved
                Else
                    newProductInventoryItemSearchResult.InventoryStatusID = 2
                    newProductInventoryItemSearchResult.InventoryStatusQuantity = ProductInventoryItemSearchResult.ItemQuantityIssued
                End If
                newProductInventorySearchResults.Add(newProductInventoryItemSearchResult)
                ProductInventoryItemAlreadyChecked = True
            ElseIf ProductInventoryItemSearchResult.ItemQuantityReserved > 0 AndAlso ProductInventoryItemAlreadyChecked = False Then
                newProductInventoryItemSearchResult.InventoryStatusID = 4
                newProductInventoryItemSearchResult.InventoryStatusQuantity = ProductInventoryItemSearchResult.ItemQuantityReserved
                newProductInventorySearchResults.Add(newProductInventoryItemSearchResult)
                ProductInventoryItemAlreadyChecked = True
            ElseIf ProductInventoryItemSearchResult.ItemQuantityOnHand > 0 AndAlso ProductInventoryItemAlreadyChecked = False Then
                newProductInventoryItemSearchResult.InventoryStatusID = 1
                newProductInventoryItemSearchResult.InventoryStatusQuantity = ProductInventoryItemSearchResult.ItemQuantityOnHand
                newProductInventorySearchResults.Add(newProductInventoryItemSearchResult)
                ProductInventoryItemAlreadyChecked = True
            End If
        Else

            ' For other product types each step has two gates: its quantity must be positive, and
            ' when a status was selected, the selection must equal the status that step assigns; a
            ' selection of Nothing lets every gate pass. The first passing step, in the order on
            ' hand, issued, reserved, wins. For example, on hand 10 and issued 3 give status 1
            ' quantity 10 with no selection, but status 2 quantity 3 when 2 is selected.
            If (ProductInventoryItemSearchResult.ItemQuantityOnHand > 0 AndAlso (If(SelectedSearchInventoryStatusID IsNot Nothing, SelectedSearchInventoryStatusID = 1, True))) Then
                If ProductInventoryItemAlreadyChecked = False Then
                    newProductInventoryItemSearchResult = ProductInventoryItemSearchResult.DeepClone()
                    newProductInventoryItemSearchResult.InventoryStatusID = 1
                    newProductInventoryItemSearchResult.InventoryStatusQuantity = ProductInventoryItemSearchResult.ItemQuantityOnHand
                    newProductInventorySearchResults.Add(newProductInventoryItemSearchResult)
                    ProductInventoryItemAlreadyChecked = True
                End If
            End If

            ' A row is added here only when the on-hand step added none, either because
            ' ItemQuantityOnHand is 0 or less or because a status other than 1 was selected.
            If (ProductInventoryItemSearchResult.ItemQuantityIssued > 0 AndAlso (If(SelectedSearchInventoryStatusID IsNot Nothing, SelectedSearchInventoryStatusID = 2, True))) Then
                If ProductInventoryItemAlreadyChecked = False Then
                    newProductInventoryItemSearchResult = ProductInventoryItemSearchResult.DeepClone()
                    If (ProductInventoryItemSearchResult.ProductProductTypeIsSerialized AndAlso ProductInventoryItemSearchResult.ItemQuantityReserved > 0) Then
                        newProductInventoryItemSearchResult.InventoryStatusID = 5
                    Else
                        newProductInventoryItemSearchResult.InventoryStatusID = 2
                    End If
                    newProductInventoryItemSearchResult.InventoryStatusQuantity = ProductInventoryItemSearchResult.ItemQuantityIssued
                    newProductInventorySearchResults.Add(newProductInventoryItemSearchResult)
                    ProductInventoryItemAlreadyChecked = True
                End If
            End If

            ' Reached with effect only when neither earlier step produced a row; the new row
            ' reports ItemQuantityReserved as its quantity.
            If (ProductInventoryItemSearchResult.ItemQuantityReserved > 0 AndAlso ProductInventoryItemAlreadyChecked = False AndAlso If(SelectedSearchInventoryStatusID IsNot Nothing, SelectedSearchInventoryStatusID = 4, True)) Then
                newProductInventoryItemSearchResult = ProductInventoryItemSearchResult.DeepClone()
                If (ProductInventoryItemSearchResult.ProductProductTypeIsSerialized AndAlso ProductInventoryItemSearchResult.ItemQuantityIssued > 0) Then
                    newProductInventoryItemSearchResult.InventoryStatusID = 5
                Else
                    newProductInventoryItemSearchResult.InventoryStatusID = 4
                End If
                newProductInventoryItemSearchResult.InventoryStatusQuantity = ProductInventoryItemSearchResult.ItemQuantityReserved
                newProductInventorySearchResults.Add(newProductInventoryItemSearchResult)
                ProductInventoryItemAlreadyChecked = True
            End If

            If (ProductInventoryItemSearchResult.ItemQuantityOnHand > 0 AndAlso ProductInventoryItemAlreadyChecked = False AndAlso If(SelectedSearchInventoryStatusID IsNot Nothing, SelectedSearchInventoryStatusID = 1, True)) Then
                newProductInventoryItemSearchResult = ProductInventoryItemSearchResult.DeepClone()
                newProductInventoryItemSearchResult.InventoryStatusID = 1
                newProductInventoryItemSearchResult.InventoryStatusQuantity = ProductInventoryItemSearchResult.ItemQuantityOnHand
                newProductInventorySearchResults.Add(newProductInventoryItemSearchResult)
                ProductInventoryItemAlreadyChecked = True
            End If
        End If

        ' The final filter for both branches. A positive selection removes any row whose status
        ' differs, and this is the only place the selection affects serialized rows; Nothing, 0 or
        ' a negative value skips it. For example, a serialized row tagged 5 with selection 4 is
        ' removed, leaving an empty list.
        If If(SelectedSearchInventoryStatusID IsNot Nothing, SelectedSearchInventoryStatusID > 0, False) Then
            newProductInventorySearchResults.RemoveAll(Function(x) x.InventoryStatusID <> SelectedSearchInventoryStatusID.Value)
        End If

        Return newProductInventorySearchResults

    End Function

#End Region

#Region "Shared Methods"

    ''' <summary>
    ''' ProductIDs is materialized with ToList before the call, so a deferred sequence is evaluated
    ''' once here; the data service produces the records.
    ''' </summary>
    Public Shared Function GetTransferRequestProducts(ProductIDs As IEnumerable(Of Integer), FromWarehouseID As Integer) As List(Of ProductInventorySearchResult)
        Dim dataservice As IInventoryDataService = DataServicesFactory.GetInventoryDataservice()

        Return dataservice.GetTransferRequestProducts(ProductIDs.ToList(), FromWarehouseID)
    End Function

    ''' <summary>
    ''' Returns parent records straight from the data service; no per-item status split is applied
    ''' here.
    ''' </summary>
    Public Shared Function SearchProductInventories(SearchCriteria As ProductInventorySearchCriteria) As List(Of ProductInventorySearchResult)

        Dim dataservice As IInventoryDataService = DataServicesFactory.GetInventoryDataservice()
        Dim results As List(Of ProductInventorySearchResult) = dataservice.SearchProductInventories(SearchCriteria)

        Return results

    End Function

    ''' <summary>
    ''' Builds parent records with status-split items from a single item query. Rows are grouped by
    ''' ProductInventoryID in the order the IDs first appear, each group is split, and groups that
    ''' end up empty are left out.
    ''' </summary>
    Public Shared Function SearchProductInventoriesAndItems(SearchCriteria As ProductInventorySearchCriteria) As List(Of ProductInventorySearchResult)

        Dim newProductInventorySearchResults = New List(Of ProductInventorySearchResult)
        Dim ReservedCheckBox As Boolean = False

        ' Status 5 is not sent on as such: the criteria are switched to 4 for both the query and
        ' the split, and ReservedCheckBox later narrows the rows by InventoryStatusName. The
        ' change is made on the caller's SearchCriteria object, so it still reads 4 after this
        ' method returns.
        If SearchCriteria.InventoryStatusID = 5 Then
            ReservedCheckBox = True
            SearchCriteria.InventoryStatusID = 4
        End If

        Dim dataservice As IInventoryDataService = DataServicesFactory.GetInventoryDataservice()
        Dim results As List(Of ProductInventoryItemSearchResult) = dataservice.SearchProductInventoryItems(SearchCriteria)


        ' Each group is found by rescanning the whole result list, so the work grows with the
        ' number of distinct inventories times the number of rows.
        Dim ProductInventoryIDs As List(Of Integer) = results.Select(Function(_Var) _Var.ProductInventoryID).Distinct().ToList()

        For Each ProductInventoryID As Integer In ProductInventoryIDs
            Dim newProductInventorySearchResult As ProductInventorySearchResult = Nothing

            Dim ProductInventoryItemSearchResults As List(Of ProductInventoryItemSearchResult) = results.Where(Function(_Var) _Var.ProductInventoryID = ProductInventoryID).ToList()

            ' A fresh instance is used only to call the instance split method; it is not part of
            ' the output.
            Dim splitter As ProductInventorySearchResult = New ProductInventorySearchResult()

            ProductInventoryItemSearchResults = splitter.BreakProductInventoryItemSearchResults_ByInventoryStatus(SearchCriteria.InventoryStatusID, ProductInventoryItemSearchResults)


            If ReservedCheckBox = True Then
                ' Keeps only rows whose InventoryStatusName equals "Issued (Reserved)"; if none
                ' remain, this inventory produces no record.
                ProductInventoryItemSearchResults = ProductInventoryItemSearchResults.Where(Function(_G) _G.InventoryStatusName = "Issued (Reserved)").ToList()
            End If
            If ProductInventoryItemSearchResults IsNot Nothing AndAlso ProductInventoryItemSearchResults.Count > 0 Then

                ' The parent record is produced from the first surviving row, so its
                ' inventory-level fields come from that row. All surviving rows, including that
                ' first one, are then attached as its items.
                newProductInventorySearchResult = ProductInventoryItemSearchResults(0).CreateProductInventorySearchResultFromMe()
            End If

            If newProductInventorySearchResult IsNot Nothing Then

                For Each ProductInventoryItemSearchResult In ProductInventoryItemSearchResults
                    newProductInventorySearchResult.ItemSearchResults.Add(ProductInventoryItemSearchResult)
                Next ProductInventoryItemSearchResult

                If newProductInventorySearchResults Is Nothing Then
                    newProductInventorySearchResults = New List(Of ProductInventorySearchResult)
                End If
                newProductInventorySearchResults.Add(newProductInventorySearchResult)
            End If

        Next ProductInventoryID

        Return newProductInventorySearchResults

    End Function

    ''' <summary>
    ''' Uses the same grouping and assembly as SearchProductInventoriesAndItems, but without the
    ''' status 5 remapping and name filter. This method does not change SearchCriteria, and the
    ''' query gets its InventoryStatusID as given. IsSerialized is handed only to the split, which
    ''' stores it on the temporary splitter.
    ''' </summary>
    Public Shared Function SearchProductInventoriesAndItemsByIsSerilized(IsSerialized As Boolean, SearchCriteria As ProductInventorySearchCriteria) As List(Of ProductInventorySearchResult)

        Dim newProductInventorySearchResults = New List(Of ProductInventorySearchResult)

        Dim dataservice As IInventoryDataService = DataServicesFactory.GetInventoryDataservice()
        Dim results As List(Of ProductInventoryItemSearchResult) = dataservice.SearchProductInventoryItems(SearchCriteria)


        Dim ProductInventoryIDs As List(Of Integer) = results.Select(Function(_Var) _Var.ProductInventoryID).Distinct().ToList()

        For Each ProductInventoryID As Integer In ProductInventoryIDs
            Dim newProductInventorySearchResult As ProductInventorySearchResult = Nothing

            Dim ProductInventoryItemSearchResults As List(Of ProductInventoryItemSearchResult) = results.Where(Function(_Var) _Var.ProductInventoryID = ProductInventoryID).ToList()

            Dim splitter As ProductInventorySearchResult = New ProductInventorySearchResult()
            ProductInventoryItemSearchResults = splitter.BreakProductInventoryItemSearchResults_ByInventoryStatusByIsSerilized(IsSerialized, SearchCriteria.InventoryStatusID, ProductInventoryItemSearchResults)


            If ProductInventoryItemSearchResults IsNot Nothing AndAlso ProductInventoryItemSearchResults.Count > 0 Then

                ' Inventories whose rows are all removed by the split produce no record, and the
                ' first surviving row supplies the parent's fields.
                newProductInventorySearchResult = ProductInventoryItemSearchResults(0).CreateProductInventorySearchResultFromMe()
            End If

            If newProductInventorySearchResult IsNot Nothing Then

                For Each ProductInventoryItemSearchResult In ProductInventoryItemSearchResults
                    newProductInventorySearchResult.ItemSearchResults.Add(ProductInventoryItemSearchResult)
                Next ProductInventoryItemSearchResult

                newProductInventorySearchResults.Add(newProductInventorySearchResult)
            End If

        Next ProductInventoryID

        Return newProductInventorySearchResults

    End Function

#End Region

End Class
