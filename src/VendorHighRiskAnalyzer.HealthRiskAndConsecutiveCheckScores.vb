Imports Tormevo.Model.Common.Constants
Imports Tormevo.Framework.Common.Constants
Imports Tormevo.Framework.Logging
Imports Tormevo.Model.Common
Imports Tormevo.Model.Common.Serialization
Imports Tormevo.Model.Enums
Imports Tormevo.Model.Filters
Imports Tormevo.Model.Risk.HighRisk
Imports System.Data.Entity
Imports System.Data.Entity.SqlServer
Imports iText.Kernel.Pdf
Imports iText.Forms
Imports iText.Kernel.Pdf.Canvas
Imports iText.Kernel.Pdf.Xobject
Imports Tormevo.Model.FDP
Imports Tormevo.Framework.Common.Utils
Imports Tormevo.Framework.Framework.Settings
Imports iText.Layout
Imports System.Runtime.CompilerServices

Partial Public NotInheritable Class VendorHighRiskAnalyzer

#Region "High Risk Calculations"

#Region "health risk"
    ''' <summary>
    ''' Scores are written onto the given vendor objects in place, and the same list is
    ''' returned. A vendor missing from the computed scores keeps zero and gets no amount.
    ''' </summary>
    Public Shared Function CalculateHighHealthRiskRedemptionScore(Vendors As List(Of VendorToVendorRiskAnalysis), Threshold As Decimal?, Weight As Decimal?,
                                       FoodInstruments As IQueryable(Of FoodInstrument),
                                       HighHealthRiskFoodInstruments As IEnumerable(Of FoodInstrumentSummary)
                                       ) As List(Of VendorToVendorRiskAnalysis)
        ' A null or empty list is returned as given, so callers may receive Nothing back.
        If Vendors Is Nothing OrElse Vendors.Count = 0 Then
            Return Vendors
        End If

        'Initialize the high health risk redemption score field on all vendors to zero.
        Vendors.ForEach(Sub(m) m.HighHealthRiskRedemptionScore = Zero)

        'Calculate the high health risk redemption score, using the food instruments and the high health risk food instruments.
        Dim HighHealthRiskRedemptionScores As IDictionary(Of Integer?, Double?) = CalculateHighHealthRiskRedemptionScore(FoodInstruments, HighHealthRiskFoodInstruments)

        'Bind the original vendors and the high health risk redemption scores.
        Dim VendorScores = (
            From v In Vendors
            Join s In HighHealthRiskRedemptionScores On v.VendorID Equals s.Key
            Select Vendor = v, s.Value
            ).ToList()

        'Update the high health risk redemption score field on the vendors.
        VendorScores.ForEach(Sub(m)
                                 ' The computed value is a fraction. For example, 0.275 is
                                 ' stored as a score of about 27.5.
                                 m.Vendor.HighHealthRiskRedemptionScore = SafeRound(100D * m.Value)
                             End Sub)

        'For those vendors whose high health risk redemption score is at or above the threshold, calculate the amounts. 
        Dim VendorsHighRiskAmount = (
            From a In VendorScores
            Where a.Value >= (Threshold / 100)
            ).ToList()
        ' Threshold is a percentage and is compared against the unscaled fraction, so a
        ' threshold of 25 selects values of 0.25 or more. A null threshold or a null score
        ' selects no vendor.
        VendorsHighRiskAmount.ForEach(Sub(m)
                                          CalculateHighHealthRiskRedemptionAmount(m.Value, m.Vendor.ExceptionDetails, "Redemptions", m.Vendor.HealthAmount,
                                                                                   m.Vendor.RedemptionCount, Weight)
                                      End Sub)

        'Return the vendors with the high health risk redemption score and amount updated.
        Return Vendors

    End Function
#End Region

#Region "consecutive check numbers"
    ''' <summary>
    ''' Like the health risk score, every vendor starts at zero. A vendor with no computed
    ''' score therefore shows zero and is not in the joined set, so no amount is calculated for
    ''' it.
    ''' </summary>
    Public Shared Function CalculateConsecutiveCheckNumbersScore(Vendors As List(Of VendorToVendorRiskAnalysis), Threshold As Decimal?, Weight As Decimal?,
                                       VendorSummary As IEnumerable(Of FoodInstrumentSummary),
                                       ConsecutiveChecksFoodInstruments As IEnumerable(Of FoodInstrumentSummary)
                                       ) As List(Of VendorToVendorRiskAnalysis)
        If Vendors Is Nothing OrElse Vendors.Count = 0 Then
            Return Vendors
        End If

        'Initialize the consecutive check numbers score field on all vendors to zero.
        Vendors.ForEach(Sub(m) m.ConsecutiveCheckNumbersScore = Zero)

        'Calculate the consecutive check numbers score, using the vendor consecutive check numbers summary and the consecutive check numbers food instruments.
        Dim ConsecutiveCheckNumbersScores As IDictionary(Of Integer?, Double?) =
            CalculateConsecutiveCheckNumbersScore(VendorSummary, ConsecutiveChecksFoodInstruments)

        'Bind the original vendors and the consecutive check numbers scores.
        Dim VendorScores = (
            From v In Vendors
            Join s In ConsecutiveCheckNumbersScores On v.VendorID Equals s.Key
            Select Vendor = v, s.Value
            ).ToList()

        'Update the consecutive check numbers score field on the vendors.
        VendorScores.ForEach(Sub(m)
                                 ' The value is scaled the same way as the health risk score,
                                 ' e.g. 0.4 becomes 40, and the threshold below is divided by
                                 ' 100 to match.
                                 m.Vendor.ConsecutiveCheckNumbersScore = SafeRound(100D * m.Value)
                             End Sub)

        'For those vendors whose consecutive check numbers score is at or above the threshold, calculate the amounts. 
        Dim VendorsHighRiskAmount = (
            From a In VendorScores
            Where a.Value >= (Threshold / 100)
            ).ToList()
        VendorsHighRiskAmount.ForEach(Sub(m)
                                          ' Only vendors whose score reached the threshold get
                                          ' an amount. The others keep whatever amount they
                                          ' already had.
                                          CalculateConsecutiveCheckNumbersAmount(m.Value, m.Vendor.ExceptionDetails, "Redemptions", m.Vendor.ConsecutiveCheckNumbersAmount,
                                                                                   m.Vendor.RedemptionCount, Weight)
                                      End Sub)

        'Return the vendors with the consecutive check numbers score and amount updated.
        Return Vendors

    End Function
#End Region

#End Region

End Class
