' Holds data-contract model classes for food pricing tiers, NTE cycles, prices, statistics and
' results, and for Medicaid billing links, rebate configuration and ACH scanned-document links.
' Each class carries serializable properties plus shared methods that check their arguments and
' then pass the call to the food or finance data service from DataServicesFactory. The classes
' share no state of their own; any persistence or lookup state lives behind those services. A
' typical pricing flow loads an NTEPrices list for an effective date, then resolves a UPC's amount
' from that list with GetNteFromList.
Imports System.Runtime.Serialization
Imports Tormevo.Framework.Core

Public Class FoodSubcategoryPricingTier
    Inherits ModelBase

    Private m_TierName As String
    Private m_Description As String

#Region "Properties"
    <DataMember()>
    Public Property FoodSubcategoryID As Integer

    <DataMember()>
    Public Property TierName As String
        Get
            ' A missing name reads as an empty string, so callers can compare or display it
            ' without a null check; the setter still stores Nothing as given.
            If m_TierName Is Nothing Then Return String.Empty Else Return m_TierName
        End Get
        Set(value As String)
            m_TierName = value
        End Set
    End Property

    <DataMember()>
    Public Property Description As String
        Get
            ' Same empty-string fallback as TierName.
            If m_Description Is Nothing Then Return String.Empty Else Return m_Description
        End Get
        Set(value As String)
            m_Description = value
        End Set
    End Property

    <DataMember()>
    Public Property IsDefault As Boolean

    <DataMember()>
    Public Property DisplayOrder As Integer

    <DataMember()>
    Public Property DefaultNTEPrice As Decimal?

    <DataMember()>
    Public Property IsDeleted As Boolean
#End Region

    Public Shared Sub Save(tiers As List(Of FoodSubcategoryPricingTier))
        ' An empty list returns before the data service is reached.
        If Not tiers.Any() Then Exit Sub

        DataServicesFactory.GetFoodDataService.AddOrUpdatePricingTiers(tiers)
    End Sub

    Public Shared Function GetAllPricingTiers(Optional IncludeDefaults As Boolean = True) As List(Of FoodSubcategoryPricingTier)
        Return DataServicesFactory.GetFoodDataService.GetAllPricingTiers(IncludeDefaults)
    End Function

    Public Shared Function GetPricingTiersBySubcatID(FoodSubcategoryID As Integer) As List(Of FoodSubcategoryPricingTier)
        ' IDs below 1 get an empty list without a data-service call, so callers can enumerate the
        ' result directly.
        If FoodSubcategoryID < 1 Then Return New List(Of FoodSubcategoryPricingTier)
        Return DataServicesFactory.GetFoodDataService.GetPricingTiersBySubcatID(FoodSubcategoryID)
    End Function

    Public Shared Function GetPricingTierByID(PricingTierID As Integer) As FoodSubcategoryPricingTier
        ' Only an ID of exactly 0 yields a blank new tier; negative IDs still go to the data
        ' service.
        If PricingTierID = 0 Then Return New FoodSubcategoryPricingTier
        Return DataServicesFactory.GetFoodDataService.GetPricingTierByID(PricingTierID)
    End Function

    Public Shared Function DeletePricingTier(PricingTier As FoodSubcategoryPricingTier) As Boolean
        ' A tier whose ID is below 1 returns False and is never sent to the data service.
        If PricingTier.ID < 1 Then Return False
        Return DataServicesFactory.GetFoodDataService.DeletePricingTier(PricingTier)
    End Function

    Public Shared Function SavePricingTierList(PricingTierList As List(Of FoodSubcategoryPricingTier)) As Boolean
        If PricingTierList Is Nothing Then Return False
        Return DataServicesFactory.GetFoodDataService.SavePricingTierList(PricingTierList)
    End Function

    Public Shared Function SavePricingTier(PricingTier As FoodSubcategoryPricingTier) As Boolean
        ' Wraps the single tier in a one-item list so single and bulk saves share the same path
        ' and the same Nothing check.
        Return SavePricingTierList(New List(Of FoodSubcategoryPricingTier)({PricingTier}))
    End Function
