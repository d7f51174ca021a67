' Scores vendors on values that an overload computes from food instrument and vendor operation
' sales, keyed by vendor ID. Every vendor's score is reset, matched vendors get the value scaled
' by 100, and those over the threshold are flagged and weighted.
Option Infer On

Imports System.Data.Entity
Imports Tormevo.Framework
Imports Tormevo.Common.WebServices
Imports Tormevo.Logging


Partial Public NotInheritable Class VendorHighRiskAnalyzer

    Public Shared Function CalculateHighWICToSnapRatioScore(ByVal Vendors As List(Of VendorToVendorRiskAnalysis), _
                                                           ByVal Threshold As Decimal?, _
                                                           ByVal Weight As Decimal?, _
                                                           ByVal FoodInstrumentSales As IEnumerable(Of VendorHighRiskAnalyzer.FoodInstrumentSummary), _
                                                           ByVal VendorOperationSales As IEnumerable(Of VendorOperation)) As List(Of VendorToVendorRiskAnalysis)

        ' A null or empty list is handed back as is, so the caller may get Nothing.
        If Vendors Is Nothing OrElse Vendors.Count = 0 Then
            Return Vendors
        End If

        ' Resetting first means vendors with no entry end with zero rather than a stale score.
        Vendors.ForEach(Sub(x)
                            x.HighWICToSNAPRatioScore = 0
                        End Sub)

        Dim vendorsToWICRatio = CalculateHighWICToSnapRatioScore(FoodInstrumentSales, VendorOperationSales)

        ' Inner join, so vendors without an entry skip scoring and flagging.
        Dim results = (From v In Vendors
                       Join d In vendorsToWICRatio On v.VendorID Equals d.Key
                       Select New With {.Vendor = v,
                                        .Value = d.Value}).ToList()


        results.ForEach(Sub(x)
                            ' For example, a value of 0.375 gives SafeRound(37.5).
                            x.Vendor.HighWICToSNAPRatioScore = SafeRound(100D * x.Value)
                        End Sub)

        'Flag vendors whose ratio is higher than threshold
        Dim ratioHitsThreshold = (From x In results
                                        Where HighRiskScoreGreaterThanThreshold(x.Value, Threshold)
                                        ).ToList()

        ratioHitsThreshold.ForEach(Sub(x)
                                       x.Vendor.WIC_Flag = True
                                       ' HighRiskScore is overwritten, not added to; unflagged
                                       ' vendors keep their existing flag and score.
                                       x.Vendor.HighRiskScore = HighRiskScoreGreaterThanThresholdValue(x.Value, Weight)
                                   End Sub)

        ' The input list itself is returned, changed in place.
        Return Vendors

    End Function


End Class
