' Fills gaps in the farmers market bank transfer table up to today, then writes actual redemption
' totals onto the weekday rows. The constructor finds the newest transfer, seeding one 90 days
' back if the table is empty. It then sets the shared state: that row's date, a start date three
' years earlier, the number of days since, and the balance to carry forward.
' AddMissingFMBankTransfersToCurrentDate inserts weekday rows for those days, with an amount
' estimated by the nested Averages class from three years of history. UpdateRedeemedAmountAsNeeded
' then copies paid totals from the food context onto existing weekday rows, so it must run after
' the insert to reach the new rows.
Imports System.Linq.Expressions

Partial Public Class MaintainFarmersMarketBankTransfers

    Private _Context As FinanceContext
    Private _FoodContext As FoodContext
    Private M_QueryEndingDate As Date
    Private M_BeginningDate As Date
    Private M_NewRecrodStartingBalance As Decimal
    Private M_NumberOfDaysWithNoRecords As Integer
    ''' <summary>
    ''' Holds mean redeemed amounts from the history, overall and grouped by weekday, week of year
    ''' and week of month. A lookup for a key the history never produced returns 0, which the
    ''' estimator treats as having no data for that grouping.
    ''' </summary>
    Private Class Averages
        Private m_TotalAverage As Decimal?
        Public ReadOnly Property TotalAverage As Decimal
            Get
                Return m_TotalAverage.GetValueOrDefault
            End Get
        End Property
        Private DayOfWeekAverages As Dictionary(Of DayOfWeek, Decimal?)
        Private WeekOfYearAverages As Dictionary(Of Integer, Decimal?)
        Private WeekOfMonthAverages As Dictionary(Of Integer, Decimal?)
        Public Sub New(_Last3YearsOfFMBTs As IEnumerable(Of FarmersMarketBankTransfer))
            ' The overall mean is the divisor that turns each grouped mean into a ratio in the
            ' estimate.
            m_TotalAverage = _Last3YearsOfFMBTs.Average(Function(_bt) _bt.RedeemedAmount)
            DayOfWeekAverages = (From _bt In _Last3YearsOfFMBTs
                                 Group By DayOfWk = _bt.BankTransferDate.DayOfWeek Into DayAverage = Average(_bt.RedeemedAmount)).Select(Function(a) New With
                             {
                                 Key .DayOfWk = a.DayOfWk, Key .DayAverage = a.DayAverage
                             }).ToDictionary(Function(x) x.DayOfWk, Function(x) x.DayAverage)
            ' Week of year is the day of year divided by 7 and rounded up, so 1 to 7 January is
            ' week 1 and day 365 is week 53. WeekOfYear below must compute its key the same way.
            WeekOfYearAverages = (From _bt In _Last3YearsOfFMBTs
                                  Group By WeekOfYear = CInt(Math.Ceiling(DatePart(DateInterval.DayOfYear, _bt.BankTransferDate) / 7)) Into DayAverage = Average(_bt.RedeemedAmount)).Select(Function(a) New With
                             {
                                 Key .WeekOfYear = a.WeekOfYear, Key .DayAverage = a.DayAverage
                             }).ToDictionary(Function(x) x.WeekOfYear, Function(x) x.DayAverage)
            ' Week of month divides the day of month the same way, giving weeks 1 to 5; the 15th
            ' falls in week 3.
            WeekOfMonthAverages = (From _bt In _Last3YearsOfFMBTs
                                   Group By WeekOfMonth = CInt(Math.Ceiling(_bt.BankTransferDate.Day / 7)) Into DayAverage = Average(_bt.RedeemedAmount)).Select(Function(a) New With
                             {
                                 Key .WeekOfMonth = a.WeekOfMonth, Key .DayAverage = a.DayAverage
                             }).ToDictionary(Function(x) x.WeekOfMonth, Function(x) x.DayAverage)

        End Sub
        Public Function DayOfWeek(dt As Date) As Decimal
            Dim dow As New DayOfWeek
            dow = dt.DayOfWeek
            If DayOfWeekAverages.ContainsKey(dow) Then
                Return DayOfWeekAverages(dow).GetValueOrDefault
            Else
                Return 0.0
            End If
        End Function

        Public Function WeekOfYear(dt As Date) As Decimal
            Dim week As Integer = CInt(Math.Ceiling(dt.DayOfYear / 7))
            If WeekOfYearAverages.ContainsKey(week) Then
                Return WeekOfYearAverages(week).GetValueOrDefault
            Else
                Return 0.0
            End If
        End Function

        Public Function WeekOfMonth(dt As Date) As Decimal
            Dim week As Integer = CInt(Math.Ceiling(dt.Day / 7))
            If WeekOfMonthAverages.ContainsKey(week) Then
                Return WeekOfMonthAverages(week).GetValueOrDefault
            Else
                Return 0.0
            End If
        End Function

    End Class

    Public Sub New(context As FinanceContext,
                   foodContext As FoodContext,
                   StartingDate As Date?,
                   EndingDate As Date?)
        _Context = context
        _FoodContext = foodContext
        ' The newest transfer by date anchors every later date and balance calculation.
        Dim LastFMBT = _Context.FarmersMarketBankTransfers.OrderByDescending(Function(_item) _item.BankTransferDate).FirstOrDefault
        ' With no rows at all, a zero-amount seed row dated 90 days ago is saved, so there is a
        ' start date and the insert routine fills about 90 days.
        If LastFMBT Is Nothing Then
            LastFMBT = New FarmersMarketBankTransfer
            LastFMBT.BankTransferDate = Now.AddDays(-90)
            LastFMBT.AdjustedBalanceAmount = 0.0
            LastFMBT.RedeemedAmount = 0.0
            _Context.FarmersMarketBankTransfers.AddObject(LastFMBT)
            _Context.SaveChanges()
        End If
        M_QueryEndingDate = LastFMBT.BankTransferDate
        M_BeginningDate = M_QueryEndingDate.AddYears(-3)
        ' Whole days from the last transfer to today; a value below 1 means no rows are missing.
        M_NumberOfDaysWithNoRecords = TormevoDate.Today.Date.Subtract(M_QueryEndingDate).Days
        ' Balance carried into new rows: the last row's starting balance plus its transferred and
        ' adjusted amounts, with missing values counted as zero.
        M_NewRecrodStartingBalance = LastFMBT.StartingBalanceAmount + LastFMBT.TransferredAmount.GetValueOrDefault +
            LastFMBT.AdjustedBalanceAmount.GetValueOrDefault
    End Sub
    Public Sub AddMissingFMBankTransfersToCurrentDate()
        '1.  since the transaction date for FMBTs is noon of the following day, I will 
        '2.  Try to predict the amount 
        If M_NumberOfDaysWithNoRecords < 1 Then Exit Sub
        ' Rows with no redemption are left out, so zero-amount rows such as the seed row do not
        ' pull the averages down.
        Dim Last3YearsOfFMBTs As IEnumerable(Of FarmersMarketBankTransfer) = (From _bt In _Context.FarmersMarketBankTransfers
                                                                              Where _bt.BankTransferDate > M_BeginningDate And _bt.RedeemedAmount <> 0).AsEnumerable()
        Dim FMBTAverages As New Averages(Last3YearsOfFMBTs)
        ' Offsets run from 1 to the gap, so the last one is today. If the last transfer was a
        ' Friday and the gap is 4, Saturday and Sunday are skipped and Monday and Tuesday rows are
        ' added.
        For NumberOfDaysWithNoRecounrds As Integer = 1 To M_NumberOfDaysWithNoRecords
            Dim NewMissingDate As Date = M_QueryEndingDate.AddDays(NumberOfDaysWithNoRecounrds)
            If NewMissingDate.DayOfWeek = DayOfWeek.Saturday Then Continue For
            If NewMissingDate.DayOfWeek = DayOfWeek.Sunday Then Continue For
            Dim NewFMBT As New FarmersMarketBankTransfer


            NewFMBT.BankTransferDate = NewMissingDate
            ' Every inserted row gets the same starting balance, taken from the last existing row;
            ' it is not chained from one new row to the next.
            NewFMBT.StartingBalanceAmount = M_NewRecrodStartingBalance
            'Do NOT set EndingBalanceAmount.  It is automatically calculated from Starting Balance.... by its property.
            Dim YearMultiplier As Decimal = FMBTAverages.WeekOfYear(NewMissingDate)
            Dim MonthMultiplier As Decimal = FMBTAverages.WeekOfMonth(NewMissingDate)
            Dim DayOfWeekAverage As Decimal = FMBTAverages.DayOfWeek(NewMissingDate)

            ' The weekday average is scaled by how its week of year and week of month compare with
            ' the overall average, and a factor whose average is 0 is dropped. With an overall
            ' average of 100, week of year 120, week of month 90 and weekday 110, the estimate is
            ' 1.2 * 0.9 * 110 = 118.8.
            If YearMultiplier > 0.0 Then
                NewFMBT.EstimatedAmount = (YearMultiplier / FMBTAverages.TotalAverage) * (MonthMultiplier / FMBTAverages.TotalAverage) * DayOfWeekAverage
            Else
                If MonthMultiplier > 0.0 Then
                    NewFMBT.EstimatedAmount = (MonthMultiplier / FMBTAverages.TotalAverage) * DayOfWeekAverage
                Else
                    NewFMBT.EstimatedAmount = DayOfWeekAverage
                End If

            End If


            _Context.FarmersMarketBankTransfers.AddObject(NewFMBT)

        Next
        ' One save commits all inserted rows together.
        _Context.SaveChanges()
    End Sub

    Public Sub UpdateRedeemedAmountAsNeeded()


        ' The window starts 90 days before the last transfer and spans the gap plus 90 days, so it
        ' ends on the same day the insert loop stops.
        Dim iAdditionalDaysForLookBack As Integer = M_NumberOfDaysWithNoRecords + 90
        Dim dtBDate As Date = M_QueryEndingDate.AddDays(-90)
        Dim FMFoodRedemptionTotals As Dictionary(Of Date?, Decimal) =
            CalculateFMFoodRedemptionTotals(dtBDate, dtBDate.AddDays(iAdditionalDaysForLookBack))

        For NumberOfDaysWithNoRecounrds As Integer = 1 To iAdditionalDaysForLookBack
            Dim transferDate As Date = dtBDate.AddDays(NumberOfDaysWithNoRecounrds)
            If transferDate.DayOfWeek = DayOfWeek.Saturday Or transferDate.DayOfWeek = DayOfWeek.Sunday Then Continue For
            ' Rows are matched by exact BankTransferDate equality. Days with no row are skipped,
            ' including gap days when AddMissingFMBankTransfersToCurrentDate has not run.
            Dim _FMBT As FarmersMarketBankTransfer = _Context.FarmersMarketBankTransfers.Where(Function(_bt) _bt.BankTransferDate = transferDate).Select(Function(_bt) _bt).FirstOrDefault
            If _FMBT IsNot Nothing Then
                Dim RedeemedAmount As Decimal
                ' A Monday transfer also covers the weekend, so Saturday 40, Sunday 25 and Monday
                ' 10 give 75. A day missing from the totals adds 0 through SingleOrDefault.
                If transferDate.DayOfWeek = DayOfWeek.Monday Then
                    RedeemedAmount = FMFoodRedemptionTotals.Where(Function(_t) _t.Key = transferDate).Select(Function(_t) _t.Value).SingleOrDefault +
                                                FMFoodRedemptionTotals.Where(Function(_t) _t.Key = transferDate.AddDays(-1)).Select(Function(_t) _t.Value).SingleOrDefault +
                                                FMFoodRedemptionTotals.Where(Function(_t) _t.Key = transferDate.AddDays(-2)).Select(Function(_t) _t.Value).SingleOrDefault
                Else
                    RedeemedAmount = FMFoodRedemptionTotals.Where(Function(_t) _t.Key = transferDate).Select(Function(_t) _t.Value).SingleOrDefault
                End If
                ' A zero total leaves the existing redeemed amount, which may be an estimate,
                ' unchanged.
                If Not RedeemedAmount = 0.0 Then
                    _FMBT.RedeemedAmount = RedeemedAmount

                End If
                ' The ACH payment is reset to 0 on every matched weekday row, whether or not the
                ' redeemed amount changed.
                _FMBT.ACHPayment = 0.0
            End If
        Next
        _Context.SaveChanges()
    End Sub

    ''' <summary>
    ''' Paid amounts of the farmers market food instruments, summed per paid day, for the days from
    ''' StartDate through EndDate.
    ''' </summary>
    Private Function CalculateFMFoodRedemptionTotals(StartDate As Date, EndDate As Date) As Dictionary(Of Date?, Decimal)
        Dim FromDay As Date = StartDate.Date
        ' The upper bound is the midnight after EndDate and is exclusive, so payments at any time
        ' on EndDate are counted.
        Dim ToDay As Date = EndDate.Date.AddDays(1)
        ' TruncateTime groups by calendar day in the database and gives nullable keys at midnight.
        ' A day whose paid amounts are all null sums to 0.
        Return (From _fi In _FoodContext.FarmersMarketFoodInstruments
                Where _fi.PaidDate >= FromDay AndAlso _fi.PaidDate < ToDay
                Group By PaidDay = System.Data.Entity.DbFunctions.TruncateTime(_fi.PaidDate) Into Total = Sum(_fi.PaidAmount)).
                ToDictionary(Function(_t) _t.PaidDay, Function(_t) _t.Total.GetValueOrDefault)
    End Function
End Class
