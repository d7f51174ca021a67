' Holds filter classes that narrow entity queries by optional ID lists, plus the filter, row and
' container types for comparing inventory audits with redemptions and price surveys. Each ID
' filter has three Search overloads. The array and enumerable ones convert their input with
' AsSafeQueryable and pass it to the IQueryable overload, which adds one Where per criterion that
' is not Nothing, so the criteria combine by AND. The redemption filter is filled from an audit
' through AddFilterDataFrom and then checked with HasNoItems. It can also be converted into a
' PriceSurveySearch.
Imports System
Imports System.Collections.Generic
Imports Tormevo.Framework
Imports Tormevo.Framework.ExtensionMethods
Imports Tormevo.Model.Metadata
Imports Tormevo.Model.ViewModels
Imports System.Runtime.Serialization
<Serializable(), DataContract>
Partial Public Class PersonFilter
    ''' <summary>
    ''' Nothing leaves the query unrestricted, but an empty list matches no rows, since Contains is
    ''' false for every ID.
    ''' </summary>
    <DataMember>
    Public Property IDs As IEnumerable(Of Integer)

    ''' <summary>
    ''' Lets callers pass entities directly as arguments; the work is done by the IQueryable
    ''' overload.
    ''' </summary>
    Public Function Search(ParamArray values As Person()) As IQueryable(Of Person)
        Return Search(values.AsSafeQueryable())
    End Function
    Public Function Search(values As IEnumerable(Of Person)) As IQueryable(Of Person)
        Return Search(values.AsSafeQueryable())
    End Function

    ''' <summary>
    ''' Applies the criteria that are set to the query; Nothing gives Nothing.
    ''' </summary>
    Public Function Search(values As IQueryable(Of Person)) As IQueryable(Of Person)
        If values Is Nothing Then Return Nothing
        Dim result As IQueryable(Of Person) = values
        If IDs IsNot Nothing Then
            ' ToList enumerates IDs once, now, so the lambda captures a fixed list; reassigning
            ' IDs after Search returns does not change the built query.
            Dim idList As List(Of Integer) = IDs.ToList()
            ' Where is deferred, so the filtering happens only when the returned query is
            ' enumerated.
            result = result.Where(Function(a) idList.Contains(a.ID))
        End If
        ' With no criteria set, the input query comes back unchanged.
        Return result
    End Function
End Class

<Serializable(), DataContract>
Partial Public Class PhoneFilter
    <DataMember>
    Public Property IDs As IEnumerable(Of Integer)
    Public Function Search(ParamArray values As Phone()) As IQueryable(Of Phone)
        Return Search(values.AsSafeQueryable())
    End Function
    Public Function Search(values As IEnumerable(Of Phone)) As IQueryable(Of Phone)
        Return Search(values.AsSafeQueryable())
    End Function

    ''' <summary>
    ''' Applies the criteria that are set to the query; Nothing gives Nothing.
    ''' </summary>
    Public Function Search(values As IQueryable(Of Phone)) As IQueryable(Of Phone)
        If values Is Nothing Then Return Nothing
        Dim result As IQueryable(Of Phone) = values
        ' Same rule as the person filter: Nothing means no restriction on ID, while an empty list
        ' excludes every phone.
        If IDs IsNot Nothing Then
            Dim idList As List(Of Integer) = IDs.ToList()
            result = result.Where(Function(a) idList.Contains(a.ID))
        End If
        Return result
    End Function
End Class


