Imports Microsoft.Office.Interop
Imports System.Runtime.Serialization

''' <summary>
''' Only members marked DataMember are serialized, so a deserialized copy carries the stored
''' per-month lists and page-two figures but none of the private working state such as the
''' forecaster, fiscal years or closed-month dictionary; the derived read-only properties recompute
''' from the serialized lists.
''' </summary>
<DataContract()>
Public Class Report798
    <DataMember()>
    Public Property StateAgencyID As Integer
    <DataMember()>
    Public Property ReportMonth As Date
    <DataMember()>
    Public Property ReportFiscalYear As Integer

    Private StateLevelGeneralAdminAmount As Decimal
#Region "Ctor"
    ''' <summary>
    ''' Leaves every property at its default; StateAgencyID, ReportMonth and ReportFiscalYear must
    ''' be assigned before GenerateReport, because InitializeProperties reads all three.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Derives the fiscal year from the calendar month. Months 1 to 9 belong to the fiscal year
    ''' numbered as the calendar year, and months 10 to 12 to the next one.
    ''' </summary>
    Public Sub New(agencyID As Integer, monthOfReport As Integer, reportYear As Integer)
        'Sets properties for generating 798 report
        'agencyID - ID of state agency having food charges
        'monthOfReport - month for which report is to be created
        '   e.g. 12 for December
        'reportYear - year of monthOfReport

        Me.StateAgencyID = agencyID
        ' The Date constructor throws ArgumentOutOfRangeException for a month outside 1 to 12, so
        ' bad month input fails here before the fiscal-year check.
        Me.ReportMonth = New Date(reportYear, monthOfReport, 1)

        ' Example: month 11 of year Y gives ReportFiscalYear Y+1, while month 3 of year Y gives Y.
        ' The cut-off of 10 matches MonthToIndex, which puts October at position 0.
        If monthOfReport < 10 Then
            ReportFiscalYear = reportYear
        Else
            ReportFiscalYear = reportYear + 1
        End If

        'Do not allow to create reports for future fiscal years
        If (TormevoDate.Month < 10 And ReportFiscalYear > TormevoDate.Year) Or
                (TormevoDate.Month >= 10 And ReportFiscalYear > TormevoDate.Year + 1) Then
            ' Thrown when the fiscal year lies beyond the one containing TormevoDate: before
            ' October the latest allowed is TormevoDate's year, and from October on it is that
            ' year plus one. With TormevoDate in month 11 of year Y, fiscal year Y+1 is accepted
            ' and Y+2 throws.
            Throw New ApplicationException("Not able to create 798 report for future fiscal year " &
                    ReportFiscalYear.ToString())
        End If
    End Sub
    ''' <summary>
    ''' Same as the three-argument constructor except the fiscal year is taken as given instead of
    ''' derived from the month, so any month can be paired with any fiscal year that passes the
    ''' future-year check.
    ''' </summary>
    Public Sub New(agencyID As Integer, monthOfReport As Integer, reportYear As Integer,
    fiscalYearOfReport As Integer)
        'Sets properties for generating 798 report
        'agencyID - ID of state agency having food charges
        'monthOfReport - month for which report is to be created
        '   e.g. 12 for December
        'reportYear - year of monthOfReport

        Me.StateAgencyID = agencyID
        Me.ReportMonth = New Date(reportYear, monthOfReport, 1)
        ' Stored unchecked against the month; InitializeProperties later loads participation and
        ' closed months for this year, while the report participation month is looked up from
        ' ReportMonth.
        Me.ReportFiscalYear = fiscalYearOfReport

        'Do not allow to create reports for future fiscal years
        If (TormevoDate.Month < 10 And fiscalYearOfReport > TormevoDate.Year) Or
                (TormevoDate.Month >= 10 And fiscalYearOfReport > TormevoDate.Year + 1) Then
            ' Same future-year rule as the other constructor, applied to the supplied fiscal year.
            Throw New ApplicationException("Not able to create 798 report for future fiscal year " &
                    fiscalYearOfReport.ToString())
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Supplies projected food, third-party, rebate and participation amounts; every projection
    ''' call passes the largest closed participation month ID as its basis.
    ''' </summary>
    Private Property Forecaster As ForecastModel

    ''' <summary>
    ''' Month-end close records keyed by participation month ID, holding only months that start on
    ''' or before ReportMonth. Whether a key is present is what marks a month as closed in every
    ''' calculation below.
    ''' </summary>
    Private Property ClosedMonths As Dictionary(Of Integer, MonthEndClose)

    ''' <summary>
    ''' The current year bounds the participation and closed months; the prior and next years are
    ''' read only on page two for spendforward and backspend amounts.
    ''' </summary>
    Private Property CurrentFiscalYear As FiscalYear
    Private Property PriorFiscalYear As FiscalYear
    Private Property NextFiscalYear As FiscalYear

    ''' <summary>
    ''' Sorted by start date; this order fixes the position of each value in every per-month list,
    ''' and InitializeProperties insists on exactly 12 entries.
    ''' </summary>
    Private Property ParticipationMonths As IEnumerable(Of ParticipationMonth)

    ''' <summary>
    ''' Participation month matching ReportMonth's month and year; used for the food unliquidated
    ''' obligation date and for the migrant participation average.
    ''' </summary>
    Private Property ReportParticipationMonth As ParticipationMonth

    ''' <summary>
    ''' When True, open months leave EBT redemption totals out of food gross outlays.
    ''' </summary>
    Private Property IsStateFoodInstrument As Boolean

    ''' <summary>
    ''' Read from SystemConfiguration.Current on every access. It decides which side receives
    ''' program income for open months: the food income line when True, the NSA income line when
    ''' False, with the other side set to 0.
    ''' </summary>
    Private ReadOnly Property AllocateProgramIncomeToFood As Boolean
        Get
            Return SystemConfiguration.Current.AllocatetoFood
        End Get
    End Property

    ''' <summary>
    ''' Joins the closed-month records to the participation months by ID and returns the closed
    ''' record whose month starts latest, or Nothing when no closed record matches a participation
    ''' month.
    ''' </summary>
    Private ReadOnly Property LatestClosedMonth As MonthEndClose
        Get
            If Me.ClosedMonths IsNot Nothing Or Me.ParticipationMonths IsNot Nothing Then
                Return (From _ClosedMonth In Me.ClosedMonths.Values
                        Join _ParticipationMonth In Me.ParticipationMonths On _ClosedMonth.ParticipationMonthID Equals _ParticipationMonth.ID
                        Order By _ParticipationMonth.StartDate Descending
                        Select _ClosedMonth).FirstOrDefault()
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' True only when close records exist for 12 months, and since ClosedMonths holds only months
    ''' up to ReportMonth, that requires the report month to be the fiscal year's last month.
    ''' </summary>
    Private ReadOnly Property AreAllMonthsClosed As Boolean
        Get
            Return (Me.ClosedMonths IsNot Nothing AndAlso Me.ClosedMonths.Count = 12)
        End Get
    End Property
