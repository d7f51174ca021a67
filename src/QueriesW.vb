' Gathers read-side queries for vendors, food UPCs, assessment questions, authorization printouts
' and inventory audits as shared functions on the Queries class. Most lookups come in three
' overloads. The ParamArray and IEnumerable forms convert their input with AsSafeQueryable and
' pass it to the IQueryable form, which returns the first match or Nothing. Functions that take an
' IDataService open a FoodContext or VendorContext, delegate to the overload that takes that
' context, and dispose it when done; this lets GetUpcSummaryItems and
' GetInventoryAuditValidationSummaryData run several queries over one context. Printout functions
' fetch serialized documents from the vendor data service, deserialize them into a FlowDocument,
' and can render them to PDF bytes for saving to the server.
Imports System.Data.Entity
Imports System.Data.SqlTypes
Imports System.IO
Imports Tormevo.Framework
Imports PdfSharp.Wrapper

Partial Public NotInheritable Class Queries
#Region "== FoodSubCategory Standard Values WildCard Summary =="
#End Region
#Region "== FoodSubCategory UPCSummaryItems =="
    ''' <summary>
    ''' Opens a FoodContext for this one call and disposes it when the Using block ends. The work is
    ''' done by the overload that takes a context, which GetUpcSummaryItems also calls with its own
    ''' shared context.
    ''' </summary>
    Public Overloads Shared Function GetStandardFoodSubCategoryUPCSummaryItems(ByVal dataService As IDataService, ByVal FoodSubCategoryIds As List(Of Integer)) As List(Of UPCSummaryItem)
        Using dbo As New FoodContext(dataService)
            Return GetStandardFoodSubCategoryUPCSummaryItems(dbo, FoodSubCategoryIds)
        End Using
    End Function
#End Region
#Region "== UPCs =="
#Region "== GetUpcList =="
    ''' <summary>
    ''' Entry point for callers that hold only a data service: the context it creates lives just for
    ''' this call, so the returned UPC objects are detached from it afterwards.
    ''' </summary>
    Public Overloads Shared Function GetUpcList(ByVal dataService As IDataService, ByVal filter As InventoryAuditRedemptionFilter) As List(Of UPC)
        Using dbo As New FoodContext(dataService)
            Return GetUpcList(dbo, filter)
        End Using
    End Function
    ''' <summary>
    ''' Reuses the merged summary items and attaches each item's subcategory and category to its
    ''' UPC. Callers then get UPCs whose FoodSubcategory.FoodCategory chain is filled without
    ''' another query. Each item needs a non-null UPC and FoodSubCategory, or the assignments throw.
    ''' </summary>
    Private Overloads Shared Function GetUpcList(ByVal dbo As FoodContext, ByVal filter As InventoryAuditRedemptionFilter) As List(Of UPC)
        Dim result As List(Of UPCSummaryItem) = GetUpcSummaryItems(dbo, filter)
        For Each si As UPCSummaryItem In result
            ' The subcategory must be attached before its FoodCategory is set on the next line,
            ' since that line reaches through UPC.FoodSubcategory.
            si.UPC.FoodSubcategory = si.FoodSubCategory
            si.UPC.FoodSubcategory.FoodCategory = si.FoodCategory
        Next
        ' The merged list comes back ordered by UPC ID; here it is re-sorted by UPCAndDescription
        ' and reduced to the UPC objects alone.
        Return result.OrderBy(Function(si) si.UPC.UPCAndDescription).Select(Function(si) si.UPC).ToList()
    End Function
#End Region
#Region "== GetUpcSummaryItems =="
    ''' <summary>
    ''' Opens a context and delegates. Use the context overload instead when other queries must
    ''' share the same context.
    ''' </summary>
    Public Overloads Shared Function GetUpcSummaryItems(ByVal dataService As IDataService, ByVal filter As InventoryAuditRedemptionFilter) As List(Of UPCSummaryItem)
        Using dbo As New FoodContext(dataService)
            Return GetUpcSummaryItems(dbo, filter)
        End Using
    End Function
    ''' <summary>
    ''' Combines three sources into one list with at most one item per UPC ID, ordered by that ID. A
    ''' Nothing filter gives an empty list without touching the database.
    ''' </summary>
    Private Overloads Shared Function GetUpcSummaryItems(ByVal dbo As FoodContext, ByVal filter As InventoryAuditRedemptionFilter) As List(Of UPCSummaryItem)
        If filter Is Nothing Then Return New List(Of UPCSummaryItem)()

        ' A SortedList keyed by UPC ID serves as both the duplicate check and the final ordering.
        Dim result As New SortedList(Of Integer, UPCSummaryItem)
        ' The merge order matters: items found by explicit UPC ID go in first, so they win over
        ' the same UPC found through a wildcard or standard subcategory. Example: the UPC-ID list
        ' yields IDs 7 and 2, and the wildcard list yields 7 and 3; the result keeps the first
        ' item for 7, adds 3, and reads 2, 3, 7.
        MergeUpcSummaryList(result, GetUpcSummaryItemsByUpcId(dbo, filter.UpcIds))
        MergeUpcSummaryList(result, GetWildCardUpcSummaryItems(dbo, filter.FoodSubCategoryIds))
        ' Standard subcategory items come last, so they are added only for UPC IDs that neither
        ' earlier source produced.
        MergeUpcSummaryList(result, GetStandardFoodSubCategoryUPCSummaryItems(dbo, filter.FoodSubCategoryIds))
        ' Enumerating a SortedList yields pairs in ascending key order, so the list is sorted by
        ' UPC ID.
        Return result.Select(Function(kvp) kvp.Value).ToList()
    End Function
    Public Overloads Shared Function GetUpcSummaryItemsByUpcId(ByVal dataService As IDataService, ByVal UpcIds As List(Of Integer)) As List(Of UPCSummaryItem)
        Using dbo As New FoodContext(dataService)
            Return GetUpcSummaryItemsByUpcId(dbo, UpcIds)
        End Using
    End Function
    Public Overloads Shared Function GetWildCardUpcSummaryItems(ByVal dataService As IDataService, ByVal FoodSubCategoryIds As List(Of Integer)) As List(Of UPCSummaryItem)
        Using dbo As New FoodContext(dataService)
            Return GetWildCardUpcSummaryItems(dbo, FoodSubCategoryIds)
        End Using
    End Function
    ''' <summary>
    ''' Adds each new item under its UPC.ID unless that key is already present, so the first item
    ''' seen for an ID is kept and later ones are dropped. Every item must carry a non-null UPC.
    ''' </summary>
    Private Overloads Shared Sub MergeUpcSummaryList(ByVal items As SortedList(Of Integer, UPCSummaryItem), ByVal newItems As List(Of UPCSummaryItem))
        ' A Nothing or empty list is a no-op, so a source that found nothing does not disturb
        ' earlier results.
        If items Is Nothing OrElse newItems Is Nothing OrElse newItems.Count <= 0 Then Return

        For Each item In newItems
            ' Checking ContainsKey before Add matters: SortedList.Add throws ArgumentException on
            ' a duplicate key, which would happen whenever two sources return the same UPC.
            If Not items.ContainsKey(item.UPC.ID) Then
                items.Add(item.UPC.ID, item)
            End If
        Next
    End Sub
#End Region
#End Region

