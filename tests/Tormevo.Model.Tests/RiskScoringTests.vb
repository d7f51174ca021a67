''' <summary>
''' Vendor high-risk scoring in memory (src/VendorHighRiskAnalyzer*.vb): an indicator scores
''' the vendors from the food instruments or summaries handed in and weighs those that reach its
''' threshold.
''' </summary>
Public Class RiskScoringTests

    ''' <summary>
    ''' Builds one redeemed check for a vendor with food instrument type 1, so the tests vary only
    ''' the vendor and the paid amount.
    ''' </summary>
    Private Shared Function Check(vendorID As Integer, paid As Decimal) As FoodInstrument
        Return New FoodInstrument With {.VendorID = vendorID, .FoodInstrumentTypeID = 1, .PaidAmount = paid}
    End Function

    ''' <summary>
    ''' Makes the vendor list the analyzers score in place, one entry per ID in the order given; the
    ''' asserts read the results back in that order.
    ''' </summary>
    Private Shared Function Vendors(ParamArray ids As Integer()) As List(Of VendorToVendorRiskAnalysis)
        Return ids.Select(Function(id) New VendorToVendorRiskAnalysis With {.VendorID = id, .Name = "Vendor " & id}).ToList()
    End Function

    ''' <summary>
    ''' Every field not passed stays Nothing, so each test sets only the summary values its
    ''' indicator reads.
    ''' </summary>
    Private Shared Function Row(vendorID As Integer, Optional part As Double? = Nothing, Optional partAverage As Double? = Nothing, Optional partStDevP As Double? = Nothing, Optional weight As Double? = Nothing, Optional year As Double? = Nothing) As VendorHighRiskAnalyzer.FoodInstrumentSummary
        Return New VendorHighRiskAnalyzer.FoodInstrumentSummary With {.VendorID = vendorID, .Part = part, .PartAverage = partAverage, .PartStDevP = partStDevP, .Weight = weight, .Year = year}
    End Function

    <Fact>
    Public Sub HighPercentAtSamePriceFlagsTheVendorOverTheThreshold()
        Dim list = Vendors(1, 2, 3)
        ' Vendor 1 has 3 of 4 checks in one quarter-dollar band (12.25 to 12.50); vendor 2 has
        ' every check in a band of its own; vendor 3 redeemed nothing.
        Dim checks = {Check(1, 12.3D), Check(1, 12.4D), Check(1, 12.5D), Check(1, 15D),
                      Check(2, 10D), Check(2, 11D), Check(2, 12D), Check(2, 13D)}

        ' Threshold 50, weight 3: vendor 1 scores 3 of 4 checks = 75, vendor 2 scores 1 of 4 = 25,
        ' and vendor 3 has no checks and scores 0.
        Dim result = VendorHighRiskAnalyzer.CalculateHighPercentAtSamePriceScore(list, 50D, 3D, checks.AsQueryable())

        ' The method hands back the list it was given, with the scores written into its entries.
        Assert.Same(list, result)
        Assert.Equal({75D, 25D, 0D}, list.Select(Function(v) v.HighPercentAtSamePriceScore.Value))
        Assert.Equal({True, False, False}, list.Select(Function(v) v.IsHighRisk))
        Assert.Equal({3D, 0D, 0D}, list.Select(Function(v) v.TotalHighRiskAssessment))
        ' A vendor that reaches the threshold records the indicator's name as its exception
        ' details.
        Assert.Equal("HighPercentAtSamePriceScore", list(0).ExceptionDetails)
    End Sub

    <Fact>
    Public Sub LowVarianceInPriceScoresTheWeightedRelativeDeviationAndWeighsThoseAtOrBelowTheThreshold()
        Dim list = Vendors(11, 12)
        ' vendor 11: (0.5/1 × 1 + 0.2/2 × 3) / 4 = 0.2; vendor 12: 0.1/1 = 0.1
        Dim rows = {Row(11, partAverage:=1, partStDevP:=0.5, weight:=1), Row(11, partAverage:=2, partStDevP:=0.2, weight:=3), Row(12, partAverage:=1, partStDevP:=0.1, weight:=1)}
        ' Vendor 11 scores 20, above the threshold of 15, so it gets no weight; vendor 12 scores
        ' 10, at or below 15, so it gets the weight of 4.
        VendorHighRiskAnalyzer.CalculateLowVarianceInPriceScore(list, 15D, 4D, rows)
        Assert.Equal({20D, 10D}, list.Select(Function(v) v.LowVarianceInPriceScore.Value))
        Assert.Equal({0D, 4D}, list.Select(Function(v) v.TotalHighRiskAssessment))
    End Sub

    <Fact>
    Public Sub PricesCloseToTheMaximumAreWeighedAtOrBelowTheThreshold()
        ' Vendor 13 at 5 % is at or below 10 and gets weight 3; vendor 14 at 30 % gets nothing;
        ' vendor 15, with no distance, scores 0 and is not flagged.
        Dim list = Vendors(13, 14, 15)
        ' average distance below the maximum price: 5 %, 30 %, and none (paid at the maximum, skipped)
        VendorHighRiskAnalyzer.CalculateLowVarianceComparedToMaxPriceScore(list, 10D, 3D, {Row(13, part:=0.05), Row(14, part:=0.3), Row(15, part:=0)})
        Assert.Equal({5D, 30D, 0D}, list.Select(Function(v) v.LowVarianceComparedToMaximumScore.Value))
        Assert.Equal({3D, 0D, 0D}, list.Select(Function(v) v.TotalHighRiskAssessment))
        Assert.Equal({True, False, False}, list.Select(Function(v) v.IsHighRisk))
    End Sub

    <Fact>
    Public Sub AnInappropriateVolumeChangeAddsTheWeightOnlyAboveTheThreshold()
        Dim list = Vendors(21, 22)
        ' Quarter 2091.0 to 2091.25: vendor 21 goes from 200 to 250 (0.25), vendor 22 from 200 to 210 (0.05).
        Dim quarters = {Row(21, part:=200), Row(21, part:=250), Row(22, part:=200), Row(22, part:=210)}
        ' Even indexes get quarter 2091 and odd ones 2091.25, so each vendor's first row is the
        ' earlier quarter.
        For i = 0 To 3
            quarters(i).YearQuarter = 2091 + 0.25 * (i Mod 2)
        Next
        ' (250 − 200) / 200 = 25 % is above 20 and adds weight 5; (210 − 200) / 200 = 5 % adds
        ' nothing.
        VendorHighRiskAnalyzer.CalculateInappropriateVolumeChangeScore(list, 20D, 5D, quarters)
        Assert.Equal({25D, 5D}, list.Select(Function(v) v.InappropiateVolumeChangeScore.Value))
        Assert.Equal({5D, 0D}, list.Select(Function(v) v.TotalHighRiskAssessment))
    End Sub

    <Fact>
    Public Sub AHighShareOfTheCountyAddsTheWeightToTheScore()
        Dim list = Vendors(24, 25, 26)
        ' A score already on the vendor is added to rather than replaced: 3 + 2 = 5.
        list(0).Score = 3D
        ' county 1: 30, 60 and 10 of 100
        Dim sales = {Row(24, part:=30), Row(25, part:=60), Row(26, part:=10)}
        For Each r In sales
            r.CountyID = 1
        Next
        ' Shares of the county's 100 are 30, 60 and 10 percent; the two above 20 get weight 2, and
        ' vendor 26 keeps a Score of Nothing.
        VendorHighRiskAnalyzer.CalculateHighPercentOfGeographicAreasWICBusinessScore(list, 20D, 2D, sales)
        Assert.Equal({30D, 60D, 10D}, list.Select(Function(v) v.HighPercentOfGeographicAreaWICBusinessScore.Value))
        Assert.Equal({5D, 2D, Nothing}, list.Select(Function(v) v.Score))
    End Sub

    <Fact>
    Public Sub WicToTotalSalesPoolsTheYearsAndTakesProjectedSalesWhereActualAreMissing()
        Dim list = Vendors(31, 32)
        Dim sales = {Row(31, part:=30, weight:=1, year:=2090), Row(31, part:=20, weight:=1, year:=2091), Row(32, part:=4, weight:=1, year:=2091)}
        Dim ops = {New VendorOperation With {.VendorID = 31, .SalesYear = "2090", .ActualTotalSales = 100D},
                   New VendorOperation With {.VendorID = 31, .SalesYear = "2091", .ProjectedTotalSales = 400D},
                   New VendorOperation With {.VendorID = 32, .SalesYear = "2091", .ActualTotalSales = 100D}}
        ' Vendor 31 pools both years: (30 + 20) / (100 actual + 400 projected) = 10 %, above 5, so
        ' it is flagged and weighed 1. Vendor 32 has 4 / 100 = 4 %.
        VendorHighRiskAnalyzer.CalculateHighWICToTotalSalesRatioScore(list, 5D, 1D, sales, ops)
        Assert.Equal({10D, 4D}, list.Select(Function(v) v.HighWICToTotalSalesRatioScore.Value))
        Assert.Equal({True, False}, list.Select(Function(v) v.HighWICToTotalSalesRatioScoreFlag))
        Assert.Equal({1D, 0D}, list.Select(Function(v) v.TotalHighRiskAssessment))
    End Sub

    <Fact>
    Public Sub APeerGroupShareOverTheThresholdAddsTheWeight()
        Dim list = Vendors(35, 36)
        ' peer group 1 averages 10, 20 and 30: 2 of 3 lie above vendor 35, 1 of 3 above vendor 36
        Dim summary = {Row(35, partAverage:=10, weight:=1), Row(36, partAverage:=20, weight:=1), Row(37, partAverage:=30, weight:=1)}
        For Each r In summary
            r.PeerGroupID = 1
        Next
        ' Vendor 37 is not in the list, but its row still counts in peer group 1. Shares are
        ' rounded to two places: 2/3 gives 66.67, which is over 50 and adds 4.
        VendorHighRiskAnalyzer.CalculateHighAverageInPeerGroupScore(list, 50D, 4D, summary)
        Assert.Equal({66.67D, 33.33D}, list.Select(Function(v) v.HighAveragePriceInPeerGroupScore.Value))
        Assert.Equal({4D, 0D}, list.Select(Function(v) v.TotalHighRiskAssessment))
    End Sub

    <Fact>
    Public Sub HighShelfPricesAtTheThresholdAreFlaggedAndWeighed()
        Dim list = Vendors(38, 39)
        ' 0.25 becomes a score of 25; a score equal to the threshold of 25 is enough for the flag
        ' and the weight of 3.
        VendorHighRiskAnalyzer.CalculateHighShelfPricesInPeerGroupsScore(list, 25D, 3D, {Row(38, part:=0.25), Row(39, part:=0.1)})
        Assert.Equal({25D, 10D}, list.Select(Function(v) v.HighShelfPricesInPeerGroupScore.Value))
        Assert.Equal({True, False}, list.Select(Function(v) v.HighShelfPricesInPeerGroups))
        Assert.Equal({3D, 0D}, list.Select(Function(v) v.TotalHighRiskAssessment))
    End Sub

    <Fact>
    Public Sub ComplaintsScoreTheirCountAndAreWeightedFromTheThreshold()
        Dim list = Vendors(41, 42, 43)
        ' Vendor 41's 4 complaints reach the threshold of 3 and score 8, twice its count at weight
        ' 2. Vendor 42's 2 stay below it and score the count itself. Vendor 43 has no row and
        ' scores 0.
        VendorHighRiskAnalyzer.CalculateMultipleParticipantComplaintsScore(list, 3D, 2D, {Row(41, part:=4), Row(42, part:=2)})
        Assert.Equal({8D, 2D, 0D}, list.Select(Function(v) v.MultipleParticipantComplaintsScore.Value))
    End Sub

    ' a vendor without consecutive checks scores 0, and a vendor in two peer groups has its
    ' consecutive checks counted once
    <Fact>
    Public Sub ConsecutiveChecksScoreTheirShareOfTheVendorsChecks()
        Dim list = Vendors(46, 47)
        ' vendor 46: 5 consecutive checks of 10 + 10 checks in two peer groups
        Dim summary = {Row(46, weight:=10), Row(46, weight:=10), Row(47, weight:=10)}
        ' Puts vendor 46's second row in another peer group; its one consecutive row is still
        ' counted once against 10 + 10 checks.
        summary(1).PeerGroupID = 2
        VendorHighRiskAnalyzer.CalculateConsecutiveCheckNumbersScore(list, 20D, 2D, summary, {Row(46, weight:=5)})
        Assert.Equal({25D, 0D}, list.Select(Function(v) v.ConsecutiveCheckNumbersScore.Value))
        ' 5 of 20 checks = 25 %, which reaches 20; the amount is score times weight, 25 × 2 = 50.
        Assert.Equal(50D, list(0).ConsecutiveCheckNumbersAmount)
    End Sub

    <Fact>
    Public Sub ConsecutiveChecksScoreDoesNotShrinkWithTheNumberOfVendors()
        Dim list = Vendors(48, 49)
        ' vendor 48: 5 consecutive checks of 10, vendor 49: 2 of 10
        VendorHighRiskAnalyzer.CalculateConsecutiveCheckNumbersScore(list, 40D, 2D, {Row(48, weight:=10), Row(49, weight:=10)}, {Row(48, weight:=5), Row(49, weight:=2)})
        ' Each score uses only that vendor's own check count: 5/10 = 50 and 2/10 = 20. The amount
        ' is 50 × 2 = 100.
        Assert.Equal({50D, 20D}, list.Select(Function(v) v.ConsecutiveCheckNumbersScore.Value))
        Assert.Equal(100D, list(0).ConsecutiveCheckNumbersAmount)
    End Sub

    <Fact>
    Public Sub CheckErrorsAndRecordedInvestigationsAddTheWeightFromTheThreshold()
        Dim list = Vendors(44, 45)
        ' check errors: vendor 44 has 3 of 10 checks in error (30 %), vendor 45 1 of 10 (10 %)
        VendorHighRiskAnalyzer.CalculateExcessiveNumberOfCheckErrorsScore(list, 20D, 2D, {Row(44, weight:=10), Row(45, weight:=10)}, {Row(44, weight:=3), Row(45, weight:=1)})
        ' 3/10 = 30 % is above 20 and adds weight 2; 1/10 = 10 % adds nothing.
        Assert.Equal({30D, 10D}, list.Select(Function(v) v.ExcessiveNumberOfCheckErrorsScore.Value))
        Assert.Equal({2D, 0D}, list.Select(Function(v) v.TotalHighRiskAssessment))
        ' investigations: 1 for vendor 44, 3 for vendor 45, threshold 2
        VendorHighRiskAnalyzer.CalculateRecordedInvestigationsScore(list, 2D, 5D, {Row(44, weight:=1), Row(45, weight:=3)})
        Assert.Equal({1D, 3D}, list.Select(Function(v) v.RecordedInvestigationsScore.Value))
        Assert.Equal({2D, 5D}, list.Select(Function(v) v.TotalHighRiskAssessment))
    End Sub

    <Fact>
    Public Sub ARandomlySelectedVendorIsFlaggedOnlyWhenTheIndicatorCarriesWeight()
        Dim list = Vendors(51, 52)
        ' A selected vendor scores 100; vendor 52 has no row and scores 0.
        VendorHighRiskAnalyzer.CalculateRandomlySelectedScore(list, 100D, 1D, {Row(51, part:=1)})
        Assert.Equal({100D, 0D}, list.Select(Function(v) v.RandomlySelectedScore.Value))
        Assert.Equal({True, False}, list.Select(Function(v) v.IsHighRisk))
        Dim unweighted = Vendors(53)
        ' With weight 0 the same score of 100 leaves the vendor unflagged.
        VendorHighRiskAnalyzer.CalculateRandomlySelectedScore(unweighted, 100D, 0D, {Row(53, part:=1)})
        Assert.False(unweighted(0).IsHighRisk)
    End Sub

End Class