#Region "GenerateReport"

    'This is a public function to generate report 798.
    Public Sub GenerateReport()
        ' Order matters: InitializeProperties must run first because every step reads the state it
        ' sets, and the net obligation line needs both the obligation and rebate lists already
        ' filled.
        Report798Logger.LogStart("GenerateReport")
        'This function is used to generate the 798 Report. Reports will be generated using the FIS, Food and NSA Tables Data. 
        'FIS Table - Importing the FIS Data into the system on the 1st of each month.
        'Food and NSA Tables - Representing the food instruments and Non-Supplemental (NSA) goods and services for each month. 
        'These figures will be taken from MonthEndClose or calculated if the MonthEndClose data does not exist.
        'Setup ClosedMonths list
        InitializeProperties()

        ' Each of these steps rebuilds its lists from scratch, so calling GenerateReport again
        ' replaces earlier results instead of appending to them.
        CalculateAdjustedGrossObligations()
        CalculateEstimatedRebates()
        ' Zip pairs the lists by position and stops at the shorter; both hold one entry per
        ' participation month, so each month nets its obligation against its rebate, e.g. 50,000 −
        ' 8,000 = 42,000.
        Me.NetFederalObligations = Me.AdjustedGrossObligations.Zip(Me.EstimatedRebates, Function(obligation, rebate) obligation - rebate).ToList()
        ' Also fills MonthClosed, which the annual-cost and NSA net-outlay properties read to
        ' choose between actual and estimated figures.
        CalculateFoodLineItems()
        ' Fills the eight participation category lists and the total participation list, one entry
        ' per participation month.
        CalculateFederalParticipation()
        ' Also sets the per-month NSA estimate for open months and the single NSA unliquidated
        ' obligation figure.
        CalculateNsaLineItems()

        ' Page-two figures are single values for the whole year rather than per-month lists.
        CalculatePage2()

        Report798Logger.LogEnd("GenerateReport")
    End Sub
    'This method initialize properties on Report798 object
    Private Sub InitializeProperties()
        Report798Logger.LogStart("InitializeProperties")

        ' Read once and kept for the open-month food gross outlay calculation.
        Me.IsStateFoodInstrument = StateAgency.IsFoodInstrument(Me.StateAgencyID)

        ' The model must load its components before any projection is requested; the obligation,
        ' rebate and participation steps all call it later.
        Me.Forecaster = ForecastModel.Get798Model(Me.StateAgencyID)
        Me.Forecaster.LoadForecastComponents()

        ' All three fiscal years are read as federal years; the prior and next ones are used only
        ' on page two.
        Me.CurrentFiscalYear = FiscalYear.GetFiscalYear(Me.ReportFiscalYear, YearTypeEnum.Federal)
        Me.PriorFiscalYear = FiscalYear.GetFiscalYear(Me.ReportFiscalYear - 1, YearTypeEnum.Federal)
        Me.NextFiscalYear = FiscalYear.GetFiscalYear(Me.ReportFiscalYear + 1, YearTypeEnum.Federal)

        ' Sorting by start date makes list position 0 the fiscal year's first month, the basis
        ' MonthToIndex relies on when placing unliquidated obligations.
        Me.ParticipationMonths = ParticipationMonth.GetInRange(Me.CurrentFiscalYear.StartDate,
                                                                     Me.CurrentFiscalYear.EndDate).OrderBy(
                Function(e) e.StartDate)
        ' Looked up by calendar month and year, independently of the fiscal-year range above.
        Me.ReportParticipationMonth = ParticipationMonth.GetByMonth(Me.ReportMonth.Month, Me.ReportMonth.Year)


        'Setup ClosedMonths List
        Me.ClosedMonths = MonthEndClose.GetInRange(Me.StateAgencyID, Me.CurrentFiscalYear.StartDate,
                                                        Me.CurrentFiscalYear.EndDate) _
    .Where(Function(e) e.ParticipationMonth.StartDate <= Me.ReportMonth) _
    .ToDictionary(Function(e) e.ParticipationMonthID, Function(e) e)
        Report798Logger.LogEnd("InitializeProperties")

        ' The check runs after all other lookups, so a year without exactly 12 participation
        ' months still loads everything above before GenerateReport is stopped by this exception.
        If Me.ParticipationMonths.Count <> 12 Then
            Throw New ApplicationException("Participation Month data does not exist for this fiscal year")
        End If
    End Sub

    Private Sub CalculateAdjustedGrossObligations()
        Report798Logger.LogStart("CalculateAdjustedGrossObligations")
        ' The capacity only presizes the list; values are appended one per participation month in
        ' loop order.
        Me.AdjustedGrossObligations = New List(Of Integer)(12)

        For Each currentMonth In Me.ParticipationMonths


            ' Each month's calculation is wrapped in start and end log entries that carry the
            ' closed-month dictionary and the month being processed.
            Report798Logger.LogCalculationStart(Me.ClosedMonths, currentMonth, "AdjustedGrossObligation")
            Dim adjustedGrossObligation As Integer = 0

            ' Largest closed participation month ID, or 0 when none is closed because
            ' DefaultIfEmpty supplies a single 0. A 0 here means no projection basis exists for
            ' later months.
            Dim maxClosedMonthId As Integer = Me.ClosedMonths.Keys.DefaultIfEmpty().Max()

            ' Months up to ReportMonth use recorded or live figures. Later months can never be in
            ' ClosedMonths, since InitializeProperties drops records past ReportMonth, so they
            ' fall to the projection branch.
            If currentMonth.StartDate <= Me.ReportMonth Then
                'Historical data
                If Me.ClosedMonths.ContainsKey(currentMonth.ID) Then
                    Dim closedMonth = Me.ClosedMonths(currentMonth.ID)
                    ' Closed month: redemptions paid plus fund cost minus third-party
                    ' reimbursements, rounded once as a whole. Convert.ToInt32 rounds halves to
                    ' the nearest even number, so 1,000.5 becomes 1,000 and 1,001.5 becomes 1,002.
                    adjustedGrossObligation =
                        Convert.ToInt32(
                            closedMonth.FoodRedemptionAmountPaid + closedMonth.FoodFundCost -
                            closedMonth.ThirdPartyReimbursements)
                Else
                    'Calculated figure
                    If Not StateAgency.IsFullyRolledOutToEBT(Me.StateAgencyID, currentMonth.StartDate) Then
                        ' Open month before full EBT rollout: the probable obligation for the
                        ' month's food instruments; after rollout, the food instrument redemptions
                        ' already paid are used instead.
                        adjustedGrossObligation +=
                            Convert.ToInt32(ObligationRedemptionPercentage.CalculateProbableFoodInstrumentObligation(
                                Me.StateAgencyID, currentMonth.ID, True))
                    Else
                        adjustedGrossObligation +=
                            Convert.ToInt32(FoodIssuance.CalculateTotalFIRedemptionPaidAmount(
                                currentMonth.ID, Me.StateAgencyID))
                    End If

                    ' The EBT estimate is added in both cases, less Medicaid billed amounts. Each
                    ' term is rounded on its own, so terms of 100.5 and 200.5 contribute 100 and
                    ' 200, not the 301 their exact sum would round to.
                    adjustedGrossObligation += Convert.ToInt32(
                        EstimateEbtObligation(currentMonth))

                    'Subtract third party reimbursements
                    adjustedGrossObligation -= Convert.ToInt32(
                        MedicaidBillingFile.GetMedicaidBilledAmount(
                            Me.StateAgencyID, currentMonth.ID))
                End If

            ElseIf maxClosedMonthId > 0 Then
                'projected figures for future months
                adjustedGrossObligation = Convert.ToInt32(
                Me.Forecaster.GetProjectedFoodAmount(currentMonth.ID, maxClosedMonthId))

                ' Future month with a basis: projected food amount minus projected third-party
                ' reimbursements, both taken from the same forecaster with the same basis ID.
                adjustedGrossObligation -= Convert.ToInt32(
                Me.Forecaster.GetProjectedThirdPartyReimbursements(currentMonth.ID,
                                                                   maxClosedMonthId))
            Else
                ' With no closed month there is no projection basis, so future months count as
                ' zero.
                adjustedGrossObligation = 0
            End If

            ' Appended in participation-month order, keeping this list aligned with the rebate
            ' list it is zipped with.
            Me.AdjustedGrossObligations.Add(adjustedGrossObligation)
            Report798Logger.LogCalculationEnd(Me.ClosedMonths, currentMonth, "AdjustedGrossObligation")
        Next
        Report798Logger.LogEnd("CalculateAdjustedGrossObligations")
    End Sub

    ''' <summary>
    ''' Estimates one month's EBT obligation: the EBT redemptions already recorded, plus an expected
    ''' value for EBT benefits still outstanding, computed category by category.
    ''' </summary>
    Private Function EstimateEbtObligation(currentMonth As ParticipationMonth) As Decimal
        ' endDate, computed next, lies one millisecond before the day after EndDate; if EndDate is
        ' midnight of the 30th, it becomes 23:59:59.999 on the 30th, so lookups dated by it cover
        ' that whole last day.
        Dim result As Decimal

        'calculate end of participation month
        Dim endDate As Date = currentMonth.EndDate.AddDays(1).AddMilliseconds(-1)

        'if an ebt trx exists do not use the rolled out to EBT rule to calculate. 
        Dim totalRedemptionAmount = EBTRedemptionTransaction.CalculateTotalRedemptionAmount(Me.StateAgencyID, currentMonth.ID)

        'For a more accurate estimate find the percentage of money that will go to each category. 
        Dim redemptionPercentages As List(Of ObligationEbtRedemptionPercentage) = ObligationEbtRedemptionPercentage.GetLatestByDate(endDate)

        'to find the remaining food instrument amounts use the average food amount by ebt transaction.
        Dim averageFoodPrices As Dictionary(Of Integer, Decimal) = EBTRedemptionTransaction.GetAverageFoodPricesByCategory(endDate)

        'ebt food instruments to be redeemed are the basis for an approximate value in each category.
        Dim ebtFoodCategoryCounts = FoodInstrument.GetEbtFoodCategoryCounts(Me.StateAgencyID, currentMonth.ID)

        'cash transfers are not included in the above figures. add the calculated amount of cash transfer for this state.

        Dim cashFoodCategory = (FoodCategory.GetAllFoodCategories().Where(Function(_cat) _cat.IsCashValue())).FirstOrDefault()

        ' Each non-cash category that also appears in the outstanding counts adds average price ×
        ' redemption percentage × count. A category missing from either the averages or the counts
        ' adds nothing.
        For Each foodCategoryAvgCost In averageFoodPrices
            Dim averageFoodCost As Decimal = foodCategoryAvgCost.Value
            ' The cash category is skipped here so its outstanding count enters only through the
            ' separate cash step below.
            If foodCategoryAvgCost.Key <> cashFoodCategory.ID AndAlso ebtFoodCategoryCounts.ContainsKey(foodCategoryAvgCost.Key) Then
                Dim categoryCount As Integer = ebtFoodCategoryCounts(foodCategoryAvgCost.Key)

                ' SingleOrDefault yields 0 when no percentage row exists for the category,
                ' dropping it from the estimate, and throws InvalidOperationException if more than
                ' one row matches.
                Dim categoryRedemptionPercent As Decimal = (From r In redemptionPercentages
                    Where r.FoodCategoryID = foodCategoryAvgCost.Key
                    Select r.RedemptionPercentage).SingleOrDefault()
                ' Example: an average price of 12.50, a percentage value of 0.8 and 200
                ' outstanding instruments add 12.50 × 0.8 × 200 = 2,000.
                totalRedemptionAmount += CDec(averageFoodCost * categoryRedemptionPercent * categoryCount)
            End If
        Next

        'remember if cash transfer is set by the above calculation we have avoided adding it yet again.
        If ebtFoodCategoryCounts.ContainsKey(cashFoodCategory.ID) Then
            Dim cashCount As Integer = ebtFoodCategoryCounts(cashFoodCategory.ID)

            ' Same lookup rule as above: no row gives 0, more than one row throws.
            Dim cashRedemptionPercent As Decimal = (From r In redemptionPercentages
                                                       Where r.FoodCategoryID = cashFoodCategory.ID
                                                       Select r.RedemptionPercentage).SingleOrDefault()

            ' The cash step uses no average price: percentage times count is added directly, so a
            ' value of 0.8 with 200 instruments adds 160.
            totalRedemptionAmount += CDec(cashRedemptionPercent * cashCount)
        End If

        ' Returned unrounded; the caller converts it to Integer with half-to-even rounding.
        result = totalRedemptionAmount

        Return result
    End Function

    ''' <summary>
    ''' Per-month rebates: a closed month uses its recorded rebate, any other month uses the
    ''' forecaster when a basis exists, otherwise 0.
    ''' </summary>
    Private Sub CalculateEstimatedRebates()
        Report798Logger.LogStart("CalculateEstimatedRebates")
        Me.EstimatedRebates = New List(Of Integer)(12)
        ' Computed once before the loop, with 0 standing for no closed month.
        Dim maxClosedMonthId As Integer = Me.ClosedMonths.Keys.DefaultIfEmpty().Max()

        For Each currentMonth In Me.ParticipationMonths
            Report798Logger.LogCalculationStart(Me.ClosedMonths, currentMonth, "EstimatedRebate")
            ' Because ClosedMonths holds only months up to ReportMonth, an open month up to the
            ' report month also goes to the projection, since rebates have no live-data branch.
            If Me.ClosedMonths.ContainsKey(currentMonth.ID) Then
                ' The close record's rebate amount, rounded half to even to a whole unit.
                Me.EstimatedRebates.Add(Convert.ToInt32(Me.ClosedMonths(currentMonth.ID).RebateAmount))
            ElseIf maxClosedMonthId > 0 Then
                ' Projected for the month from the same basis used by the obligation and
                ' participation projections.
                Me.EstimatedRebates.Add(
                    Convert.ToInt32(Me.Forecaster.GetProjectedRebateAmount(currentMonth.ID, maxClosedMonthId)))
            Else
                Me.EstimatedRebates.Add(0)
            End If
            Report798Logger.LogCalculationEnd(Me.ClosedMonths, currentMonth, "EstimatedRebate")
        Next
        Report798Logger.LogEnd("CalculateEstimatedRebates")
    End Sub

    'This function is used to find the Food Unliquidated Obligations
    Private Sub CalculateFoodUnliquidatedObligations()
        ' Produces a single figure for the report month, not a per-month list.
        Report798Logger.LogStart("CalculateFoodUnliquidatedObligations")

        'Calculated as sum of balances in matching expense categories dated on the last date of the selected month
        'PreTran expense categories:
        '1 - Food
        '13 - Breast Pump
        Dim preTranExpenseCategoryIds As Integer() = {1, 13}

        ' Rebuilds the first day of the report participation month; adding a month and subtracting
        ' a day then gives its last day, e.g. month 11 gives the 30th and month 2 of a leap year
        ' the 29th.
        Dim reportDate = New Date(Me.ReportParticipationMonth.Year, CInt(Me.ReportParticipationMonth.Month), 1)

        ' Later added only to the report month's position in the gross outlays plus unliquidated
        ' obligations line.
        Me.FoodUnliquidatedObligations =
            Convert.ToInt32(StateAccountingPreTransaction.GetEncumbrancesByExpenseCategoryAndDate(Me.StateAgencyID,
                                                                                           reportDate.AddMonths(1).AddDays(-1),
                                                                                           preTranExpenseCategoryIds.ToList()))
        Report798Logger.LogEnd("CalculateFoodUnliquidatedObligations")
    End Sub

    ''' <summary>
    ''' Fills the food outlay and credit lists and MonthClosed in one loop, then the food
    ''' unliquidated obligation.
    ''' </summary>
    Private Sub CalculateFoodLineItems()
        Report798Logger.LogStart("CalculateFoodLineItems")
        ' All seven lists are appended together on each pass, so their positions stay aligned with
        ' the participation months.
        Me.FoodGrossOutlays = New List(Of Integer)(12)
        Me.FoodRebatesReceived = New List(Of Integer)(12)
        Me.FoodProgramIncome = New List(Of Integer)(12)
        Me.FoodPostPaymentVendorCollections = New List(Of Integer)(12)
        Me.FoodParticipantCollections = New List(Of Integer)(12)
        Me.FoodOtherCredits = New List(Of Integer)(12)
        Me.MonthClosed = New List(Of Boolean)(12)

        For Each currentMonth In Me.ParticipationMonths


            Report798Logger.LogCalculationStart(Me.ClosedMonths, currentMonth, "CalculateFoodLineItem")
            'Skip if future month
            If currentMonth.StartDate > Me.ReportMonth Then
                ' Future months get zero for every amount. The closed flag is still looked up, but
                ' since ClosedMonths holds no month past ReportMonth it is always False here.
                _FoodGrossOutlays.Add(0)
                _FoodRebatesReceived.Add(0)
                _FoodProgramIncome.Add(0)
                _FoodPostPaymentVendorCollections.Add(0)
                _FoodParticipantCollections.Add(0)
                _FoodOtherCredits.Add(0)
                _MonthClosed.Add(Me.ClosedMonths.ContainsKey(currentMonth.ID))
            ElseIf Me.ClosedMonths.ContainsKey(currentMonth.ID) Then
                'Retrieve closed month
                Dim closedMonth = Me.ClosedMonths(currentMonth.ID)
                ' Closed-month gross outlays are redemptions paid plus fund cost, without
                ' subtracting third-party reimbursements as the obligation line does; those go
                ' into other credits instead.
                Me.FoodGrossOutlays.Add(Convert.ToInt32(closedMonth.FoodRedemptionAmountPaid + closedMonth.FoodFundCost))


                Dim endDate = currentMonth.EndDate.AddDays(1).AddMilliseconds(-1)
                ' Rebates received come from accounting for the month's date range even in a
                ' closed month, rather than from the close record's rebate amount, which feeds the
                ' estimated rebate line.
                Dim rebatesReceived As Decimal = StateAccountingTransaction.GetRebatesByStateAgency(Me.StateAgencyID,
                                                                                                       currentMonth.StartDate,
                                                                                                       endDate, Nothing)

                Me.FoodRebatesReceived.Add(Convert.ToInt32(rebatesReceived))

                ' Closed months take program income as recorded, whatever
                ' AllocateProgramIncomeToFood says.
                Me.FoodProgramIncome.Add(Convert.ToInt32(closedMonth.FoodProgramIncome))
                Me.FoodPostPaymentVendorCollections.Add(Convert.ToInt32(closedMonth.FoodPostPaymentVendorCollections))
                Me.FoodParticipantCollections.Add(Convert.ToInt32(closedMonth.FoodParticipantCollections))

                ' Stored other credits plus third-party reimbursements, mirroring the open-month
                ' branch that adds Medicaid billed amounts to its credit sum.
                Me.FoodOtherCredits.Add(
                    Convert.ToInt32(closedMonth.FoodOtherCredits + closedMonth.ThirdPartyReimbursements))

                Me.MonthClosed.Add(True)
            Else
                ' Spending for these categories is negated below, so categories read as outlays
                ' carry the opposite sign to the credit lines, which keep the sign the same
                ' accounting call returns.
                Dim spendingTransactionCategories As Integer() = {1, 13, 20}

                ' The category sum is taken over the month's start and end dates as stored, while
                ' the rebate lookup below uses the end-of-day adjusted end date.
                Dim foodGrossOutlaysAmount As Decimal = Decimal.Negate(StateAccountingTransaction.CalculateStateSpendingByCategories(Me.StateAgencyID, spendingTransactionCategories.ToList(),
                                                             currentMonth.StartDate,
                                                             currentMonth.EndDate))

                ' Food instrument redemptions paid for the month are added on top of the negated
                ' accounting spending.
                foodGrossOutlaysAmount += FoodIssuance.CalculateTotalFIRedemptionPaidAmount(currentMonth.ID, Me.StateAgencyID)

                ' Agencies flagged as food-instrument agencies stop there; all others also add the
                ' month's EBT redemption total before rounding.
                If Me.IsStateFoodInstrument Then
                    _FoodGrossOutlays.Add(Convert.ToInt32(foodGrossOutlaysAmount))
                Else
                    _FoodGrossOutlays.Add(Convert.ToInt32(foodGrossOutlaysAmount + EBTRedemptionTransaction.CalculateTotalRedemptionAmount(Me.StateAgencyID, currentMonth.ID)))
                End If

                ' Same end-date adjustment as in the closed branch, so the rebate lookup covers
                ' the full last day.
                Dim endDate = currentMonth.EndDate.AddDays(1).AddMilliseconds(-1)
                Dim rebatesReceived As Decimal = StateAccountingTransaction.GetRebatesByStateAgency(Me.StateAgencyID,
                                                                                                       currentMonth.StartDate,
                                                                                                       endDate, Nothing)

                _FoodRebatesReceived.Add(Convert.ToInt32(rebatesReceived))

                'Don't subtract out NSA food to get food program income amount
                spendingTransactionCategories = {17, 15, 19, 24, 33, 21}

                ' When program income goes to food, these categories are summed here and
                ' CalculateNsaLineItems puts 0 on the NSA income line for the same open month;
                ' otherwise this line is 0 and the NSA step sums its own categories.
                If Me.AllocateProgramIncomeToFood Then


                    Me.FoodProgramIncome.Add(
                        Convert.ToInt32(
                            StateAccountingTransaction.CalculateStateSpendingByCategories(Me.StateAgencyID, spendingTransactionCategories.ToList(),
                                                             currentMonth.StartDate,
                                                             currentMonth.EndDate)))

                Else
                    Me.FoodProgramIncome.Add(0)

                End If

                ' Each remaining line reuses the array variable with a new category set, summed
                ' over the month's start and end dates.
                spendingTransactionCategories = {31}

                Me.FoodPostPaymentVendorCollections.Add(
                    Convert.ToInt32(
                        StateAccountingTransaction.CalculateStateSpendingByCategories(Me.StateAgencyID, spendingTransactionCategories.ToList(),
                                                         currentMonth.StartDate,
                                                         currentMonth.EndDate)))

                spendingTransactionCategories = {27}


                Me.FoodParticipantCollections.Add(
                    Convert.ToInt32(
                        StateAccountingTransaction.CalculateStateSpendingByCategories(Me.StateAgencyID, spendingTransactionCategories.ToList(),
                                                         currentMonth.StartDate,
                                                         currentMonth.EndDate)))

                spendingTransactionCategories = {29}

                ' The Medicaid billed amount is added to the category sum before rounding, so the
                ' two are rounded as one value.
                Dim thirdPartyReimbursementAmount As Decimal = MedicaidBillingFile.GetMedicaidBilledAmount(Me.StateAgencyID, currentMonth.ID)
                Me.FoodOtherCredits.Add(
                    Convert.ToInt32(
                        StateAccountingTransaction.CalculateStateSpendingByCategories(Me.StateAgencyID, spendingTransactionCategories.ToList(),
                                                         currentMonth.StartDate,
                                                         currentMonth.EndDate) + thirdPartyReimbursementAmount))


                ' Open months up to the report month are marked not closed, which makes the annual
                ' cost fall back to net federal obligations for them.
                Me.MonthClosed.Add(False)
            End If
            Report798Logger.LogCalculationEnd(Me.ClosedMonths, currentMonth, "CalculateFoodLineItem")
        Next

        ' Runs after the loop because it yields one report-month figure rather than a list entry.
        CalculateFoodUnliquidatedObligations()
        Report798Logger.LogEnd("CalculateFoodLineItems")
    End Sub

    ''' <summary>
    ''' Each of the eight categories follows the same rule per month, and the total is either their
    ''' sum or a projection.
    ''' </summary>
    Private Sub CalculateFederalParticipation()
        Report798Logger.LogStart("CalculateFederalParticipation")

        Me.WomenPregnantParticipation = New List(Of Integer)(12)
        Me.WomenFullyBreastfeedingParticipation = New List(Of Integer)(12)
        Me.WomenPartiallyBreastfeedingParticipation = New List(Of Integer)(12)
        Me.WomenPostPartumParticipation = New List(Of Integer)(12)

        Me.InfantsFullyBreastfedParticipation = New List(Of Integer)(12)
        Me.InfantsPartiallyBreastfedParticipation = New List(Of Integer)(12)
        Me.InfantsFullyFormulaFedParticipation = New List(Of Integer)(12)

        Me.ChildrenParticipation = New List(Of Integer)(12)

        Me.TotalParticipation = New List(Of Integer)(12)

        Report798Logger.LogStart("_ParticipationCounts")
        ' Basis for the total participation projection; 0 when no month is closed, and it is
        ' passed to the forecaster unchanged in that case.
        Dim maxClosedMonthId As Integer = Me.ClosedMonths.Keys.DefaultIfEmpty().Max()

        ' Loaded once for the whole year, from the first to the last participation month start,
        ' then filtered per month inside the loop.
        Dim monthlyTotalWicCategories As IList(Of MonthlyTotalWICCategory) = MonthlyTotalWICCategory.GetInRange(Me.StateAgencyID,
                                                  Me.ParticipationMonths.First().StartDate,
                                                  Me.ParticipationMonths.Last().StartDate)
        ' All classifications are loaded once; each category below is the set of classification
        ' IDs with a given WIC category and formula-given amount.
        Dim foodClassifications As List(Of FoodClassification) = FoodClassification.GetAll()
        Report798Logger.LogEnd("_ParticipationCounts")

        For Each currentMonth In Me.ParticipationMonths
            ' Running sum of the eight category counts for this month; it decides between reported
            ' and projected total participation at the end.
            Dim participationTotal As Integer = 0
            Dim participationMonthId As Integer = currentMonth.ID

            'Pregnant Women = WICDetailCategoryID = 1, Serving Size = 1
            Dim monthlyCategoriesByFcByMonth As IEnumerable(
            Of MonthlyTotalWICCategory) = monthlyTotalWicCategories.Where(
                Function(e) e.ParticipationMonthID = participationMonthId)

            Report798Logger.LogCalculationStart(Me.ClosedMonths, currentMonth, "Pregnant Women Participation Count")
            ' The ID query is deferred, so it is re-evaluated against the loaded classifications
            ' each time Contains runs inside the filter below.
            Dim foodClassificationIds As IEnumerable(Of Integer) =
                (From e In foodClassifications
                 Where e.ctWicCategoryID = 1
                 Select e.ID)

            Dim e1MonthlyCategories As IEnumerable(Of MonthlyTotalWICCategory) =
                monthlyCategoriesByFcByMonth.Where(
                    Function(e) foodClassificationIds.Contains(e.FoodClassificationID))

            ' Summed rows win whenever any exist for the month. Otherwise a month up to
            ' ReportMonth counts live participation for the same classification IDs, and a later
            ' month gets 0; every category below repeats this rule.
            If e1MonthlyCategories.Any() Then
                Dim et1 As Integer = e1MonthlyCategories.Sum(Function(e) e.ParticipationCount)
                participationTotal = participationTotal + et1
                Me.WomenPregnantParticipation.Add(et1)
            Else
                If currentMonth.StartDate <= Me.ReportMonth Then
                    ' The live count is appended and then read back with Last to add it to the
                    ' running total.
                    Me.WomenPregnantParticipation.Add(Participation.GetParticipationCountByStateMonthFoodClassifications(
                                                          Me.StateAgencyID, participationMonthId,
                                                          foodClassificationIds.ToList()))
                    participationTotal = participationTotal + Me.WomenPregnantParticipation.Last()
                Else
                    Me.WomenPregnantParticipation.Add(0)
                End If
            End If

            Report798Logger.LogCalculationEnd(Me.ClosedMonths, currentMonth, "Pregnant Women Participation Count")
            'Fully Breastfeeding Women  = WICDetailCategoryID = 2, FullPartNonFullGivenID = 2 (FullyGiven), Serving Size =2

            Report798Logger.LogCalculationStart(Me.ClosedMonths, currentMonth, "Fully Breastfeeding Women Participation Count")
            ' Fully breastfeeding matches formula-given amount 2 only, while the partial set below
            ' takes 3, 4 or 5, so a WIC category 2 classification with any other amount is counted
            ' in neither.
            Dim di1FoodClassificationIds As IEnumerable(Of Integer) =
                (From e In foodClassifications
                 Where e.ctWicCategoryID = 2 And e.ctFormulaGivenAmountID = 2
                 Select e.ID)

            Dim di1MonthlyCategories As IEnumerable(Of MonthlyTotalWICCategory) =
                monthlyCategoriesByFcByMonth.Where(
                    Function(e) di1FoodClassificationIds.Contains(e.FoodClassificationID))
            If di1MonthlyCategories.Any() Then
                Dim dt1 As Integer = di1MonthlyCategories.Sum(Function(e) e.ParticipationCount)
                participationTotal = participationTotal + dt1
                Me.WomenFullyBreastfeedingParticipation.Add(dt1)
            Else
                If currentMonth.StartDate <= Me.ReportMonth Then
                    Me.WomenFullyBreastfeedingParticipation.Add(Participation.GetParticipationCountByStateMonthFoodClassifications(
                                                                    Me.StateAgencyID, participationMonthId,
                                                                    di1FoodClassificationIds.ToList()))
                    participationTotal = participationTotal + Me.WomenFullyBreastfeedingParticipation.Last()
                Else
                    Me.WomenFullyBreastfeedingParticipation.Add(0)
                End If
            End If

            Report798Logger.LogCalculationEnd(Me.ClosedMonths, currentMonth, "Fully Breastfeeding Women Participation Count")
            'Partially Breastfeeding Women  = WICDetailCategoryID = 2,
            'FullPartNonFullGivenID = 3, 4, or 5 (PartialGivenFirst/Second/None), Serving Size =2 to 3 (not evaluated in here)

            Report798Logger.LogCalculationStart(Me.ClosedMonths, currentMonth, "Partially Breastfeeding Women Participation Count")
            ' Any of the three amounts qualifies; their counts are summed into one value for the
            ' month.
            Dim di2FoodClassificationIds As IEnumerable(Of Integer) =
                (From e In foodClassifications
                 Where e.ctWicCategoryID = 2 And _
                     (e.ctFormulaGivenAmountID = 3 Or
                     e.ctFormulaGivenAmountID = 4 Or
                     e.ctFormulaGivenAmountID = 5)
                 Select e.ID)

            Dim di2MonthlyCategories As IEnumerable(Of MonthlyTotalWICCategory) =
                monthlyCategoriesByFcByMonth.Where(
                    Function(e) di2FoodClassificationIds.Contains(e.FoodClassificationID))

            If di2MonthlyCategories.Any() Then
                Dim dt2 As Integer = di2MonthlyCategories.Sum(Function(e) e.ParticipationCount)
                participationTotal = participationTotal + dt2
                Me.WomenPartiallyBreastfeedingParticipation.Add(dt2)
            Else
                If currentMonth.StartDate <= Me.ReportMonth Then
                    Me.WomenPartiallyBreastfeedingParticipation.Add(Participation.GetParticipationCountByStateMonthFoodClassifications(
                                                                        Me.StateAgencyID, participationMonthId,
                di2FoodClassificationIds.ToList()))
                    participationTotal = participationTotal + Me.WomenPartiallyBreastfeedingParticipation.Last()
                Else
                    Me.WomenPartiallyBreastfeedingParticipation.Add(0)
                End If
            End If

            Report798Logger.LogCalculationEnd(Me.ClosedMonths, currentMonth, "Partially Breastfeeding Women Participation Count")
            'Postpartum Women  = WICDetailCategoryID = 3, Serving Size =4
            Report798Logger.LogCalculationStart(Me.ClosedMonths, currentMonth, "Postpartum Women Participation Count")
            Dim pp1FoodClassificationIds As IEnumerable(Of Integer) =
                (From e In foodClassifications
                 Where e.ctWicCategoryID = 3
                 Select e.ID)

            Dim pp1MonthlyCategories As IEnumerable(Of MonthlyTotalWICCategory) =
                monthlyCategoriesByFcByMonth.Where(
                    Function(e) pp1FoodClassificationIds.Contains(e.FoodClassificationID))
            If pp1MonthlyCategories.Any() Then
                Dim ppt1 As Integer = pp1MonthlyCategories.Sum(Function(e) e.ParticipationCount)
                participationTotal = participationTotal + ppt1
                Me.WomenPostPartumParticipation.Add(ppt1)
            Else
                If currentMonth.StartDate <= Me.ReportMonth Then
                    Me.WomenPostPartumParticipation.Add(Participation.GetParticipationCountByStateMonthFoodClassifications(
                                                            Me.StateAgencyID, participationMonthId,
                                                            pp1FoodClassificationIds.ToList()))
                    participationTotal = participationTotal + Me.WomenPostPartumParticipation.Last()
                Else
                    Me.WomenPostPartumParticipation.Add(0)
                End If
            End If

            Report798Logger.LogCalculationEnd(Me.ClosedMonths, currentMonth, "Postpartum Women Participation Count")
            'Fully Breastfed Infants  = WICDetailCategoryID = 4, FullPartNonFullGivenID = 2, Serving Size =2
            Report798Logger.LogCalculationStart(Me.ClosedMonths, currentMonth, "Fully Breastfed Infant Participation Count")
            ' Infants are split by formula-given amount: 2 here, 3 or 4 for partially breastfed,
            ' and 5 for fully formula-fed.
            Dim ifi1FoodClassificationIds As IEnumerable(Of Integer) =
                (From e In foodClassifications
                 Where e.ctWicCategoryID = 4 And e.ctFormulaGivenAmountID = 2
                 Select e.ID)

            Dim ifi1MonthlyCategories As IEnumerable(Of MonthlyTotalWICCategory) =
                monthlyCategoriesByFcByMonth.Where(
                    Function(e) ifi1FoodClassificationIds.Contains(e.FoodClassificationID))

            If ifi1MonthlyCategories.Any() Then
                Dim ifi1Total As Integer = ifi1MonthlyCategories.Sum(Function(e) e.ParticipationCount)
                participationTotal = participationTotal + ifi1Total
                Me.InfantsFullyBreastfedParticipation.Add(ifi1Total)
            Else
                If currentMonth.StartDate <= Me.ReportMonth Then
                    Me.InfantsFullyBreastfedParticipation.Add(
                        Participation.GetParticipationCountByStateMonthFoodClassifications(Me.StateAgencyID,
                                                                                           participationMonthId,
                ifi1FoodClassificationIds.ToList()))
                    participationTotal = participationTotal + Me.InfantsFullyBreastfedParticipation.Last()
                Else
                    Me.InfantsFullyBreastfedParticipation.Add(0)
                End If
            End If

            Report798Logger.LogCalculationEnd(Me.ClosedMonths, currentMonth, "Fully Breastfed Infant Participation Count")

            'Partially Breastfed Infants  = WICDetailCategoryID = 4, FullPartNonFullGivenID = 3 and 4, Serving Size =5 to 6
            Report798Logger.LogCalculationStart(Me.ClosedMonths, currentMonth, "Partially Breastfed Infant Participation Count")
            ' Amount 5 is excluded here because it forms the fully formula-fed group below.
            Dim ifi2FoodClassificationIds As IEnumerable(Of Integer) =
                (From e In foodClassifications
                 Where e.ctWicCategoryID = 4 And _
                     (e.ctFormulaGivenAmountID = 3 Or
                     e.ctFormulaGivenAmountID = 4)
                 Select e.ID)

            Dim ifi2MonthlyCategories As IEnumerable(Of MonthlyTotalWICCategory) =
                monthlyCategoriesByFcByMonth.Where(
                    Function(e) ifi2FoodClassificationIds.Contains(e.FoodClassificationID))

            If ifi2MonthlyCategories.Any() Then
                Dim ifi2Total As Integer = ifi2MonthlyCategories.Sum(Function(e) e.ParticipationCount)
                participationTotal = participationTotal + ifi2Total
                Me.InfantsPartiallyBreastfedParticipation.Add(ifi2Total)
            Else
                If currentMonth.StartDate <= Me.ReportMonth Then
                    Me.InfantsPartiallyBreastfedParticipation.Add(
                        Participation.GetParticipationCountByStateMonthFoodClassifications(Me.StateAgencyID,
                                                                                           participationMonthId,
                ifi2FoodClassificationIds.ToList()))
                    participationTotal = participationTotal + Me.InfantsPartiallyBreastfedParticipation.Last()
                Else
                    Me.InfantsPartiallyBreastfedParticipation.Add(0)
                End If
            End If

            Report798Logger.LogCalculationEnd(Me.ClosedMonths, currentMonth, "Partially Breastfed Infant Participation Count")

            'Fully-formula Infant Participations

            Report798Logger.LogCalculationStart(Me.ClosedMonths, currentMonth, "Fully Formula Fed Infant Participation Count")
            ' A classification with WIC category 4 and any amount other than 2 to 5 is counted in
            ' no infant group.
            Dim ifi3FoodClassificationIds As IEnumerable(Of Integer) =
                (From e In foodClassifications
                 Where
                     (e.ctWicCategoryID = 4 And e.ctFormulaGivenAmountID = 5)
                 Select e.ID)

            Dim ifi3MonthlyCategories As IEnumerable(Of MonthlyTotalWICCategory) =
                monthlyCategoriesByFcByMonth.Where(
                    Function(e) ifi3FoodClassificationIds.Contains(e.FoodClassificationID))

            If ifi3MonthlyCategories.Any() Then
                Dim ifi3Total As Integer = ifi3MonthlyCategories.Sum(Function(e) e.ParticipationCount)
                participationTotal = participationTotal + ifi3Total
                Me.InfantsFullyFormulaFedParticipation.Add(ifi3Total)
            Else
                If currentMonth.StartDate <= Me.ReportMonth Then
                    Me.InfantsFullyFormulaFedParticipation.Add(
                        Participation.GetParticipationCountByStateMonthFoodClassifications(Me.StateAgencyID,
                                                                                           participationMonthId,
                ifi3FoodClassificationIds.ToList()))
                    participationTotal = participationTotal + Me.InfantsFullyFormulaFedParticipation.Last()
                Else
                    Me.InfantsFullyFormulaFedParticipation.Add(0)
                End If
            End If

            Report798Logger.LogCalculationEnd(Me.ClosedMonths, currentMonth, "Fully Formula Fed Infant Participation Count")

            'Child Participations

            Report798Logger.LogCalculationStart(Me.ClosedMonths, currentMonth, "Child Participation Count")
            ' Children are matched on WIC category 5 alone, with no formula-given amount filter.
            Dim ch1FoodClassificationIds As IEnumerable(Of Integer) =
                (From e In foodClassifications
                 Where e.ctWicCategoryID = 5
                 Select e.ID)

            Dim ch1MonthlyCategories As IEnumerable(Of MonthlyTotalWICCategory) =
                monthlyCategoriesByFcByMonth.Where(
                    Function(e) ch1FoodClassificationIds.Contains(e.FoodClassificationID))

            If ch1MonthlyCategories.Any() Then
                Dim cht1 As Integer = ch1MonthlyCategories.Sum(Function(e) e.ParticipationCount)
                participationTotal = participationTotal + cht1
                Me.ChildrenParticipation.Add(cht1)
            Else
                If currentMonth.StartDate <= Me.ReportMonth Then
                    Me.ChildrenParticipation.Add(Participation.GetParticipationCountByStateMonthFoodClassifications(
                                                    Me.StateAgencyID, participationMonthId,
            ch1FoodClassificationIds.ToList()))
                    participationTotal = participationTotal + Me.ChildrenParticipation.Last()
                Else
                    Me.ChildrenParticipation.Add(0)
                End If

            End If

            Report798Logger.LogCalculationEnd(Me.ClosedMonths, currentMonth, "Child Participation Count")

            'Total Participation 
            Report798Logger.LogCalculationStart(Me.ClosedMonths, currentMonth, "Total Participation Count")

            ' Only a month whose eight counts sum to zero takes the forecaster's projection. The
            ' category lists keep their zeros, so the total can then differ from the sum of its
            ' parts.
            If participationTotal > 0 Then
                Me.TotalParticipation.Add(participationTotal)
            Else
                ' With no closed month, the basis passed here is 0.
                Me.TotalParticipation.Add(Me.Forecaster.GetProjectedFederalParticipation(currentMonth.ID, maxClosedMonthId))
            End If

            Report798Logger.LogCalculationEnd(Me.ClosedMonths, currentMonth, "Total Participation Count")
        Next
        Report798Logger.LogEnd("CalculateFederalParticipation")
    End Sub

    ''' <summary>
    ''' Closed months copy every NSA figure from the close record; open months, including those past
    ''' ReportMonth, sum accounting categories over their dates and carry an even share of the
    ''' remaining NSA funds.
    ''' </summary>
    Private Sub CalculateNsaLineItems()
        Report798Logger.LogStart("CalculateNsaLineItems")
        Me.NsaGrossOutlays = New List(Of Integer)(12)
        Me.NsaProgramIncome = New List(Of Integer)(12)
        Me.NsaPostpaymentVendorCollections = New List(Of Integer)(12)
        Me.NsaParticipantCollections = New List(Of Integer)(12)
        Me.NsaOtherCredits = New List(Of Integer)(12)
        Me.NsaEstimatedFutureMonthObligations = New List(Of Integer)(12)

        ' Stays 0 unless between 1 and 11 months are closed, so a year with none or all closed
        ' gets no future-month estimate.
        Dim estimatedFutureMonthObligation As Decimal = 0
        ' Count runs over months up to ReportMonth only, as ClosedMonths was filtered that way.
        If Me.ClosedMonths.Count > 0 And Me.ClosedMonths.Count < 12 Then
            Report798Logger.LogStart("_MonthlyNsaEstimatedFutureMonthObligations")
            Dim maxClosedMonth As ParticipationMonth =
                    Me.ParticipationMonths.Where(Function(o) Me.ClosedMonths.ContainsKey(o.ID)) _
                    .OrderBy(Function(o) o.StartDate) _
                    .Last()

            ' Participation months without a close record; within the 1-to-11 range above, this is
            ' at least 1 whenever every closed key is one of these months.
            Dim unclosedMonthCount As Integer = Me.ParticipationMonths.Where(Function(o) Not Me.ClosedMonths.ContainsKey(o.ID)) _
                .Count()

            'Sum of NSA funding received for the FY divided by the number of unclosed participation months in the FY
            Dim nsaFundId As Integer = Fund.GetFundIDByExpenseRevenueCategory(2,
                                                                           Me.CurrentFiscalYear.StartDate)

            ' NSA fund granted to the agency over the whole fiscal year, looked up by the fund
            ' tied to expense or revenue category 2 as of the year's start.
            Dim nsaFunding As List(Of FundingByDate) = GrantAllocation.GetFundAmountByDateRange(Me.StateAgencyID, nsaFundId,
                                                                                         Me.CurrentFiscalYear.StartDate,
                                                                                         Me.CurrentFiscalYear.EndDate)
            ' DefaultIfEmpty makes an empty funding list sum to 0 instead of throwing.
            Dim nsaFundingAmount As Decimal = nsaFunding.Select(Function(o) o.Funding).DefaultIfEmpty().Sum()
            Dim nsaSpendingAmount As Decimal = StateAccountingTransaction.GetSpendingByStateAgencyAndFund(
                Me.StateAgencyID,
                nsaFundId,
                Me.CurrentFiscalYear.StartDate,
                Me.CurrentFiscalYear.EndDate)

            ' Funding plus spending, split evenly over open months. Example: funding 120,000 and
            ' spending of −60,000 with 4 open months give (120,000 − 60,000) / 4 = 15,000 per open
            ' month.
            estimatedFutureMonthObligation = (nsaFundingAmount + nsaSpendingAmount) / unclosedMonthCount
            Report798Logger.LogEnd("_MonthlyNsaEstimatedFutureMonthObligations")
        End If

        For Each currentMonth In Me.ParticipationMonths
            ' Closed months take all NSA figures from the close record and carry no future-month
            ' estimate.
            If Me.ClosedMonths.ContainsKey(currentMonth.ID) Then
                Report798Logger.LogCalculationStart(Me.ClosedMonths, currentMonth, "NsaGrossOutlays, NsaProgramIncome, NsaPostpaymentVendorCollections, NsaParticipantCollections, NsaOtherCredits, NsaEstimatedFutureMonthObligations")
                Dim closedMonth = Me.ClosedMonths(currentMonth.ID)
                ' Rounded half to even, like every stored figure.
                Me.NsaGrossOutlays.Add(Convert.ToInt32(closedMonth.NsaFundCost))

                Me.NsaProgramIncome.Add(Convert.ToInt32(closedMonth.NsaProgramIncome))

                Me.NsaPostpaymentVendorCollections.Add(
                    Convert.ToInt32(closedMonth.NsaPostPaymentVendorCollections))

                Me.NsaParticipantCollections.Add(Convert.ToInt32(closedMonth.NsaParticipantCollections))

                Me.NsaOtherCredits.Add(Convert.ToInt32(closedMonth.NsaOtherCredits))

                Me.NsaEstimatedFutureMonthObligations.Add(0)
                Report798Logger.LogCalculationEnd(Me.ClosedMonths, currentMonth, "NsaGrossOutlays, NsaProgramIncome, NsaPostpaymentVendorCollections, NsaParticipantCollections, NsaOtherCredits, NsaEstimatedFutureMonthObligations")
            Else
                ' Open-month NSA figures are computed from accounting data, with no separate
                ' branch for months past ReportMonth.
                Report798Logger.LogCalculationStart(Me.ClosedMonths, currentMonth, "NsaGrossOutlays")

                'Fifth Nsa categories:
                '2 - Personnel
                '3 - Supplies
                '4 - Infrastructure
                '5 - Travel
                '6 - Equipment
                Dim spendingTransactionCategories As Integer() = New Integer() {2, 3, 4, 5, 6}

                ' Rounded and then negated, like the food gross outlays, so these spending
                ' categories show with the opposite sign to the credit lines.
                Me.NsaGrossOutlays.Add(
                    (-1 *
                    Convert.ToInt32(
                        StateAccountingTransaction.CalculateStateSpendingByCategories(Me.StateAgencyID, spendingTransactionCategories.ToList(),
                                                         currentMonth.StartDate,
                                                         currentMonth.EndDate))))

                Report798Logger.LogCalculationEnd(Me.ClosedMonths, currentMonth, "NsaGrossOutlays")
                Report798Logger.LogCalculationStart(Me.ClosedMonths, currentMonth, "NsaProgramIncome")

                'Fourth NSA categories:
                '18 - FNS NotFood
                '16 - Infrastructure
                '26 - Infrastructure Not Food
                '25 - User Allocated Income
                '34 - Interest
                '22 - FNS Program Income
                spendingTransactionCategories = {18, 16, 26, 25, 34, 22}

                ' The complement of the food rule: the NSA line sums its categories only when
                ' program income is not allocated to food.
                If Not Me.AllocateProgramIncomeToFood Then

                    Me.NsaProgramIncome.Add(
                        Convert.ToInt32(
                            StateAccountingTransaction.CalculateStateSpendingByCategories(Me.StateAgencyID, spendingTransactionCategories.ToList(),
                                                             currentMonth.StartDate,
                                                             currentMonth.EndDate)))
                Else
                    Me.NsaProgramIncome.Add(0)
                End If

                Report798Logger.LogCalculationEnd(Me.ClosedMonths, currentMonth, "NsaProgramIncome")
                Report798Logger.LogCalculationStart(Me.ClosedMonths, currentMonth, "NsaPostpaymentVendorCollections")

                'First NSA Category:
                '32 - Prepayment Vendor Collection
                spendingTransactionCategories = {32}

                ' Kept with the sign the accounting call returns, like every NSA credit line.
                Me.NsaPostpaymentVendorCollections.Add(
                    Convert.ToInt32(
                        StateAccountingTransaction.CalculateStateSpendingByCategories(Me.StateAgencyID, spendingTransactionCategories.ToList(),
                                                         currentMonth.StartDate,
                                                         currentMonth.EndDate)))
                Report798Logger.LogCalculationEnd(Me.ClosedMonths, currentMonth, "NsaPostpaymentVendorCollections")
                Report798Logger.LogCalculationStart(Me.ClosedMonths, currentMonth, "NsaParticipantCollections")
                'First NSA Category:
                '28 - Voucher Sales
                spendingTransactionCategories = {28}


                Me.NsaParticipantCollections.Add(
                    Convert.ToInt32(
                        StateAccountingTransaction.CalculateStateSpendingByCategories(Me.StateAgencyID, spendingTransactionCategories.ToList(),
                                                         currentMonth.StartDate,
                                                         currentMonth.EndDate)))

                Report798Logger.LogCalculationEnd(Me.ClosedMonths, currentMonth, "NsaParticipantCollections")
                Report798Logger.LogCalculationStart(Me.ClosedMonths, currentMonth, "NsaOtherCredits")

                'Second NSA Categories:
                '30 - Third Party Reimbursement
                '23 - Nutritional Education
                spendingTransactionCategories = {30, 23}


                ' Both categories are summed in one call and rounded once.
                Me.NsaOtherCredits.Add(Convert.ToInt32(StateAccountingTransaction.CalculateStateSpendingByCategories(Me.StateAgencyID, spendingTransactionCategories.ToList(),
                                                                                                      currentMonth.StartDate,
                                                                                                      currentMonth.EndDate)))
                Report798Logger.LogCalculationEnd(Me.ClosedMonths, currentMonth, "NsaOtherCredits")
                Report798Logger.LogCalculationStart(Me.ClosedMonths, currentMonth, "NsaEstimatedFutureMonthObligations")

                ' Every open month receives the same share computed before the loop, rounded to a
                ' whole unit.
                Me.NsaEstimatedFutureMonthObligations.Add(Convert.ToInt32(estimatedFutureMonthObligation))
                Report798Logger.LogCalculationEnd(Me.ClosedMonths, currentMonth, "NsaEstimatedFutureMonthObligations")
            End If
        Next
        ' Runs after the loop because it yields one report-month figure.
        CalculateNsaUnliquidatedObligations()
        Report798Logger.LogEnd("CalculateNsaLineItems")
    End Sub

    ''' <summary>
    ''' Fetches encumbrances for the listed NSA expense categories as of the report month's last
    ''' day.
    ''' </summary>
    Private Sub CalculateNsaUnliquidatedObligations()
        Report798Logger.LogStart("CalculateNsaUnliquidatedObligations")
        'Retrieve unliquidated obligations for each NSA category from StateAccountingPreTransaction table
        'dated on the last date of the report month
        'Expense categories for which unliquidated obligations will be fetched
        'PreTran expense categories:
        '2 - Nsa - Personnel
        '3 - Nsa - Supplies
        '4 - Nsa - Infrastructure
        '5 - Nsa - Travel
        '6 - Nsa - Equipment
        '14 - Nsa - Fringe Benefit
        '16 - Nsa - Infrastructure
        '18 - Nsa - FNS not food
        '22 - Nsa - FNS Program Income
        '25 - Nsa - UserallocatedIncome
        '26 - Nsa - Infrastructure not food
        '28 - Nsa - Voucher Sales
        '30 - Nsa - Medicaid
        '32 - Nsa - Prepayment Vendor Collections
        '34 - Nsa - Interest
        Dim reportDate As Date = Me.ReportMonth.AddMonths(1).AddDays(-1)
        Dim preTranExpenseCategoryIds As Integer() = {14, 16, 18, 22, 25, 2, 3, 4, 6, 26, 5, 28, 30, 32, 34}

        ' Dated from ReportMonth directly, while the food version builds its date from
        ' ReportParticipationMonth; both give the report month's last day.
        Me.NsaUnliquidatedObligations =
            Convert.ToInt32(StateAccountingPreTransaction.GetEncumbrancesByExpenseCategoryAndDate(
                Me.StateAgencyID, reportDate, preTranExpenseCategoryIds.ToList()))

        Report798Logger.LogEnd("CalculateNsaUnliquidatedObligations")
    End Sub

    ''' <summary>
    ''' Fills the page-two single values, each rounded half to even; the read-only properties below
    ''' combine them with the per-month totals.
    ''' </summary>
    Private Sub CalculatePage2()
        Report798Logger.LogStart("CalculatePage2")

        Report798Logger.LogStart("Line 29 - FormulaGrantFood")
        ' Food and NSA grants for the current fiscal year, looked up by the year's ID.
        Me.FormulaGrantFood = Convert.ToInt32(Grant.GetCurrentFoodGrantAmount(Me.StateAgencyID, Me.CurrentFiscalYear.ID))
        Report798Logger.LogEnd("Line 29 - FormulaGrantFood")
        Report798Logger.LogStart("Line 29 - FormulaGrantNSA")
        Me.FormulaGrantNSA = Convert.ToInt32(Grant.GetCurrentNsaGrantAmount(Me.StateAgencyID, Me.CurrentFiscalYear.ID))
        Report798Logger.LogEnd("Line 29 - FormulaGrantNSA")

        Report798Logger.LogStart("Line 30a - SpendforwardFromPriorYear")
        ' Taken from the prior fiscal year and kept with its returned sign, unlike the outgoing
        ' spendforward below, which is negated.
        Me.SpendforwardFromPriorYear =
            Convert.ToInt32(
                StateAccountingYearEndConversion.GetNSAForwardSpendAmountByFY(Me.PriorFiscalYear))
        Report798Logger.LogEnd("Line 30a - SpendforwardFromPriorYear")

        Report798Logger.LogStart("Line 30b - BackspendToPriorYear")
        ' The dictionary must contain both "Food" and "NSA" keys; a missing key makes the indexer
        ' throw KeyNotFoundException and stops the report.
        Dim backspendToPriorYear As Dictionary(Of String, Decimal) =
                StateAccountingYearEndConversion.GetFoodandNSABackSpendAmountByFY(
                    Me.CurrentFiscalYear)
        ' Stored negated, so backspend to the prior year lowers the current year's subtotals.
        Me.BackspendToPriorYearFood = -1 * Convert.ToInt32(backspendToPriorYear("Food"))
        Me.BackspendToPriorYearNsa = -1 * Convert.ToInt32(backspendToPriorYear("NSA"))
        Report798Logger.LogEnd("Line 30b - BackspendToPriorYear")

        Report798Logger.LogStart("Line 36a - ConversionFoodToNsa")
        ' Conversion types 1 and 2 are summed together, and the result is negated so it lowers the
        ' food balance.
        Dim convTypeIDs = New Integer() {1, 2}
        Me.ConversionFoodToNsa =
            -1 * Convert.ToInt32(FundConversion.GetConversionAmount(Me.StateAgencyID, Me.CurrentFiscalYear.ID, convTypeIDs.ToList()))
        Report798Logger.LogEnd("Line 36a - ConversionFoodToNsa")
        Report798Logger.LogStart("Line 36b - ConversionNsaToFood")
        convTypeIDs = New Integer() {3}
        ' Type 3 is kept with its returned sign; the balance properties add it to food and its
        ' negative to NSA.
        Me.ConversionNsaToFood =
            Convert.ToInt32(FundConversion.GetConversionAmount(Me.StateAgencyID, Me.CurrentFiscalYear.ID, convTypeIDs.ToList()))
        Report798Logger.LogEnd("Line 36b - ConversionNsaToFood")

        Report798Logger.LogStart("Line 38a - SpendforwardToFollowingYear")
        ' The current year's spendforward is stored negated; SpendforwardAttributedToCollections
        ' negates it back.
        Me.SpendforwardToFollowingYear =
            -1 * Convert.ToInt32(StateAccountingYearEndConversion.GetNSAForwardSpendAmountByFY(Me.CurrentFiscalYear))
        Report798Logger.LogEnd("Line 38a - SpendforwardToFollowingYear")
        Report798Logger.LogStart("Line 38b - BackspendFromFollowingYear")
        Dim backspendFromFollowingYear As Dictionary(Of String, Decimal) =
                StateAccountingYearEndConversion.GetFoodandNSABackSpendAmountByFY(Me.NextFiscalYear)
        ' Kept with its returned sign, unlike the backspend to the prior year.
        Me.BackspendFromFollowingYearFood = Convert.ToInt32(backspendFromFollowingYear("Food"))
        Me.BackspendFromFollowingYearNsa = Convert.ToInt32(backspendFromFollowingYear("NSA"))
        Report798Logger.LogEnd("Line 38b - BackspendFromFollowingYear")
        Report798Logger.LogStart("Line 40a - PreliminaryRecovery")

        'PreliminaryRecoveryFood and PreliminaryRecoveryNsa should always be set to 0 as it is always replaced by the 136 report import. It does not affect the calculations for
        'FNS Report
        If AreAllMonthsClosed = False Then     'If the Fiscal Year is not closed, then just create an empty row with values 0 for food and nsa

            Me.PreliminaryRecoveryFood = 0
            Me.PreliminaryRecoveryNsa = 0

        Else      'If the Fiscal Year is closed, then create a row with the values 0 for food and nsa

            Me.PreliminaryRecoveryFood = 0
            Me.PreliminaryRecoveryNsa = 0

        End If
        Report798Logger.LogEnd("Line 40a - PreliminaryRecovery")
        Report798Logger.LogStart("Line 40b - CashTransfers")
        ' Cash transfers are not computed; both sides are always 0.
        Me.CashTransfersFood = 0
        Me.CashTransfersNsa = 0

        Report798Logger.LogEnd("Line 40b - CashTransfers")

        Report798Logger.LogStart("Line 42 - BreastPumpEncumbrancesFood")
        'ExpenseCategoryId =13 - BreastPumpEncumbranceAmount for Food
        Dim preTranExpenseCategoryIds As Integer() = {13}
        ' Unlike the unliquidated obligation figures, these encumbrances are looked up by fiscal
        ' year ID rather than by date.
        Me.BreastPumpEncumbrancesFood = Convert.ToInt32(StateAccountingPreTransaction.GetEncumbrancesByExpenseCategory(
            Me.StateAgencyID, Me.CurrentFiscalYear.ID, preTranExpenseCategoryIds.ToList()))
        Report798Logger.LogEnd("Line 42 - BreastPumpEncumbrancesFood")
        Report798Logger.LogStart("Line 42 - BreastPumpEncumbrancesNsa")
        preTranExpenseCategoryIds = {14}
        ' Category 14 is read for the NSA side using the same fiscal-year lookup.
        Me.BreastPumpEncumbrancesNsa = Convert.ToInt32(StateAccountingPreTransaction.GetEncumbrancesByExpenseCategory(
            Me.StateAgencyID, Me.CurrentFiscalYear.ID, preTranExpenseCategoryIds.ToList()))

        'Get Average Migrant Participation for the year
        Report798Logger.LogEnd("Line 42 - BreastPumpEncumbrancesNsa")
        Report798Logger.LogStart("Line 44 - AverageMigrantParticipation")
        ' The only page-two value that depends on the report month rather than the fiscal year,
        ' via the report participation month's ID.
        Me.AverageMigrantParticipation = Participation.GetAverageMigrantParticipationJulyToJune(Me.StateAgencyID, ReportParticipationMonth.ID)

        Report798Logger.LogEnd("Line 44 - AverageMigrantParticipation")

        Report798Logger.LogEnd("CalculatePage2")
    End Sub

#End Region


#Region "UploadReport"
    ''' <summary>
    ''' Shared; reads a workbook with one column per participation month and returns a status
    ''' message. A Return inside the Try still runs the Finally block, which closes the workbook and
    ''' quits Excel.
    ''' </summary>
    Public Shared Function Upload798Report(ByVal FilePath As String) As String
        'Create an instance of Excel
        Dim env As New Excel.Application

        'Open the excel import file
        Dim wb As Excel.Workbook = env.Workbooks.Open(FilePath)

        ' Outer lists for close records, per-month clinic lists and per-month participation lists;
        ' a month adds an entry only when it has data, so positions here do not line up with month
        ' order.
        Dim MonthEndCloses As New List(Of MonthEndClose)(12)
        Dim MonthlyTotalWICCategories As New List(Of List(Of MonthlyTotalWICCategory))(12)
        Dim MonthEndCloseClinics As New List(Of List(Of MonthEndCloseClinic))(12)

        ' Loaded before the Try, so an exception here reaches the caller instead of becoming a
        ' status message.
        Dim foodClassifications As List(Of FoodClassification) = FoodClassification.GetAll()

        Try

            ' Loaded once and matched to clinic sheet rows by alternate ID inside the month loop.
            Dim clinics As IList(Of Clinic) = Clinic.GetAllClinics(False)

            If wb IsNot Nothing Then
                ' Worksheet 1 holds the amounts, counts and costs; worksheet 3 holds one clinic
                ' per row.
                Dim excel798Sheet1 As Excel.Worksheet = wb.Worksheets(1)
                Dim excel798Sheet3 As Excel.Worksheet = wb.Worksheets(3)

                Dim excelClinicRange As Excel.Range = excel798Sheet3.UsedRange
                ' Row count of the clinic sheet's used range, which bounds the clinic loop below.
                Dim clinicCount As Integer = excelClinicRange.Rows.Count

                Dim SaID As Object = excel798Sheet1.Range("A8").Value2
                ' Convert.ToInt32 returns 0 for an empty cell, whose Value2 is Nothing, and rounds
                ' a numeric cell's Double half to even.
                Dim uploadStateAgencyID As Integer = Convert.ToInt32(SaID)

                ' Zero is rejected as an agency ID, which also catches an empty A8 cell.
                If uploadStateAgencyID = 0 Then
                    Return "Invalid or empty State Agency ID"
                End If
                Dim fYear As Object = excel798Sheet1.Range("E6").Value2

                ' Checked before conversion, because Convert.ToInt32 would turn an empty cell into
                ' 0 and look up fiscal year 0.
                If fYear Is Nothing OrElse String.IsNullOrEmpty(fYear.ToString()) Then
                    Return "Invalid or empty Fiscal Year"
                End If

                ' A numeric cell arrives as a Double and is rounded half to even.
                Dim fiscalYearNumber As Integer = Convert.ToInt32(fYear)

                ' When no fiscal year record matches, the If below is skipped and the function
                ' reaches the Return Nothing after the Try.
                Dim fiscalYr As FiscalYear = FiscalYear.GetFiscalYear(fiscalYearNumber, YearTypeEnum.Federal)

                If fiscalYr IsNot Nothing Then

                    ' Sorted by start date so the fiscal year's first month reads column B, the
                    ' next C, and so on through column M for 12 months.
                    Dim PartMonths As IEnumerable(Of ParticipationMonth) = ParticipationMonth.GetInRange(fiscalYr.StartDate,
                                                                 fiscalYr.EndDate).OrderBy(Function(e) e.StartDate)

                    ' Month amounts start in column B and clinic counts one column to the right in
                    ' C; both letters advance together once per month.
                    Dim participationMonthRowIndexInExcel As Char = "B"
                    Dim clinicRowIndexInExcel As Char = "C"
                    For Each partMonth In PartMonths

                        ' Counts how many of the amount cells below are zero. The month's
                        ' close record is saved unless all 11 of them are.
                        Dim monthEndclosedCounter As Integer = 0

                        ' A new record per month, tied to the participation month and the agency
                        ' ID from A8.
                        Dim monthEndCloseRecord As New MonthEndClose
                        ' Per-month lists, each added to its outer list only when it ends up
                        ' non-empty.
                        Dim monthlyTotalWICCategorys As New List(Of MonthlyTotalWICCategory)

                        Dim monthClinics As New List(Of MonthEndCloseClinic)

                        monthEndCloseRecord.ParticipationMonthID = partMonth.ID
                        monthEndCloseRecord.StateAgencyID = uploadStateAgencyID

                        'Line 1  - Food amount - Cell B11 sheet 1
                        Dim lineItem1 As Object = excel798Sheet1.Range(participationMonthRowIndexInExcel & "11").Value2
                        ' Convert.ToDecimal yields 0 for an empty cell, so a blank amount counts
                        ' toward the zero counter the same as a typed 0.
                        Dim FoodRedemptionAmountPaid As Decimal = Convert.ToDecimal(lineItem1)

                        If FoodRedemptionAmountPaid = 0D Then
                            monthEndclosedCounter = monthEndclosedCounter + 1

                        End If

                        monthEndCloseRecord.FoodRedemptionAmountPaid = FoodRedemptionAmountPaid ''MonthEndClose

                        'Line 2  - Rebates - Cell B12 sheet 1
                        Dim lineItem2 As Object = excel798Sheet1.Range(participationMonthRowIndexInExcel & "12").Value2
                        Dim rebateAmount As Decimal = Convert.ToDecimal(lineItem2)

                        If rebateAmount = 0D Then
                            monthEndclosedCounter = monthEndclosedCounter + 1

                        End If
                        monthEndCloseRecord.RebateAmount = rebateAmount ''MonthEndClose

                        'Line 10 - Program Income - Cell B20 sheet 1
                        Dim lineItem10 As Object = excel798Sheet1.Range(participationMonthRowIndexInExcel & "20").Value2
                        Dim programIncome As Decimal = Convert.ToDecimal(lineItem10)

                        If programIncome = 0D Then
                            monthEndclosedCounter = monthEndclosedCounter + 1

                        End If
                        monthEndCloseRecord.FoodProgramIncome = programIncome ''MonthEndClose


                        'Line 11 - Post Payment vendor collections  - Cell B21 sheet 1
                        Dim lineItem11 As Object = excel798Sheet1.Range(participationMonthRowIndexInExcel & "21").Value2
                        Dim postPaymentVendorCollections As Decimal = Convert.ToDecimal(lineItem11)

                        If postPaymentVendorCollections = 0D Then
                            monthEndclosedCounter = monthEndclosedCounter + 1

                        End If
                        monthEndCloseRecord.FoodPostPaymentVendorCollections = postPaymentVendorCollections ''MonthEndClose

                        'Line 12 - Participant collections  - Cell B22 sheet 1
                        Dim lineItem12 As Object = excel798Sheet1.Range(participationMonthRowIndexInExcel & "22").Value2
                        Dim participantCollections As Decimal = Convert.ToDecimal(lineItem12)

                        If participantCollections = 0D Then
                            monthEndclosedCounter = monthEndclosedCounter + 1

                        End If
                        monthEndCloseRecord.FoodParticipantCollections = participantCollections ''MonthEndClose

                        'Line 13 - Other credits  - Cell B23 sheet 1
                        Dim lineItem13 As Object = excel798Sheet1.Range(participationMonthRowIndexInExcel & "23").Value2
                        Dim otherCredits As Decimal = Convert.ToDecimal(lineItem13)

                        If otherCredits = 0D Then
                            monthEndclosedCounter = monthEndclosedCounter + 1

                        End If
                        monthEndCloseRecord.FoodOtherCredits = otherCredits ''MonthEndClose


                        'Line 14 - Month Closed  - Cell B25 sheet 1
                        Dim lineItem14 As Object = excel798Sheet1.Range(participationMonthRowIndexInExcel & "25").Value2
                        ' Convert.ToString of an empty cell gives an empty string, which is
                        ' handled as not closed.
                        Dim monthClosedFlag As String = Convert.ToString(lineItem14)

                        ' Only an exact, case-sensitive "Y" records the logged-in user and the
                        ' current time; any other value, including "y", stores the fixed user ID
                        ' and date shown.
                        If String.Equals(monthClosedFlag, "Y") = True Then
                            monthEndCloseRecord.MonthClosedByAppUserID = AppUser.LoggedInUser.ID ''MonthEndClose
                            monthEndCloseRecord.MonthClosedOnDateTime = TormevoDateTime.Now ''MonthEndClose
                        Else
                            monthEndCloseRecord.MonthClosedByAppUserID = 1 ''MonthEndClose
                            monthEndCloseRecord.MonthClosedOnDateTime = "1/1/1990" ''MonthEndClose
                        End If


                        'Line 15 - Food Breast Pump Unliquidated  - Cell B42 sheet 1
                        Dim lineItem15 As Object = excel798Sheet1.Range(participationMonthRowIndexInExcel & "42").Value2
                        ' This amount is stored as the record's NSA fund cost.
                        Dim foodBreastPumpUnliquidated As Decimal = Convert.ToDecimal(lineItem15)

                        If foodBreastPumpUnliquidated = 0D Then
                            monthEndclosedCounter = monthEndclosedCounter + 1

                        End If

                        'Assuming this to be the breast pump (food instrument) cost in MonthEndClose Table
                        monthEndCloseRecord.NsaFundCost = foodBreastPumpUnliquidated ''MonthEndClose

                        'Line 17 - Nsa Program Income - Cell B45 sheet 1
                        Dim lineItem17 As Object = excel798Sheet1.Range(participationMonthRowIndexInExcel & "45").Value2
                        Dim NsaProgramIncome As Decimal = Convert.ToDecimal(lineItem17)

                        If NsaProgramIncome = 0D Then
                            monthEndclosedCounter = monthEndclosedCounter + 1

                        End If

                        monthEndCloseRecord.NsaProgramIncome = NsaProgramIncome ''MonthEndClose

                        'Line 18 - Nsa Post Payment Vendor Collections - Cell B46 sheet 1
                        Dim lineItem18 As Object = excel798Sheet1.Range(participationMonthRowIndexInExcel & "46").Value2
                        Dim nsaPostPaymentCollections As Decimal = Convert.ToDecimal(lineItem18)

                        If nsaPostPaymentCollections = 0D Then
                            monthEndclosedCounter = monthEndclosedCounter + 1

                        End If

                        monthEndCloseRecord.NsaPostPaymentVendorCollections = nsaPostPaymentCollections ''MonthEndClose

                        'Line 19 - Vendor Collection - Cell B47 sheet 1
                        Dim lineItem19 As Object = excel798Sheet1.Range(participationMonthRowIndexInExcel & "47").Value2
                        Dim vendorCollection As Decimal = Convert.ToDecimal(lineItem19)

                        If vendorCollection = 0D Then
                            monthEndclosedCounter = monthEndclosedCounter + 1

                        End If

                        monthEndCloseRecord.NsaParticipantCollections = vendorCollection ''MonthEndClose

                        'Line 20 - Other Credits - Cell B48 sheet 1
                        Dim lineItem20 As Object = excel798Sheet1.Range(participationMonthRowIndexInExcel & "48").Value2
                        Dim NsaOtherCredits As Decimal = Convert.ToDecimal(lineItem20)

                        If NsaOtherCredits = 0D Then
                            monthEndclosedCounter = monthEndclosedCounter + 1

                        End If

                        monthEndCloseRecord.NsaOtherCredits = NsaOtherCredits ''MonthEndClose

                        ' Line 3 - (Food)
                        Dim lineItem3 As Object = excel798Sheet1.Range(participationMonthRowIndexInExcel & "29").Value2

                        'Line 4 - (Nsa)
                        Dim lineItem4 As Object = excel798Sheet1.Range(participationMonthRowIndexInExcel & "54").Value2

                        ' Count cells convert with Convert.ToInt32, rounding fractional counts
                        ' half to even; the paired cost cells keep their decimals.
                        Dim WomenPregnantCount As Integer = Convert.ToInt32(lineItem3)
                        Dim WomenPregnantAverageCost As Decimal = Convert.ToDecimal(lineItem4)

                        'Check if the value is not zero
                        If WomenPregnantCount <> 0 Then
                            ' The first classification with WIC category 1 receives the whole
                            ' count, even when several match.
                            Dim pregnantWomen As FoodClassification = (From x In foodClassifications
                                                                       Where x.ctWicCategoryID = 1).FirstOrDefault()

                            ' Each nonzero count yields one participation row with the month's
                            ' count and the cost from the paired cell lower in the same column.
                            Dim pregnantParticipation As New MonthlyTotalWICCategory With {.StateAgencyID = uploadStateAgencyID,
                        .ParticipationCount = WomenPregnantCount, .FoodClassificationID = pregnantWomen.ID,
                        .AverageFoodCost = WomenPregnantAverageCost, .ParticipationMonthID = partMonth.ID}

                            monthlyTotalWICCategorys.Add(pregnantParticipation)

                        End If

                        'Line 5 - WIC Category B - Breastfeeding Full Benefit (Food)
                        Dim lineItem5 As Object = excel798Sheet1.Range(participationMonthRowIndexInExcel & "30").Value2

                        'Line 6 - WIC Category B  - Breastfeeding Full Benefit (Nsa)
                        Dim lineItem6 As Object = excel798Sheet1.Range(participationMonthRowIndexInExcel & "55").Value2

                        Dim BreastFeedingWomenFullCount As Integer = Convert.ToInt32(lineItem5)
                        Dim BreastFeedingWomenFullCost As Decimal = Convert.ToDecimal(lineItem6)

                        'Check if the value is not zero
                        If BreastFeedingWomenFullCount <> 0 Then
                            ' Matches the same WIC category and formula-given amount pair as the
                            ' fully breastfeeding count on the report side.
                            Dim breastfeedingWomenFull As FoodClassification = (From x In foodClassifications
                                                                      Where x.ctWicCategoryID = 2 AndAlso x.ctFormulaGivenAmountID = 2).FirstOrDefault()

                            Dim breastFeedingWomenFullParticipation As New MonthlyTotalWICCategory With {.StateAgencyID = uploadStateAgencyID,
                        .ParticipationCount = BreastFeedingWomenFullCount, .FoodClassificationID = breastfeedingWomenFull.ID,
                        .AverageFoodCost = BreastFeedingWomenFullCost, .ParticipationMonthID = partMonth.ID}

                            monthlyTotalWICCategorys.Add(breastFeedingWomenFullParticipation)

                        End If

                        'Line 7 - WIC Category B - Breastfeeding Partial Benefit (Food)
                        Dim lineItem7 As Object = excel798Sheet1.Range(participationMonthRowIndexInExcel & "31").Value2

                        'Line 8 - WIC Category B - Breastfeeding Partial Benefit (Nsa)
                        Dim lineItem8 As Object = excel798Sheet1.Range(participationMonthRowIndexInExcel & "56").Value2

                        Dim BreastFeedingWomenPartialCount As Integer = Convert.ToInt32(lineItem7)
                        Dim BreastFeedingWomenPartialCost As Decimal = Convert.ToDecimal(lineItem8)

                        'Check if the value is not zero
                        If BreastFeedingWomenPartialCount <> 0 Then
                            Dim breastfeedingWomenPartial As FoodClassification = (From x In foodClassifications
                                                                      Where x.ctWicCategoryID = 2 AndAlso (x.ctFormulaGivenAmountID = 3 Or x.ctFormulaGivenAmountID = 4)).FirstOrDefault()

                            Dim breastFeedingWomenPartialParticipation As New MonthlyTotalWICCategory With {.StateAgencyID = uploadStateAgencyID,
                        .ParticipationCount = BreastFeedingWomenPartialCount, .FoodClassificationID = breastfeedingWomenPartial.ID,
                        .AverageFoodCost = BreastFeedingWomenPartialCost, .ParticipationMonthID = partMonth.ID}

                            monthlyTotalWICCategorys.Add(breastFeedingWomenPartialParticipation)

                        End If
                        'Line 9 - WIC Category C Postpartum Category (Food)
                        Dim lineItem9 As Object = excel798Sheet1.Range(participationMonthRowIndexInExcel & "32").Value2

                        'Line 10 - WIC Category C Postpartum Category (Nsa)
                        Dim lineItem10_b As Object = excel798Sheet1.Range(participationMonthRowIndexInExcel & "57").Value2

                        Dim PostPartumWomenCount As Integer = Convert.ToInt32(lineItem9)
                        Dim PostPartumWomenCost As Decimal = Convert.ToDecimal(lineItem10_b)

                        'Check if the value is not zero
                        If PostPartumWomenCount <> 0 Then
                            Dim postPartumWomen As FoodClassification = (From x In foodClassifications
                                                                      Where x.ctWicCategoryID = 3).FirstOrDefault()

                            Dim postPartumWomenParticipation As New MonthlyTotalWICCategory With {.StateAgencyID = uploadStateAgencyID,
                        .ParticipationCount = PostPartumWomenCount, .FoodClassificationID = postPartumWomen.ID,
                        .AverageFoodCost = PostPartumWomenCost, .ParticipationMonthID = partMonth.ID}

                            monthlyTotalWICCategorys.Add(postPartumWomenParticipation)

                        End If


                        'Line 11 - WIC Category D - Breastfed Infant Category-Full Benefit (Food)
                        Dim lineItem11_b As Object = excel798Sheet1.Range(participationMonthRowIndexInExcel & "34").Value2

                        'Line 12 - WIC Category D - Breastfed Infant Category-Full Benefit (Nsa)
                        Dim lineItem12_b As Object = excel798Sheet1.Range(participationMonthRowIndexInExcel & "58").Value2


                        Dim BreastFedInfantFullCount As Integer = Convert.ToInt32(lineItem11_b)
                        Dim BreastFedInfantFullCost As Decimal = Convert.ToDecimal(lineItem12_b)

                        'Check if the value is not zero
                        If BreastFedInfantFullCount <> 0 Then
                            ' Only the first matching classification is used; the count rows read
                            ' for each group skip rows 33 and 37 of the sheet.
                            Dim breastFedInfantFull As FoodClassification = (From x In foodClassifications
                                                                        Where x.ctWicCategoryID = 4 AndAlso x.ctFormulaGivenAmountID = 2).FirstOrDefault()

                            Dim breastFedInfantFullParticipation As New MonthlyTotalWICCategory With {.StateAgencyID = uploadStateAgencyID,
                        .ParticipationCount = BreastFedInfantFullCount, .FoodClassificationID = breastFedInfantFull.ID,
                        .AverageFoodCost = BreastFedInfantFullCost, .ParticipationMonthID = partMonth.ID}

                            monthlyTotalWICCategorys.Add(breastFedInfantFullParticipation)

                        End If

                        'Line 13 - WIC Category D - Breastfed Infant Category- Partial Benefit (Food)
                        Dim lineItem13_b As Object = excel798Sheet1.Range(participationMonthRowIndexInExcel & "35").Value2

                        'Line 14 - WIC Category D - Breastfed Infant Category- Partial Benefit (Nsa)
                        Dim lineItem14_b As Object = excel798Sheet1.Range(participationMonthRowIndexInExcel & "59").Value2

                        Dim BreastFedInfantPartialCount As Integer = Convert.ToInt32(lineItem13_b)
                        Dim BreastFedInfantPartialCost As Decimal = Convert.ToDecimal(lineItem14_b)

                        'Check if the value is not zero
                        If BreastFedInfantPartialCount <> 0 Then
                            Dim breastFedInfantPartial As FoodClassification = (From x In foodClassifications
                                                                        Where x.ctWicCategoryID = 4 AndAlso (x.ctFormulaGivenAmountID = 3 Or x.ctFormulaGivenAmountID = 4)).FirstOrDefault()

                            Dim breastFedInfantPartialParticipation As New MonthlyTotalWICCategory With {.StateAgencyID = uploadStateAgencyID,
                        .ParticipationCount = BreastFedInfantPartialCount, .FoodClassificationID = breastFedInfantPartial.ID,
                        .AverageFoodCost = BreastFedInfantPartialCost, .ParticipationMonthID = partMonth.ID}

                            monthlyTotalWICCategorys.Add(breastFedInfantPartialParticipation)

                        End If

                        'Line 15 - Fully Formula-Fed Infants (Food)
                        Dim lineItem15_b As Object = excel798Sheet1.Range(participationMonthRowIndexInExcel & "36").Value2

                        'Line 16 - Fully Formula-Fed Infants (Nsa)
                        Dim lineItem16_b As Object = excel798Sheet1.Range(participationMonthRowIndexInExcel & "60").Value2

                        Dim FormulaInfantCount As Integer = Convert.ToInt32(lineItem15_b)
                        Dim FormulaInfantCost As Decimal = Convert.ToDecimal(lineItem16_b)

                        'Check if the value is not zero
                        If FormulaInfantCount <> 0 Then
                            Dim formulaInfant As FoodClassification = (From x In foodClassifications
                                                                        Where x.ctWicCategoryID = 4 AndAlso x.ctFormulaGivenAmountID = 5).FirstOrDefault()

                            Dim formulaInfantParticipation As New MonthlyTotalWICCategory With {.StateAgencyID = uploadStateAgencyID,
                        .ParticipationCount = FormulaInfantCount, .FoodClassificationID = formulaInfant.ID,
                        .AverageFoodCost = FormulaInfantCost, .ParticipationMonthID = partMonth.ID}

                            monthlyTotalWICCategorys.Add(formulaInfantParticipation)

                        End If

                        'Line 17 - Child (Food)
                        Dim lineItem17_b As Object = excel798Sheet1.Range(participationMonthRowIndexInExcel & "38").Value2

                        'Line 18 - Child (Nsa)
                        Dim lineItem18_b As Object = excel798Sheet1.Range(participationMonthRowIndexInExcel & "61").Value2

                        Dim ChildCount As Integer = Convert.ToInt32(lineItem17_b)
                        Dim ChildCost As Decimal = Convert.ToDecimal(lineItem18_b)

                        'Check if the value is not zero
                        If ChildCount <> 0 Then
                            ' Child rows match on WIC category 5 alone, the same as the report
                            ' side.
                            Dim child As FoodClassification = (From x In foodClassifications
                                                                        Where x.ctWicCategoryID = 5).FirstOrDefault()

                            Dim childParticipation As New MonthlyTotalWICCategory With {.StateAgencyID = uploadStateAgencyID,
                        .ParticipationCount = ChildCount, .FoodClassificationID = child.ID,
                        .AverageFoodCost = ChildCost, .ParticipationMonthID = partMonth.ID}

                            monthlyTotalWICCategorys.Add(childParticipation)

                        End If


                        ' Only a month with at least one nonzero count adds its list, so months
                        ' without counts leave no entry.
                        If monthlyTotalWICCategorys.Count <> 0 Then
                            MonthlyTotalWICCategories.Add(monthlyTotalWICCategorys)
                        End If

                        ' The record's participation total is the sum of the eight counts, zeros
                        ' included.
                        monthEndCloseRecord.ParticipationCount = ChildCount + FormulaInfantCount + BreastFedInfantPartialCount + BreastFedInfantFullCount + PostPartumWomenCount + BreastFeedingWomenFullCount + BreastFeedingWomenPartialCount + WomenPregnantCount


                        ' A month whose eleven amounts are all zero is dropped even if its flag is
                        ' "Y"; its participation rows were already queued above and are still
                        ' uploaded.
                        If monthEndclosedCounter <> 11 Then
                            MonthEndCloses.Add(monthEndCloseRecord)
                        End If


                        ' If clinicCount = 0 The excel does not have clinic data
                        'Clinic count starts from 3
                        If clinicCount >= 3 Then
                            ' Rows 3 through clinicCount − 1 are read; with a used range of 10
                            ' rows, that is rows 3 to 9.
                            For i As Integer = 3 To clinicCount - 1

                                'Get the worksheet clinic code
                                Dim alternateClinicId As String = excel798Sheet3.Range("A" & i.ToString()).Value2.ToString()

                                'Line 1 - (numbered Line 4.)
                                Dim instrumentCount As Object = excel798Sheet3.Range(clinicRowIndexInExcel & i.ToString).Value2

                                ' Case-insensitive match on alternate ID through ToUpper;
                                ' FirstOrDefault gives 0 when no clinic matches, and such rows are
                                ' skipped.
                                Dim clinicID As Integer = (From c As Clinic In clinics
                                                              Where c.AlternateId.ToUpper = alternateClinicId.ToUpper).Select(Function(_c) _c.ID).FirstOrDefault

                                Dim currentClinicCount = Convert.ToInt32(instrumentCount)
                                If clinicID <> 0 Then
                                    ' Only a positive count creates a record; cost, rebate and
                                    ' enrollment fields are set to zero because the sheet supplies
                                    ' only the count.
                                    If currentClinicCount > 0 Then
                                        Dim closeClinic As New MonthEndCloseClinic
                                        With closeClinic

                                            .ParticipationMonthID = partMonth.ID
                                            .ClinicID = clinicID
                                            ' Clinic records take the logged-in user and current
                                            ' time whatever the month's closed flag says.
                                            .MonthClosedByAppUserID = AppUser.LoggedInUser.ID
                                            .MonthClosedOnDateTime = TormevoDateTime.Now
                                            .EnrollmentCount = 0
                                            .ParticipationCount = currentClinicCount
                                            .FoodInstrumentCost = Decimal.Zero
                                            .AverageFoodCost = Decimal.Zero
                                            .RebateAmount = Decimal.Zero
                                        End With
                                        monthClinics.Add(closeClinic)
                                    End If
                                End If
                            Next
                        End If

                        If monthClinics.Count <> 0 Then
                            MonthEndCloseClinics.Add(monthClinics)
                        End If

                        ' Move to the next column
                        participationMonthRowIndexInExcel = Chr(Asc(participationMonthRowIndexInExcel) + 1)
                        ' Chr(Asc(c) + 1) steps to the next letter, so B becomes C and C becomes D
                        ' for the next month.
                        clinicRowIndexInExcel = Chr(Asc(clinicRowIndexInExcel) + 1)

                    Next

                    'Line 2 to 20 - food and Nsa process and import
                    Dim uploadStatus As Boolean

                    ' All three lists go to the data service in one call; its Boolean result picks
                    ' the status message.
                    uploadStatus = DataServicesFactory.GetFinanceDataService().Upload798Report(MonthEndCloses, MonthEndCloseClinics, MonthlyTotalWICCategories)


                    If uploadStatus = True Then
                        Return "File has been uploaded successfully."
                    Else
                        Return "Upload process failed. Please check file format and try again."
                    End If
                End If
            Else
                Return "There has been an error reading the Excel file"
            End If
        Catch ex As Exception
            ' Any exception inside the Try becomes a status string holding the full exception
            ' text, stack trace included, instead of propagating.
            Return "Error Processing the file " & ex.ToString()
        Finally
            'Close the data file WITHOUT saving changes
            wb.Close()
            env.Quit()
            FNS798Report.releaseObject(env)
        End Try
        ' Reached only when the fiscal year lookup returns Nothing; every other path returns a
        ' message inside the Try.
        Return Nothing
    End Function