#Region "== Vendors =="
    ''' <summary>
    ''' ParamArray form for ad-hoc calls such as GetVendorByID(id, v1, v2); it funnels into the
    ''' IQueryable overload.
    ''' </summary>
    Public Overloads Shared Function GetVendorByID(ID As Integer?, ParamArray values As Vendor()) As Vendor
        Return GetVendorByID(ID, values.AsSafeQueryable())
    End Function

    ''' <summary>
    ''' IEnumerable form: the sequence is turned into a queryable and searched by the IQueryable
    ''' overload.
    ''' </summary>
    Public Overloads Shared Function GetVendorByID(ID As Integer?, values As IEnumerable(Of Vendor)) As Vendor
        Return GetVendorByID(ID, values.AsSafeQueryable())
    End Function

    ''' <summary>
    ''' Direct ID comparison with FirstOrDefault: returns the first vendor whose ID equals the given
    ''' value, or Nothing when none matches or the source is Nothing.
    ''' </summary>
    Public Overloads Shared Function GetVendorByID(ID As Integer?, values As IQueryable(Of Vendor)) As Vendor
        If values Is Nothing Then Return Nothing
        ' A Nothing ID becomes Integer.MinValue, so the lambda always compares against a plain
        ' Integer. A missing ID then matches only an entity whose ID is that value, and otherwise
        ' yields Nothing.
        Dim fID As Integer = ID.GetValueOrDefault(Integer.MinValue)
        Return values.FirstOrDefault(Function(x) x.ID = fID)
    End Function

    ''' <summary>
    ''' Same three-overload pattern as the vendor lookup, with an optional date range passed through
    ''' unchanged.
    ''' </summary>
    Public Overloads Shared Function GetVendorWicID(VendorID As Integer?, StartDate As Date?, EndDate As Date?, ParamArray values As VendorWICIdHistory()) As VendorWICIdHistory
        Return GetVendorWicID(VendorID, StartDate, EndDate, values.AsSafeQueryable())
    End Function
    Public Overloads Shared Function GetVendorWicID(VendorID As Integer?, StartDate As Date?, EndDate As Date?, values As IEnumerable(Of VendorWICIdHistory)) As VendorWICIdHistory
        Return GetVendorWicID(VendorID, StartDate, EndDate, values.AsSafeQueryable())
    End Function
    ''' <summary>
    ''' Delegates matching to VendorWicIDHistoryFilter.Search with a single vendor ID and the given
    ''' dates, and returns the first entry that search yields, or Nothing.
    ''' </summary>
    Public Overloads Shared Function GetVendorWicID(VendorID As Integer?, StartDate As Date?, EndDate As Date?, values As IQueryable(Of VendorWICIdHistory)) As VendorWICIdHistory
        If values Is Nothing Then Return Nothing

        ' The one-element VendorIDs array carries Integer.MinValue when VendorID is Nothing, so
        ' the filter still receives a vendor list.
        Dim filter As New VendorWicIDHistoryFilter() With {
            .VendorIDs = {VendorID.GetValueOrDefault(Integer.MinValue)},
            .StartDate = StartDate,
            .EndDate = EndDate
        }
        Return filter.Search(values).FirstOrDefault()
    End Function


    ''' <summary>
    ''' Looks up an authorization by its own ID, using the same direct-comparison approach as
    ''' GetVendorByID.
    ''' </summary>
    Public Overloads Shared Function GetVendorAuthorizationByID(ID As Integer?, ParamArray values As VendorAuthorization()) As VendorAuthorization
        Return GetVendorAuthorizationByID(ID, values.AsSafeQueryable())
    End Function

    Public Overloads Shared Function GetVendorAuthorizationByID(ID As Integer?, values As IEnumerable(Of VendorAuthorization)) As VendorAuthorization
        Return GetVendorAuthorizationByID(ID, values.AsSafeQueryable())
    End Function

    ''' <summary>
    ''' Returns the first authorization whose ID equals the given value, or Nothing for a Nothing
    ''' source or no match.
    ''' </summary>
    Public Overloads Shared Function GetVendorAuthorizationByID(ID As Integer?, values As IQueryable(Of VendorAuthorization)) As VendorAuthorization
        If values Is Nothing Then Return Nothing
        Dim fID As Integer = ID.GetValueOrDefault(Integer.MinValue)
        Return values.FirstOrDefault(Function(x) x.ID = fID)
    End Function


    ''' <summary>
    ''' Lookup of a step by its own record ID, as opposed to the system-defined step ID used by
    ''' GetVendorAuthorizationStepByStepID below.
    ''' </summary>
    Public Overloads Shared Function GetVendorAuthorizationStepByID(ID As Integer?, ParamArray values As VendorAuthorizationStep()) As VendorAuthorizationStep
        Return GetVendorAuthorizationStepByID(ID, values.AsSafeQueryable())
    End Function

    Public Overloads Shared Function GetVendorAuthorizationStepByID(ID As Integer?, values As IEnumerable(Of VendorAuthorizationStep)) As VendorAuthorizationStep
        Return GetVendorAuthorizationStepByID(ID, values.AsSafeQueryable())
    End Function

    ''' <summary>
    ''' Matching goes through VendorAuthorizationStepFilter.IDs; the first step the search yields is
    ''' returned.
    ''' </summary>
    Public Overloads Shared Function GetVendorAuthorizationStepByID(ID As Integer?, values As IQueryable(Of VendorAuthorizationStep)) As VendorAuthorizationStep
        If values Is Nothing Then Return Nothing

        Dim filter As New VendorAuthorizationStepFilter With {
            .IDs = {ID.GetValueOrDefault(Integer.MinValue)}
        }
        Return filter.Search(values).FirstOrDefault()
    End Function

    ''' <summary>
    ''' Same input, but matched against the system-defined step ID, so it finds a step by its kind
    ''' rather than by its row.
    ''' </summary>
    Public Overloads Shared Function GetVendorAuthorizationStepByStepID(ID As Integer?, ParamArray values As VendorAuthorizationStep()) As VendorAuthorizationStep
        Return GetVendorAuthorizationStepByStepID(ID, values.AsSafeQueryable())
    End Function

    Public Overloads Shared Function GetVendorAuthorizationStepByStepID(ID As Integer?, values As IEnumerable(Of VendorAuthorizationStep)) As VendorAuthorizationStep
        Return GetVendorAuthorizationStepByStepID(ID, values.AsSafeQueryable())
    End Function

    ''' <summary>
    ''' When several steps share the system-defined ID, the result is whichever the filter's search
    ''' yields first.
    ''' </summary>
    Public Overloads Shared Function GetVendorAuthorizationStepByStepID(ID As Integer?, values As IQueryable(Of VendorAuthorizationStep)) As VendorAuthorizationStep
        If values Is Nothing Then Return Nothing

        ' Only SystemDefinedVendorAuthorizationStepIDs is set here, unlike the IDs property set in
        ' GetVendorAuthorizationStepByID.
        Dim filter As New VendorAuthorizationStepFilter With {
            .SystemDefinedVendorAuthorizationStepIDs = {ID.GetValueOrDefault(Integer.MinValue)}
        }
        Return filter.Search(values).FirstOrDefault()
    End Function


    ''' <summary>
    ''' Lookup-table entries below use the same direct ID comparison as GetVendorByID.
    ''' </summary>
    Public Overloads Shared Function GetVendorAuthorizationStatusByID(ID As Integer?, ParamArray values As Lookup.VendorAuthorizationStatus()) As Lookup.VendorAuthorizationStatus
        Return GetVendorAuthorizationStatusByID(ID, values.AsSafeQueryable())
    End Function

    Public Overloads Shared Function GetVendorAuthorizationStatusByID(ID As Integer?, values As IEnumerable(Of Lookup.VendorAuthorizationStatus)) As Lookup.VendorAuthorizationStatus
        Return GetVendorAuthorizationStatusByID(ID, values.AsSafeQueryable())
    End Function

    Public Overloads Shared Function GetVendorAuthorizationStatusByID(ID As Integer?, values As IQueryable(Of Lookup.VendorAuthorizationStatus)) As Lookup.VendorAuthorizationStatus
        If values Is Nothing Then Return Nothing
        Dim fID As Integer = ID.GetValueOrDefault(Integer.MinValue)
        Return values.FirstOrDefault(Function(x) x.ID = fID)
    End Function

    ''' <summary>
    ''' Finds an ownership type by ID, or Nothing.
    ''' </summary>
    Public Overloads Shared Function GetVendorOwnershipTypeByID(ID As Integer?, ParamArray values As Lookup.VendorOwnershipType()) As Lookup.VendorOwnershipType
        Return GetVendorOwnershipTypeByID(ID, values.AsSafeQueryable())
    End Function

    Public Overloads Shared Function GetVendorOwnershipTypeByID(ID As Integer?, values As IEnumerable(Of Lookup.VendorOwnershipType)) As Lookup.VendorOwnershipType
        Return GetVendorOwnershipTypeByID(ID, values.AsSafeQueryable())
    End Function

    Public Overloads Shared Function GetVendorOwnershipTypeByID(ID As Integer?, values As IQueryable(Of Lookup.VendorOwnershipType)) As Lookup.VendorOwnershipType
        If values Is Nothing Then Return Nothing
        Dim fID As Integer = ID.GetValueOrDefault(Integer.MinValue)
        Return values.FirstOrDefault(Function(x) x.ID = fID)
    End Function


    ''' <summary>
    ''' Finds a store type by ID, or Nothing.
    ''' </summary>
    Public Overloads Shared Function GetVendorStoreTypeByID(ID As Integer?, ParamArray values As Lookup.VendorStoreType()) As Lookup.VendorStoreType
        Return GetVendorStoreTypeByID(ID, values.AsSafeQueryable())
    End Function

    Public Overloads Shared Function GetVendorStoreTypeByID(ID As Integer?, values As IEnumerable(Of Lookup.VendorStoreType)) As Lookup.VendorStoreType
        Return GetVendorStoreTypeByID(ID, values.AsSafeQueryable())
    End Function

    Public Overloads Shared Function GetVendorStoreTypeByID(ID As Integer?, values As IQueryable(Of Lookup.VendorStoreType)) As Lookup.VendorStoreType
        If values Is Nothing Then Return Nothing
        Dim fID As Integer = ID.GetValueOrDefault(Integer.MinValue)
        Return values.FirstOrDefault(Function(x) x.ID = fID)
    End Function


    ''' <summary>
    ''' Finds a local agency by ID, or Nothing.
    ''' </summary>
    Public Overloads Shared Function GetLocalAgencyByID(ID As Integer?, ParamArray values As LocalAgency()) As LocalAgency
        Return GetLocalAgencyByID(ID, values.AsSafeQueryable())
    End Function
    Public Overloads Shared Function GetLocalAgencyByID(ID As Integer?, values As IEnumerable(Of LocalAgency)) As LocalAgency
        Return GetLocalAgencyByID(ID, values.AsSafeQueryable())
    End Function
    Public Overloads Shared Function GetLocalAgencyByID(ID As Integer?, values As IQueryable(Of LocalAgency)) As LocalAgency
        If values Is Nothing Then Return Nothing
        Dim fID As Integer = ID.GetValueOrDefault(Integer.MinValue)
        Return values.FirstOrDefault(Function(x) x.ID = fID)
    End Function