<Serializable(), DataContract>
Partial Public Class StaffEducationFilter
    <DataMember()>
    Public Property IDs As IEnumerable(Of Integer)
    <DataMember()>
    Public Property AppUserIDs As IEnumerable(Of Integer)
    Public Function Search(ParamArray values As StaffEducation()) As IQueryable(Of StaffEducation)
        Return Search(values.AsSafeQueryable())
    End Function
    Public Function Search(values As IEnumerable(Of StaffEducation)) As IQueryable(Of StaffEducation)
        Return Search(values.AsSafeQueryable())
    End Function

    ''' <summary>
    ''' Applies the criteria that are set to the query; Nothing gives Nothing.
    ''' </summary>
    Public Function Search(values As IQueryable(Of StaffEducation)) As IQueryable(Of StaffEducation)
        If values Is Nothing Then Return Nothing
        Dim result As IQueryable(Of StaffEducation) = values
        If IDs IsNot Nothing Then
            Dim idList As List(Of Integer) = IDs.ToList()
            result = result.Where(Function(a) idList.Contains(a.ID))
        End If
        ' Applied after the ID criterion, so both must hold; for example, IDs {1, 2} with
        ' AppUserIDs {7} keeps only rows with ID 1 or 2 whose AppUserID is 7.
        If AppUserIDs IsNot Nothing Then
            Dim appUserIDList As List(Of Integer) = AppUserIDs.ToList()
            result = result.Where(Function(a) appUserIDList.Contains(a.AppUserID))
        End If
        Return result
    End Function
End Class

<Serializable(), DataContract>
Partial Public Class StaffEducationToScannedDocumentFilter
    <DataMember>
    Public Property IDs As IEnumerable(Of Integer)
    <DataMember>
    Public Property StaffEducationIDs As IEnumerable(Of Integer)
    Public Function Search(ParamArray values As StaffEducationToScannedDocument()) As IQueryable(Of StaffEducationToScannedDocument)
        Return Search(values.AsSafeQueryable())
    End Function
    Public Function Search(values As IEnumerable(Of StaffEducationToScannedDocument)) As IQueryable(Of StaffEducationToScannedDocument)
        Return Search(values.AsSafeQueryable())
    End Function

    ''' <summary>
    ''' Applies the criteria that are set to the query; Nothing gives Nothing.
    ''' </summary>
    Public Function Search(values As IQueryable(Of StaffEducationToScannedDocument)) As IQueryable(Of StaffEducationToScannedDocument)
        If values Is Nothing Then Return Nothing
        Dim result As IQueryable(Of StaffEducationToScannedDocument) = values
        If IDs IsNot Nothing Then
            Dim idList As List(Of Integer) = IDs.ToList()
            result = result.Where(Function(a) idList.Contains(a.ID))
        End If
        ' Narrows to links whose StaffEducationID is listed, on top of any ID restriction above.
        If StaffEducationIDs IsNot Nothing Then
            Dim staffEducationIDList As List(Of Integer) = StaffEducationIDs.ToList()
            result = result.Where(Function(a) staffEducationIDList.Contains(a.StaffEducationID))
        End If
        Return result
    End Function
End Class

<Serializable(), DataContract>
Partial Public Class GrocerySupplierFilter
    <DataMember>
    Public Property IDs As IEnumerable(Of Integer)
    Public Function Search(ParamArray values As GrocerySupplier()) As IQueryable(Of GrocerySupplier)
        Return Search(values.AsSafeQueryable())
    End Function
    Public Function Search(values As IEnumerable(Of GrocerySupplier)) As IQueryable(Of GrocerySupplier)
        Return Search(values.AsSafeQueryable())
    End Function

    ''' <summary>
    ''' Applies the criteria that are set to the query; Nothing gives Nothing.
    ''' </summary>
    Public Function Search(values As IQueryable(Of GrocerySupplier)) As IQueryable(Of GrocerySupplier)
        If values Is Nothing Then Return Nothing
        Dim result As IQueryable(Of GrocerySupplier) = values
        ' A single criterion; only suppliers whose ID is in the list remain.
        If IDs IsNot Nothing Then
            Dim idList As List(Of Integer) = IDs.ToList()
            result = result.Where(Function(a) idList.Contains(a.ID))
        End If
        Return result
    End Function
End Class


<Serializable(), DataContract>
Partial Public Class FormulaSupplierFilter
    <DataMember>
    Public Property IDs As IEnumerable(Of Integer)
    Public Function Search(ParamArray values As FormulaSupplier()) As IQueryable(Of FormulaSupplier)
        Return Search(values.AsSafeQueryable())
    End Function
    Public Function Search(values As IEnumerable(Of FormulaSupplier)) As IQueryable(Of FormulaSupplier)
        Return Search(values.AsSafeQueryable())
    End Function

    ''' <summary>
    ''' Applies the criteria that are set to the query; Nothing gives Nothing.
    ''' </summary>
    Public Function Search(values As IQueryable(Of FormulaSupplier)) As IQueryable(Of FormulaSupplier)
        If values Is Nothing Then Return Nothing
        Dim result As IQueryable(Of FormulaSupplier) = values
        ' As for grocery suppliers, only an ID criterion exists.
        If IDs IsNot Nothing Then
            Dim idList As List(Of Integer) = IDs.ToList()
            result = result.Where(Function(a) idList.Contains(a.ID))
        End If
        Return result
    End Function
End Class