#End Region

#Region "Properties"

#Region "Adjusted Gross Obligations"
    ''' <summary>
    ''' The header constants are row captions carrying the report's own row numbering; each list
    ''' property below holds one value per participation month in fiscal-year order.
    ''' </summary>
    Public Const FoodObligationEstimatesHeader As String = "Food Obligation Estimates"

    Public Const AdjustedGrossObligationsHeader As String = "1.  Adjusted Gross Obligations"
    ''' <summary>
    ''' Filled by CalculateAdjustedGrossObligations; a setter lets a deserialized copy restore it.
    ''' </summary>
    <DataMember()>
    Public Property AdjustedGrossObligations As List(Of Integer)
    ''' <summary>
    ''' ListSum returns 0 for a list never filled, so totals can be read before GenerateReport
    ''' without throwing.
    ''' </summary>
    Public ReadOnly Property AdjustedGrossObligationsTotal As Integer
        Get
            Return ListSum(Me.AdjustedGrossObligations)
        End Get
    End Property

    Public Const EstimatedRebatesHeader As String = "2.  Estimated Rebates"
    <DataMember()>
    Public Property EstimatedRebates As List(Of Integer)
    Public ReadOnly Property EstimatedRebatesTotal As Integer
        Get
            Return ListSum(Me.EstimatedRebates)
        End Get
    End Property
    Public Const NetFederalObligationsHeader As String = "3.  Net Federal Obligations"
    ''' <summary>
    ''' Set once by GenerateReport from the obligation and rebate lists, not recomputed when either
    ''' changes.
    ''' </summary>
    <DataMember()>
    Public Property NetFederalObligations As List(Of Integer)

    Public ReadOnly Property NetFederalObligationsTotal As Integer
        Get
            Return ListSum(Me.NetFederalObligations)
        End Get
    End Property

#End Region

#Region "Actual Food Outlays"
    Public Const ActualFoodOutlaysHeader As String = "Actual Food Outlays"

    Public Const FoodGrossOutlaysHeader As String = "4.  Gross Outlays"
    <DataMember()>
    Public Property FoodGrossOutlays As List(Of Integer)

    Public ReadOnly Property FoodGrossOutlaysTotal As Integer
        Get
            Return ListSum(Me.FoodGrossOutlays)
        End Get
    End Property

    Public Const FoodUnliquidatedObligationsHeader As String = "5.  Unliquidated Obligations"
    ''' <summary>
    ''' Nullable because it is a single report-month value set only by
    ''' CalculateFoodUnliquidatedObligations; readers use GetValueOrDefault, treating an unset value
    ''' as 0.
    ''' </summary>
    <DataMember()>
    Public Property FoodUnliquidatedObligations As Nullable(Of Integer)

    Public ReadOnly Property FoodUnliquidatedObligationsTotal As Integer
        Get
            Return Me.FoodUnliquidatedObligations.GetValueOrDefault()
        End Get
    End Property

    Public Const FoodGrossOutlaysPlusUnliquidatedObligationsHeader As String = "6.  Gross Outlays & Unliq."

    Public ReadOnly Property FoodGrossOutlaysPlusUnliquidatedObligations As List(Of Integer)
        Get
            ' Each column holds gross outlays, and the unliquidated amount is added to the
            ' report month's column, which MonthToIndex finds, as for the NSA line.
            Dim result As New List(Of Integer)(12)
            For i As Integer = 0 To 11
                result.Add(ItemOrDefault(Me.FoodGrossOutlays, i))
            Next
            ' Example: with ReportMonth in December, MonthToIndex gives 2, so the third column
            ' gets the unliquidated amount and the other eleven equal gross outlays.
            result(MonthToIndex(Me.ReportMonth.Month)) += Me.FoodUnliquidatedObligations.GetValueOrDefault()
            Return result
        End Get
    End Property

    Public ReadOnly Property FoodGrossOutlaysPlusUnliquidatedObligationsTotal As Integer
        Get

            ' Reading this total rebuilds the whole list, so every access recomputes it.
            Return (From m In FoodGrossOutlaysPlusUnliquidatedObligations.DefaultIfEmpty()).Sum()
        End Get
    End Property

    Public Const FoodRebatesReceivedHeader As String = "7.  Rebates Received"
    <DataMember()>
    Public Property FoodRebatesReceived As List(Of Integer)

    Public ReadOnly Property FoodRebatesReceivedTotal As Integer
        Get
            Return ListSum(Me.FoodRebatesReceived)
        End Get
    End Property

    Public Const FoodProgramIncomeHeader As String = "8.  Program Income"
    <DataMember()>
    Public Property FoodProgramIncome As List(Of Integer)

    Public ReadOnly Property FoodProgramIncomeTotal As Integer
        Get
            Return ListSum(Me.FoodProgramIncome)
        End Get
    End Property

    Public Const FoodPostPaymentVendorCollectionsHeader As String = "9.  Postpymt Vendor Collections"
    <DataMember()>
    Public Property FoodPostPaymentVendorCollections As List(Of Integer)

    Public ReadOnly Property FoodPostPaymentVendorCollectionsTotals As Integer
        Get
            Return ListSum(Me.FoodPostPaymentVendorCollections)
        End Get
    End Property

    Public Const FoodParticipantCollectionsHeader As String = "10. Participant Collections"
    <DataMember()>
    Public Property FoodParticipantCollections As List(Of Integer)
    Public ReadOnly Property FoodParticipantCollectionsTotal As Integer
        Get
            Return ListSum(Me.FoodParticipantCollections)
        End Get
    End Property

    Public Const FoodOtherCreditsHeader As String = "11. Other Credits"
    <DataMember()>
    Public Property FoodOtherCredits As List(Of Integer)

    Public ReadOnly Property FoodOtherCreditsTotal As Integer
        Get
            Return ListSum(Me.FoodOtherCredits)
        End Get
    End Property

    Public Const FoodNetFederalOutlaysAndUnliquidatedObligationsHeader As String = "12. Net Federal Outlays & Unliq."

    ''' <summary>
    ''' Per month: gross outlays plus unliquidated obligations, minus the five credit lines.
    ''' Example: 40,000 gross, 3,000 rebates and 500 other credits give 36,500.
    ''' </summary>
    Public ReadOnly Property FoodNetFederalOutlaysAndUnliquidatedObligations As List(Of Integer)
        Get
            Dim result As New List(Of Integer)(12)
            For i As Integer = 0 To 11
                result.Add(ItemOrDefault(Me.FoodGrossOutlaysPlusUnliquidatedObligations, i) -
                    ItemOrDefault(Me.FoodRebatesReceived, i) -
                    ItemOrDefault(Me.FoodProgramIncome, i) -
                    ItemOrDefault(Me.FoodPostPaymentVendorCollections, i) -
                    ItemOrDefault(Me.FoodParticipantCollections, i) -
                    ItemOrDefault(Me.FoodOtherCredits, i))
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property FoodNetFederalOutlaysAndUnliquidatedObligationsTotal As Integer
        Get
            Return (From m In Me.FoodNetFederalOutlaysAndUnliquidatedObligations.DefaultIfEmpty()).Sum()
        End Get
    End Property

    Public Const MonthClosedHeader As String = "13. Month Closed Out (Y/N)"
    <DataMember()>
    Public Property MonthClosed As List(Of Boolean)
    ''' <summary>
    ''' 'Y' only where MonthClosed has an entry at that position and it is True; a missing entry
    ''' reads as 'N'.
    ''' </summary>
    Public ReadOnly Property MonthClosedYN As List(Of Char)
        Get
            Dim result As New List(Of Char)(12)
            For i As Integer = 0 To 11
                result.Add(If(ValidListItem(Me.MonthClosed, i) AndAlso Me.MonthClosed(i), "Y"c, "N"c))
            Next
            Return result
        End Get
    End Property

    Public Const FoodAnnualNetFederalCostHeader As String = "14. Annual Net Federal Cost"
    ''' <summary>
    ''' Chooses per month: closed months use actual net outlays with unliquidated obligations, open
    ''' months use net federal obligations. A closed month with 36,500 actual and 42,000 estimated
    ''' shows 36,500; left open it would show 42,000.
    ''' </summary>
    Public ReadOnly Property FoodAnnualNetFederalCost As List(Of Integer)
        Get
            Dim result As New List(Of Integer)(12)
            Dim federalMonths As List(Of Integer) = Me.NetFederalObligations
            Dim naoMonths As List(Of Integer) = Me.FoodNetFederalOutlaysAndUnliquidatedObligations
            For i As Integer = 0 To 11
                If ValidListItem(Me.MonthClosed, i) And Me.MonthClosed(i) Then
                    result.Add(ItemOrDefault(naoMonths, i))
                Else
                    result.Add(ItemOrDefault(federalMonths, i))
                End If
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property FoodAnnualNetFederalCostTotal As Integer
        Get
            Return (From m In Me.FoodAnnualNetFederalCost.DefaultIfEmpty()).Sum()
        End Get
    End Property
#End Region

#Region "Federal Participation"
    Public Const FederalParticipationHeader As String = "Federal Participation"

    Public Const WomenPregnantParticipationHeader As String = "15a. Women Pregnant"
    <DataMember()>
    Public Property WomenPregnantParticipation As List(Of Integer)

    Public ReadOnly Property WomenPregnantParticipationTotal As Integer
        Get
            Return ListSum(Me.WomenPregnantParticipation)
        End Get
    End Property

    Public Const WomenFullyBreastfeedingParticipationHeader As String = "  b. Women Fully Breastfeeding"
    <DataMember()>
    Public Property WomenFullyBreastfeedingParticipation As List(Of Integer)

    Public ReadOnly Property WomenFullyBreastfeedingParticipationTotal As Integer
        Get
            Return ListSum(Me.WomenFullyBreastfeedingParticipation)
        End Get
    End Property

    Public Const WomenPartiallyBreastfeedingParticipationHeader As String = "  c. Women Partially Breastfeeding"
    <DataMember()>
    Public Property WomenPartiallyBreastfeedingParticipation As List(Of Integer)

    Public ReadOnly Property WomenPartiallyBreastfeedingParticipationTotal As Integer
        Get
            Return ListSum(Me.WomenPartiallyBreastfeedingParticipation)
        End Get
    End Property

    Public Const WomenPostPartumParticipationHeader As String = "  d. Women Postpartum"
    <DataMember()>
    Public Property WomenPostPartumParticipation As List(Of Integer)

    Public ReadOnly Property WomenPostPartumParticipationTotal As Integer
        Get
            Return ListSum(Me.WomenPostPartumParticipation)
        End Get
    End Property

    Public Const WomenTotalParticipationHeader As String = "  e. Total Women"
    ''' <summary>
    ''' Sum of the four women categories at each position; a missing list or entry adds 0.
    ''' </summary>
    Public ReadOnly Property WomenTotalParticipation As List(Of Integer)
        Get
            Dim result As New List(Of Integer)(12)
            For i As Integer = 0 To 11
                result.Add(ItemOrDefault(Me.WomenPregnantParticipation, i) +
                   ItemOrDefault(Me.WomenFullyBreastfeedingParticipation, i) +
                   ItemOrDefault(Me.WomenPartiallyBreastfeedingParticipation, i) +
                   ItemOrDefault(Me.WomenPostPartumParticipation, i))
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property WomenTotalParticipationTotal As Integer
        Get
            Return (From m In Me.WomenTotalParticipation.DefaultIfEmpty()).Sum()
        End Get
    End Property

    Public Const InfantsFullyBreastfedParticipationHeader As String = "16a. Infants Fully Breastfed"
    <DataMember()>
    Public Property InfantsFullyBreastfedParticipation As List(Of Integer)

    Public ReadOnly Property InfantsFullyBreastfedParticipationTotal As Integer
        Get
            Return ListSum(Me.InfantsFullyBreastfedParticipation)
        End Get
    End Property

    Public Const InfantsPartiallyBreastfedParticipationHeader As String = "  b. Infants Partially Breastfed"

    <DataMember()>
    Public Property InfantsPartiallyBreastfedParticipation As List(Of Integer)

    Public ReadOnly Property InfantsPartiallyBreastfedParticipationTotal As Integer
        Get
            Return ListSum(Me.InfantsPartiallyBreastfedParticipation)
        End Get
    End Property

    Public Const InfantsFullyFormulaFedParticipationHeader As String = "  c. Infants Fully Formula-Fed"

    <DataMember()>
    Public Property InfantsFullyFormulaFedParticipation As List(Of Integer)

    Public ReadOnly Property InfantsFullyFormulaFedParticipationTotal As Integer
        Get
            Return ListSum(Me.InfantsFullyFormulaFedParticipation)
        End Get
    End Property

    Public Const InfantsTotalParticipationHeader As String = "  d. Total Infants"
    ''' <summary>
    ''' Sum of the three infant categories at each position; a missing list or entry adds 0.
    ''' </summary>
    Public ReadOnly Property InfantsTotalParticipation As List(Of Integer)
        Get
            Dim result As New List(Of Integer)(12)
            For i As Integer = 0 To 11
                result.Add(ItemOrDefault(Me.InfantsFullyBreastfedParticipation, i) +
                   ItemOrDefault(Me.InfantsPartiallyBreastfedParticipation, i) +
                   ItemOrDefault(Me.InfantsFullyFormulaFedParticipation, i))
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property InfantsTotalParticipationTotal As Integer
        Get
            Return (From m In Me.InfantsTotalParticipation.DefaultIfEmpty()).Sum()
        End Get
    End Property

    Public Const ChildrenParticipationHeader As String = "17.  Children"
    <DataMember()>
    Public Property ChildrenParticipation As List(Of Integer)

    Public ReadOnly Property ChildrenParticipationTotal As Integer
        Get
            Return ListSum(Me.ChildrenParticipation)
        End Get
    End Property

    Public Const TotalParticipationHeader As String = "18.  Total"
    ''' <summary>
    ''' Stored, not derived: for each month either the sum of all eight category counts or, when
    ''' that sum is zero, the forecaster's projection.
    ''' </summary>
    <DataMember()>
    Public Property TotalParticipation As List(Of Integer)
    Public ReadOnly Property TotalParticipationTotal As Integer
        Get
            Return (From m In Me.TotalParticipation.DefaultIfEmpty()).Sum()
        End Get
    End Property

#End Region

#Region "Year-to-Date NSA Costs"
    Public Const NsaCostsHeader As String = "Year-to-Date NSA Costs"

    Public Const NsaGrossOutlaysHeader As String = "19. Gross Outlays"
    <DataMember()>
    Public Property NsaGrossOutlays As List(Of Integer)

    Public ReadOnly Property NsaGrossOutlaysTotal As Integer
        Get
            Return ListSum(Me.NsaGrossOutlays)
        End Get
    End Property

    Public Const NsaUnliquidatedObligationsHeader As String = "20. Unliquidated Obligations"
    <DataMember()>
    Public Property NsaUnliquidatedObligations As Nullable(Of Integer)

    Public ReadOnly Property NsaUnliquidatedObligationsTotal As Integer
        Get
            Return Me.NsaUnliquidatedObligations.GetValueOrDefault()
        End Get
    End Property

    Public Const NsaGrossOutlaysPlusUnliquidatedObligationsHeader As String = "21. Gross Outlays & Unliq."

    ''' <summary>
    ''' Same placement as the food line: the NSA unliquidated amount is added only at the report
    ''' month's position.
    ''' </summary>
    Public ReadOnly Property NsaGrossOutlaysPlusUnliquidatedObligations As List(Of Integer)
        Get
            Dim result As New List(Of Integer)(12)
            For i As Integer = 0 To 11
                result.Add(ItemOrDefault(Me.NsaGrossOutlays, i) +
                    (If(MonthToIndex(Me.ReportMonth.Month) = i, Me.NsaUnliquidatedObligations.GetValueOrDefault(), 0)))
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property NsaGrossOutlaysPlusUnliquidatedObligationsTotal As Integer
        Get
            Return (From m In Me.NsaGrossOutlaysPlusUnliquidatedObligations.DefaultIfEmpty()).Sum()
        End Get
    End Property

    Public Const NsaProgramIncomeHeader As String = "22. Program Income"
    <DataMember()>
    Public Property NsaProgramIncome As List(Of Integer)

    Public ReadOnly Property NsaProgramIncomeTotal As Integer
        Get
            Return ListSum(Me.NsaProgramIncome)
        End Get
    End Property

    Public Const NsaPostpaymentVendorCollectionsHeader As String = "23. Postpymt Vendor Collections"
    <DataMember()>
    Public Property NsaPostpaymentVendorCollections As List(Of Integer)

    Public ReadOnly Property NsaPostpaymentVendorCollectionsTotal As Integer
        Get
            Return ListSum(Me.NsaPostpaymentVendorCollections)
        End Get
    End Property

    Public Const NsaParticipantCollectionsHeader As String = "24. Participant Collections"
    <DataMember()>
    Public Property NsaParticipantCollections As List(Of Integer)

    Public ReadOnly Property NsaParticipantCollectionsTotal As Integer
        Get
            Return ListSum(Me.NsaParticipantCollections)
        End Get
    End Property

    Public Const NsaOtherCreditsHeader As String = "25. Other Credits"
    <DataMember()>
    Public Property NsaOtherCredits As List(Of Integer)

    Public ReadOnly Property NsaOtherCreditsTotal As Integer
        Get
            Return ListSum(Me.NsaOtherCredits)
        End Get
    End Property

    Public Const NsaNetFederalOutlaysAndUnliquidatedObligationsHeader As String = "26. Net Federal Outlays & Unliq."

    ''' <summary>
    ''' Only closed months get a value; open months show 0 here and instead carry their even NSA
    ''' share in the estimated future-month obligations.
    ''' </summary>
    Public ReadOnly Property NsaNetFederalOutlaysAndUnliquidatedObligations As List(Of Integer)
        Get
            Dim result As New List(Of Integer)(12)
            Dim gross As List(Of Integer) = Me.NsaGrossOutlaysPlusUnliquidatedObligations
            For i As Integer = 0 To 11
                If ValidListItem(Me.MonthClosed, i) And Me.MonthClosed(i) Then
                    result.Add(ItemOrDefault(gross, i) -
                            ItemOrDefault(Me.NsaProgramIncome, i) -
                            ItemOrDefault(Me.NsaPostpaymentVendorCollections, i) -
                            ItemOrDefault(Me.NsaParticipantCollections, i) -
                            ItemOrDefault(Me.NsaOtherCredits, i))
                Else
                    result.Add(0)
                End If
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property NsaNetFederalOutlaysAndUnliquidatedObligationsTotal As Integer
        Get
            Return (From m In Me.NsaNetFederalOutlaysAndUnliquidatedObligations.DefaultIfEmpty()).Sum()
        End Get
    End Property

    Public Const NsaEstimatedFutureMonthObligationsHeader As String = "27. Est. Future Month(s) Oblig."

    ''' <summary>
    ''' 0 for closed months and the even share for open months, as set in CalculateNsaLineItems.
    ''' </summary>
    <DataMember()>
    Public Property NsaEstimatedFutureMonthObligations As List(Of Integer)

    Public ReadOnly Property NsaEstimatedFutureMonthObligationsTotal As Integer
        Get
            Return ListSum(Me.NsaEstimatedFutureMonthObligations)
        End Get
    End Property
    Public Const NsaAnnualNetFederalCostHeader As String = "28. Annual Net Federal Cost"

    ''' <summary>
    ''' Per month, net outlays plus the estimate. A closed month has an estimate of 0 and an open
    ''' month has net outlays of 0, so each month shows exactly one of the two.
    ''' </summary>
    Public ReadOnly Property NsaAnnualNetFederalCost As List(Of Integer)
        Get
            Dim result As New List(Of Integer)(12)

            For i As Integer = 0 To 11

                result.Add(ItemOrDefault(Me.NsaNetFederalOutlaysAndUnliquidatedObligations, i) +
                           ItemOrDefault(Me.NsaEstimatedFutureMonthObligations, i))
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property NsaAnnualNetFederalCostTotal As Integer
        Get
            Return (From m In Me.NsaAnnualNetFederalCost.DefaultIfEmpty()).Sum()
        End Get
    End Property