#End Region

#Region "== Contacts =="

#Region "== Phones =="
    ''' <summary>
    ''' The contact lookups from here on go through entity-specific filters with a one-element IDs
    ''' array, rather than a direct lambda comparison.
    ''' </summary>
    Public Overloads Shared Function GetPhoneByID(ID As Integer?, ParamArray values As Phone()) As Phone
        Return GetPhoneByID(ID, values.AsSafeQueryable())
    End Function
    Public Overloads Shared Function GetPhoneByID(ID As Integer?, values As IEnumerable(Of Phone)) As Phone
        Return GetPhoneByID(ID, values.AsSafeQueryable())
    End Function
    ''' <summary>
    ''' Builds a PhoneFilter for the single ID and returns the first phone its search yields, or
    ''' Nothing.
    ''' </summary>
    Public Overloads Shared Function GetPhoneByID(ID As Integer?, values As IQueryable(Of Phone)) As Phone
        If values Is Nothing Then Return Nothing

        Dim filter As New PhoneFilter() With {
            .IDs = {ID.GetValueOrDefault(Integer.MinValue)}
        }
        Return filter.Search(values).FirstOrDefault()
    End Function
#End Region

#Region "== Persons =="
    ''' <summary>
    ''' Same filter-based pattern, using PersonFilter.
    ''' </summary>
    Public Overloads Shared Function GetPersonByID(ID As Integer?, ParamArray values As Person()) As Person
        Return GetPersonByID(ID, values.AsSafeQueryable())
    End Function
    Public Overloads Shared Function GetPersonByID(ID As Integer?, values As IEnumerable(Of Person)) As Person
        Return GetPersonByID(ID, values.AsSafeQueryable())
    End Function
    Public Overloads Shared Function GetPersonByID(ID As Integer?, values As IQueryable(Of Person)) As Person
        If values Is Nothing Then Return Nothing

        Dim filter As New PersonFilter() With {
            .IDs = {ID.GetValueOrDefault(Integer.MinValue)}
        }
        Return filter.Search(values).FirstOrDefault()
    End Function
#End Region

#Region "== Addresses =="
    ''' <summary>
    ''' Same filter-based pattern, using AddressFilter.
    ''' </summary>
    Public Overloads Shared Function GetAddressByID(ID As Integer?, ParamArray values As Address()) As Address
        Return GetAddressByID(ID, values.AsSafeQueryable())
    End Function
    Public Overloads Shared Function GetAddressByID(ID As Integer?, values As IEnumerable(Of Address)) As Address
        Return GetAddressByID(ID, values.AsSafeQueryable())
    End Function
    Public Overloads Shared Function GetAddressByID(ID As Integer?, values As IQueryable(Of Address)) As Address
        If values Is Nothing Then Return Nothing

        Dim filter As New AddressFilter() With {
            .IDs = {ID.GetValueOrDefault(Integer.MinValue)}
        }
        Return filter.Search(values).FirstOrDefault()
    End Function
#End Region

#Region "== Zip Codes =="
    ''' <summary>
    ''' Zip codes use a direct ID comparison rather than a filter.
    ''' </summary>
    Public Overloads Shared Function GetZipCodeByID(ID As Integer?, ParamArray values As ZipCode()) As ZipCode
        Return GetZipCodeByID(ID, values.AsSafeQueryable())
    End Function
    Public Overloads Shared Function GetZipCodeByID(ID As Integer?, values As IEnumerable(Of ZipCode)) As ZipCode
        Return GetZipCodeByID(ID, values.AsSafeQueryable())
    End Function
    Public Overloads Shared Function GetZipCodeByID(ID As Integer?, values As IQueryable(Of ZipCode)) As ZipCode
        If values Is Nothing Then Return Nothing
        Dim fID As Integer = ID.GetValueOrDefault(Integer.MinValue)
        Return values.FirstOrDefault(Function(x) x.ID = fID)
    End Function
#End Region

#End Region

#Region "== Contact Related =="

#Region "== VendorParents =="
    ''' <summary>
    ''' Vendor parents use a direct ID comparison with the Integer.MinValue fallback.
    ''' </summary>
    Public Overloads Shared Function GetVendorParentByID(ID As Integer?, ParamArray values As VendorParent()) As VendorParent
        Return GetVendorParentByID(ID, values.AsSafeQueryable())
    End Function
    Public Overloads Shared Function GetVendorParentByID(ID As Integer?, values As IEnumerable(Of VendorParent)) As VendorParent
        Return GetVendorParentByID(ID, values.AsSafeQueryable())
    End Function
    Public Overloads Shared Function GetVendorParentByID(ID As Integer?, values As IQueryable(Of VendorParent)) As VendorParent
        If values Is Nothing Then Return Nothing
        Dim fID As Integer = ID.GetValueOrDefault(Integer.MinValue)
        Return values.FirstOrDefault(Function(x) x.ID = fID)
    End Function
#End Region


    ''' <summary>
    ''' Communication preferences use a direct ID comparison.
    ''' </summary>
    Public Overloads Shared Function GetCommunicationPreferenceByID(ID As Integer?, ParamArray values As Lookup.CommunicationPreference()) As Lookup.CommunicationPreference
        Return GetCommunicationPreferenceByID(ID, values.AsSafeQueryable())
    End Function
    Public Overloads Shared Function GetCommunicationPreferenceByID(ID As Integer?, values As IEnumerable(Of Lookup.CommunicationPreference)) As Lookup.CommunicationPreference
        Return GetCommunicationPreferenceByID(ID, values.AsSafeQueryable())
    End Function
    Public Overloads Shared Function GetCommunicationPreferenceByID(ID As Integer?, values As IQueryable(Of Lookup.CommunicationPreference)) As Lookup.CommunicationPreference
        If values Is Nothing Then Return Nothing
        Dim fID As Integer = ID.GetValueOrDefault(Integer.MinValue)
        Return values.FirstOrDefault(Function(x) x.ID = fID)
    End Function

    ''' <summary>
    ''' Counties are matched through CountyFilter.IDs.
    ''' </summary>
    Public Overloads Shared Function GetCountyByID(ID As Integer?, ParamArray values As County()) As County
        Return GetCountyByID(ID, values.AsSafeQueryable())
    End Function

    Public Overloads Shared Function GetCountyByID(ID As Integer?, values As IEnumerable(Of County)) As County
        Return GetCountyByID(ID, values.AsSafeQueryable())
    End Function

    Public Overloads Shared Function GetCountyByID(ID As Integer?, values As IQueryable(Of County)) As County
        If values Is Nothing Then Return Nothing

        Dim filter As New CountyFilter() With {
            .IDs = {ID.GetValueOrDefault(Integer.MinValue)}
        }
        Return filter.Search(values).FirstOrDefault()
    End Function

#Region "== VendorOperations =="
    ''' <summary>
    ''' Vendor operations are matched through VendorOperationFilter.IDs.
    ''' </summary>
    Public Overloads Shared Function GetVendorOperationByID(ID As Integer?, ParamArray values As VendorOperation()) As VendorOperation
        Return GetVendorOperationByID(ID, values.AsSafeQueryable())
    End Function
    Public Overloads Shared Function GetVendorOperationByID(ID As Integer?, values As IEnumerable(Of VendorOperation)) As VendorOperation
        Return GetVendorOperationByID(ID, values.AsSafeQueryable())
    End Function
    Public Overloads Shared Function GetVendorOperationByID(ID As Integer?, values As IQueryable(Of VendorOperation)) As VendorOperation
        If values Is Nothing Then Return Nothing

        Dim filter As New VendorOperationFilter() With {
            .IDs = {ID.GetValueOrDefault(Integer.MinValue)}
        }
        Return filter.Search(values).FirstOrDefault
    End Function
#End Region

#End Region

#Region "== HoursOfOperations =="
    ''' <summary>
    ''' Hours of operation are matched through HoursOfOperationFilter.IDs.
    ''' </summary>
    Public Overloads Shared Function GetHoursOfOperationByID(ID As Integer?, ParamArray values As HoursOfOperation()) As HoursOfOperation
        Return GetHoursOfOperationByID(ID, values.AsSafeQueryable())
    End Function
    Public Overloads Shared Function GetHoursOfOperationByID(ID As Integer?, values As IEnumerable(Of HoursOfOperation)) As HoursOfOperation
        Return GetHoursOfOperationByID(ID, values.AsSafeQueryable())
    End Function
    Public Overloads Shared Function GetHoursOfOperationByID(ID As Integer?, values As IQueryable(Of HoursOfOperation)) As HoursOfOperation
        If values Is Nothing Then Return Nothing

        Dim filter As New HoursOfOperationFilter() With {
            .IDs = {ID.GetValueOrDefault(Integer.MinValue)}
        }
        Return filter.Search(values).FirstOrDefault
    End Function
#End Region

