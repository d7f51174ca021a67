''' <summary>
''' Turns food instrument and EBT redemption queries into summary rows. The filter methods narrow an
''' IQueryable by a FoodAnalysisFilter and stay deferred. The RedeemedAmounts methods build on them
''' and attach a signed RedeemedAmount to each row as a FoodAnalysisTransformItem. The summary
''' methods group those rows into FoodAnalysisSummaryItem results and run the query with ToList. The
''' monthly vendor totals feed GetPeerGroupAnalysisSummaryByVendorID, which uses GetYearRange and
''' GetMonthRange to limit them to a date window. No state is kept between calls.
''' </summary>
Public NotInheritable Class FoodAnalysisSummaries

#Region " Public "

    ''' <summary>
    ''' Steps forward one year at a time from StartDate and records each year reached. It returns
    ''' Nothing when either date is missing or StartDate is after EndDate, and callers read Nothing
    ''' as "no year restriction". Example: a start in June of year Y and an end in March of Y+2
    ''' gives Y and Y+1. The next step lands in June of Y+2, which is past the end, so the loop
    ''' stops and the final check adds Y+2.
    ''' </summary>
    Public Shared Function GetYearRange(
        ByVal StartDate As Date?,
        ByVal EndDate As Date?
    ) As List(Of Integer)
        If StartDate.HasValue AndAlso EndDate.HasValue AndAlso StartDate.Value <= EndDate.Value Then
            Dim YearList As New List(Of Integer)
            Dim DateWork As Date = StartDate.Value
            Dim DateEnd As Date = EndDate.Value

            While DateWork <= DateEnd
                YearList.Add(DateWork.Year)
                ' AddYears throws once the result would pass Date.MaxValue, so the catch ends the
                ' loop with the years gathered so far.
                Try
                    DateWork = DateWork.AddYears(1)
                Catch ex As Exception
                    Exit While
                End Try

            End While

            ' Stepping keeps the start's month and day, so it can pass EndDate before reaching the
            ' end year; this adds that year.
            If Not YearList.Contains(DateEnd.Year) Then
                YearList.Add(DateEnd.Year)
            End If

            Return YearList
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Works like GetYearRange but records month numbers 1-12 with no year. Example: a start on the
    ''' 15th of November and an end on the 10th of February gives 11, 12 and 1. The next step is the
    ''' 15th of February, which is past the end, so the final check adds 2, giving [11, 12, 1, 2].
    ''' </summary>
    Public Shared Function GetMonthRange(
        ByVal StartDate As Date?,
        ByVal EndDate As Date?
    ) As List(Of Integer)
        If StartDate.HasValue AndAlso EndDate.HasValue AndAlso StartDate.Value <= EndDate.Value Then
            Dim MonthList As New List(Of Integer)
            Dim DateWork As Date = StartDate.Value
            Dim DateEnd As Date = EndDate.Value

            ' The cap of 12 entries means any span of twelve months or more yields each month
            ' number once.
            While DateWork <= DateEnd AndAlso MonthList.Count < 12
                MonthList.Add(DateWork.Month)
                Try
                    DateWork = DateWork.AddMonths(1)
                Catch ex As Exception
                    Exit While
                End Try

            End While

            If Not MonthList.Contains(DateEnd.Month) Then
                MonthList.Add(DateEnd.Month)
            End If

            Return MonthList
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Loads every subcategory on each call and keeps the IDs whose IsFruitAndVegetablesCashValue
    ''' is true; Distinct removes repeated IDs.
    ''' </summary>
    Public Shared Function GetCashValueBenefitFoodSubCategoryIDs(
    ) As List(Of Integer)
        Dim FoodSubCategories As List(Of FoodSubcategory) = FoodSubcategory.GetAllFoodSubCategories()
        Dim CashValueFoodSubCategories As List(Of Integer) =
            (From fsc As FoodSubcategory In FoodSubCategories Where fsc.IsFruitAndVegetablesCashValue()).Select(Function(f) f.ID).Distinct.ToList()
        Return CashValueFoodSubCategories

    End Function

    ''' <summary>
    ''' Takes the largest ParticipationMonthID among the closed months and looks up that month's
    ''' EndDate. It then moves the result to the last whole second of that day by adding 86400 - 1 =
    ''' 86399 seconds, so a midnight EndDate becomes 23:59:59. A null or empty input returns a Date?
    ''' with no value.
    ''' </summary>
    Public Shared Function GetEndingParticipationDate(ByVal ClosedMonths As IQueryable(Of MonthEndClose)) As Date?
        GetEndingParticipationDate = New Date?()

        If ClosedMonths IsNot Nothing AndAlso ClosedMonths.Any Then
            ' The cast makes Max bind to Enumerable.Max, so the query's rows are fetched and the
            ' maximum is found in memory.
            Dim monthID As Integer? = DirectCast(ClosedMonths, IEnumerable(Of MonthEndClose)).Max(Function(m) m.ParticipationMonthID)
            If monthID.HasValue Then
                Dim ENDDate = ParticipationMonth.GetParticipationMonth(monthID.Value).EndDate
                GetEndingParticipationDate = ENDDate.AddSeconds(Math.Floor(TimeSpan.FromDays(1).TotalSeconds) - 1)
            End If
        End If

    End Function

    ''' <summary>
    ''' Each filter list that is not Nothing adds a Where, so the conditions combine with AND. A
    ''' Nothing list applies no restriction, while an empty list matches no rows. Both paid-date
    ''' bounds are inclusive. Filter itself must not be Nothing. When Items is Nothing, an empty
    ''' queryable comes back so the caller's chain still runs.
    ''' </summary>
    Public Shared Function GetFilteredFoodInstruments(
        ByVal Items As IQueryable(Of FoodInstrument),
        ByVal Filter As FoodAnalysisFilter
    ) As IQueryable(Of FoodInstrument)
        If Items Is Nothing Then Return (New List(Of FoodInstrument)).AsQueryable

        Dim Result As IQueryable(Of FoodInstrument) = Items
        ' The lambdas capture Filter, not its values, so Filter's lists are read only when the
        ' query is enumerated.
        If Filter.ClinicIDs IsNot Nothing Then
            Result = Result.Where(Function(m) Filter.ClinicIDs.Contains(m.ClinicID.Value))
        End If
        If Filter.PeerGroupIDs IsNot Nothing Then
            Result = Result.Where(Function(m) Filter.PeerGroupIDs.Contains(m.PeerGroupID.Value))
        End If
        If Filter.VendorIDs IsNot Nothing Then
            Result = Result.Where(Function(m) Filter.VendorIDs.Contains(m.VendorID.Value))
        End If
        If Filter.FoodInstrumentTypeIDs IsNot Nothing Then
            Result = Result.Where(Function(m) Filter.FoodInstrumentTypeIDs.Contains(m.FoodInstrumentTypeID.Value))
        End If
        If Filter.PaidStartDate.HasValue Then
            Result = Result.Where(Function(m) Filter.PaidStartDate.Value <= m.PaidDate.Value)
        End If
        If Filter.PaidEndDate.HasValue Then
            Result = Result.Where(Function(m) m.PaidDate.Value <= Filter.PaidEndDate.Value)
        End If
        Return Result

    End Function

    Public Shared Function GetFoodInstrumentRedeemedAmounts(
        ByVal Items As IQueryable(Of FoodInstrument),
        ByVal Filter As FoodAnalysisFilter
    ) As IQueryable(Of FoodAnalysisTransformItem)
        Dim Result = GetFilteredFoodInstruments(Items, Filter)
        ' Food instruments carry no sign or discount, so RedeemedAmount is simply PaidAmount.
        Return (From q In Result Select New FoodAnalysisTransformItem With {.FoodInstrument = q, .RedeemedAmount = q.PaidAmount})

    End Function

    ''' <summary>
    ''' Follows the same AND-of-optional-filters pattern as GetFilteredFoodInstruments. Here the
    ''' lists are StateAgencyIDs, PeerGroupIDs and VendorIDs, and the EBT columns are compared
    ''' directly.
    ''' </summary>
    Public Shared Function GetFilteredEBTRedemptionTransactions(
        ByVal Items As IQueryable(Of EBTRedemptionTransaction),
        ByVal Filter As FoodAnalysisFilter
    ) As IQueryable(Of EBTRedemptionTransaction)
        If Items Is Nothing Then Return (New List(Of EBTRedemptionTransaction)).AsQueryable

        Dim Result As IQueryable(Of EBTRedemptionTransaction) = Items
        If Filter.StateAgencyIDs IsNot Nothing Then
            Result = Result.Where(Function(m) Filter.StateAgencyIDs.Contains(m.StateAgencyID))
        End If
        If Filter.PeerGroupIDs IsNot Nothing Then
            Result = Result.Where(Function(m) Filter.PeerGroupIDs.Contains(m.PeerGroupID))
        End If
        If Filter.VendorIDs IsNot Nothing Then
            Result = Result.Where(Function(m) Filter.VendorIDs.Contains(m.VendorID))
        End If
        If Filter.PaidStartDate.HasValue Then
            Result = Result.Where(Function(m) Filter.PaidStartDate.Value <= m.PaidDate)
        End If
        If Filter.PaidEndDate.HasValue Then
            Result = Result.Where(Function(m) m.PaidDate <= Filter.PaidEndDate.Value)
        End If
        Return Result

    End Function

    Public Shared Function GetEBTRedemptionTransactionRedeemedAmounts(
        ByVal Items As IQueryable(Of EBTRedemptionTransaction),
        ByVal Filter As FoodAnalysisFilter
    ) As IQueryable(Of FoodAnalysisTransformItem)
        Dim Result = GetFilteredEBTRedemptionTransactions(Items, Filter)
        ' Debits count as PaidAmount minus DiscountAmount and other transactions as the negation
        ' of that. Example: paid 10 and discount 2 gives 8 for a debit and -8 otherwise, so
        ' reversals subtract from the sums built later.
        Return (From q In Result Select New FoodAnalysisTransformItem With {.EBTRedemptionTransaction = q, .RedeemedAmount = If(q.IsDebit, q.PaidAmount - q.DiscountAmount, q.DiscountAmount - q.PaidAmount)})

    End Function

    ''' <summary>
    ''' Filters items that already pair a transaction with one of its detail lines, so both
    ''' EBTRedemptionTransaction and EBTRedemptionTransactionDetail must be set. It is the only
    ''' filter that also applies FoodSubCategoryIDs, matched against the detail's subcategory.
    ''' </summary>
    Public Shared Function GetFilteredEBTRedemptionTransactionDetails(
        ByVal Items As IQueryable(Of FoodAnalysisTransformItem),
        ByVal Filter As FoodAnalysisFilter
    ) As IQueryable(Of FoodAnalysisTransformItem)
        If Items Is Nothing Then Return (New List(Of FoodAnalysisTransformItem)).AsQueryable

        Dim Result As IQueryable(Of FoodAnalysisTransformItem) = Items
        If Filter.StateAgencyIDs IsNot Nothing Then
            Result = Result.Where(Function(m) Filter.StateAgencyIDs.Contains(m.EBTRedemptionTransaction.StateAgencyID))
        End If
        If Filter.PeerGroupIDs IsNot Nothing Then
            Result = Result.Where(Function(m) Filter.PeerGroupIDs.Contains(m.EBTRedemptionTransaction.PeerGroupID))
        End If
        If Filter.VendorIDs IsNot Nothing Then
            Result = Result.Where(Function(m) Filter.VendorIDs.Contains(m.EBTRedemptionTransaction.VendorID))
        End If
        If Filter.FoodSubCategoryIDs IsNot Nothing Then
            Result = Result.Where(Function(m) Filter.FoodSubCategoryIDs.Contains(m.EBTRedemptionTransactionDetail.BenefitFoodSubcategoryID))
        End If

        If Filter.PaidStartDate.HasValue Then
            Result = Result.Where(Function(m) Filter.PaidStartDate.Value <= m.EBTRedemptionTransaction.PaidDate)
        End If
        If Filter.PaidEndDate.HasValue Then
            Result = Result.Where(Function(m) m.EBTRedemptionTransaction.PaidDate <= Filter.PaidEndDate.Value)
        End If

        Return Result

    End Function

    ''' <summary>
    ''' Groups filtered food instruments by paid year, paid month and vendor and sums RedeemedAmount
    ''' into Part. The If turns a Nothing sum into 0.
    ''' </summary>
    Public Shared Function GetMonthlyFIRedemptionSummaryByVendorID(
    ByVal Items As IQueryable(Of FoodInstrument),
    ByVal Filter As FoodAnalysisFilter
    ) As List(Of FoodAnalysisSummaryItem)
        Dim Result1 = GetFoodInstrumentRedeemedAmounts(Items, Filter)
        Dim Summary = (From q In Result1
                       Group By Year = q.FoodInstrument.PaidDate.Value.Year,
                        Month = q.FoodInstrument.PaidDate.Value.Month,
                        VendorID = q.FoodInstrument.VendorID
                       Into g = Group
                       Select New FoodAnalysisSummaryItem With {
                        .Year = Year,
                        .Month = Month,
                        .VendorID = VendorID,
                        .Part = If(g.Sum(Function(m) m.RedeemedAmount), 0D)
                       }).ToList

        Return Summary

    End Function

    ''' <summary>
    ''' Same grouping as the food-instrument version, but it sums the signed EBT amounts, so debits
    ''' and credits in one month net out.
    ''' </summary>
    Public Shared Function GetMonthlyEBTRedemptionSummaryByVendorID(
        ByVal Items As IQueryable(Of EBTRedemptionTransaction),
        ByVal Filter As FoodAnalysisFilter
    ) As List(Of FoodAnalysisSummaryItem)
        Dim Result2 = GetEBTRedemptionTransactionRedeemedAmounts(Items, Filter)
        Dim Summary = (From q In Result2
                        Group By Year = q.EBTRedemptionTransaction.PaidDate.Year,
                            Month = q.EBTRedemptionTransaction.PaidDate.Month,
                            VendorID = q.EBTRedemptionTransaction.VendorID
                        Into g = Group
                        Select New FoodAnalysisSummaryItem With {
                            .Year = Year,
                            .Month = Month,
                            .VendorID = VendorID,
                            .Part = If(g.Sum(Function(m) m.RedeemedAmount), 0D)
                            }).ToList

        Return Summary

    End Function

    Public Shared Function GetMonthlyRedemptionByVendorID(
    ByVal FoodInstruments As IQueryable(Of FoodInstrument),
    ByVal EBTRedemptionTransactions As IQueryable(Of EBTRedemptionTransaction),
    ByVal Filter As FoodAnalysisFilter
    ) As List(Of FoodAnalysisSummaryItem)

        Dim summaryfoodinstuments = GetMonthlyFIRedemptionSummaryByVendorID(FoodInstruments, Filter)
        ' With no EBT source the food-instrument monthly rows are returned unchanged.
        If EBTRedemptionTransactions IsNot Nothing Then
            Dim summaryEBT = GetMonthlyEBTRedemptionSummaryByVendorID(EBTRedemptionTransactions, Filter)

            ' Regrouping the combined lists merges rows from both sources that share year, month
            ' and vendor. Example: 100 from food instruments and 40 from EBT for the same vendor
            ' and month gives a single row with Part 140.
            Dim Summary = (From q In summaryfoodinstuments.Union(summaryEBT)
                           Group By Year = q.Year,
                            Month = q.Month,
                            VendorID = q.VendorID
                           Into g = Group
                           Select New FoodAnalysisSummaryItem With {
                            .Year = Year,
                            .Month = Month,
                            .VendorID = VendorID,
                            .Part = g.Sum(Function(m) m.Part)
                           }).ToList
            Return Summary
        Else
            Return summaryfoodinstuments
        End If

    End Function

    ''' <summary>
    ''' Keeps monthly rows whose year is in GetYearRange and whose month is in GetMonthRange, then
    ''' builds one row per vendor. Each row holds the summed Part and a Weight equal to the number
    ''' of distinct year-month pairs left. Example: January 50 and February 30 gives Part 80 and
    ''' Weight 2. The two lists are checked separately, so a month number in the range passes in any
    ''' listed year. Missing dates skip both filters, and every row must have Year and Month set.
    ''' </summary>
    Public Shared Function GetPeerGroupAnalysisSummaryByVendorID(
        ByVal Items As IEnumerable(Of FoodAnalysisSummaryItem),
        ByVal StartDate As Date?,
        ByVal EndDate As Date?
    ) As List(Of FoodAnalysisSummaryItem)
        If Items Is Nothing Then Return New List(Of FoodAnalysisSummaryItem)

        Dim YearList As List(Of Integer) = FoodAnalysisSummaries.GetYearRange(StartDate, EndDate)
        Dim MonthList As List(Of Integer) = FoodAnalysisSummaries.GetMonthRange(StartDate, EndDate)

        Dim VendorGroupItems As IEnumerable(Of FoodAnalysisSummaryItem) = Items
        If YearList IsNot Nothing Then
            VendorGroupItems = VendorGroupItems.Where(Function(m) YearList.Contains(m.Year.Value))
        End If
        If MonthList IsNot Nothing Then
            VendorGroupItems = VendorGroupItems.Where(Function(m) MonthList.Contains(m.Month.Value))
        End If
        Dim Summary = (From q In VendorGroupItems
                       Group By VendorID = q.VendorID
                       Into g = Group
                       Select New FoodAnalysisSummaryItem With {
                            .VendorID = VendorID,
                            .Part = g.Sum(Function(m) m.Part),
                            .Weight = CType((From q1 In g Select New With {Key .Y = q1.Year.Value, Key .M = q1.Month.Value}).Distinct.Count, Decimal?)
                           }).ToList
        Return Summary
    End Function

    Public Shared Function GetFoodBasketAnalysisEBTRedemptionSummary(
    ByVal Items As IQueryable(Of FoodAnalysisTransformItem)
    ) As List(Of FoodAnalysisSummaryItem)
        If Items Is Nothing Then Return New List(Of FoodAnalysisSummaryItem)

        ' The cash-value IDs are loaded once, before the query, and captured by the PartAverage
        ' lambda.
        Dim CashValueFoodSubCategoryIDs = GetCashValueBenefitFoodSubCategoryIDs()

        ' Groups detail lines by peer group, vendor and food subcategory. StartDate and EndDate
        ' are the earliest and latest paid dates, Part is the total requested purchase amount and
        ' Weight is the total requested quantity. PartAverage averages the purchase amount for
        ' cash-value subcategories and RequestedUnitPrice for all others.
        Dim Summary = (From q In Items
                       Group By PeerGroupID = q.EBTRedemptionTransaction.PeerGroupID,
                           VendorID = q.EBTRedemptionTransaction.VendorID,
                           FoodSubCategoryID = q.EBTRedemptionTransactionDetail.BenefitFoodSubcategoryID
                       Into g = Group
                       Select New FoodAnalysisSummaryItem With {
                           .PeerGroupID = PeerGroupID,
                           .VendorID = VendorID,
                           .FoodSubCategoryID = FoodSubCategoryID,
                           .StartDate = g.Min(Function(m) m.EBTRedemptionTransaction.PaidDate),
                           .EndDate = g.Max(Function(m) m.EBTRedemptionTransaction.PaidDate),
                           .Part = g.Sum(Function(m) m.EBTRedemptionTransactionDetail.RequestedPurchaseAmount),
                           .PartAverage = g.Average(Function(m) If(CashValueFoodSubCategoryIDs.Contains(m.EBTRedemptionTransactionDetail.BenefitFoodSubcategoryID), m.EBTRedemptionTransactionDetail.RequestedPurchaseAmount, m.RequestedUnitPrice)),
                           .Weight = g.Sum(Function(m) m.EBTRedemptionTransactionDetail.RequestedQuantity)
                           }).ToList
        Return Summary

    End Function

    Public Shared Function GetFoodBasketAnalysisEBTRedemptionSummaryFirstRedeemedDates(
        ByVal Items As IQueryable(Of FoodAnalysisTransformItem)
    ) As List(Of FoodAnalysisSummaryItem)
        If Items Is Nothing Then Return New List(Of FoodAnalysisSummaryItem)

        ' Groups by peer group and vendor only, ignoring subcategory, so StartDate is the first
        ' paid date of any redemption by that vendor in the filtered items.
        Dim Summary = (From q1 In Items
                       Group By PeerGroupID = q1.EBTRedemptionTransaction.PeerGroupID,
                           VendorID = q1.EBTRedemptionTransaction.VendorID
                       Into g = Group
                       Select New FoodAnalysisSummaryItem With {
                           .PeerGroupID = PeerGroupID,
                           .VendorID = VendorID,
                           .StartDate = g.Min(Function(m) m.EBTRedemptionTransaction.PaidDate)
                           }).ToList
        Return Summary

    End Function

#End Region

End Class