#End Region

#Region "FormulaGrant"
    Public Const FormulaGrantHeader As String = "29.  Formula Grant"
    <DataMember()>
    Public Property FormulaGrantFood As Integer

    <DataMember()>
    Public Property FormulaGrantNSA As Integer

    ''' <summary>
    ''' Food plus NSA, the same pattern every page-two Total property follows.
    ''' </summary>
    Public ReadOnly Property FormulaGrantTotal As Integer
        Get
            Return Me.FormulaGrantFood + Me.FormulaGrantNSA
        End Get
    End Property
#End Region

#Region "Prior Year Spending Options"

    Public Const PriorYearSpendingHeader As String = "30.  Prior Year Spending Options"

    Public Const SpendforwardFromPriorYearHeader As String = "  a. Spendforward From Prior Year"

    ''' <summary>
    ''' NSA-only figure with no food counterpart; it enters only the NSA subtotal.
    ''' </summary>
    <DataMember()>
    Public Property SpendforwardFromPriorYear As Integer

    Public Const BackspendToPriorYearHeader As String = "  b. Backspend To Prior Year"

    <DataMember()>
    Public Property BackspendToPriorYearFood As Integer

    <DataMember()>
    Public Property BackspendToPriorYearNsa As Integer

    Public ReadOnly Property BackspendTotal As Integer
        Get
            Return Me.BackspendToPriorYearFood +
                    Me.BackspendToPriorYearNsa
        End Get
    End Property

    Public Const Subtotal29Plus30Header As String = "31.  Subtotal (29 plus 30)"

    ''' <summary>
    ''' The food side omits the spendforward from the prior year. Example: a food grant of 1,000,000
    ''' with a stored backspend of −20,000 gives 980,000.
    ''' </summary>
    Public ReadOnly Property Subtotal29Plus30Food As Integer
        Get
            Return Me.FormulaGrantFood +
                                    Me.BackspendToPriorYearFood
        End Get
    End Property

    ''' <summary>
    ''' Adds the grant, the spendforward from the prior year as stored, and the negated backspend.
    ''' </summary>
    Public ReadOnly Property Subtotal29Plus30Nsa As Integer
        Get
            Return Me.FormulaGrantNSA +
                Me.SpendforwardFromPriorYear +
                                    Me.BackspendToPriorYearNsa
        End Get
    End Property

    Public ReadOnly Property Subtotal29Plus30Total As Integer
        Get
            Return Me.Subtotal29Plus30Food +
                   Me.Subtotal29Plus30Nsa
        End Get
    End Property
#End Region

#Region "Annual Net Federal Cost (32)"
    Public Const AnnualNetFederalCostHeader As String = "32.  Annual Net Federal Cost"

    ''' <summary>
    ''' Sum of the five food credit lines, negated; adding it to FoodGrossOutlaysTotal gives the
    ''' year's gross outlays minus credits.
    ''' </summary>
    Public ReadOnly Property MiscAnnaulNetFoodCost As Integer
        Get
            Dim otherCreditMonths As New List(Of Integer)(12)
            For i As Integer = 0 To 11
                otherCreditMonths.Add(-ItemOrDefault(Me.FoodRebatesReceived, i) _
                    - ItemOrDefault(Me.FoodProgramIncome, i) _
                    - ItemOrDefault(Me.FoodPostPaymentVendorCollections, i) _
                    - ItemOrDefault(Me.FoodParticipantCollections, i) _
                    - ItemOrDefault(Me.FoodOtherCredits, i))
            Next
            Return (From m In otherCreditMonths.DefaultIfEmpty()).Sum()
        End Get
    End Property

    ''' <summary>
    ''' Uses actual gross outlays for every month, closed or open, without unliquidated obligations.
    ''' Example: gross outlays of 480,000 and credits of 60,000 give 420,000.
    ''' </summary>
    Public ReadOnly Property AnnualNetFederalCostFood As Integer
        Get
            Return Me.FoodGrossOutlaysTotal +
                   Me.MiscAnnaulNetFoodCost
        End Get
    End Property

    ''' <summary>
    ''' The NSA annual cost already mixes actual figures for closed months and the even estimate for
    ''' open ones.
    ''' </summary>
    Public ReadOnly Property AnnualNetFederalCostNsa As Integer
        Get
            Return Me.NsaAnnualNetFederalCostTotal
        End Get
    End Property

    Public ReadOnly Property AnnualNetFederalCostTotal As Integer
        Get
            Return Me.AnnualNetFederalCostFood +
                   Me.AnnualNetFederalCostNsa
        End Get
    End Property
#End Region

#Region "Balance Before Conversion (33 minus 34 Food+35 Food)"

#Region "Balance Before Prepayment Vendor Collections (33)"
    Public Const BalanceBeforePrepaymentVendorCollectionsHeader As String = "33.  Balance Before Application " &
                                                                        "of Prepayment Vendor Collections (31 minus 32)"
    ''' <summary>
    ''' Negative when the year's food cost exceeds the grant plus prior-year options.
    ''' </summary>
    Public ReadOnly Property BalanceBeforePrepaymentVendorCollectionsFood As Integer
        Get
            Return Me.Subtotal29Plus30Food -
                   Me.AnnualNetFederalCostFood
        End Get
    End Property

    Public ReadOnly Property BalanceBeforePrepaymentVendorCollectionsNsa As Integer
        Get
            Return Me.Subtotal29Plus30Nsa -
                Me.AnnualNetFederalCostNsa
        End Get
    End Property

    Public ReadOnly Property BalanceBeforePrepaymentVendorCollectionsTotal As Integer
        Get
            Return Me.BalanceBeforePrepaymentVendorCollectionsFood +
                   Me.BalanceBeforePrepaymentVendorCollectionsNsa
        End Get
    End Property