#Region "== FormulaSuppliers =="
    ''' <summary>
    ''' Formula suppliers are matched through FormulaSupplierFilter.IDs.
    ''' </summary>
    Public Overloads Shared Function GetFormulaSupplierByID(ID As Integer?, ParamArray values As FormulaSupplier()) As FormulaSupplier
        Return GetFormulaSupplierByID(ID, values.AsSafeQueryable())
    End Function
    Public Overloads Shared Function GetFormulaSupplierByID(ID As Integer?, values As IEnumerable(Of FormulaSupplier)) As FormulaSupplier
        Return GetFormulaSupplierByID(ID, values.AsSafeQueryable())
    End Function
    Public Overloads Shared Function GetFormulaSupplierByID(ID As Integer?, values As IQueryable(Of FormulaSupplier)) As FormulaSupplier
        If values Is Nothing Then Return Nothing

        Dim filter As New FormulaSupplierFilter() With {
            .IDs = {ID.GetValueOrDefault(Integer.MinValue)}
        }
        Return filter.Search(values).FirstOrDefault
    End Function
#End Region

#Region "== GrocerySuppliers =="
    ''' <summary>
    ''' Grocery suppliers are matched through GrocerySupplierFilter.IDs.
    ''' </summary>
    Public Overloads Shared Function GetGrocerySupplierByID(ID As Integer?, ParamArray values As GrocerySupplier()) As GrocerySupplier
        Return GetGrocerySupplierByID(ID, values.AsSafeQueryable())
    End Function
    Public Overloads Shared Function GetGrocerySupplierByID(ID As Integer?, values As IEnumerable(Of GrocerySupplier)) As GrocerySupplier
        Return GetGrocerySupplierByID(ID, values.AsSafeQueryable())
    End Function
    Public Overloads Shared Function GetGrocerySupplierByID(ID As Integer?, values As IQueryable(Of GrocerySupplier)) As GrocerySupplier
        If values Is Nothing Then Return Nothing

        Dim filter As New GrocerySupplierFilter() With {
            .IDs = {ID.GetValueOrDefault(Integer.MinValue)}
        }
        Return filter.Search(values).FirstOrDefault
    End Function
#End Region

#Region "== States =="
    ''' <summary>
    ''' States are matched through Lookup.StateFilter.IDs.
    ''' </summary>
    Public Overloads Shared Function GetStateByID(ID As Integer?, ParamArray values As Lookup.State()) As Lookup.State
        Return GetStateByID(ID, values.AsSafeQueryable())
    End Function
    Public Overloads Shared Function GetStateByID(ID As Integer?, values As IEnumerable(Of Lookup.State)) As Lookup.State
        Return GetStateByID(ID, values.AsSafeQueryable())
    End Function
    Public Overloads Shared Function GetStateByID(ID As Integer?, values As IQueryable(Of Lookup.State)) As Lookup.State
        If values Is Nothing Then Return Nothing

        Dim filter As New Lookup.StateFilter() With {
            .IDs = {ID.GetValueOrDefault(Integer.MinValue)}
        }
        Return filter.Search(values).FirstOrDefault
    End Function
#End Region

#Region "== Assessments =="
#Region "== Questions =="
    ''' <summary>
    ''' ParamArray entry point for ordering a loose set of questions into display order.
    ''' </summary>
    Public Overloads Shared Function OrderAssessmentQuestions(ParamArray values As AssessmentQuestion()) As IQueryable(Of AssessmentQuestion)
        Return OrderAssessmentQuestions(values.AsSafeQueryable())
    End Function

    Public Overloads Shared Function OrderAssessmentQuestions(values As IEnumerable(Of AssessmentQuestion)) As IQueryable(Of AssessmentQuestion)
        Return OrderAssessmentQuestions(values.AsSafeQueryable())
    End Function

    ''' <summary>
    ''' Flattens the question tree into one list: top-level questions (no DietaryQuestionParentID)
    ''' are taken in SortOrder, and each is followed at once by its descendants, depth first.
    ''' Example: roots A (sort 1) and B (sort 2), where A has children C (sort 2) and D (sort 1),
    ''' give A, D, C, B. Questions not reached from a top-level question are left out.
    ''' </summary>
    Public Overloads Shared Function OrderAssessmentQuestions(values As IQueryable(Of AssessmentQuestion)) As IQueryable(Of AssessmentQuestion)
        Dim result As New List(Of AssessmentQuestion)
        If values IsNot Nothing Then
            ' ToList materializes the roots before recursion starts, so ProcessQuestion can query
            ' the same source for children while iterating.
            values.Where(Function(q) q.DietaryQuestionParentID Is Nothing).
                OrderBy(Function(q) q.SortOrder).
                Select(Function(q) q).ToList.
                ForEach(Sub(q) ProcessQuestion(q, result, values))
        End If


        ' After the order is fixed, each question's answers are re-sorted by SortOrder and
        ' replaced with a new list; questions with no answer collection are left as they are.
        If result.Any Then
            For Each q In result
                If q.AssessmentQuestionAnswers IsNot Nothing Then
                    q.AssessmentQuestionAnswers = q.AssessmentQuestionAnswers.OrderBy(Function(a) a.SortOrder).Select(Function(a) a).ToList
                End If
            Next
        End If

        ' An in-memory list is returned as IQueryable so callers can keep composing LINQ over it.
        Return result.AsSafeQueryable
    End Function

    ''' <summary>
    ''' Recursive step of the depth-first walk. It adds the question, then each child found through
    ''' AssessmentQuestionFilter.ParentAssessmentQuestionIDs, in SortOrder.
    ''' </summary>
    Private Shared Sub ProcessQuestion(currentQuestion As AssessmentQuestion, finalList As List(Of AssessmentQuestion), values As IQueryable(Of AssessmentQuestion))
        ' Sanity checks
        If currentQuestion Is Nothing OrElse
            finalList Is Nothing Then Return

        ' If question has already been added,  return
        If finalList.Contains(currentQuestion) Then Return

        ' Add current question to the list
        finalList.Add(currentQuestion)

        ' Process children
        If values IsNot Nothing Then
            ' Children are found by searching the full source for questions whose parent is the
            ' current ID, so every level costs one search over values.
            Dim filter As New AssessmentQuestionFilter() With {
                .ParentAssessmentQuestionIDs = {currentQuestion.ID}
            }
            ' Because the Contains check above runs first, a question reached twice, or a parent
            ' link that loops back, is added only once and the recursion stops there.
            filter.Search(values).OrderBy(Function(q) q.SortOrder).Select(Function(q) q).ToList.
            ForEach(Sub(q) ProcessQuestion(q, finalList, values))
        End If
    End Sub
#End Region
#End Region

