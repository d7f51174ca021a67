Imports [Op] = Tormevo.Model.Lookup.AlgorithmOperator.Operator
Imports Tormevo.Model.Lookup

''' <summary>
''' The formula parser (src/Algorithm.vb, operators in src/Lookup/ReferenceTable.DataAndLookups.vb) and the
''' in-memory finance arithmetic: correlation, funding projections, fiscal years, chart-of-account keys
''' and the fixed-width rebate lines.
''' </summary>
Public Class FormulaTests

    ''' <summary>Opens the protected evaluation to the test; placeholder 7 is worth 1000.</summary>
    Private Class Formula
        Inherits Algorithm

        ''' <summary>
        ''' The items fill the inherited AlgorithmStack in the order given, so they read as an infix
        ''' formula from left to right. The evaluator resolves placeholder 7 to 1000 and returns
        ''' Nothing for any other id, which the placeholder tests depend on.
        ''' </summary>
        Public Sub New(ParamArray items() As AlgorithmStack)
            AlgorithmStack = items.ToList()
            PlaceholderEvaluator = Function(id) If(id = 7, CType(1000D, Decimal?), Nothing)
        End Sub

        ''' <summary>
        ''' This is how the tests reach the protected PerformCalculation, and it returns the result
        ''' unchanged.
        ''' </summary>
        Public Function Calculate() As Decimal
            Return PerformCalculation()
        End Function
    End Class

    ''' <summary>
    ''' Num, Sign and Placeholder each build one stack item with a single field set: the operand,
    ''' the operator ID or the placeholder ID. The other fields keep their defaults.
    ''' </summary>
    Private Shared Function Num(value As Decimal) As AlgorithmStack
        Return New AlgorithmStack With {.Operand = value}
    End Function

    Private Shared Function Sign(value As Op) As AlgorithmStack
        Return New AlgorithmStack With {.ctAlgorithmOperatorID = value}
    End Function

    Private Shared Function Placeholder(id As Integer) As AlgorithmStack
        Return New AlgorithmStack With {.ctAlgorithmPlaceholderID = id}
    End Function

    ''' <summary>
    ''' Named supplies the domain, the name (with the "AreaI " prefix) and the display text. This
    ''' lets each Validate test break only the one part it is checking.
    ''' </summary>
    Private Shared Function Named(f As Formula, display As String) As Formula
        f.ctAlgorithmDomainID = AlgorithmDomain.Domain.Caseload
        f.Name = "AreaI " & display
        f.AlgorithmDisplay = display
        Return f
    End Function

    <Fact>
    Public Sub ParenthesesAreEvaluatedFirst()
        ' (2 + 3) * 4
        Dim f As New Formula(Sign(Op.LeftParenthesis), Num(2), Sign(Op.Plus), Num(3), Sign(Op.RightParenthesis), Sign(Op.Multiply), Num(4))
        ' Without the parentheses the same tokens give 2 + 12 = 14. The result of 20 shows the
        ' bracketed sum is reduced before the multiplication.
        Assert.Equal(20D, f.Calculate())
    End Sub

    <Fact>
    Public Sub MultiplicationBindsTighterThanAdditionAndMinusIsLeftAssociative()
        ' 2 * 3 + 4 = 10 and 2 + 3 * 4 = 14, so the multiplication is done first whichever side it
        ' is on.
        Assert.Equal(10D, New Formula(Num(2), Sign(Op.Multiply), Num(3), Sign(Op.Plus), Num(4)).Calculate())
        Assert.Equal(14D, New Formula(Num(2), Sign(Op.Plus), Num(3), Sign(Op.Multiply), Num(4)).Calculate())
        ' 10 - 4 - 3 = 3, not 10 - (4 - 3) = 9; 17 mod 5 = 2
        Assert.Equal(3D, New Formula(Num(10), Sign(Op.Minus), Num(4), Sign(Op.Minus), Num(3)).Calculate())
        ' Modulo is checked as a plain remainder on whole decimals.
        Assert.Equal(2D, New Formula(Num(17), Sign(Op.Modulo), Num(5)).Calculate())
    End Sub

    <Fact>
    Public Sub PercentageAndPlaceholdersAreApplied()
        ' 15 % * [7] with [7] = 1000, and ([9] + 5) * 3 with [9] unknown
        Assert.Equal(150D, New Formula(Num(15), Sign(Op.Percentage), Sign(Op.Multiply), Placeholder(7)).Calculate())
        ' If the unknown placeholder 9 counted as zero, the result would be (0 + 5) * 3 = 15. The
        ' asserted 0 shows that an unresolved placeholder makes the whole formula come out 0.
        Assert.Equal(0D, New Formula(Sign(Op.LeftParenthesis), Placeholder(9), Sign(Op.Plus), Num(5), Sign(Op.RightParenthesis), Sign(Op.Multiply), Num(3)).Calculate())
    End Sub

    <Fact>
    Public Sub ValidateReportsAnUnclosedParenthesis()
        Dim message As String = Nothing
        ' The display text matches the stack. The message is only checked for the phrase, so the
        ' rest of its wording is free to change.
        Assert.False(Named(New Formula(Sign(Op.LeftParenthesis), Num(2), Sign(Op.Plus), Num(3)), "(2 + 3").Validate(message))
        Assert.Contains("Mismatched parentheses", message)
        ' The same message variable is reused. Once the closing parenthesis is present, only the
        ' True result is asserted.
        Assert.True(Named(New Formula(Sign(Op.LeftParenthesis), Num(2), Sign(Op.Plus), Num(3), Sign(Op.RightParenthesis)), "(2 + 3)").Validate(message))
    End Sub

    <Fact>
    Public Sub ValidateRejectsMissingPartsAndOperatorsOutOfOrder()
        Dim message As String = Nothing
        ' Each case starts from a valid one-item formula and spoils exactly one field, so the
        ' message shows which rule failed.
        Dim noName = Named(New Formula(Num(1)), "1")
        ' A name of a single space is rejected, so a name made only of whitespace counts as
        ' missing.
        noName.Name = " "
        Assert.False(noName.Validate(message))
        Assert.Equal("Name must be given.", message)

        Dim badDomain = Named(New Formula(Num(1)), "1")
        ' A domain ID of 0 is reported as invalid.
        badDomain.ctAlgorithmDomainID = 0
        Assert.False(badDomain.Validate(message))
        Assert.Equal("Invalid algorithm domain ID.", message)

        ' A formula with no stack items at all gets its own message.
        Assert.False(Named(New Formula(), "empty").Validate(message))
        Assert.Equal("No formula entered.", message)

        ' Two binary operators side by side, with no operand between them, are reported as out of
        ' order.
        Assert.False(Named(New Formula(Num(2), Sign(Op.Plus), Sign(Op.Multiply), Num(3)), "2 + * 3").Validate(message))
        Assert.Equal("Formula operators out of order.", message)
    End Sub

    <Theory>
    <InlineData(Op.Plus, 1, AlgorithmOperator.Associativity.Left)>
    <InlineData(Op.Modulo, 2, AlgorithmOperator.Associativity.Left)>
    <InlineData(Op.Percentage, 0, AlgorithmOperator.Associativity.None)>
    Public Sub OperatorsHaveTheirPrecedenceAndAssociativity(op As Op, precedence As Integer, associativity As AlgorithmOperator.Associativity)
        ' The rows pin precedence 1 for plus and 2 for modulo, both left-associative, and 0 with
        ' no associativity for percentage.
        Assert.Equal(precedence, AlgorithmOperator.GetOperatorPrecedence(op))
        Assert.Equal(associativity, AlgorithmOperator.GetOperatorAssociativity(op))
        ' For each tested operator, exactly one of IsBinaryOperator and IsSpecialOperator is true.
        Assert.NotEqual(AlgorithmOperator.IsBinaryOperator(op), AlgorithmOperator.IsSpecialOperator(op))
    End Sub

    <Theory>
    <InlineData(2, 4, 6, 1)>
    <InlineData(3, 2, 1, -1)>
    <InlineData(5, 5, 5, 0)>
    Public Sub PearsonCorrelationOfTwoSeries(y1 As Integer, y2 As Integer, y3 As Integer, expected As Integer)
        ' x is always 1, 2, 3. y = 2, 4, 6 rises in step and gives 1; y = 3, 2, 1 falls in step
        ' and gives -1. A constant y of 5, 5, 5 has zero spread, yet it yields 0 rather than an
        ' error.
        Dim r = New CorrelationCalculation(New List(Of Decimal) From {1D, 2D, 3D}, New List(Of Decimal) From {y1, y2, y3}).Calculate()
        ' Rounding to six places removes decimal division residue before the comparison with the
        ' whole expected value.
        Assert.Equal(CDec(expected), Decimal.Round(r, 6))
    End Sub

    <Fact>
    Public Sub LinearModelFitsAStraightLine()
        ' All four points lie on y = 2x + 1.
        Dim m As New LinearModel(New List(Of System.Windows.Point) From {New System.Windows.Point(0, 1), New System.Windows.Point(1, 3), New System.Windows.Point(2, 5), New System.Windows.Point(3, 7)})
        ' Points on a perfect line give a linear correlation of 1 to six places.
        Assert.Equal(1.0, m.LinearCorrelationCoefficient(), 6)
        ' A quadratic fit through collinear points gives an x squared coefficient of 0, a slope of
        ' 2 and an intercept of 1, all compared as Single values.
        Dim fit = m.QuadraticLeastSquaresRegression()
        Assert.Equal({0.0F, 2.0F, 1.0F}, {fit.XSquaredCoefficient, fit.XCoefficient, fit.YIntercept})
    End Sub

    <Fact>
    Public Sub AProjectionWorksOutTheFundsLeftToReachTheTarget()
        ' 120,000 a year = 10,000 a month; 100 participants at 90 less 1,000 rebates = 8,000 (80 %).
        ' 98 - 80 = 18 points: 18 / 80 * 8,000 = 1,800 more, 20 more participants or 18.00 each.
        Dim p As New Projection(120000D)
        ' These three settings drive every derived figure asserted below.
        p.Projected.NumberOfParticipants = 100
        p.Projected.CostPerParticipant = 90D
        p.Projected.Rebates = 1000D
        ' The food cost is 100 * 90 = 9,000 less the 1,000 rebates.
        Assert.Equal(8000D, p.Projected.FoodCost)
        Assert.Equal(80D, p.Projected.SpendingLevel)
        Assert.Equal(1800D, p.FundsToSpend)
        ' 20 equals 1,800 / 90 at the current cost per participant, and 18 equals 1,800 / 100
        ' spread over the current participants.
        Assert.Equal(20, p.AdditionalParticipants)
        Assert.Equal(18D, p.IncreasedCostPerParticipant)
        ' The cost after rebates is 8,000 / 100 = 80, while CostPerParticipant itself stays 90.
        Assert.Equal(80D, p.Projected.PostrebateCostPerParticipant)
    End Sub

    <Fact>
    Public Sub AProjectionWithoutFundingSpendsNothing()
        ' A yearly funding of 0 gives a spending level of 0, whatever the participants cost.
        Dim p As New Projection(0D)
        p.Projected.NumberOfParticipants = 10
        p.Projected.CostPerParticipant = 50D
        Assert.Equal(0D, p.Projected.SpendingLevel)
        ' 98 points short, but nothing is spent when the spending level is 0
        Assert.Equal(0D, p.FundsToSpend)
        ' With nothing to spend, no additional participants are projected.
        Assert.Equal(0, p.AdditionalParticipants)
    End Sub

    <Fact>
    Public Sub AFiscalYearEndsTheDayBeforeItsNextStartAndPlacesOffsetMonths()
        Dim fy As New FiscalYear With {.StartDate = #7/1/2090#, .YearTypeID = YearTypeEnum.State}
        ' The end date is the day before the same start date one year later. Year is the calendar
        ' year in which the fiscal year ends.
        Assert.Equal(#6/30/2091#, fy.EndDate)
        Assert.Equal(2091, fy.Year)
        ' month 3 of the state year that starts in July 2090
        Assert.Equal(#9/1/2090#, fy.DetermineEffectiveDateForStateFiscalYearOffsetMonth(3, 2091))
        ' Offset month 0 is out of range and returns Date.MinValue instead of throwing.
        Assert.Equal(Date.MinValue, fy.DetermineEffectiveDateForStateFiscalYearOffsetMonth(0, 2091))
    End Sub

    <Fact>
    Public Sub FindFiscalYearPicksTheLatestYearOfTheTypeStartedByTheDate()
        ' There are two federal years one year apart and one calendar year, so the finder has to
        ' filter by type and by start.
        Dim years As New List(Of FiscalYear) From {
            New FiscalYear With {.ID = 1, .StartDate = #10/1/2089#, .YearTypeID = YearTypeEnum.Federal},
            New FiscalYear With {.ID = 2, .StartDate = #10/1/2090#, .YearTypeID = YearTypeEnum.Federal},
            New FiscalYear With {.ID = 3, .StartDate = #1/1/2091#, .YearTypeID = YearTypeEnum.Calendar}}
        ' For 2091, the federal year that starts in October 2090 is chosen over the one that
        ' starts in October 2089.
        Assert.Equal(2, FiscalYear.FindFiscalYear(years, 2091, YearTypeEnum.Federal).ID)
        Assert.Equal(3, FiscalYear.FindFiscalYear(years, 2091, YearTypeEnum.Calendar).ID)
        ' 30 Sep 2090 falls before the second federal start, so the date form picks year 1.
        Assert.Equal(1, FiscalYear.FindFiscalYear(years, #9/30/2090#, YearTypeEnum.Federal).ID)
        ' Under the Year rule above, the year starting October 2089 is year 2090, so no federal
        ' year matches 2089.
        Assert.Null(FiscalYear.FindFiscalYear(years, 2089, YearTypeEnum.Federal))
    End Sub

    <Fact>
    Public Sub ChartOfAccountKeysKeepTheLevelsApart()
        ' If the IDs were joined without anything between them, levels 1/23 and 12/3 would both
        ' read "123". The two keys must differ.
        Dim a As New LevelInfo With {.Level1ID = 1, .Level2ID = 23, .IsExpense = True}
        Dim b As New LevelInfo With {.Level1ID = 12, .Level2ID = 3, .IsExpense = True}
        Assert.NotEqual(LevelInfo.GetLevelInfoString(a), LevelInfo.GetLevelInfoString(b))
        ' The code-string form must keep the levels apart in the same way.
        Assert.NotEqual(LevelInfo.GetLevelInfoCodeString("1", "23", Nothing, Nothing, True),
                        LevelInfo.GetLevelInfoCodeString("12", "3", Nothing, Nothing, True))
        ' a blank code counts as a missing level
        Assert.Equal(LevelInfo.GetLevelInfoCodeString("A", " ", Nothing, "D", False),
                     LevelInfo.GetLevelInfoCodeString("A", Nothing, "", "D", False))
    End Sub

    <Fact>
    Public Sub AnAlabamaRebateLineIsFixedWidth()
        Dim line = New RebateInvoiceDetail().FormatAL(Nothing, "Formula powder", "LA1", "42", "North Clinic", #3/4/2090#, #3/9/2090#, 12.6D, 45.5D, "V123", 9.99D)
        ' The record is 170 fixed characters followed by the platform newline.
        Assert.Equal(170 + Environment.NewLine.Length, line.Length)
        ' The fields are: name padded right to 50; count 42 zero-filled to 10; 12.6 as "013" (a
        ' whole number in three digits); the later date then the earlier, each as yyyyMMdd; 45.50
        ' right-aligned in 7; and LA1 right-aligned in 10. Together they total 96 characters.
        Assert.Equal("Formula powder".PadRight(50) & "0000000042" & "013" & "20900309" & "20900304" & "  45.50" & "       LA1",
                     line.Substring(0, 96))
        ' Characters 96 to 125 are not checked here. The clinic is right-aligned in 30, V123 in 8
        ' and 9.99 in 6, which ends the record at 126 + 44 = 170.
        Assert.Equal("North Clinic".PadLeft(30) & "    V123" & "  9.99", line.Substring(126, 44))
    End Sub

    <Fact>
    Public Sub ANorthCarolinaRebateLineIsFixedWidth()
        Dim line = New RebateInvoiceDetail().FormatNC("0123", 7, "Soy formula", 123, Nothing, #3/9/2090#, Nothing, 12345D, "Contract A")
        ' The 93 checked characters are 3 + 3 + 3 + 50 + 2 + 8 + 8 + 6 + 10. Here the dates are
        ' written MMddyyyy, unlike yyyyMMdd in FormatAL, and 12345 is zero-filled to 10.
        Assert.Equal(144 + Environment.NewLine.Length, line.Length)
        ' agency cut to 3, formula 007, count keeps its last 2 digits, no first use, no amount
        Assert.Equal("012" & "   " & "007" & "Soy formula".PadRight(50) & "23" & Space(8) & "03092090" & Space(6) & "0000012345",
                     line.Substring(0, 93))
    End Sub

End Class
