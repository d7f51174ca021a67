''' <summary>
''' Vendor high-risk scoring in memory (src/VendorHighRiskAnalyzer*.vb): an indicator scores the
''' vendors from the food instruments handed in and weighs those that reach its threshold.
''' </summary>
Public Class VendorRiskTests

    Private Shared Function Check(vendorID As Integer, paid As Decimal) As FoodInstrument
        Return New FoodInstrument With {.VendorID = vendorID, .FoodInstrumentTypeID = 1, .PaidAmount = paid}
    End Function

    <Fact>
    Public Sub HighPercentAtSamePriceFlagsTheVendorOverTheThreshold()
        Dim vendors = {1, 2, 3}.Select(Function(id) New VendorToVendorRiskAnalysis With {.VendorID = id, .Name = "Vendor " & id}).ToList()
        ' Vendor 1 has 3 of 4 checks in one quarter-dollar band (12.25 to 12.50); vendor 2 has
        ' every check in a band of its own; vendor 3 redeemed nothing.
        Dim checks = {Check(1, 12.3D), Check(1, 12.4D), Check(1, 12.5D), Check(1, 15D),
                      Check(2, 10D), Check(2, 11D), Check(2, 12D), Check(2, 13D)}

        Dim result = VendorHighRiskAnalyzer.CalculateHighPercentAtSamePriceScore(vendors, 50D, 3D, checks.AsQueryable())

        Assert.Same(vendors, result)
        Assert.Equal({75D, 25D, 0D}, vendors.Select(Function(v) v.HighPercentAtSamePriceScore.Value))
        Assert.Equal({True, False, False}, vendors.Select(Function(v) v.IsHighRisk))
        Assert.Equal({3D, 0D, 0D}, vendors.Select(Function(v) v.TotalHighRiskAssessment))
        Assert.Equal("HighPercentAtSamePriceScore", vendors(0).ExceptionDetails)
    End Sub

End Class