#Region "== Vendor Authorization Printouts =="
    ''' <summary>
    ''' Fills the printout popup model with up to three authorization slots (future, present, past)
    ''' for one vendor, then counts and auto-selects. It returns early, leaving the model untouched,
    ''' when the model is Nothing, the vendor ID is missing or not positive, or the search finds no
    ''' vendor.
    ''' </summary>
    Public Overloads Shared Sub GetVendorAuthorizationPrintoutPopupDataByVendorID(VendorID As Integer?, model As VendorAuthorizationPrintoutInterface)
        If model Is Nothing OrElse VendorID.GetValueOrDefault() <= 0 Then Return

        ' A non-paging vendor search limited to this one vendor ID; only the first result row is
        ' used.
        Dim filter As VendorSearchFilter = VendorSearchFilter.CreateNonPagingFilter()
        filter.VendorIDs = {VendorID.Value}.ToList()
        Dim result As VendorSearchResult = Vendor.SearchVendors(filter).FirstOrDefault()
        If result Is Nothing Then Return

        ' When the row's Status is 3, its current authorization fills the future slot. The present
        ' slot gets the same values but stays hidden, and the past slot comes from the row's past
        ' fields.
        If result.Status = 3 Then
            model.FutureVendorAuthorizationID = result.VendorAuthorizationID
            model.FutureVendorAuthorizationStatusID = result.Status
            model.FutureContractStartDate = result.ContractStartDate
            model.FutureContractEndDate = result.ContractEndDate
            model.FutureAuthorizationVisible = model.FutureVendorAuthorizationID.GetValueOrDefault() > 0

            ' The present slot mirrors the future one here, so SelectedVendorAuthorizationID
            ' resolves to the same ID whichever of the two is chosen.
            model.PresentVendorAuthorizationID = result.VendorAuthorizationID
            model.PresentVendorAuthorizationStatusID = result.Status
            model.PresentContractStartDate = result.ContractStartDate
            model.PresentContractEndDate = result.ContractEndDate
            ' Keeping the present slot hidden means the same authorization is not offered twice in
            ' the popup.
            model.PresentAuthorizationVisible = False

            model.PastVendorAuthorizationID = result.PastVendorAuthorizationID
            model.PastVendorAuthorizationStatusID = result.PastVendorAuthorizationStatusID
            model.PastContractStartDate = result.PastContractStartDate
            model.PastContractEndDate = result.PastContractEndDate
            model.PastAuthorizationVisible = model.PastVendorAuthorizationID.GetValueOrDefault() > 0
        Else
            ' For any other status, the future slot comes from the row's separate future fields
            ' and the present slot from its current authorization. The past slot is not assigned
            ' in this branch, so it keeps whatever the model already held.
            model.FutureVendorAuthorizationID = result.FutureVendorAuthorizationID
            model.FutureVendorAuthorizationStatusID = result.FutureVendorAuthorizationStatusID
            model.FutureContractStartDate = result.FutureContractStartDate
            model.FutureContractEndDate = result.FutureContractEndDate
            model.FutureAuthorizationVisible = model.FutureVendorAuthorizationID.GetValueOrDefault() > 0

            model.PresentVendorAuthorizationID = result.VendorAuthorizationID
            model.PresentVendorAuthorizationStatusID = result.Status
            model.PresentContractStartDate = result.ContractStartDate
            model.PresentContractEndDate = result.ContractEndDate
            model.PresentAuthorizationVisible = model.PresentVendorAuthorizationID.GetValueOrDefault() > 0
        End If

        ' The count must be set before auto-selection, which reads SelectionCount.
        model.SelectionCount = GetVendorAuthorizationPrintoutPopupSelectionCount(model)

        ' Its return value is ignored; the call matters only for the selection it writes into the
        ' model.
        AutoSelectVendorAuthorizationPrintoutPopupSelection(model)
    End Sub

    ''' <summary>
    ''' Returns 1 when any slot is visible and 0 when none is. It does not count slots: future and
    ''' past both visible still gives 1.
    ''' </summary>
    Private Shared Function GetVendorAuthorizationPrintoutPopupSelectionCount(model As VendorAuthorizationPrintoutInterface) As Integer
        If model Is Nothing Then Return 0

        ' Or on Booleans evaluates all three flags; the result only decides between 1 and 0.
        Return If(model.FutureAuthorizationVisible Or model.PresentAuthorizationVisible Or model.PastAuthorizationVisible, 1, 0)
    End Function

    ''' <summary>
    ''' When SelectionCount is 1, picks one visible slot in priority order Future, Present, Past,
    ''' and writes the chosen ID, flag and enum value into the model. Example: with future hidden
    ''' and present and past visible, Present is selected with PresentVendorAuthorizationID.
    ''' </summary>
    Private Shared Function AutoSelectVendorAuthorizationPrintoutPopupSelection(model As VendorAuthorizationPrintoutInterface) As Integer
        ' Nothing changes when no slot is visible, since the count is then 0.
        If model Is Nothing OrElse model.SelectionCount <> 1 Then
            ' Do nothing. Keep everything as is.
        ElseIf model.FutureAuthorizationVisible Then
            model.SelectedVendorAuthorizationID = model.FutureVendorAuthorizationID
            model.FutureAuthorizationSelected = True
            model.SelectedAuthorizationPrintout = SelectedVendorAuthorizationPrintoutEnum.Future
        ElseIf model.PresentAuthorizationVisible Then
            model.SelectedVendorAuthorizationID = model.PresentVendorAuthorizationID
            model.PresentAuthorizationSelected = True
            model.SelectedAuthorizationPrintout = SelectedVendorAuthorizationPrintoutEnum.Present
        ElseIf model.PastAuthorizationVisible Then
            model.SelectedVendorAuthorizationID = model.PastVendorAuthorizationID
            model.PastAuthorizationSelected = True
            model.SelectedAuthorizationPrintout = SelectedVendorAuthorizationPrintoutEnum.Past
        End If

        ' Return Nothing in a function returning Integer yields 0.
        Return Nothing
    End Function

    ''' <summary>
    ''' Fetches the stored printout bytes for one authorization from the vendor data service and
    ''' binary-deserializes them into a FlowDocument.
    ''' </summary>
    Public Overloads Shared Function GetVendorAuthorizationPrintout(VendorAuthorizationID As Integer) As FlowDocument
        Dim data As Byte() = Nothing
        Try
            data = DataServicesFactory.GetVendorDataservice.GetVendorAuthorizationPrintout(VendorAuthorizationID)
            ' DirectCast throws InvalidCastException if the deserialized object is not a
            ' FlowDocument.
            Return DirectCast(Serialization.Binary.Deserialize(data), FlowDocument)
        Finally
            ' The Finally block runs on success and on exception alike, and only drops the local
            ' reference to the byte buffer.
            If data IsNot Nothing Then
                data = Nothing
                data = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Same as the ID-based overload, but the service builds the printout from an unsaved
    ''' VendorInformation model. Returns Nothing for a Nothing model without calling the service.
    ''' </summary>
    Public Overloads Shared Function GetVendorAuthorizationPrintout(model As VendorInformation) As FlowDocument
        If model Is Nothing Then Return Nothing

        Dim data As Byte() = Nothing
        Try
            data = DataServicesFactory.GetVendorDataservice.GetVendorAuthorizationPrintoutByModel(model)
            Return DirectCast(Serialization.Binary.Deserialize(data), FlowDocument)
        Finally
            If data IsNot Nothing Then
                data = Nothing
                data = Nothing
            End If
        End Try
    End Function
    ''' <summary>
    ''' Returns the printout bytes in the requested format: a .pdf extension renders the
    ''' deserialized FlowDocument to PDF, and any other value returns the service's serialized bytes
    ''' unchanged.
    ''' </summary>
    Public Overloads Shared Function GetVendorAuthorizationPrintout(VendorAuthorizationID As Integer, FileExtension As String) As Byte()
        ' String.Concat turns a Nothing argument into an empty string before Path.GetExtension
        ' runs, and ToLower makes the match case-insensitive. Examples: ".PDF" and "form.Pdf" both
        ' give ".pdf"; "pdf" without a dot and Nothing both give "" and fall to Case Else.
        Dim extension As String = Path.GetExtension(String.Concat(String.Empty, FileExtension)).ToLower()
        Select Case extension
            Case ".pdf"
                Using ms As New MemoryStream
                    ' The Using disposes the FlowDocument as soon as it has been written to the
                    ' stream.
                    Using flowDocument = GetVendorAuthorizationPrintout(VendorAuthorizationID)
                        MediumHelper.Save(flowDocument, FlowDocumentMimeType.Pdf, ms)
                    End Using
                    ms.Seek(0, SeekOrigin.Begin)

                    ' ToArray copies the whole stream contents whatever the current position.
                    Return ms.ToArray
                End Using
            ' The bytes returned here are the same serialized form the FlowDocument overload
            ' deserializes, not a PDF.
            Case Else
                Return DataServicesFactory.GetVendorDataservice.GetVendorAuthorizationPrintout(VendorAuthorizationID)
        End Select
    End Function

    ''' <summary>
    ''' Model-based twin of the extension overload above, with the same extension rules.
    ''' </summary>
    Public Overloads Shared Function GetVendorAuthorizationPrintout(model As VendorInformation, FileExtension As String) As Byte()
        Dim extension As String = Path.GetExtension(String.Concat(String.Empty, FileExtension)).ToLower()
        Select Case extension
            Case ".pdf"
                Using ms As New MemoryStream
                    Using flowDocument = GetVendorAuthorizationPrintout(model)
                        MediumHelper.Save(flowDocument, FlowDocumentMimeType.Pdf, ms)
                    End Using
                    ms.Seek(0, SeekOrigin.Begin)

                    Return ms.ToArray
                End Using
            Case Else
                Return DataServicesFactory.GetVendorDataservice.GetVendorAuthorizationPrintoutByModel(model)
        End Select
    End Function

    ''' <summary>
    ''' Stores the vendor's signature first, then renders the model's printout to PDF and uploads it
    ''' as the vendor application document for model.VendorAuthorization, which must not be Nothing.
    ''' Returns False without doing anything when the model or its signature is missing. Exceptions
    ''' from the service, rendering or upload are not caught here.
    ''' </summary>
    Public Overloads Shared Function SaveSignedVendorAuthorizationPrintout(model As VendorInformation) As Boolean
        If model IsNot Nothing AndAlso model.VendorSignature IsNot Nothing Then
            ' The signature is saved before the PDF is built, so a failure while rendering or
            ' uploading leaves the signature already stored.
            Dim DataService = DataServicesFactory.GetVendorDataservice()
            DataService.SaveVendorSignature(model.VendorSignature)

            ' The document key 4 used here is the same key GetSavedVendorAuthorizationDocumentPath
            ' filters on when it looks for the saved document.
            Dim FN As String = "VendorApplication.pdf"
            Dim DocumentKey As Integer = 4
            Using ms As New MemoryStream()
                Using flowDocument = GetVendorAuthorizationPrintout(model)
                    MediumHelper.Save(flowDocument, FlowDocumentMimeType.Pdf, ms)
                End Using
                ms.Seek(0, SeekOrigin.Begin)
                ' The PDF bytes are converted to a List(Of Byte) for SaveFormToServer and tied to
                ' this authorization's ID.
                VendorManageForm.SaveFormToServer(ms.ToArray().ToList(), FN, DocumentKey, model.VendorAuthorization.ID, 0)
            End Using
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Renders a stored authorization to PDF and uploads it under the same file name and document
    ''' key as the signed-printout save. An ID of 0 returns False without any service call.
    ''' </summary>
    Public Overloads Shared Function SaveVendorAuthorizationPrintout(VendorAuthorizationID As Integer) As Boolean
        If VendorAuthorizationID = 0 Then Return False

        Dim result As Boolean = False
        Dim FN As String = "VendorApplication.pdf"
        Dim DocumentKey As Integer = 4

        Try
            ' The ".pdf" argument selects the PDF rendering branch of
            ' GetVendorAuthorizationPrintout.
            Dim rawData As Byte() = Queries.GetVendorAuthorizationPrintout(VendorAuthorizationID, ".pdf")
            VendorManageForm.SaveFormToServer(rawData.ToArray().ToList(), FN, DocumentKey, VendorAuthorizationID, 0)
            ' True is set only after the upload call returns. Any exception from fetching,
            ' rendering or uploading is caught, and the function returns False.
            result = True
        Catch ex As Exception

        End Try
        Return result
    End Function

    ''' <summary>
    '''     The goal of this function is to verify the existence of a VendorApplication document in the DB
    '''     If found. it will return the path. If not, the return value will be an emptyString.
    ''' </summary>
    Public Overloads Shared Function GetSavedVendorAuthorizationDocumentPath(ByRef Vendor As Vendor, VendorAuthorizationID As Integer) As String
        ' Looks through the vendor's authorization history for the given authorization, then
        ' returns the ServerFilePath of its newest scanned document with key 4. Returns an empty
        ' string when nothing matches.
        Dim result As String = String.Empty
        ' VendorAuthorizationID = Nothing compares the Integer against its default, so an ID of 0
        ' returns an empty string here.
        If VendorAuthorizationID = Nothing OrElse Vendor Is Nothing Then Return String.Empty
        ' Check for an existing VendorApplication document in the database. 
        ' If one exists, Return the ServerFilePath of the newest saved document
        If Vendor.VendorAuthorizationHistory IsNot Nothing Then
            ' Only the vendor's already-loaded VendorAuthorizationHistory is searched; no query is
            ' issued here.
            Dim VA As VendorAuthorization = Vendor.VendorAuthorizationHistory.FirstOrDefault(Function(x) x.ID = VendorAuthorizationID)

            If VA IsNot Nothing AndAlso VA.ScannedDocuments.Any Then
                ' "Newest" means highest ID among documents whose DocumentKey is 4. Example:
                ' documents 12 and 30 both with key 4 give the path of 30, and a document without
                ' a key is ignored.
                Dim VendorAuthorizationToScannedDocument = VA.ScannedDocuments.Where(Function(x) x.DocumentKey.HasValue AndAlso x.DocumentKey.Value = 4).
                                                            OrderByDescending(Function(x) x.ID).FirstOrDefault
                ' result keeps its empty-string start value when no document qualifies.
                If VendorAuthorizationToScannedDocument IsNot Nothing Then result = VendorAuthorizationToScannedDocument.ServerFilePath
            End If

        End If

        Return result
    End Function
#End Region

#Region "== Vendor Monitor Visit Printouts =="
    ''' <summary>
    ''' Same three-overload pattern for the shared monitor-visit document info.
    ''' </summary>
    Public Overloads Shared Function GetVendorMonitorVisitDocsByID(ID As Integer?, ParamArray values As VendorPrintableDocsSharedInfo()) As VendorPrintableDocsSharedInfo
        Return GetVendorMonitorVisitDocsByID(ID, values.AsSafeQueryable())
    End Function

    Public Overloads Shared Function GetVendorMonitorVisitDocsByID(ID As Integer?, values As IEnumerable(Of VendorPrintableDocsSharedInfo)) As VendorPrintableDocsSharedInfo
        Return GetVendorMonitorVisitDocsByID(ID, values.AsSafeQueryable())
    End Function

    Public Overloads Shared Function GetVendorMonitorVisitDocsByID(ID As Integer?, values As IQueryable(Of VendorPrintableDocsSharedInfo)) As VendorPrintableDocsSharedInfo
        If values Is Nothing Then Return Nothing
        Dim fID As Integer = ID.GetValueOrDefault(Integer.MinValue)
        ' The match is on VenID, not on a record ID, so the ID argument here is a vendor
        ' identifier.
        Return values.FirstOrDefault(Function(x) x.VenID = fID)
    End Function

    ''' <summary>
    ''' Monitor-visit form lookup by the form record's own ID.
    ''' </summary>
    Public Overloads Shared Function GetVendorMonitorVisitFormsByID(ID As Integer?, ParamArray values As VendorPDFForms()) As VendorPDFForms
        Return GetVendorMonitorVisitFormsByID(ID, values.AsSafeQueryable())
    End Function

    Public Overloads Shared Function GetVendorMonitorVisitFormsByID(ID As Integer?, values As IEnumerable(Of VendorPDFForms)) As VendorPDFForms
        Return GetVendorMonitorVisitFormsByID(ID, values.AsSafeQueryable())
    End Function

    Public Overloads Shared Function GetVendorMonitorVisitFormsByID(ID As Integer?, values As IQueryable(Of VendorPDFForms)) As VendorPDFForms
        If values Is Nothing Then Return Nothing
        Dim fID As Integer = ID.GetValueOrDefault(Integer.MinValue)
        Return values.FirstOrDefault(Function(x) x.ID = fID)
    End Function

    ''' <summary>
    ''' Fetches the monitor-visit printout for one vendor and form number from the vendor data
    ''' service and deserializes it into a FlowDocument, like the authorization printout.
    ''' </summary>
    Public Overloads Shared Function GetVendorMonitorVisitDocsPrintout(VendorID As Integer, VenFrm As Integer) As FlowDocument
        Dim data As Byte() = Nothing
        Try
            data = DataServicesFactory.GetVendorDataservice.GetVendorMonitorVisitDocsPrintout(VendorID, VenFrm)
            Return DirectCast(Serialization.Binary.Deserialize(data), FlowDocument)
        Finally
            If data IsNot Nothing Then
                data = Nothing
                data = Nothing
            End If
        End Try
    End Function
#End Region


    ''' <summary>
    ''' Returns the highest investigation ID linked to the given inventory audit through
    ''' InvestigationToInventoryAudit.
    ''' </summary>
    Private Overloads Shared Function GetInventoryAuditInvestigationID(dbo As VendorContext, InventoryAuditID As Integer) As Integer?
        ' The XML literal's CDATA Value gives the raw SQL text, and String.Format below replaces
        ' {0} with the audit ID. SQL MAX over no matching rows yields NULL.
        Dim sql = <![CDATA[
			SELECT	InvestigationID = MAX(InvestigationID)
			FROM	InvestigationToInventoryAudit
			WHERE	InventoryAuditID = {0}
			]]>.Value

        Return dbo.ExecuteScalar(Of Integer?)(String.Format(sql.ToString(), InventoryAuditID), Nothing, False)
    End Function


    ''' <summary>
    ''' Opens a VendorContext for this call and delegates to the context overload with the audit ID
    ''' and completion date.
    ''' </summary>
    Public Overloads Shared Function GetInventoryAuditDetailsByID(ByVal dataService As IDataService, ByVal InventoryAuditID As Integer, ByVal CompletedDate As Date?) As List(Of InventoryAuditDetail)
        Using dbo As New VendorContext(dataService)
            Return GetInventoryAuditDetailsByID(dbo, InventoryAuditID, CompletedDate)
        End Using
    End Function

    ''' <summary>
    ''' Opens a VendorContext just for this lookup and disposes it afterwards.
    ''' </summary>
    Private Overloads Shared Function GetInventoryAuditReportsByID(ByVal dataService As IDataService, ByVal InventoryAuditID As Integer) As List(Of InventoryAuditReport)
        Using dbo As New VendorContext(dataService)
            Return GetInventoryAuditReportsByID(dbo, InventoryAuditID)
        End Using
    End Function

    ''' <summary>
    ''' LINQ query over InventoryAuditReports; it runs at ToList, and the returned reports are all
    ''' those for the given audit.
    ''' </summary>
    Private Overloads Shared Function GetInventoryAuditReportsByID(ByVal dbo As VendorContext, ByVal InventoryAuditID As Integer) As List(Of InventoryAuditReport)
        Return (From iar In dbo.InventoryAuditReports
                Where iar.InventoryAuditID = InventoryAuditID
                Select iar).ToList()
    End Function