#End Region

#Region "PrepaymentVendorCollectionNsa (34)"
    Public Const PrepaymentVendorCollectionsNsaHeader As String = "34.  Prepayment Vendor Colletions Applied To NSA"

    ''' <summary>
    ''' Always 0 here, so each balance before conversion equals its balance before prepayment
    ''' collections.
    ''' </summary>
    Public ReadOnly Property PrepaymentVendorCollectionsNsa As Integer
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property PrepaymentVendorCollectionsNsaNegative As Integer
        Get
            Return - Me.PrepaymentVendorCollectionsNsa
        End Get
    End Property

#End Region

#Region "Balance Before Conversion (33 minus 34 Food+34 NSA)"
    Public Const BalanceBeforeConversionHeader As String = "35.  Balance Before Conversion (33 plus 34)"

    ''' <summary>
    ''' Food adds the amount and NSA adds its negative, so any value moves between the two without
    ''' changing the total.
    ''' </summary>
    Public ReadOnly Property BalanceBeforeConversionFood As Integer
        Get
            Return Me.BalanceBeforePrepaymentVendorCollectionsFood +
                   Me.PrepaymentVendorCollectionsNsa
        End Get
    End Property

    Public ReadOnly Property BalanceBeforeConversionNsa As Integer
        Get
            Return Me.BalanceBeforePrepaymentVendorCollectionsNsa +
                Me.PrepaymentVendorCollectionsNsaNegative
        End Get
    End Property

    Public ReadOnly Property BalanceBeforeConversionTotal As Integer
        Get
            Return Me.BalanceBeforeConversionFood +
                   Me.BalanceBeforeConversionNsa
        End Get
    End Property