End Class

<DataContract()>
Public Class NTECycle
    Inherits ModelBase

#Region "Properties"
    <DataMember()>
    Public Property FromDate As Date?

    <DataMember()>
    Public Property ToDate As Date?

    <DataMember()>
    Public Property Processed As Boolean?
#End Region

    Public Shared Sub DeleteNteCycle(CycleID As Integer)
        ' Cycle IDs below 1 are ignored and the data service is not called.
        If CycleID < 1 Then Exit Sub
        DataServicesFactory.GetFoodDataService.DeleteNteCycle(CycleID)
    End Sub

    Public Shared Sub MarkNTECycleAsProcessed(CycleID As Integer)
        If CycleID < 1 Then Exit Sub
        DataServicesFactory.GetFoodDataService.MarkNTECycleAsProcessed(CycleID)
    End Sub

    Public Shared Function GetNTECycle(CycleID As Integer) As NTECycle
        ' IDs below 1 return Nothing rather than an empty cycle, unlike GetPricingTierByID.
        If CycleID < 1 Then Return Nothing
        Return DataServicesFactory.GetFoodDataService.GetNTECycle(CycleID)
    End Function

End Class

<DataContract()>
Public Class NTEPrices
    Inherits ModelBase

#Region "Properties"

    <DataMember()>
    Public Property NTECycleID As Integer

    <DataMember()>
    Public Property FoodSubcategoryID As Integer

    <DataMember()>
    Public Property PeerGroupID As Integer

    <DataMember()>
    Public Property PricingTierID As Integer

    <DataMember()>
    Public Property TransactionCount As Integer

    <DataMember()>
    Public Property IsDefaultValue As Boolean

    <DataMember()>
    Public Property CalculationMethod As Integer?

    <DataMember()>
    Public Property CalculatedNTE As Decimal

    <DataMember()>
    Public Property OverrideNTE As Decimal