#Region "== GetInventoryAuditPass1Summary =="
    ''' <summary>
    ''' Opens a FoodContext and delegates; GetInventoryAuditValidationSummaryData calls the context
    ''' overload directly so it can share one context.
    ''' </summary>
    Public Overloads Shared Function GetInventoryAuditRedemptionSummary(ByVal dataService As IDataService, ByVal filter As InventoryAuditRedemptionFilter) As List(Of InventoryAuditRedemptionSummaryRow)
        Using dbo As New FoodContext(dataService)
            Return GetInventoryAuditRedemptionSummary(dbo, filter)
        End Using
    End Function

    ''' <summary>
    ''' Summarizes the vendor's redemption lines in the filter's date range as rows of min, average
    ''' and max price factor plus a redeemed total. Each detail line's price factor is PaidAmount /
    ''' PaidQuantity; for example, 6.00 paid for quantity 2 gives 3.00. The redeemed total adds
    ''' quantities of debit transactions and subtracts the rest, so a debit of 3 and a non-debit of
    ''' 1 net to 2.
    ''' </summary>
    Private Overloads Shared Function GetInventoryAuditRedemptionSummary(ByVal dbo As FoodContext, ByVal filter As InventoryAuditRedemptionFilter) As List(Of InventoryAuditRedemptionSummaryRow)
        ' No SQL runs for a Nothing filter or one whose HasNoItems is true; an empty list comes
        ' back instead.
        If filter Is Nothing OrElse filter.HasNoItems Then Return New List(Of InventoryAuditRedemptionSummaryRow)()

        Dim VendorID As Integer = filter.VendorID.GetValueOrDefault(Integer.MinValue)
        ' Seconds and fractions of a second are not carried into the query, because this format
        ' stops at minutes. A missing VendorID becomes Integer.MinValue and missing dates become
        ' the earliest and latest SQL DATETIME values, so the query text is always complete.
        Dim StartDate As String = filter.StartDate.GetValueOrDefault(SqlDateTime.MinValue.Value).ToString("MM/dd/yyyy HH:mm tt")
        Dim EndDate As String = filter.EndDate.GetValueOrDefault(SqlDateTime.MaxValue.Value).ToString("MM/dd/yyyy HH:mm tt")
        ' ToList copies the filter's IDs, so the sentinel added below never changes the caller's
        ' filter.
        Dim FoodSubCategoryIds As List(Of Integer) = If(filter.FoodSubCategoryIds Is Nothing, New List(Of Integer), filter.FoodSubCategoryIds.ToList)
        ' SQL Server rejects an empty IN (); a lone Integer.MinValue keeps the list valid and,
        ' matching no real ID, makes that block return nothing.
        If FoodSubCategoryIds.Count = 0 Then FoodSubCategoryIds.Add(Integer.MinValue)

        Dim UpcIds As List(Of Integer) = If(filter.UpcIds Is Nothing, New List(Of Integer), filter.UpcIds.ToList)
        ' Same sentinel for the UPC list, which feeds the third block of the query.
        If UpcIds.Count = 0 Then UpcIds.Add(Integer.MinValue)

        ' Three blocks joined with UNION ALL. The first groups wildcard-eligible UPCs
        ' (CanApplyToWildCard = 1) under their category's subcategory with code '000', for
        ' requested IDs that are such '000' subcategories. The second groups by each requested
        ' subcategory not coded '000'. The third groups by each requested UPC. The first two set
        ' UPCID to NULL, which tells aggregate rows apart from per-UPC rows. Lines with
        ' PaidQuantity 0 are excluded, which also keeps the division defined. OPTIMIZE FOR UNKNOWN
        ' makes SQL Server plan with average statistics rather than the declared variable values.
        Dim sql = <![CDATA[
				DECLARE @VendorID INT = {0}
				DECLARE @StartDate DATETIME = '{1}'
				DECLARE @EndDate DATETIME = '{2}'

				SELECT	FSC.FoodCategoryID,
						FoodSubCategoryID = BFSC.ID, 
						UPCID = NULL, 
						MinPriceFactor = MIN(EBTD.PaidAmount / EBTD.PaidQuantity),
						AvgPriceFactor = AVG(EBTD.PaidAmount / EBTD.PaidQuantity),
						MaxPriceFactor = MAX(EBTD.PaidAmount / EBTD.PaidQuantity),
						RedeemedTotal = SUM(CASE WHEN EBT.IsDebit = 1 THEN EBTD.PaidQuantity ELSE -1 * EBTD.PaidQuantity END)
				FROM	EBTRedemptionTransaction EBT WITH (NOLOCK)
						JOIN EBTRedemptionTransactionDetail EBTD WITH (NOLOCK) ON EBTD.EBTRedemptionTransactionID = EBT.ID
						JOIN UPC WITH (NOLOCK) ON UPC.ID = EBTD.UpcID AND UPC.CanApplyToWildCard = 1
						JOIN FoodSubCategory FSC WITH (NOLOCK) ON FSC.ID = UPC.FoodSubCategoryID
						JOIN FoodSubCategory BFSC WITH (NOLOCK) ON BFSC.FoodCategoryID = FSC.FoodCategoryID AND BFSC.SubcategoryCode = '000'
				WHERE	EBT.VendorID = @VendorID
				AND		@StartDate <= EBT.VendorTransactionDateTime
				AND		EBT.VendorTransactionDateTime <= @EndDate
				AND		BFSC.ID IN ({3})
				AND		EBTD.PaidQuantity != 0
				GROUP BY FSC.FoodCategoryID, BFSC.ID
				UNION ALL
				SELECT	FSC.FoodCategoryID,
						FoodSubCategoryID = FSC.ID, 
						UPCID = NULL, 
						MinPriceFactor = MIN(EBTD.PaidAmount / EBTD.PaidQuantity),
						AvgPriceFactor = AVG(EBTD.PaidAmount / EBTD.PaidQuantity),
						MaxPriceFactor = MAX(EBTD.PaidAmount / EBTD.PaidQuantity),
						RedeemedTotal = SUM(CASE WHEN EBT.IsDebit = 1 THEN EBTD.PaidQuantity ELSE -1 * EBTD.PaidQuantity END)
				FROM	EBTRedemptionTransaction EBT WITH (NOLOCK)  
						JOIN EBTRedemptionTransactionDetail EBTD WITH (NOLOCK) ON EBTD.EBTRedemptionTransactionID = EBT.ID
						JOIN UPC WITH (NOLOCK) ON UPC.ID = EBTD.UpcID
						JOIN FoodSubCategory FSC WITH (NOLOCK) ON FSC.ID = UPC.FoodSubCategoryID AND FSC.SubCategoryCode != '000'
				WHERE	EBT.VendorID = @VendorID
				AND		@StartDate <= EBT.VendorTransactionDateTime
				AND		EBT.VendorTransactionDateTime <= @EndDate
				AND		FSC.ID IN ({3})
				AND		EBTD.PaidQuantity != 0
				GROUP BY FSC.FoodCategoryID, FSC.ID
				UNION ALL
				SELECT	FSC.FoodCategoryID,
						FoodSubCategoryID = FSC.ID, 
						EBTD.UPCID, 
						MinPriceFactor = MIN(EBTD.PaidAmount / EBTD.PaidQuantity),
						AvgPriceFactor = AVG(EBTD.PaidAmount / EBTD.PaidQuantity),
						MaxPriceFactor = MAX(EBTD.PaidAmount / EBTD.PaidQuantity),
						RedeemedTotal = SUM(CASE WHEN EBT.IsDebit = 1 THEN EBTD.PaidQuantity ELSE -1 * EBTD.PaidQuantity END)
				FROM	EBTRedemptionTransaction EBT WITH (NOLOCK)
						JOIN EBTRedemptionTransactionDetail EBTD WITH (NOLOCK) ON EBTD.EBTRedemptionTransactionID = EBT.ID
						JOIN UPC WITH (NOLOCK) ON UPC.ID = EBTD.UpcID
						JOIN FoodSubCategory FSC WITH (NOLOCK) ON FSC.ID = UPC.FoodSubCategoryID
				WHERE	EBT.VendorID = @VendorID
				AND		@StartDate <= EBT.VendorTransactionDateTime
				AND		EBT.VendorTransactionDateTime <= @EndDate
				AND		EBTD.UpcID IN ({4})
				AND		EBTD.PaidQuantity != 0
				GROUP BY FSC.FoodCategoryID, FSC.ID, EBTD.UPCID 
				OPTION (OPTIMIZE FOR UNKNOWN)
				]]>.Value

        ' Placeholders: {0} vendor ID, {1} and {2} the quoted dates, {3} the comma-joined
        ' subcategory IDs, {4} the comma-joined UPC IDs. Example: subcategory IDs 5 and 8 become
        ' "5,8" inside IN (5,8).
        Return dbo.ExecuteSQLQuery(Of InventoryAuditRedemptionSummaryRow)(String.Format(sql.ToString(), VendorID, StartDate, EndDate, String.Join(",", FoodSubCategoryIds), String.Join(",", UpcIds)), Nothing)
    End Function
#End Region

#Region "== GetInventoryAuditPass2Summary =="
    ''' <summary>
    ''' Opens a FoodContext and delegates to the context overload.
    ''' </summary>
    Public Overloads Shared Function GetInventoryAuditPriceSurveySummary(ByVal dataService As IDataService, ByVal filter As InventoryAuditRedemptionFilter) As List(Of InventoryAuditRedemptionSummaryRow)
        Using dbo As New FoodContext(dataService)
            Return GetInventoryAuditPriceSurveySummary(dbo, filter)
        End Using
    End Function

    ''' <summary>
    ''' Same row shape and filter handling as the redemption summary, but the figures come from one
    ''' price survey. The survey chosen is the vendor's highest-ID survey with status 2 whose
    ''' effective and expiration dates overlap the filter's range, treating a missing date as open.
    ''' Min, average and max are taken over SurveyPrice, and the count column is always 0.
    ''' </summary>
    Private Overloads Shared Function GetInventoryAuditPriceSurveySummary(ByVal dbo As FoodContext, ByVal filter As InventoryAuditRedemptionFilter) As List(Of InventoryAuditRedemptionSummaryRow)
        If filter Is Nothing OrElse filter.HasNoItems Then Return New List(Of InventoryAuditRedemptionSummaryRow)()

        ' Vendor ID, dates and ID lists get the same defaults and Integer.MinValue sentinels as in
        ' the redemption summary.
        Dim VendorID As Integer = filter.VendorID.GetValueOrDefault(Integer.MinValue)
        Dim StartDate As String = filter.StartDate.GetValueOrDefault(SqlDateTime.MinValue.Value).ToString("MM/dd/yyyy HH:mm tt")
        Dim EndDate As String = filter.EndDate.GetValueOrDefault(SqlDateTime.MaxValue.Value).ToString("MM/dd/yyyy HH:mm tt")
        Dim FoodSubCategoryIds As List(Of Integer) = If(filter.FoodSubCategoryIds Is Nothing, New List(Of Integer), filter.FoodSubCategoryIds.ToList)
        If FoodSubCategoryIds.Count = 0 Then FoodSubCategoryIds.Add(Integer.MinValue)

        Dim UpcIds As List(Of Integer) = If(filter.UpcIds Is Nothing, New List(Of Integer), filter.UpcIds.ToList)
        If UpcIds.Count = 0 Then UpcIds.Add(Integer.MinValue)

        ' If no survey qualifies, @PriceSurveyID is NULL, PS.ID = NULL is never true, and all
        ' three blocks return no rows. The three blocks group in the same way as the redemption
        ' query: wildcard under the '000' subcategory, per non-'000' subcategory, and per
        ' requested UPC. Example of overlap: a survey with no expiration date that took effect
        ' before the range ends qualifies; one that expired before the range starts does not.
        Dim sql = <![CDATA[
				DECLARE @VendorID INT = {0}
				DECLARE @StartDate DATETIME = '{1}'
				DECLARE @EndDate DATETIME = '{2}'
				DECLARE @PriceSurveyID INT = (
					SELECT	MAX(PS.ID)
					FROM	PriceSurvey PS WITH (NOLOCK) 
					WHERE	PS.VendorID = @VendorID
					AND		PS.ctPriceSurveyStatusID = 2
					AND		(PS.EffectiveDate IS NULL OR PS.EffectiveDate <= @EndDate) 
					AND		(PS.ExpirationDate IS NULL OR @StartDate <= PS.ExpirationDate)
				)

				SELECT	FSC.FoodCategoryID,
						FoodSubCategoryID = BFSC.ID, 
						UPCID = NULL, 
						MinPriceFactor = MIN(PSUPC.SurveyPrice),
						AvgPriceFactor = AVG(PSUPC.SurveyPrice),
						MaxPriceFactor = MAX(PSUPC.SurveyPrice),
						RedeemedCount = 0
				FROM	PriceSurvey PS WITH (NOLOCK)
						JOIN PriceSurveyUPC PSUPC WITH (NOLOCK) ON PSUPC.PriceSurveyID = PS.ID
						JOIN UPC WITH (NOLOCK) ON UPC.ID = PSUPC.UPCID AND UPC.CanApplyToWildcard = 1
						JOIN FoodSubCategory FSC WITH (NOLOCK) ON FSC.ID = UPC.FoodSubCategoryID
						JOIN FoodSubCategory BFSC WITH (NOLOCK) ON BFSC.FoodCategoryID = FSC.FoodCategoryID AND BFSC.SubcategoryCode = '000'
				WHERE	PS.ID = @PriceSurveyID
				AND		BFSC.ID IN ({3})
				GROUP BY FSC.FoodCategoryID, BFSC.ID
				UNION ALL
				SELECT	FSC.FoodCategoryID,
						FoodSubCategoryID = FSC.ID, 
						UPCID = NULL, 
						MinPriceFactor = MIN(PSUPC.SurveyPrice),
						AvgPriceFactor = AVG(PSUPC.SurveyPrice),
						MaxPriceFactor = MAX(PSUPC.SurveyPrice),
						RedeemedCount = 0
				FROM	PriceSurvey PS WITH (NOLOCK)
						JOIN PriceSurveyUPC PSUPC WITH (NOLOCK) ON PSUPC.PriceSurveyID = PS.ID
						JOIN UPC WITH (NOLOCK) ON UPC.ID = PSUPC.UPCID
						JOIN FoodSubCategory FSC WITH (NOLOCK) ON FSC.ID = UPC.FoodSubCategoryID AND FSC.SubCategoryCode != '000'
				WHERE	PS.ID = @PriceSurveyID
				AND		FSC.ID IN ({3})
				GROUP BY FSC.FoodCategoryID, FSC.ID
				UNION ALL
				SELECT	FSC.FoodCategoryID,
						FoodSubCategoryID = FSC.ID, 
						UPCID = UPC.ID, 
						MinPriceFactor = MIN(PSUPC.SurveyPrice),
						AvgPriceFactor = AVG(PSUPC.SurveyPrice),
						MaxPriceFactor = MAX(PSUPC.SurveyPrice),
						RedeemedCount = 0
				FROM	PriceSurvey PS WITH (NOLOCK)
						JOIN PriceSurveyUPC PSUPC WITH (NOLOCK) ON PSUPC.PriceSurveyID = PS.ID
						JOIN UPC WITH (NOLOCK) ON UPC.ID = PSUPC.UPCID
						JOIN FoodSubCategory FSC WITH (NOLOCK) ON FSC.ID = UPC.FoodSubCategoryID
				WHERE	PS.ID = @PriceSurveyID
				AND		UPC.ID IN ({4})
				GROUP BY FSC.FoodCategoryID, FSC.ID, UPC.ID
				OPTION (OPTIMIZE FOR UNKNOWN)
				]]>.Value

        ' Same placeholder order as the redemption query, so both queries can be fed from one
        ' filter.
        Return dbo.ExecuteSQLQuery(Of InventoryAuditRedemptionSummaryRow)(String.Format(sql.ToString(), VendorID, StartDate, EndDate, String.Join(",", FoodSubCategoryIds), String.Join(",", UpcIds)), Nothing)
    End Function