#End Region

#End Region

#Region "Conversion (35)"

    Public Const ConversionHeader As String = "36.  Conversion:"
    Public Const ConversionFoodToNsaHeader As String = "  a. Food to NSA"
    <DataMember()>
    Public Property ConversionFoodToNsa As Integer


    ''' <summary>
    ''' Negation of the stored food-to-NSA figure, used on the NSA side.
    ''' </summary>
    Public ReadOnly Property ConversiontFoodToNsaNegative As Integer
        Get
            Return - Me.ConversionFoodToNsa
        End Get
    End Property

    Public Const ConversionNsaToFoodHeader As String = "  b. NSA to Food"
    <DataMember()>
    Public Property ConversionNsaToFood As Integer

    Public ReadOnly Property ConversionNsaToFoodNegative As Integer
        Get
            Return - Me.ConversionNsaToFood
        End Get
    End Property

#End Region

#Region "Balance After Conversion (36)"
    Public Const BalanceAfterConversionHeader As String = "37.  Balance After Conversion (35 plus 36)"

    ''' <summary>
    ''' Food adds both stored conversions and NSA adds their negatives, so they cancel in the total.
    ''' A food-to-NSA amount of 1,000 is stored as −1,000, lowering food and raising NSA by 1,000;
    ''' an NSA-to-food amount of 500 does the reverse.
    ''' </summary>
    Public ReadOnly Property BalanceAfterConversionFood As Integer
        Get
            Return Me.BalanceBeforeConversionFood +
                   Me.ConversionFoodToNsa +
                   Me.ConversionNsaToFood
        End Get
    End Property

    ''' <summary>
    ''' Mirror of the food side, so the total after conversion equals the total before it.
    ''' </summary>
    Public ReadOnly Property BalanceAfterConversionNsa As Integer
        Get
            Return Me.BalanceBeforeConversionNsa +
                   Me.ConversiontFoodToNsaNegative +
                   Me.ConversionNsaToFoodNegative
        End Get
    End Property

    Public ReadOnly Property BalanceAfterConversionTotal As Integer
        Get
            Return Me.BalanceAfterConversionFood +
                   Me.BalanceAfterConversionNsa
        End Get
    End Property
#End Region

#Region "Current Year Spending Options (37)"
    Public Const CurrentYearSpendingOptionsHeader As String = "38.  Current Year Spending Options"

    Public Const SpendforwardToFollowingYearHeader As String = "  a. Spendfoward to Following Year"
    <DataMember()>
    Public Property SpendforwardToFollowingYear As Integer

    Public Const BackspendFromFollowingYearHeader As String = "  b. Backspend from Following Year"
    <DataMember()>
    Public Property BackspendFromFollowingYearFood As Integer
    <DataMember()>
    Public Property BackspendFromFollowingYearNsa As Integer

    Public ReadOnly Property BackspendFromFollowingYearTotal As Integer
        Get
            Return Me.BackspendFromFollowingYearFood +
                   Me.BackspendFromFollowingYearNsa
        End Get
    End Property
#End Region

#Region "Results of Report Year Program Operations (38)"
    Public Const ProgramOperationsHeader As String = "39.  Results of Report Year Program Operations (37 plus 38)"

    ''' <summary>
    ''' Food adds only its backspend from the following year, since the spendforward is NSA-only.
    ''' </summary>
    Public ReadOnly Property ProgramOperationsFood As Integer
        Get
            Return Me.BalanceAfterConversionFood +
                   Me.BackspendFromFollowingYearFood
        End Get
    End Property

    ''' <summary>
    ''' Adds the negated spendforward to the following year and the backspend from it as stored.
    ''' </summary>
    Public ReadOnly Property ProgramOperationsNsa As Integer
        Get
            Return Me.BalanceAfterConversionNsa +
                    Me.SpendforwardToFollowingYear +
                   Me.BackspendFromFollowingYearNsa
        End Get
    End Property

    Public ReadOnly Property ProgramOperationsTotal As Integer
        Get
            Return Me.ProgramOperationsFood +
                   Me.ProgramOperationsNsa
        End Get
    End Property
#End Region

#Region "Preliminary Recoveries/Cash Transfers (39)"
    Public Const PreliminaryRecoveriesCashTransfersHeader As String = "40.  Preliminary Recoveries/CashTransfers"
    Public Const PreliminaryRecoveryHeader As String = "  a. Preliminary Recoveries"
    <DataMember()>
    Public Property PreliminaryRecoveryFood As Integer

    <DataMember()>
    Public Property PreliminaryRecoveryNsa As Integer

    Public ReadOnly Property PreliminaryRecoveryTotal As Integer
        Get
            Return Me.PreliminaryRecoveryFood +
                   Me.PreliminaryRecoveryNsa
        End Get
    End Property
    Public Const CashTransfersHeader As String = "  b. Cash Transfers In (Out)"
    <DataMember()>
    Public Property CashTransfersFood As Integer

    <DataMember()>
    Public Property CashTransfersNsa As Integer

    Public ReadOnly Property CashTransfersTotal As Integer
        Get
            Return Me.CashTransfersFood +
                   Me.CashTransfersNsa
        End Get
    End Property
    Public Const RecoveriesCashTransfersSumHeader As String = "  c. Total Recoveries/Cash Transfers"
    ''' <summary>
    ''' As set by CalculatePage2 both parts are 0, so this sum is 0 for a freshly generated report.
    ''' </summary>
    Public ReadOnly Property RecoveriesCashTransfersSumFood As Integer
        Get
            Return Me.PreliminaryRecoveryFood +
                   Me.CashTransfersFood
        End Get
    End Property

    Public ReadOnly Property RecoveriesCashTransfersSumNsa As Integer
        Get
            Return Me.PreliminaryRecoveryNsa +
                   Me.CashTransfersNsa
        End Get
    End Property

    Public ReadOnly Property RecoveriesCashTransfersSumTotal As Integer
        Get
            Return Me.RecoveriesCashTransfersSumFood +
                   Me.RecoveriesCashTransfersSumNsa
        End Get
    End Property
