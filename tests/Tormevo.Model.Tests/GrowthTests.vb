Imports Tormevo.Framework

''' <summary>
''' Pure rules: age (src/Age.vb), WIC category of a child (src/Child.vb), BMI, length and
''' weight (src/AnthropometricContact.vb, src/ContactsSummary.vb, src/CalculatorBuilder.vb,
''' src/FakeContactClasses.vb), age at a child's measurement and weight gain
''' (src/ChildAnthropometricContact*.vb), growth percentiles (src/HCToAge.vb), pregnancy dates and
''' weight groups (src/Pregnancy.vb), age categories, question order and month intervals.
''' </summary>
Public Class GrowthTests

    ''' <summary>
    ''' Takes only the date part of the application clock, so dates built from it carry no time of
    ''' day.
    ''' </summary>
    Private Shared Function Today() As Date
        Return TormevoDate.Today.Date
    End Function

    ''' <summary>Keeps reference rows in the in-memory data service (the tables behind the cache).</summary>
    Friend Shared Sub Keep(ParamArray items As Object())
        ' Rows kept here are what later lookups read. A test must also drop any cached list of
        ' that type, as the percentile test does, so that the new rows are used.
        DataServices.InMemoryDataService.Keep(items)
    End Sub

    ' ---- Age ----

    <Fact>
    Public Sub AgeAtAGivenDate()
        ' 15 Jan 2020 to 20 Apr 2022: 731 + 90 + 5 = 826 days, laid from 1 Jan of year 1 = 7 Apr of year 3.
        Dim a As New Age(#1/15/2020#, #4/20/2022#)
        Assert.Equal(826, a.AgeInDays)
        ' 826 / 7 = 118 whole weeks, with no remainder.
        Assert.Equal(118, a.AgeInWeeks)
        ' 15 Jan 2020 to 15 Apr 2022 is 27 whole months, with 5 days left over.
        Assert.Equal(27, a.AgeInMonths)
        Assert.Equal(2, a.AgeInYears)
        ' The food age matches the elapsed months here, because day 20 is past the birth day of
        ' 15.
        Assert.Equal(27, a.FoodAgeInMonths)
        ' The text gives years and months and drops the 5 spare days.
        Assert.Equal("2 years and 3 months", a.ToString())
    End Sub

    <Fact>
    Public Sub FoodAgeCountsAMonthReachedAtTheMonthEnd()
        ' Born 31 Jan, seen 28 Feb: 28 days is 0 elapsed months, but 31 Jan + 1 month is 28 Feb.
        Dim a As New Age(#1/31/2023#, #2/28/2023#)
        ' 28 days from 31 Jan fall short of a full elapsed month.
        Assert.Equal(0, a.AgeInMonths)
        ' Adding one month to 31 Jan lands on 28 Feb, so the food age already counts that month.
        Assert.Equal(1, a.FoodAgeInMonths)
    End Sub

    <Theory>
    <InlineData("2022-03-10", "2024-03-10", "2 years")>
    <InlineData("2023-05-10", "2023-06-12", "1 month")>
    <InlineData("2024-01-01", "2024-01-20", "19 days")>
    <InlineData("2020-06-15", "2022-04-20", "1 year and 10 months")>
    Public Sub AgeText(born As String, seen As String, expected As String)
        ' The rows show the text forms. Exactly two years shows no months. One month and two days
        ' shows only the month. Under a month shows days. 22 months reads as 1 year and 10 months.
        Assert.Equal(expected, New Age(Date.Parse(born), Date.Parse(seen)).ToString())
    End Sub

    <Fact>
    Public Sub ABirthDateAfterTheDateGivesAnEmptyAge()
        ' The birth date is one day after the reference date.
        Dim a As New Age(#5/2/2024#, #5/1/2024#)
        Assert.Equal(0, a.AgeInDays)
        ' The result is 0 days and empty text, rather than a negative age or an exception.
        Assert.Equal(String.Empty, a.ToString())
    End Sub

    ' ---- Infant year and WIC category ----

    <Fact>
    Public Sub DaysInTheInfantYear()
        ' The child was born ten days ago, so the first year is still in progress.
        Dim born = Today().AddDays(-10)
        ' This scans the 366 days from birth, but only those before the first birthday, for a 29
        ' February.
        Dim crossesLeapDay = Enumerable.Range(0, 366).Select(Function(d) born.AddDays(d)).
            Any(Function(d) d < born.AddYears(1) AndAlso d.Month = 2 AndAlso d.Day = 29)
        ' The infant year counts 366 days only when 29 February falls before the first birthday.
        Assert.Equal(If(crossesLeapDay, 366, 365), Age.GetDaysInYearToDetermineInfantWicCategory(born))
        ' A two-year-old is past the infant year and gets 0.
        Assert.Equal(0, Age.GetDaysInYearToDetermineInfantWicCategory(Today().AddYears(-2)))
    End Sub

    <Fact>
    Public Sub ChildWicCategoryAndCategoricalEligibility()
        Dim infant As New Child With {.DateOfBirth = Today().AddMonths(-3)}
        Dim toddler As New Child With {.DateOfBirth = Today().AddYears(-3)}
        Dim tooOld As New Child With {.DateOfBirth = Today().AddYears(-6)}
        Assert.Equal(WicCategory.I, infant.WicCategory)
        ' Given today, the date-based form agrees with the WicCategory property.
        Assert.Equal(WicCategory.I, infant.WicCategoryForDateReference(Today()))
        Assert.Equal(WicCategory.C, toddler.WicCategory)
        Assert.Equal(WicCategory.C, toddler.WicCategoryForDateReference(Today()))
        ' A three-year-old in category C is categorically eligible.
        Assert.True(toddler.IsCategorilyEligible)
        ' Past the fifth birthday: no category and not categorically eligible.
        Assert.Equal(CType(0, WicCategory), tooOld.WicCategoryForDateReference(Today()))
        Assert.False(tooOld.IsCategorilyEligible)
    End Sub

    ' ---- BMI ----

    <Fact>
    Public Sub BMIFromHeightAndWeight()
        ' 70 kg / (1.75 m)^2 = 22.857..., rounded to one place.
        Assert.Equal(22.9D, AnthropometricContact.GetBMI(New Length(MeasurementType.Metric, 175D), New Weight(MeasurementType.Metric, 70000D), False))
        ' 154 lb at 5 ft 9 in = 69 in: 154 / 4761 * 703 = 22.739...
        Assert.Equal(22.7D, AnthropometricContact.GetBMI(New Length(MeasurementType.Standard, 5, 9D), New Weight(MeasurementType.Standard, 154, 0), True))
        ' 500 kg at 1 m is capped at 99.9; a zero height gives 0.
        Assert.Equal(99.9D, AnthropometricContact.GetBMI(New Length(MeasurementType.Metric, 100D), New Weight(MeasurementType.Metric, 500000D), False))
        ' The third argument is False for metric inputs and True for the standard pair, matching
        ' their measurement types.
        Assert.Equal(0D, AnthropometricContact.GetBMI(New Length(MeasurementType.Metric, 0D), New Weight(MeasurementType.Metric, 70000D), False))
    End Sub

    <Fact>
    Public Sub ContactSummaryBMI()
        ' 18.5 kg / 1.21 m^2 = 15.289...
        Dim summary As New AnthroContactSummary(New Length(MeasurementType.Metric, 110D), New Weight(MeasurementType.Metric, 18500D))
        ' The summary rounds to one place like GetBMI, so 15.289 becomes 15.3.
        Assert.Equal(15.3D, summary.BMI)
    End Sub

    ' ---- Length ----

    <Fact>
    Public Sub LengthInFeetInchesAndEighths()
        ' 5 ft 6 3/8 in = 152.4 + 15.24 + 0.9525 = 168.5925 cm = 66.375 in.
        Dim l As New Length(MeasurementType.Standard, 5, 6D, 0.375D)
        Assert.Equal(66.375D, l.TotalLengthInInches)
        ' Feet and Inches split 66.375 into 5 and 6, and the 3/8 is kept apart as the fraction.
        Assert.Equal(5, l.Feet)
        Assert.Equal(6D, l.Inches)
        ' True shows the total in inches with eighths. False shows centimetres to three places, so
        ' 168.5925 is shown as 168.592.
        Assert.Equal("66 3/8 in.", l.DisplayString(True))
        Assert.Equal("168.592 cm.", l.DisplayString(False))
        ' 167.64 cm is exactly 66 in: no fraction shown.
        Assert.Equal("66 in.", New Length(MeasurementType.Metric, 1, 67.64D).DisplayString(True))
        ' 100 cm = 39.37 in, rounded to the nearest eighth.
        Assert.Equal("39 3/8 in.", New Length(MeasurementType.Metric, 100D).DisplayString(True))
    End Sub

    <Fact>
    Public Sub LengthOutsideItsRangeShowsNothingAndNegativeThrows()
        ' A length of 0 is not valid.
        Assert.False(New Length(MeasurementType.Metric, 0D).IsValid)
        ' 310 cm is out of range and displays empty, while 309.9 cm on the next line is valid.
        Assert.Equal(String.Empty, New Length(MeasurementType.Metric, 310D).DisplayString(False))
        Assert.True(New Length(MeasurementType.Metric, 309.9D).IsValid)
        ' A negative inch part throws from the constructor instead of producing an invalid length.
        Assert.Throws(Of Tormevo.Framework.Exceptions.InvalidDimensionException)(Function() New Length(MeasurementType.Standard, 5, -1D))
    End Sub

    ' ---- Weight ----

    <Fact>
    Public Sub WeightInPoundsOuncesAndKilograms()
        ' 7 lb 8 oz = 120 oz = 3401.942775 g.
        Dim w As New Weight(MeasurementType.Standard, 7, 8)
        Assert.Equal("7 lb., 8 oz.", w.DisplayString(True))
        ' 3401.94 g is shown as 401 gm, so the fractional gram is dropped rather than rounded up
        ' to 402.
        Assert.Equal("3 k., 401 gm.", w.DisplayString(False))
        ' A quarter ounce more shows as the 1/4 fraction.
        Dim withQuarter As New Weight(MeasurementType.Standard, 7, 8D, 0.25D)
        ' The extra quarter ounce maps to the OunceFractions entry whose text is 1/4.
        Assert.Equal("1/4", CStr(withQuarter.OunceFractions.Value))
        Assert.Equal(16, Weight.AvailableOunces.Count)
        ' The metric constructor takes kilograms and grams as separate parts.
        Assert.Equal("3 k., 250 gm.", New Weight(MeasurementType.Metric, 3, 250).DisplayString(False))
    End Sub

    <Fact>
    Public Sub WeightOutsideItsRangeShowsNothingAndNegativePartsThrow()
        ' A zero weight displays as empty text.
        Assert.Equal(String.Empty, New Weight(MeasurementType.Metric, 0D).DisplayString(False))
        ' 1,000,000 g, which is 1,000 kg, is not a valid weight.
        Assert.False(New Weight(MeasurementType.Metric, 1000000D).IsValid)
        ' A negative gram part throws from the constructor.
        Assert.Throws(Of Tormevo.Framework.Exceptions.InvalidDimensionException)(Function() New Weight(MeasurementType.Metric, 3, -1))
    End Sub

    ' ---- Growth percentile of a child's weight ----

    <Fact>
    Public Sub WeightForAgePercentileOfAChild()
        ' Two girls' rows around 6 months with L = 1, M = 7 kg, S = 0.1; at 183 days (6.01
        ' months) a 7.7 kg girl has z = (7.7 / 7 - 1) / 0.1 = 1, the 84.1st percentile.
        Keep(New WeightToAge With {.GenderValue = "F", .AgeInMonths = 5.5D, .L = 1D, .M = 7D, .S = 0.1D},
             New WeightToAge With {.GenderValue = "F", .AgeInMonths = 6.5D, .L = 1D, .M = 7D, .S = 0.1D})
        ' Dropping the cached WeightToAge list makes the next lookup read the two rows just kept.
        Cache.RemoveList(GetType(WeightToAge), 0)
        ' An unsaved child looks up her birth outcome and hangs it on her application.
        RiskSetup.Ensure()
        Dim girl As New Child With {.DateOfBirth = #1/1/2024#, .GenderValue = "F", .Application = New Application}
        ' 183 days after 1 Jan 2024 falls between the 5.5-month and 6.5-month rows. Both rows
        ' carry the same L, M and S.
        Dim c As New ChildAnthropometricContact With {.Child = girl, .MeasurementDate = #1/1/2024#.AddDays(183), .Weight = New Weight(MeasurementType.Metric, 7700D)}
        Assert.Equal(84.1D, c.WeightToAgePercentile)
        ' No weight: no percentile.
        c.Weight = New Weight(MeasurementType.Metric, 0D)
        ' A zero weight gives percentile 0 instead of a value worked out from z.
        Assert.Equal(0D, c.WeightToAgePercentile)
    End Sub

    ' ---- Blood-work date ----

    <Fact>
    Public Sub ChildBloodworkDateMustFollowBirthAndNineMonths()
        Dim kid As New Child With {.DateOfBirth = Today().AddYears(-2)}
        Dim message As String = Nothing
        Dim early As New BloodworkContact With {.Individual = kid, .CollectedDate = kid.DateOfBirth.AddMonths(6)}
        ' Six months after birth is before the window, and the message names "9-12 months".
        Assert.False(early.IsBloodworkDateValid(message))
        Assert.Contains("9-12 months", message)
        Dim beforeBirth As New BloodworkContact With {.Individual = kid, .CollectedDate = kid.DateOfBirth.AddDays(-1)}
        Assert.False(beforeBirth.IsBloodworkDateValid(message))
        Assert.Equal("Bloodwork Date must be on or after the child's Date of Birth.", message)
        ' Ten months after birth is accepted, and the message is reset to empty on success.
        Dim good As New BloodworkContact With {.Individual = kid, .CollectedDate = kid.DateOfBirth.AddMonths(10)}
        Assert.True(good.IsBloodworkDateValid(message))
        Assert.Equal(String.Empty, message)
    End Sub


    ' ---- Age at measurement ----

    <Fact>
    Public Sub AgeAtMeasurementUsesTheContactDateWhenDeferred()
        Dim kid As New Child With {.DateOfBirth = #1/15/2022#}
        ' The measurement date is two months before the contact date, so the two ages differ.
        Dim c As New ChildAnthropometricContact With {.Child = kid, .ContactDate = #6/20/2024#, .MeasurementDate = #4/20/2024#}
        ' 15 Jan 2022 to 20 Apr 2024: 826 days, 27 boundary months.
        Assert.Equal(27L, c.AgeAtMeasurement)
        ' 15 Jan 2022 to 20 Jun 2024 is 29 whole months.
        Assert.Equal(29L, c.AgeAtContact)
        Assert.Equal(826L, c.AgeAtMeasurementInDays)
        ' 826 / 365 * 12 = 27.156
        Assert.Equal(27.156, CDbl(c.AgeAtMeasurementInMonths), 3)
        ' The display is whole years and months in the "Yrs, Mos" form: 27 months reads as 2 years
        ' and 3 months.
        Assert.Equal("2 Yrs, 3 Mos", c.AgeAtMeasurementDisplay)
        ' Once a deferral reason is set, the age at measurement follows the contact date and
        ' becomes 29 months.
        c.lkHeightWeightDeferredReasonID = 1
        Assert.Equal(29L, c.AgeAtMeasurement)
        Assert.Equal("2 Yrs, 5 Mos", c.AgeAtMeasurementDisplay)
    End Sub

    ' ---- Weight change between contacts ----

    <Fact>
    Public Sub ChildWeightGainBetweenTwoContacts()
        ' With birth on 1 Jan 2024, the contact on 29 Jan is day 28 and the one on 2 Feb is day
        ' 32.
        Dim kid As New Child With {.DateOfBirth = #1/1/2024#}
        ' Previous at day 28, current at day 32: days 29, 30 at 18 g and 31, 32 at 25 g = 86 g.
        Dim previous As New ChildAnthropometricContact With {.Child = kid, .MeasurementDate = #1/29/2024#, .Weight = New Weight(MeasurementType.Metric, 4000D)}
        Dim current As New ChildAnthropometricContact With {.Child = kid, .MeasurementDate = #2/2/2024#, .Weight = New Weight(MeasurementType.Metric, 3900D)}
        ' The constructor takes the current contact first and the previous one second.
        Dim item As New ChildAnthropometricContactHistoryItem(current, previous)
        item.PreviousChildAnthropometricContact = previous
        ' The loss is kept as its size; the flag gives the direction.
        Assert.Equal(100D, item.ActualWeightGain.TotalWeightInGrams)
        Assert.True(item.IsIncrementalWeightGainNegative)
        Assert.Equal(86D, item.ExpectedWeightGain.TotalWeightInGrams)
    End Sub

    ' The change is taken from the total weights, fractions included: 12.5 lb to 11.0 lb loses 24 oz, 60 kg to 62.5 kg gains 2.5 kg
    <Fact>
    Public Sub WeightChangeBetweenContactsTakesTheTotalWeights()
        ' The current contact weighs 11 lb and the previous one 12.5 lb.
        Dim loss As New ChildAnthropometricContactHistoryItem(
            New ChildAnthropometricContact With {.Weight = New Weight(MeasurementType.Pounds, 11D)},
            New ChildAnthropometricContact With {.Weight = New Weight(MeasurementType.Pounds, 12.5D)})
        ' 1.5 lb = 24 oz, kept as a positive size, with the direction given by the negative flag.
        Assert.Equal(24D, loss.IncrementalWeightGain.TotalWeightInOunces)
        Assert.True(loss.IsIncrementalWeightGainNegative)
        Dim gain As New ChildAnthropometricContactHistoryItem(
            New ChildAnthropometricContact With {.Weight = New Weight(MeasurementType.Metric, 62, 500)},
            New ChildAnthropometricContact With {.Weight = New Weight(MeasurementType.Metric, 60, 0)})
        ' 62 kg 500 g less 60 kg is 2.5 kg, and the flag stays False for a gain.
        Assert.Equal(2.5D, gain.IncrementalWeightGain.TotalWeightInKiloGrams)
        Assert.False(gain.IsIncrementalWeightGainNegative)
    End Sub

    ' ---- Growth percentile ----

    <Theory>
    <InlineData(10.0, 50.0)>
    <InlineData(11.0, 84.13)>
    <InlineData(9.0, 15.87)>
    Public Sub GrowthPercentileFromLMS(measurement As Double, expected As Double)
        ' L = 1, M = 10, S = 0.1: z = (X / 10 - 1) / 0.1.
        Dim row As New HCToAge With {.L = 1D, .M = 10D, .S = 0.1D}
        ' X = 10 gives z = 0 (50th percentile), X = 11 gives z = 1 (84.13) and X = 9 gives z = -1
        ' (15.87), compared to two places.
        Assert.Equal(expected, CDbl(row.GetPercentile(CDec(measurement))), 2)
    End Sub

    ' ---- Age categories ----

    <Theory>
    <InlineData(0, 1)>
    <InlineData(2, 2)>
    <InlineData(5, 3)>
    <InlineData(11, 4)>
    <InlineData(18, 5)>
    <InlineData(60, 6)>
    <InlineData(96, 8)>
    <InlineData(300, 9)>
    Public Sub AgeCategoryOfAnAgeInMonths(months As Integer, expected As Integer)
        ' Each row fixes one age in months to a category ID, and the IDs rise with age.
        Assert.Equal(expected, Lookup.AgeCategory.GetAgeCategoryID(months))
    End Sub

    <Fact>
    Public Sub AgeCategoryOfANegativeAgeThrows()
        ' A negative age throws FormatException instead of returning a category.
        Assert.Throws(Of FormatException)(Function() Lookup.AgeCategory.GetAgeCategoryID(-1))
    End Sub

    ' ---- Pregnancy dates, weight group, weight gain ----

    <Fact>
    Public Sub PregnancyDatesFromDeliveryAndEDD()
        Dim p As New Pregnancy With {.DeliveryDate = #10/8/2024#}
        p.PregnancyOutcomes.Add(New PregnancyOutcome With {.WeeksGestation = 38})
        ' The LMP is worked out from the delivery date and the outcome's 38 weeks of gestation.
        p.SetLMPForDeliverDate()
        ' 38 weeks = 266 days before 8 Oct 2024.
        Assert.Equal(#1/16/2024#, p.LMP.Value)
        ' Conception is the LMP plus 14 days: 16 Jan plus 14 is 30 Jan.
        Assert.Equal(#1/30/2024#, p.DateOfConception.Value)

        ' Only an EDD: LMP = EDD - 280 days = 2 Jan 2024, conception 14 days later.
        Dim q As New Pregnancy With {.LatestEDD = #10/8/2024#}
        ' When only an EDD is given, both dates are derived from it without calling
        ' SetLMPForDeliverDate.
        Assert.Equal(#1/16/2024#, q.DateOfConception.Value)
        Assert.Equal(#1/2/2024#, q.LMP.Value)
    End Sub

    <Fact>
    Public Sub CurrentWeekOfGestationCountsBackFromTheEDD()
        ' The LMP is 210 days ago, and the EDD 70 days ahead is 280 - 70 = 210 days into the
        ' pregnancy. Both routes give 30 weeks.
        Dim p As New Pregnancy With {.LatestEDD = Today().AddDays(70), .LMP = Today().AddDays(-210)}
        Assert.Equal(30, p.CurrentWeeksInGestation)
        p.LMP = Nothing
        ' Without an LMP the count is 0, even though the EDD is still set.
        Assert.Equal(0, p.CurrentWeeksInGestation)
    End Sub

    <Theory>
    <InlineData(18.44, 1)>
    <InlineData(18.45, 2)>
    <InlineData(24.96, 3)>
    <InlineData(30.0, 4)>
    <InlineData(0.0, 2)>
    Public Sub PrePregnancyWeightGroup(bmi As Double, expected As Integer)
        Dim p As New Pregnancy With {.PrePregnancyBMI = CDec(bmi)}
        ' 18.44 is in group 1 and 18.45 in group 2. A BMI of 0 also lands in group 2 rather than
        ' group 1.
        Assert.Equal(expected, p.WeightGroup)
    End Sub

    <Fact>
    Public Sub TotalPregnancyWeightGainAndSmoking()
        Dim p As New Pregnancy With {.PrePregnancyWeightInGrams = 70000D, .WeightAtDeliveryInGrams = 68000D}
        ' 70,000 g before and 68,000 g at delivery is a 2,000 g loss, kept as a positive size with
        ' the negative flag set.
        Assert.Equal(2000D, p.TotalWeightGain.TotalWeightInGrams)
        Assert.True(p.IsTotalWeightGainNegative)
        Assert.False(p.IsMaternalSmoking)
        p.CigaretteLastTrimester = 5
        ' Any cigarettes in the last trimester count as maternal smoking.
        Assert.True(p.IsMaternalSmoking)
    End Sub

    ' ---- Question order ----

    <Fact>
    Public Sub AssessmentQuestionsAreOrderedDepthFirst()
        Dim a As New AssessmentQuestion With {.ID = 9101, .SortOrder = 1}
        Dim b As New AssessmentQuestion With {.ID = 9102, .SortOrder = 2}
        Dim a2 As New AssessmentQuestion With {.ID = 9103, .SortOrder = 2, .DietaryQuestionParentID = 9101}
        Dim a1 As New AssessmentQuestion With {.ID = 9104, .SortOrder = 1, .DietaryQuestionParentID = 9101}
        ' The four questions are passed in scrambled order: two top-level questions and two
        ' children of 9101.
        Dim ordered = Queries.OrderAssessmentQuestions(b, a2, a, a1).Select(Function(q) q.ID).ToList()
        ' Each parent is followed by its children in SortOrder, and then the next top-level
        ' question comes.
        Assert.Equal(New List(Of Integer) From {9101, 9104, 9103, 9102}, ordered)
    End Sub

    ' ---- Operators and month intervals ----

    <Theory>
    <InlineData(Lookup.Operator.OperatorName.LESS_THAN, 4, 5, True)>
    <InlineData(Lookup.Operator.OperatorName.LESS_THAN_OR_EQUAL, 5, 5, True)>
    <InlineData(Lookup.Operator.OperatorName.GREATER_THAN, 5, 5, False)>
    <InlineData(Lookup.Operator.OperatorName.GREATER_THAN_OR_EQUAL, 5, 5, True)>
    <InlineData(Lookup.Operator.OperatorName.EQUAL, 4, 5, False)>
    Public Sub OperatorNamesCompareDecimals(name As Lookup.Operator.OperatorName, a As Integer, b As Integer, expected As Boolean)
        ' GetOperator returns a delegate over two decimals. The rows check the equal-values edge
        ' case for each operator.
        Assert.Equal(expected, RiskFactorAssignmentEngine.GetOperator(name).Invoke(CDec(a), CDec(b)))
    End Sub

    <Theory>
    <InlineData("2024-01-31", "2024-02-01", 0)>
    <InlineData("2024-01-15", "2024-03-15", 2)>
    <InlineData("2024-02-29", "2025-02-28", 12)>
    <InlineData("2024-02-29", "2025-02-27", 11)>
    Public Sub WholeMonthsBetweenTwoDates(start As String, finish As String, expected As Integer)
        ' Whole months between the dates. 31 Jan to 1 Feb is 0. 29 Feb 2024 to 28 Feb 2025 counts
        ' a full 12, because February's last day is reached. One day earlier gives 11.
        Assert.Equal(expected, RiskFactorAssignmentEngine.CalculateIntervalInMonths(Date.Parse(start), Date.Parse(finish)))
    End Sub

End Class