#End Region

    ''' <summary>
    ''' Multiplies the quantity by the override price, then formats to two decimals and parses it
    ''' back to round the value. For example, 3 × 1.239 = 3.717 formats as "3.72" and returns 3.72.
    ''' </summary>
    Public Function DetermineUPCsPerUnitNTE(BenefitQuantity As Decimal) As Decimal
        Return CDec((BenefitQuantity * OverrideNTE).ToString("0.00"))
    End Function


    Public Shared Function GetLatestNTEPrices() As List(Of NTEPrices)
        ' Uses today's date and passes False as the second argument, while
        ' GetNtePrices(EffectiveDate) passes True; the two calls differ only in that flag.
        Return DataServicesFactory.GetFoodDataService.GetNTEPrices(TormevoDate.Today, False)
    End Function

    Public Shared Function GetNtePrices(EffectiveDate As Date) As List(Of NTEPrices)
        Return DataServicesFactory.GetFoodDataService.GetNTEPrices(EffectiveDate, True)
    End Function

    Public Shared Function GetNtePrices(UpcIDs As List(Of Integer), PeerGroupID As Integer, EffectiveDate As Date) As List(Of NTEPrices)
        Return DataServicesFactory.GetFoodDataService.GetNtePricesByUpcIDs(UpcIDs, PeerGroupID, EffectiveDate)
    End Function

    Public Shared Function GetNtePrice(UpcID As Integer, PeerGroupID As Integer, EffectiveDate As Date) As NTEPrices
        Dim upcIds As List(Of Integer) = New List(Of Integer)({UpcID})
        ' Reuses the list-based lookup with a one-item list and returns the first row, or Nothing
        ' if none comes back.
        Return DataServicesFactory.GetFoodDataService.GetNtePricesByUpcIDs(upcIds, PeerGroupID, EffectiveDate).FirstOrDefault
    End Function

    ''' <summary>
    ''' Resolves a UPC's price from an already-loaded list, so no data-service call is made here.
    ''' </summary>
    Public Shared Function GetNteFromList(NtePricesList As List(Of NTEPrices), Upc As Model.UPC) As Decimal

        Dim rtn As Decimal = 0
        ' The first entry whose subcategory and pricing tier both match the UPC is taken. A UPC
        ' without a pricing tier never matches. The HasValue test is evaluated before the AndAlso,
        ' so .Value is never read when it is empty.
        Dim nte As NTEPrices = NtePricesList.Where(Function(x) x.FoodSubcategoryID = Upc.FoodSubcategoryID _
                                                               And Upc.FoodSubcategoryPricingTierID.HasValue _
                                                               AndAlso x.PricingTierID = Upc.FoodSubcategoryPricingTierID.Value).FirstOrDefault

        If nte IsNot Nothing Then
            ' Returns the override amount, not the calculated one.
            rtn = nte.OverrideNTE
        End If

        ' Returns 0 when no entry matches, so a zero result cannot be told apart from a real zero
        ' price.
        Return rtn

    End Function

End Class

<DataContract()>
Public Class NTEResult
    Inherits ModelBase

#Region "Constructor"

#End Region

#Region "Properties"
    <DataMember()>
    Public Property NtePrice As NTEPrices

    <DataMember()>
    Public Property PricingTierDescription As String

    <DataMember()>
    Public Property CalculationDescription As String

    <DataMember()>
    Public Property DefaultNte As Decimal

    <DataMember()>
    Public Property AveragePrice As Decimal

    <DataMember()>
    Public Property StandardDeviation As Decimal

    <DataMember()>
    Public Property ItemCount As Integer

    ''' <summary>
    ''' Returns the current NTE based on the latest nte_prices with the same peer group and pricing tier
    ''' </summary>
    <DataMember()>
    Public Property CurrentNte As Decimal


    <DataMember()>
    Public Property CalculatedNte As Decimal

    <DataMember()>
    Public Property OverrideNte As Decimal

    ''' <summary>
    ''' Returns the description of the food subcategory from the NTE_Prices table
    ''' </summary>
    <DataMember()>
    Public Property FoodSubcategoryDescription As String

    ''' <summary>
    ''' Returns the name of the peer group for the description from the NTE_Stats table
    ''' </summary>
    <DataMember()>
    Public Property PeerGroupName As String

    ''' <summary>
    ''' Returns the percentage difference between the OverrideNTE and CurrentNTE both rounded to two decimal places
    ''' </summary>
    Public ReadOnly Property PercentageDifference As Decimal
        Get
            ' Has no DataMember attribute, so it is not serialized and is recomputed from NtePrice
            ' and CurrentNte on each read.
            Dim diff As Decimal = 0
            ' Returns 0 when NtePrice is Nothing, when either amount is not positive, or when both
            ' round to the same cents. Requiring a positive CurrentNte also keeps the division
            ' below from dividing by zero.
            If NtePrice IsNot Nothing _
                AndAlso NtePrice.OverrideNTE > 0 _
                AndAlso Me.CurrentNte > 0 _
                AndAlso Math.Round(NtePrice.OverrideNTE, 2) <> Math.Round(Me.CurrentNte, 2) Then
                ' Both amounts are rounded to cents before the difference is taken. For example,
                ' an override of 2.50 against a current value of 2.00 gives (0.50 / 2.00) × 100 =
                ' 25. The result itself is not rounded.
                diff = ((Math.Round(NtePrice.OverrideNTE, 2) - Math.Round(Me.CurrentNte, 2)) / Math.Round(Me.CurrentNte, 2)) * 100
            End If

            Return diff
        End Get
    End Property

#End Region

    Public Shared Function GetUnprocessedNteResults() As List(Of NTEResult)
        Return DataServicesFactory.GetFoodDataService.GetUnprocessedNteResults()
    End Function

    Public Shared Function GetProcessedNteResults() As List(Of NTEResult)
        Return DataServicesFactory.GetFoodDataService.GetProcessedNteResults()
    End Function

    Public Shared Sub SaveNteResults(NteResultList As List(Of NTEResult), Optional EffectiveDate As Date = Nothing)
        ' An empty list returns without saving.
        If Not NteResultList.Any Then Exit Sub
        ' An omitted date arrives as the default Date value, which is replaced with today's date
        ' before saving.
        If EffectiveDate = Nothing Then EffectiveDate = TormevoDate.Today
        DataServicesFactory.GetFoodDataService.SaveNteResults(NteResultList, EffectiveDate)
    End Sub

End Class

<DataContract()>
Public Class NTEStats
    Inherits ModelBase

#Region "Properties"
    <DataMember()>
    Public Property NTECycleID As Integer

    <DataMember()>
    Public Property FoodSubcategoryID As Integer

    <DataMember()>
    Public Property PeerGroupID As Integer

    <DataMember()>
    Public Property PricingTierID As Integer

    <DataMember()>
    Public Property TransactionCount As Integer

    <DataMember()>
    Public Property MinimumPrice As Decimal

    <DataMember()>
    Public Property MaximumPrice As Decimal

    <DataMember()>
    Public Property MeanPrice As Decimal

    <DataMember()>
    Public Property StandardDeviation As Decimal

    <DataMember()>
    Public Property MedianPrice As Decimal?

    <DataMember()>
    Public Property MedianAbsoluteDeviation As Decimal?
#End Region

    Public Shared Function GetNteStats(UpcID As Integer, PeerGroupID As Integer, EffectiveDate As Date) As NTEStats
        ' Looks up statistics by UPC, peer group and date, although the class itself is keyed by
        ' subcategory, peer group and pricing tier.
        Return DataServicesFactory.GetFoodDataService.GetNteStats(UpcID, PeerGroupID, EffectiveDate)
    End Function

End Class

<DataContract()>
Public Class LoadedMedicaid835Files
    Inherits ModelBase

    <DataMember()>
    Public Property FileName As String

    <DataMember()>
    Public Property LoadedDate As Date

    <DataMember()>
    Public Property LoadSuccessful As Boolean

End Class

<DataContract()>
Public Class MedicaidBillingDetailToTransaction
    Inherits ModelBase

    <DataMember()>
    Public Property MedicaidBillingDetailID As Integer

    ''' <summary>
    ''' Both links are nullable, so a row can point at a CAP order, an EBT redemption detail, or
    ''' neither.
    ''' </summary>
    <DataMember()>
    Public Property CAPOrderID As Integer?

    <DataMember()>
    Public Property EBTRedemptionTransactionDetailID As Integer?

    'Support multiple MedicaidBillingDetailIDs for Cln_835s (due to Update Claim process)
    <DataMember()>
    Public Property MedicaidBillingDetailIDs As List(Of Integer)

End Class


Public Class RebateConfiguration
    Inherits ModelBase

#Region "Constructor"

#End Region

#Region "Properties"

    <DataMember()>
    Public Property IsEBT As Boolean 'we are currently support rebate process for non-EBT rebates (set when save the type) 

    <DataMember()>
    Public Property FormulaSupplierID As Integer

    <DataMember()>
    Public Property ReportID As Integer

    <DataMember()>
    Public Property ctRebateDataFileID As Integer

    <DataMember()>
    Public Property IsActive As Boolean

#End Region

    Public Shared Function GetRebateReportForSupplier(SupplierID As Integer, IsEBT As Boolean) As Integer
        ' Returns the report ID straight from the finance data service; this method adds no checks
        ' of its own.
        Return DataServicesFactory.GetFinanceDataService.GetRebateReportForSupplier(SupplierID, IsEBT)
    End Function

End Class

<DataContract()>
Public Class ACHPaymentRequestToScannedDocument
    Inherits ScannedDocument

    Public Sub New()
        MyBase.New()
    End Sub

#Region "Properties"

    <DataMember()>
    Public Property ACHPaymentRequestID As Integer

    <DataMember()>
    Public Property ScannedDocumentID As Integer

    <DataMember()>
    Public Property Dummy As Boolean

    ''' <summary>
    ''' Has no DataMember attribute, so the linked payment request is not serialized with this
    ''' object; only ACHPaymentRequestID travels.
    ''' </summary>
    Public Property ACHPaymentRequest As EBTACHPaymentRequest
#End Region

End Class