#End Region

#Region "Federal Funds to be Recovered (Restored) (40)"

    Public Const FederalFundsToBeRecoveredHeader As String = "41.  Federal Funds to be Recovered" +
                                                          " (Restored) (39 plus 40c)"

    ''' <summary>
    ''' Program operations plus recoveries and cash transfers; with both of those 0 from
    ''' CalculatePage2, it equals the program operations result.
    ''' </summary>
    Public ReadOnly Property FederalFundsToBeRecoveredFood As Integer
        Get
            Return Me.ProgramOperationsFood +
                   Me.RecoveriesCashTransfersSumFood
        End Get
    End Property

    Public ReadOnly Property FederalFundsToBeRecoveredNsa As Integer
        Get
            Return Me.ProgramOperationsNsa +
                   Me.RecoveriesCashTransfersSumNsa
        End Get
    End Property

    Public ReadOnly Property FederalFundsToBeRecoveredTotal As Integer
        Get
            Return Me.FederalFundsToBeRecoveredFood +
                   Me.FederalFundsToBeRecoveredNsa
        End Get
    End Property

#End Region

#Region "Breast Pumps"
    Public Const BreastPumpEncumbrancesHeader As String = "42.  Funds Spent for Breast Pumps"

    ''' <summary>
    ''' Read by fiscal year on page two, not from the per-month lists.
    ''' </summary>
    <DataMember()>
    Public Property BreastPumpEncumbrancesFood As Integer

    <DataMember()>
    Public Property BreastPumpEncumbrancesNsa As Integer

    Public ReadOnly Property BreastPumpEncumbrancesTotal As Integer
        Get
            Return Me.BreastPumpEncumbrancesFood +
                   Me.BreastPumpEncumbrancesNsa
        End Get
    End Property
#End Region

#Region "Spendforward Attributed to Collections"

    Public Const SpendforwardAttributedToCollectionsHeader As String = "43.  Portion of Spendforward to Following " &
                                                                    "Year Attributable to Vendor/Part Collections"
    ''' <summary>
    ''' Example: collections totalling 7,000 against a stored spendforward of −5,000 give
    ''' Math.Min(7,000, 5,000) = 5,000.
    ''' </summary>
    Public ReadOnly Property SpendforwardAttributedToCollections As Integer
        Get
            ' Takes the smaller of the year's NSA postpayment vendor and participant
            ' collections and the spendforward to following year. CalculatePage2 holds
            ' that spendforward negated, so it is negated back here.
            Return _
                Math.Min(
                    Me.NsaPostpaymentVendorCollectionsTotal + Me.NsaParticipantCollectionsTotal,
                    -Me.SpendforwardToFollowingYear)
        End Get
    End Property
#End Region

#Region "Average Migrant Participation"
    ''' <summary>
    ''' The stored figure comes from the report participation month's ID, averaged by the
    ''' participation query.
    ''' </summary>
    Public Const MigrantParticipationHeader As String = "44.  Average Migrant Participation (July to June)"

    <DataMember()>
    Public Property AverageMigrantParticipation As Integer
#End Region


#End Region

#Region "Month Headers"
    Public Const YtdTotalHeader As String = "YTD Total"
    ''' <summary>
    ''' Shared cache built on first read and reused by every instance.
    ''' </summary>
    Private Shared m_MonthHeaders As List(Of String)
    Public Shared ReadOnly Property MonthHeaders As List(Of String)
        Get
            If m_MonthHeaders Is Nothing Then

                ' Only the month names are used, so any October start works; "MMMM" formats with
                ' the current culture, giving October through September in the report's column
                ' order.
                Dim d As New Date(2011, 10, 1)

                m_MonthHeaders = New List(Of String)(12)

                For i As Integer = 0 To 11
                    m_MonthHeaders.Add(d.ToString("MMMM"))
                    d = d.AddMonths(1)
                Next

            End If
            Return m_MonthHeaders
        End Get
    End Property
