Partial Public NotInheritable Class VendorHighRiskAnalyzer

    ''' <summary>
    ''' Calculates the VendorID to HighAveragePriceComparedToMARScore mapping.
    ''' </summary>
    ''' <param name="FoodInstrumentVendorSummary">A collection of FoodInstrumentSummary objects for the Vendors that will be analyzed.</param>
    ''' <param name="FoodInstrumentMARSummary">A collection of the CreateFoodInstrumentMARSummary objects for all Vendors redeemed for a certian period of time. 
    ''' This collection would be the result of CreateFoodInstrumentMARSummary(Nothing, RedemptionStartDate, RedemptionEndDate)</param>
    ''' <returns>A collection that has the VendorID as the Key and the HighAveragePriceComparedToMARScore as the Value.</returns>
    Private Shared Function CalculateHighAverageComparedToMARScore _
        (ByVal FoodInstrumentVendorSummary As IEnumerable(Of FoodInstrumentSummary), _
         ByVal FoodInstrumentMARSummary As IEnumerable(Of FoodInstrumentSummary)) _
        As IDictionary(Of Integer?, Double?)

        ' Only vendor rows with Weight above 0 that also have a row in the MAR summary with the
        ' same VendorID take part, so other vendors get no entry here. Part is the largest MAR
        ' Weight in the group and Total is the sum of the vendor Weights.
        Dim grpquery = From v In FoodInstrumentVendorSummary
                       Join mar In FoodInstrumentMARSummary
                           On v.VendorID Equals mar.VendorID
                       Where v.Weight > 0
                       Group By v.VendorID
                       Into g = Group
                       Select VendorID,
                              Part = g.Max(Function(m) m.mar.Weight),
                              Total = g.Sum(Function(m) m.v.Weight)

        ' Groups whose Total is 0 are dropped so the division cannot fail, and a null Part counts
        ' as 0. For example, Part 30 and Total 120 give 0.25.
        Return grpquery.Where(Function(m) m.Total <> 0).ToDictionary(Function(m) m.VendorID, Function(m) m.Part.GetValueOrDefault / m.Total)
    End Function

    ''' <summary>
    ''' Calculates and updates the HighAveragePriceComparedToMARScore for the given collection of VendorToVendorRiskAnalysis.
    ''' </summary>
    ''' <param name="Vendors">The collection of VendorToVendorRiskAnalysis objects.</param>
    ''' <param name="Threshold">Applies this threshold when recalculating the HighAveragePriceComparedToMARScore.</param>
    ''' <param name="Weight">The HighAveragePriceComparedToMARScore weight value between 0% to 100% as an integer.</param>
    ''' <param name="FoodInstrumentVendorSummary">A collection of FoodInstrumentSummary objects for the Vendors that will be analyzed.</param>
    ''' <param name="FoodInstrumentMARSummary">A collection of the CreateFoodInstrumentMARSummary objects for all Vendors redeemed for a certian period of time. 
    ''' This collection would be the result of CreateFoodInstrumentMARSummary(Nothing, RedemptionStartDate, RedemptionEndDate)</param>
    ''' <returns>A collection of the input Vendors with the HighAveragePriceComparedToMARScore calculated.</returns>
    Public Shared Function CalculateHighAverageComparedToMARScore _
        (ByVal Vendors As List(Of VendorToVendorRiskAnalysis), _
         ByVal Threshold As Decimal?, _
         ByVal Weight As Decimal?, _
         ByVal FoodInstrumentVendorSummary As IEnumerable(Of FoodInstrumentSummary), _
         ByVal FoodInstrumentMARSummary As IEnumerable(Of FoodInstrumentSummary)) _
        As List(Of VendorToVendorRiskAnalysis)

        If Vendors IsNot Nothing AndAlso Vendors.Count > 0 Then
            ' Every vendor is reset first, so one with no computed score ends at 0 instead of
            ' keeping a value from an earlier run.
            Vendors.ForEach(Sub(m) m.HighAveragePriceComparedToMARScore = Zero)
            Dim averagePriceScores = CalculateHighAverageComparedToMARScore(FoodInstrumentVendorSummary, FoodInstrumentMARSummary)
            ' Vendors whose VendorID has no key in the score map are left out here and keep the 0
            ' set above.
            Dim vendorInfo = (From v In Vendors
                    Join d In averagePriceScores
                        On v.VendorID Equals d.Key
                    Select Vendor = v, d.Value).ToList

            ' The stored score is a percentage: a ratio of 0.25 becomes SafeRound(25).
            vendorInfo.ForEach(Sub(m) m.Vendor.HighAveragePriceComparedToMARScore = SafeRound(100D * m.Value))

            ' The threshold is compared with the ratio as a percentage (25). A
            ' Nothing threshold or value makes the comparison Nothing, so that vendor is not
            ' selected.
            Dim PricesOlderThanXDaysVendors = (From p In vendorInfo
                                         Where 100D * p.Value >= Threshold
                                         Select p).ToList
            PricesOlderThanXDaysVendors.ForEach(Sub(m) RecalculatePercents(m.Vendor, m.Value, Threshold, Weight))
        End If
        ' The same list instance is returned with its items updated in place. Nothing or an empty
        ' list comes back unchanged.
        Return Vendors
    End Function

    ''' <summary>
    ''' Calculates and updates the RedeemedPriceHigherThanListPriceScore for the given collection of VendorToVendorRiskAnalysis.
    ''' </summary>
    ''' <param name="Vendors">The collection of VendorToVendorRiskAnalysis objects.</param>
    ''' <param name="Threshold">Applies this threshold when recalculating the RedeemedPriceHigherThanListPriceScore.</param>
    ''' <param name="Weight">The RedeemedPriceHigherThanListPriceScore weight value between 0% to 100% as an integer.</param>
    ''' <param name="FoodInstrumentVendorSummary">A collection of FoodInstrumentSummary objects for the Vendors that will be analyzed.</param>
    ''' <param name="FoodInstrumentMARSummary">A collection of the CreateFoodInstrumentMARSummary objects for all Vendors redeemed for a certian period of time. 
    ''' This collection would be the result of CreateFoodInstrumentMARSummary(Nothing, RedemptionStartDate, RedemptionEndDate)</param>
    ''' <returns>A collection of the input Vendors with the RedeemedPriceHigherThanListPriceScore calculated.</returns>
    Public Shared Function CalculateRedeemedPriceHigherThanListPriceScore _
        (ByVal Vendors As List(Of VendorToVendorRiskAnalysis), _
         ByVal Threshold As Decimal?, _
         ByVal Weight As Decimal?, _
         ByVal FoodInstrumentVendorSummary As IEnumerable(Of FoodInstrumentSummary), _
         ByVal FoodInstrumentMARSummary As IEnumerable(Of FoodInstrumentSummary)) _
        As List(Of VendorToVendorRiskAnalysis)

        If Vendors IsNot Nothing AndAlso Vendors.Count > 0 Then
            ' The same reset-then-join steps as above, so vendors without a score end at 0.
            Vendors.ForEach(Sub(m) m.RedeemedPriceHigherThanListPriceScore = Zero)
            Dim averagePriceScores = CalculateRedeemedPriceHigherThanListPriceScore(FoodInstrumentVendorSummary, FoodInstrumentMARSummary)
            Dim vendorInfo = (From v In Vendors
                    Join d In averagePriceScores
                        On v.VendorID Equals d.Key
                    Select Vendor = v, d.Value).ToList

            vendorInfo.ForEach(Sub(m) m.Vendor.RedeemedPriceHigherThanListPriceScore = SafeRound(100D * m.Value))

            ' The threshold is compared with the ratio as a percentage, and a Nothing threshold
            ' selects no vendor.
            Dim PricesOlderThanXDaysVendors = (From p In vendorInfo
                                         Where 100D * p.Value >= Threshold
                                         Select p).ToList
            PricesOlderThanXDaysVendors.ForEach(Sub(m) RecalculatePercents(m.Vendor, m.Value, Threshold, Weight))
        End If
        Return Vendors
    End Function

End Class