#End Region

#Region "== InventoryAudit Validation =="
    ''' <summary>
    ''' Builds the data for the inventory audit validation view: the chosen price survey, the
    ''' redemption and price-survey summary rows, and on the initial load the UPC summary items.
    ''' </summary>
    Public Overloads Shared Function GetInventoryAuditValidationSummaryData(ByVal dataService As IDataService, ByVal filter As InventoryAuditRedemptionFilter, InitialLoad As Boolean) As InventoryAuditAndSummaryData
        ' The result starts empty and is filled field by field. When InitialLoad is False, UPCRows
        ' is not assigned and keeps the value the new object was constructed with.
        Dim result As New InventoryAuditAndSummaryData
        ' The cast requires dataService to implement IVendorDataService, or an
        ' InvalidCastException is thrown; the filter converts to a PriceSurveySearch through its
        ' widening operator. The price survey is read through the service, outside the
        ' FoodContext below.
        result.PriceSurvey = GetInventoryAuditPriceSurvey(DirectCast(dataService, IVendorDataService), CType(filter, PriceSurveySearch))
        ' One FoodContext serves all the food queries below and is disposed when the Using block
        ' ends, so each query does not open its own.
        Using fDbo As New FoodContext(dataService)
            result.RedemptionRows = GetInventoryAuditRedemptionSummary(fDbo, filter)
            result.PriceSurveyRows = GetInventoryAuditPriceSurveySummary(fDbo, filter)
            ' Only need these rows during the init load of the Validation Modal
            If InitialLoad Then
                result.UPCRows = GetUpcSummaryItems(fDbo, filter)
            End If
        End Using
        ' The returned object holds materialized lists and no open context.
        Return result
    End Function

    ''' <summary>
    ''' The survey the validation prices against, picked as in GetInventoryAuditPriceSurveySummary:
    ''' the vendor's submitted survey with the highest ID whose effective-to-expiration window
    ''' overlaps the search's effective date range. Nothing when none qualifies.
    ''' </summary>
    Private Shared Function GetInventoryAuditPriceSurvey(ByVal vendorService As IVendorDataService, ByVal search As PriceSurveySearch) As PriceSurveySearchResult
        ' The vendor's surveys are fetched through the service and then filtered in memory. A
        ' survey without an expiration date counts as open-ended. When several qualify, the
        ' highest ID wins; for example, qualifying surveys 5 and 9 give 9.
        Return vendorService.GetSubmittedPriceSurveysByVendor(search.VendorID).
            Where(Function(ps) ps.PriceSurveyStatusID = PriceSurvey.PriceSurveyStatuses.Submitted AndAlso ps.EffectiveDate <= search.EffectiveDateTo AndAlso
                      (Not ps.ExpirationDate.HasValue OrElse search.EffectiveDateFrom <= ps.ExpirationDate.Value)).
            OrderByDescending(Function(ps) ps.ID).FirstOrDefault()
    End Function
#End Region

End Class