#End Region

#Region "List Support"
    ''' <summary>
    ''' Maps a calendar month to its list position in a fiscal year starting in October: 10 → 0, 12
    ''' → 2, 1 → 3, 9 → 11.
    ''' </summary>
    Private Shared Function MonthToIndex(ByVal month As Integer) As Integer
        'no validation of month value.
        If month < 10 Then
            Return month + 2
        Else
            Return month - 10
        End If
    End Function

    ''' <summary>
    ''' True when the list exists and has an entry at the given index.
    ''' </summary>
    Private Shared Function ValidListItem(ByVal list As IList, ByVal index As Integer) As Boolean
        Return list IsNot Nothing AndAlso list.Count > index
    End Function

    ''' <summary>
    ''' Reads a position as 0 when the list is Nothing or too short, so derived properties work on
    ''' unset or partly filled lists.
    ''' </summary>
    Private Shared Function ItemOrDefault(ByVal list As List(Of Integer), ByVal index As Integer) As Integer
        Return If(Report798.ValidListItem(list, index), list(index), 0)
    End Function

    ''' <summary>
    ''' Nothing and empty lists both give 0. Enumerable.Sum on Integer is checked, so a total beyond
    ''' the Integer range throws OverflowException rather than wrapping.
    ''' </summary>
    Private Shared Function ListSum(ByVal list As List(Of Integer)) As Integer
        If list Is Nothing Then
            Return 0
        Else
            Return (From m In list.DefaultIfEmpty()).Sum()
        End If
    End Function
#End Region
End Class