<Serializable(), DataContract>
Partial Public Class HoursOfOperationFilter
    <DataMember>
    Public Property IDs As IEnumerable(Of Integer)
    <DataMember>
    Public Property VendorOperationIDs As IEnumerable(Of Integer)
    <DataMember>
    Public Property DayOfWeekIDs As IEnumerable(Of Integer)
    Public Function Search(ParamArray values As HoursOfOperation()) As IQueryable(Of HoursOfOperation)
        Return Search(values.AsSafeQueryable())
    End Function
    Public Function Search(values As IEnumerable(Of HoursOfOperation)) As IQueryable(Of HoursOfOperation)
        Return Search(values.AsSafeQueryable())
    End Function

    ''' <summary>
    ''' Applies the criteria that are set to the query; Nothing gives Nothing.
    ''' </summary>
    Public Function Search(values As IQueryable(Of HoursOfOperation)) As IQueryable(Of HoursOfOperation)
        If values Is Nothing Then Return Nothing
        Dim result As IQueryable(Of HoursOfOperation) = values
        If IDs IsNot Nothing Then
            Dim idList As List(Of Integer) = IDs.ToList()
            result = result.Where(Function(a) idList.Contains(a.ID))
        End If
        If VendorOperationIDs IsNot Nothing Then
            Dim vendorOperationIDList As List(Of Integer) = VendorOperationIDs.ToList()
            ' VendorOperationID is nullable, so once this criterion is set, rows with no value are
            ' always dropped. HasValue is tested first so that Value is never read on an empty
            ' value when the query runs in memory.
            result = result.Where(Function(a) a.VendorOperationID.HasValue AndAlso vendorOperationIDList.Contains(a.VendorOperationID.Value))
        End If
        If DayOfWeekIDs IsNot Nothing Then
            Dim dayOfWeekIDList As List(Of Integer) = DayOfWeekIDs.ToList()
            ' DayOfWeek is compared directly with the integers in the list, so callers must use
            ' the same numbering that the entity stores.
            result = result.Where(Function(a) dayOfWeekIDList.Contains(a.DayOfWeek))
        End If
        Return result
    End Function
End Class

''' <summary>
''' Describes which redemptions to compare with an audit: a vendor, a date range, and the audited
''' UPCs or food subcategories.
''' </summary>
<DataContract>
Public Class InventoryAuditRedemptionFilter

    <DataMember>
    Public Property VendorID As Integer?
    <DataMember>
    Public Property StartDate As DateTime?
    <DataMember>
    Public Property EndDate As DateTime?
    <DataMember>
    Public Property FoodSubCategoryIds As List(Of Integer)
    <DataMember>
    Public Property UpcIds As List(Of Integer)

    ''' <summary>
    ''' A Nothing filter yields a default PriceSurveySearch. Otherwise a missing VendorID becomes 0
    ''' and missing dates become Date.MinValue. The subcategory and UPC lists are not carried over.
    ''' </summary>
    Public Shared Widening Operator CType(inventoryAuditFilter As InventoryAuditRedemptionFilter) As PriceSurveySearch
        Dim result As New PriceSurveySearch
        If (inventoryAuditFilter IsNot Nothing) Then
            result.VendorID = inventoryAuditFilter.VendorID.GetValueOrDefault()
            result.EffectiveDateFrom = If(inventoryAuditFilter.StartDate, Date.MinValue)
            result.EffectiveDateTo = If(inventoryAuditFilter.EndDate, Date.MinValue)

        End If

        Return result
    End Operator

    ''' <summary>
    ''' Takes the vendor and date range from the audit, then gathers the UPCs and subcategories from
    ''' its details. Nothing leaves the filter untouched.
    ''' </summary>
    Public Sub AddFilterDataFrom(InventoryAudit As InventoryAudit)
        If InventoryAudit IsNot Nothing Then
            VendorID = InventoryAudit.VendorID
            StartDate = If(InventoryAudit.Date1, Date.MinValue)
            ' With no Date2, the range ends 23.99 hours after the start day's midnight. A start at
            ' midnight therefore ends at 23:59:24. If Date1 is also missing, StartDate is
            ' Date.MinValue, so HasNoItems still reports True.
            EndDate = If(InventoryAudit.Date2, StartDate.Value.Date.AddHours(23.99))

            AddFilterDataFrom(InventoryAudit.InventoryAuditDetails)
        End If

    End Sub


    ''' <summary>
    ''' Creates either list if it is Nothing. A list is filled only if it was empty on entry, so
    ''' calling again with entries already present adds nothing. Duplicate IDs within a single call
    ''' are kept.
    ''' </summary>
    Public Sub AddFilterDataFrom(InventoryAuditDetails As IEnumerable(Of InventoryAuditDetail))
        FoodSubCategoryIds = If(FoodSubCategoryIds, New List(Of Integer))
        UpcIds = If(UpcIds, New List(Of Integer))

        ' Each flag is read once here and is not updated inside the loop, so all details from this
        ' call go into whichever lists started empty.
        Dim catAdded = (FoodSubCategoryIds.Count = 0)
        Dim upcAdded = (UpcIds.Count = 0)

        If InventoryAuditDetails IsNot Nothing Then
            For Each Detail In InventoryAuditDetails
                ' A detail with a positive UPCID adds only its UPC. For example, details (UPC 5)
                ' and (no UPC, subcategory 12), with both lists empty, give UpcIds {5} and
                ' FoodSubCategoryIds {12}.
                If upcAdded AndAlso (Detail.UPCID.GetValueOrDefault() > 0) Then
                    UpcIds.Add(Detail.UPCID.Value)
                ElseIf catAdded AndAlso (Detail.UPCID.GetValueOrDefault() <= 0) Then
                    FoodSubCategoryIds.Add(Detail.FoodSubCategoryID)
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' True when the filter cannot describe a search: a missing or Date.MinValue start or end day,
    ''' or no subcategories and no UPCs at all.
    ''' </summary>
    Public Function HasNoItems() As Boolean
        If StartDate Is Nothing OrElse StartDate.Value.Date = Date.MinValue Then
            Return True
        End If

        If EndDate Is Nothing OrElse EndDate.Value.Date = Date.MinValue Then
            Return True
        End If

        ' Either list alone is enough to search, so both must be absent or empty to return True.
        If ((FoodSubCategoryIds Is Nothing OrElse FoodSubCategoryIds.Count = 0) AndAlso (UpcIds Is Nothing OrElse UpcIds.Count = 0)) Then
            Return True

        End If

        Return False
    End Function


