Imports System.Data.Entity

Imports Tormevo.Utilities.Interfaces
Imports Tormevo.Model.VendorService.DatabaseLogic
Imports Tormevo.Model.VendorService.ViewModels
Imports Tormevo.WebServices
Imports Tormevo.Core.Logging
Imports Tormevo.Utilities.Functions

Imports Tormevo.Services.Contracts.VendorService
Imports System.Data.Entity.Infrastructure
Imports Tormevo.Model.VendorService
Imports Tormevo.Utilities.Services

Partial Public NotInheritable Class VendorHighRiskAnalyzer


#Region "Fields"

#End Region

#Region "Risk Calculation Methods"

#Region "Operational Checks"

    ''' <summary>
    ''' Calculates the High WIC plus SNAP % of Total Sales risk score for the given set of vendors.
    ''' </summary>
    ''' <param name="Vendors">The set of vendors to update with their respective risk score.</param>
    ''' <param name="Threshold">The HighWICPlusSNAPToTotalSalesRatio Threshold value.</param>
    ''' <param name="Weight">The HighWICPlusSNAPToTotalSalesRatio weight to apply to the calculated raw score.</param>
    ''' <param name="FoodInstrumentSales">The set of summarized WIC / SNAP sales.</param>
    ''' <param name="VendorOperationSales">The set of store sales.</param>
    ''' <returns>The updated set of vendors.</returns>
    Public Shared Function CalculateHighWICPlusSNAPToTotalSalesRatioScore(Vendors As List(Of VendorToVendorRiskAnalysis), Threshold As Decimal?, Weight As Decimal?, FoodInstrumentSales As IEnumerable(Of FoodInstrumentSummary), VendorOperationSales As IEnumerable(Of VendorOperation)) As List(Of VendorToVendorRiskAnalysis)

        ' A null or empty vendor list skips all scoring, and the ratios are never calculated.
        If (Vendors IsNot Nothing AndAlso Vendors.Count > 0) Then
            ' Initialize all High WIC plus SNAP ratio scores to zero.
            Vendors.ForEach(Sub(Vendor) Vendor.HighWICPlusSNAPToTotalSalesRatioScore = Zero)

            ' Calculate the ratios
            Dim HighWICPlusSNAPToTotalSalesRatios As IDictionary(Of Integer?, Double?) = CalculateHighWICPlusSNAPToTotalSalesRatioScore(FoodInstrumentSales, VendorOperationSales)

            ' The score is the percentage of total sales, so 25% will be represented as 25.
            ' This is so the percentage can be compared against the threshold value which is also represented as a whole number.
            Dim ScoredVendors = (From Vendor In Vendors
                                 Join Ratio In HighWICPlusSNAPToTotalSalesRatios On Vendor.VendorID Equals Ratio.Key
                                 Select New With {Vendor, Ratio.Value}).ToList()

            ' Vendors with no matching ratio key are left out by the inner join and keep the zero
            ' set above. A ratio of 0.25 gives a base score of 25. The weighted extra added below
            ' uses the raw ratio rather than the percentage, so with a weight of 10 that vendor
            ' gets 0.25 × 10 = 2.5 more, for 27.5 in total. A null threshold, a null weight or a
            ' weight of zero or less means no vendor gets the extra amount.
            ScoredVendors.ForEach(Sub(EntityValue) EntityValue.Vendor.HighWICPlusSNAPToTotalSalesRatioScore = SafeRound(CType(100D * EntityValue.Value, Decimal?)))

            ' Only include vendors where the threshold has been exceeded.
            Dim ViolatingVendors = (From EntityValue In ScoredVendors
                                    Where (Threshold IsNot Nothing AndAlso
                                           (100 * EntityValue.Value) >= Threshold AndAlso
                                           Weight IsNot Nothing AndAlso
                                           Weight > 0)).ToList()

            ' Add the “Dimension Risk Score” for ‘High WIC + SNAP to Total Sales Ratio’ for any store that has exceeded the threshold.
            ViolatingVendors.ForEach(Sub(EntityValue) EntityValue.Vendor.HighWICPlusSNAPToTotalSalesRatioScore += (EntityValue.Value * Convert.ToDouble(Weight)))
        End If

        ' The same list instance that was passed in is returned, with its scores changed in place.
        Return Vendors
    End Function

#End Region

#End Region

End Class
