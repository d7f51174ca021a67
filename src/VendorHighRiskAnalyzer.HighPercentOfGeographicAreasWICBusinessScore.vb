Partial Public NotInheritable Class VendorHighRiskAnalyzer

    Public Overloads Shared Function CalculateHighPercentOfGeographicAreasWICBusinessScore(ByVal Vendors As List(Of VendorToVendorRiskAnalysis), ByVal Threshold As Decimal?, ByVal Weight As Decimal?, ByVal FoodInstrumentGeographicSales As IEnumerable(Of FoodInstrumentSummary)) As List(Of VendorToVendorRiskAnalysis)
        '' Compute percentage of WIC business by geographic area

        '' If the input vendor list is empty, there is nothing left to do.
        If Vendors Is Nothing OrElse Vendors.Count <= 0 Then
            Return Vendors
        End If

        ' Reset every score first, so vendors with no sales entry end with 0 rather than an
        ' earlier value.
        Vendors.ForEach(Sub(v) v.HighPercentOfGeographicAreaWICBusinessScore = 0)

        Dim vendorSales = CalculateHighPercentOfGeographicAreasWICBusinessScore(FoodInstrumentGeographicSales)

        Dim vendorPercents = (From v In Vendors
                              Join vs In vendorSales On v.VendorID Equals vs.Key
                              Select New With {.Vendor = v, .Value = vs.Value}) _
            .ToList()

        ' Stores a percentage, so a share of 0.125 becomes 12.5 before rounding.
        vendorPercents.ForEach(Sub(m) m.Vendor.HighPercentOfGeographicAreaWICBusinessScore = SafeRound(100D * m.Value))

        ' Threshold is compared with the share as a percentage; a null threshold lets any
        ' positive share qualify.
        Dim vendorsAboveThreshold = (From m In vendorPercents
                                     Where 100D * m.Value > Threshold.GetValueOrDefault(0D)
                                     Select m) _
            .ToList()

        ' Score is increased by the weight, not replaced.
        vendorsAboveThreshold.ForEach(Sub(m) m.Vendor.Score = m.Vendor.Score.GetValueOrDefault(0D) + Weight.GetValueOrDefault(0D))

        Return Vendors

    End Function

End Class