End Class


''' <summary>
''' A UPC summary item joined with the audit line and the redemption transaction and detail it was
''' matched to.
''' </summary>
<DataContract>
Public Class InventoryAuditRedemptionRow
    Inherits UPCSummaryItem

    <DataMember>
    Public Property InventoryAuditDetail As InventoryAuditDetail


    <DataMember>
    Public Property EBTRedemptionTransaction As EBTRedemptionTransaction
    <DataMember>
    Public Property EBTRedemptionTransactionDetail As EBTRedemptionTransactionDetail

End Class


''' <summary>
''' One aggregated line per subcategory, or per UPC when UpcID is set, with the price factor range
''' and the redeemed total.
''' </summary>
<DataContract>
Public Class InventoryAuditRedemptionSummaryRow
    <DataMember>
    Public Property FoodCategoryID As Integer
    <DataMember>
    Public Property FoodSubCategoryID As Integer
    <DataMember>
    Public Property UpcID As Integer?
    <DataMember>
    Public Property MinPriceFactor As Decimal?
    <DataMember>
    Public Property AvgPriceFactor As Decimal?
    <DataMember>
    Public Property MaxPriceFactor As Decimal?
    <DataMember>
    Public Property RedeemedTotal As Decimal?

    ''' <summary>
    ''' A Nothing level is looked up as 0. Any level not matched by a case returns 0, and a case
    ''' whose factor is Nothing also returns 0.
    ''' </summary>
    Public Function GetPriceFactor(lkInventoryAuditPriceFactorLevelID As Integer?) As Decimal
        Select Case lkInventoryAuditPriceFactorLevelID.GetValueOrDefault()
            Case InventoryAuditPriceFactorLevelEnum.Low
                Return MinPriceFactor.GetValueOrDefault()
            Case InventoryAuditPriceFactorLevelEnum.Average
                Return AvgPriceFactor.GetValueOrDefault()
            Case InventoryAuditPriceFactorLevelEnum.High
                Return MaxPriceFactor.GetValueOrDefault()
        End Select
        Return 0D
    End Function

End Class

''' <summary>
''' Bundles an audit with its price survey result and the rows built for it, so they can travel
''' together under one investigation ID.
''' </summary>
<DataContract>
Public Class InventoryAuditAndSummaryData

    <DataMember>
    Public Property InvestigationID As Integer
    <DataMember>
    Public Property InventoryAudit As InventoryAudit
    <DataMember>
    Public Property PriceSurvey As PriceSurveySearchResult

    ''' <summary>
    ''' RedemptionRows and PriceSurveyRows share one row type, so both sides can be compared line by
    ''' line.
    ''' </summary>
    <DataMember>
    Public Property RedemptionRows As List(Of InventoryAuditRedemptionSummaryRow)
    <DataMember>
    Public Property PriceSurveyRows As List(Of InventoryAuditRedemptionSummaryRow)
    <DataMember>
    Public Property UPCRows As List(Of UPCSummaryItem)


End Class

''' <summary>
''' A serializable record of one uploaded form and who uploaded it.
''' </summary>
<Serializable()>
Public Class VendorManagementFormSelection
    Public Property ID As Integer
    Public Property VenAuthID As Integer
    Public Property Title As String
    Public Property UploadedBy As String
    Public Property DteUploaded As DateTime
End Class

''' <summary>
''' A serializable observation with its sort position; Order is bracketed because it is a Visual
''' Basic keyword.
''' </summary>
<Serializable()>
Public Class VendorMonitoringVisitObservation
    Public Property ObserveID As Integer
    Public Property [Order] As Integer
    Public Property Name As String
End Class
