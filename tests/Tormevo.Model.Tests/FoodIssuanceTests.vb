Imports DataServices

''' <summary>Food subcategories, prescriptions and a family's monthly issuance.</summary>
Friend Module FoodSetup

    ''' <summary>A category with the code, not kept (the subcategory holds it): a new ID of its own (so cached lists are not shared between tests), or the ID given (0 lists its subcategories under key 0).</summary>
    Private m_LastCategoryID As Integer = 71000

    Public Function MakeCategory(code As String, Optional id As Integer = -1, Optional description As String = Nothing) As FoodCategory
        If id < 0 Then id = Threading.Interlocked.Increment(m_LastCategoryID)
        Return New FoodCategory With {.ID = id, .CategoryCode = code, .Description = If(description, "AreaC category " & code)}
    End Function

    ''' <summary>
    ''' A subcategory of the category code, kept through the in-memory data service (for its own ID) with the
    ''' given authorization timeframes (start, end, RFO); by default one open since 2000.
    ''' </summary>
    Public Function MakeSubcat(code As String, Optional rfo As Decimal? = Nothing, Optional description As String = "AreaC food", Optional timeframes As FoodSubcategoryAuthorization() = Nothing, Optional categoryID As Integer = -1) As FoodSubcategory
        ' The category gets a fresh ID unless categoryID is given; tests that pass 0 put several
        ' subcategories under one category key. Every subcategory made here starts with CanProrate
        ' True and a minimum prorated quantity of 1.
        Dim s As New FoodSubcategory With {.FoodCategory = MakeCategory(code, categoryID), .Description = description, .MinimumProratedQuantity = 1D, .CanProrate = True}
        ' The subcategory is kept before the timeframes, because each timeframe needs the ID it is
        ' given here.
        InMemoryDataService.Keep(s)
        ' With no timeframes given, one timeframe opens on 1/1/2000 with no end date and carries
        ' the RFO passed in, which may be Nothing.
        If timeframes Is Nothing Then timeframes = {MakeTimeframe(#1/1/2000#, Nothing, rfo)}
        For Each tf As FoodSubcategoryAuthorization In timeframes
            ' Each timeframe is bound to this subcategory before it is kept, so the caller's
            ' objects are changed in place.
            tf.FoodSubcategoryID = s.ID
            InMemoryDataService.Keep(tf)
        Next
        ' The authorization list cached under the category ID and the subcategory cache are
        ' dropped after the rows are kept, so that later reads are not served from lists cached
        ' before this subcategory existed.
        Cache.RemoveList(GetType(FoodSubcategoryAuthorization), s.FoodCategoryID)
        FoodSubcategory.ClearCache()
        Return s
    End Function

    ''' <summary>
    ''' An end of Nothing leaves the timeframe open.
    ''' </summary>
    Public Function MakeTimeframe(start As Date, [end] As Date?, Optional rfo As Decimal? = Nothing) As FoodSubcategoryAuthorization
        Return New FoodSubcategoryAuthorization With {.StartDate = start, .EndDate = [end], .ReconstitutedFluidOunces = rfo}
    End Function

    ''' <summary>
    ''' The funding argument goes into ctAlternateFundingSouceID, which stays Nothing when no
    ''' funding is given.
    ''' </summary>
    Public Function MakeRxDetail(s As FoodSubcategory, qty As Decimal, Optional funding As Integer? = Nothing) As FoodPrescriptionDetail
        Return New FoodPrescriptionDetail With {.FoodSubcategory = s, .Quantity = qty, .ctAlternateFundingSouceID = funding}
    End Function

    ''' <summary>
    ''' The details replace the prescription's list in one call, in the order they are passed.
    ''' </summary>
    Public Function MakeRx(id As Integer, ParamArray details As FoodPrescriptionDetail()) As FoodPrescription
        Dim p As New FoodPrescription With {.ID = id}
        p.SetFoodPrescriptionDetails(details.ToList())
        Return p
    End Function

End Module

Public Class FoodIssuanceTests

    <Fact>
    Public Sub AFamilysMonthMergesEveryMembersPrescription()
        ' fdtu and ldtu bound the month of May 2024; fdtu is also passed as the last argument of
        ' the aggregation call.
        Dim fdtu = #5/1/2024#, ldtu = #5/31/2024#
        ' Only formula carries an RFO, 8, so only its quantity is turned into whole cases.
        Dim milk = MakeSubcat("51"), cheese = MakeSubcat("02"), formula = MakeSubcat("21", 8D), eggs = MakeSubcat("03")
        Dim mom As New FoodInstrumentIssuance With {.Individual = New Woman With {.ID = 9201}}
        ' Mom's formula detail carries funding source 3, which the merged formula line is expected
        ' to keep.
        mom.AddFoodPrescription(fdtu, MakeRx(1, MakeRxDetail(milk, 4), MakeRxDetail(formula, 26, 3)))
        Dim aunt As New FoodInstrumentIssuance With {.Individual = New Woman With {.ID = 9202}}
        ' The aunt's eggs detail has quantity 0, so no eggs line is expected from her.
        aunt.AddFoodPrescription(fdtu, MakeRx(2, MakeRxDetail(milk, 3), MakeRxDetail(cheese, 1), MakeRxDetail(eggs, 0)))
        ' A mother whose infant gets too much formula, with no later start month, gets no food.
        Dim skipped As New FoodInstrumentIssuance With {.Individual = New Woman With {.ID = 9203}, .IsMomOf6MonthOldThatGetsTooMuchFormulaForThemToReceiveFood = True, .ParticipantRelationshipBeginsInMonthX = -1}
        ' This skipped woman's only food is eggs, and no eggs line appears in the result, so her
        ' prescription adds nothing.
        skipped.AddFoodPrescription(fdtu, MakeRx(3, MakeRxDetail(eggs, 1)))
        ' A member with no prescription at all is expected to add no lines and not to fail the
        ' call.
        Dim noRx As New FoodInstrumentIssuance With {.Individual = New Woman With {.ID = 9204}}

        ' The four members are passed in one list; the second argument is 0.
        Dim lines = FoodIssuance.GetNextMonthFamilyFoodIssuanceAggregation(New List(Of FoodInstrumentIssuance) From {mom, aunt, skipped, noRx}, 0, fdtu, ldtu, fdtu)
        ' Milk 4 + 3 merges; 26 units of formula at 8 a case is 3.25 cases, issued as 4 cases = 32.
        Assert.Equal({milk.ID, formula.ID, cheese.ID}, lines.Select(Function(l) l.FoodSubCategory.ID).ToArray())
        ' Milk is 4 + 3 = 7, formula is 32, and cheese is the aunt's 1 alone.
        Assert.Equal({7D, 32D, 1D}, lines.Select(Function(l) l.Quantity).ToArray())
        ' lines(1) is the formula line, second in the order checked above.
        Assert.Equal(3, lines(1).AlternateFundingSourceID)
    End Sub

    ''' <summary>
    ''' Each row gives the category code, quantity, percentage, minimum prorated quantity,
    ''' CanRoundUp and the expected result; for example 5 at 50% is 2.5, expected 2 without rounding
    ''' up and 3 with it, while 1 at 25% is 0.25 and is raised to the minimum of 1.
    ''' </summary>
    <Theory>
    <InlineData("05", 2.5, 0.5, 1.0, False, 1.5)>
    <InlineData("05", 5.0, 0.5, 1.0, False, 2.0)>
    <InlineData("05", 5.0, 0.5, 1.0, True, 3.0)>
    <InlineData("05", 1.0, 0.25, 1.0, False, 1.0)>
    <InlineData("05", 3.0, 0.3, 0.25, False, 1.0)>
    <InlineData("05", 2.5, 0.1, 1.0, False, 1.0)>
    <InlineData("51", 2.5, 0.5, 1.0, False, 1.0)>
    Public Sub ProrationRoundsInTheItemsStep(code As String, qty As Double, percentage As Double, minimum As Double, roundUp As Boolean, expected As Double)
        ' The subcategory is built here without being kept; only its category code, minimum and
        ' CanRoundUp vary from row to row.
        Dim s As New FoodSubcategory With {.FoodCategory = MakeCategory(code), .MinimumProratedQuantity = CDec(minimum), .CanRoundUp = roundUp}
        Assert.Equal(CDec(expected), FoodIssuance.ApplyProrationRules(s, CDec(qty), CDec(percentage)))
    End Sub

    <Fact>
    Public Sub FormulaIsProratedThenIssuedInWholeCases()
        ' An RFO of 4 is the case size in the traces below.
        Dim formula = MakeSubcat("21", 4D)
        Dim half As New ProrationRule With {.ProrationPercentage = 0.5D}
        Dim full As New ProrationRule With {.ProrationPercentage = 1D}
        ' 10 units at 50% is 5, then Ceiling(5 / 4) = 2 cases = 8 units.
        Assert.Equal(8D, FoodIssuance.AdjustForMinimumPackageSize(formula, 10, half, #5/1/2024#, #5/1/2024#))
        ' At 100% the 10 units stay 10, and Ceiling(10 / 4) = 3 cases = 12 units.
        Assert.Equal(12D, FoodIssuance.AdjustForMinimumPackageSize(formula, 10, full, #5/1/2024#, #5/1/2024#))
        ' Under 0.01 nothing is issued, and the rule is not needed.
        Assert.Equal(0D, FoodIssuance.AdjustForMinimumPackageSize(formula, 0.005D, Nothing, #5/1/2024#, #5/1/2024#))

        Dim lines As New List(Of FoodIssuanceAggregation)
        ' Each call appends its own line to the list; this one passes False, a factor of 1 and
        ' funding source 2, and gives 12 units.
        FoodIssuance.AddFormulaToFamilyIssuanceAggregations(lines, #5/1/2024#, #5/1/2024#, MakeRxDetail(formula, 10, 2), False, 1D)
        ' With True and 0.5 and no funding source, this second line is expected to hold 4 units,
        ' one case.
        FoodIssuance.AddFormulaToFamilyIssuanceAggregations(lines, #5/1/2024#, #5/1/2024#, MakeRxDetail(formula, 10), True, 0.5D)
        Assert.Equal({12D, 4D}, lines.Select(Function(l) l.Quantity).ToArray())
        ' The funding source of the first detail is carried onto the line it produced.
        Assert.Equal(2, lines(0).AlternateFundingSourceID)
    End Sub

    <Fact>
    Public Sub FormulaIsReexpressedUnderANewRFO()
        ' The RFO is 13 through the end of 2023 and 12 from 1/1/2024, so the dates passed below
        ' fall under different timeframes.
        Dim formula = MakeSubcat("21", timeframes:={MakeTimeframe(#1/1/2000#, #12/31/2023#, 13D), MakeTimeframe(#1/1/2024#, Nothing, 12D)})
        ' Cereal has no RFO change and is there to show that other lines pass through as they are.
        Dim cereal = MakeSubcat("09")
        Dim details = New List(Of FoodInstrumentDetail) From {
            New FoodInstrumentDetail With {.FoodSubcategory = formula, .Quantity = 52},
            New FoodInstrumentDetail With {.FoodSubcategory = cereal, .Quantity = 3}}
        Dim changed As Boolean
        ' The dates move from June 2023, under RFO 13, to February 2024, under RFO 12; changed is
        ' set through its ByRef argument.
        Dim result = FoodIssuance.TranslateFIDetailsToNewRFO(details, #6/1/2023#, #6/1/2023#, #2/1/2024#, #2/1/2024#, changed)
        ' 52 ounces are 4 cans of 13; 4 cans of 12 are 48.
        Assert.True(changed)
        ' The cereal line keeps its 3.
        Assert.Equal({48D, 3D}, result.Select(Function(d) d.Quantity).ToArray())
        ' The input detail still holds 52, so the translated quantities are not written back into
        ' it.
        Assert.Equal(52D, details(0).Quantity)
        ' Both February and March 2024 fall under RFO 12, so nothing is re-expressed and changed
        ' comes back False.
        FoodIssuance.TranslateFIDetailsToNewRFO(details, #2/1/2024#, #2/1/2024#, #3/1/2024#, #3/1/2024#, changed)
        Assert.False(changed)
    End Sub

    <Fact>
    Public Sub PrescriptionsAreHeldByFirstDayToUse()
        Dim d = #7/1/2024#
        Dim plain = MakeRx(11, New FoodPrescriptionDetail With {.Quantity = 1})
        Dim medicaid = MakeRx(12, New FoodPrescriptionDetail With {.Quantity = 1, .ctAlternateFundingSouceID = Tormevo.Framework.Enums.AlternativeFundingSource.Medicaid})
        Dim issuance As New FoodInstrumentIssuance
        ' An issuance with no prescription yet returns Nothing rather than failing.
        Assert.Null(issuance.RetrieveFoodPrescription(d))
        issuance.AddFoodPrescription(d, plain)
        ' The plain prescription has no Medicaid funding, so both Medicaid checks are False.
        Assert.False(issuance.HasMedicaidPrescription)
        Assert.False(issuance.HasMedicaidFood(d))
        ' A second prescription for the same date does not replace the first; retrieval then
        ' returns this later one.
        issuance.AddFoodPrescription(d, medicaid)
        Assert.Same(medicaid, issuance.RetrieveFoodPrescription(d))
        Assert.True(issuance.HasMedicaidPrescription)
        Assert.True(issuance.HasMedicaidFood(d))
        ' Prescriptions are held by exact date, so the next month has none.
        Assert.Null(issuance.RetrieveFoodPrescription(d.AddMonths(1)))
        ' Clearing a date drops the first prescription added for it.
        issuance.ClearFoodPrescriptions(d)
        Assert.Same(medicaid, issuance.RetrieveFoodPrescription(d))
        ' Called with no date, every prescription is cleared and the Medicaid flag returns to
        ' False.
        issuance.ClearFoodPrescriptions()
        Assert.Null(issuance.RetrieveFoodPrescription(d))
        Assert.False(issuance.HasMedicaidPrescription)
    End Sub

    <Fact>
    Public Sub BenefitDatesFollowTheIssuanceDay()
        ' April has no 31st, so the issuance day is clamped to the 30th, the last day of the
        ' month.
        Assert.Equal(#4/30/2024#, FamilyIssuanceDay.DetermineIssuanceDay(2024, 4, 31))
        Assert.Equal(#2/15/2024#, FamilyIssuanceDay.DetermineIssuanceDay(2024, 2, 15))
        Dim day15 As New FamilyIssuanceDay(15)
        ' With day 15, a date before the 15th ends the benefit period on the 14th of the same
        ' month, and a date after it ends on the 14th of the next month.
        Assert.Equal(#1/14/2024#, day15.GetLDTS(#1/10/2024#))
        Assert.Equal(#2/14/2024#, day15.GetLDTS(#1/20/2024#))
        ' Day 31 falls on 4/30 in April, so the last day of the period in which 4/1 falls is the
        ' day before, 4/29.
        Assert.Equal(#4/29/2024#, New FamilyIssuanceDay(31).GetLDTS(#4/1/2024#))
        ' The period after 1/15 to 2/14 runs from 2/15 to 3/14.
        Dim next15 = day15.GetNextFoodIssuanceAggregationDates(#1/15/2024#, #2/14/2024#)
        Assert.Equal(#2/15/2024#, next15.Item1)
        Assert.Equal(#3/14/2024#, next15.Item2)
        Dim fdts, ldts As Date
        ' Both dates come back through ByRef arguments; the period starts on the given day, 6/20,
        ' and ends the day before the next issuance day, 7/14.
        day15.DetermineCurrentMonthIssuanceDays(fdts, ldts, #6/20/2024#)
        Assert.Equal(#6/20/2024#, fdts)
        Assert.Equal(#7/14/2024#, ldts)
    End Sub

    <Fact>
    Public Sub AFamilysIssuanceDayFallsBackToItsParticipants()
        ' A family with an issuance day of its own, 12, uses that day.
        Assert.Equal(12, FamilyIssuanceDay.GetFamilyIssuanceDay(New Family With {.ID = 9301, .IssuanceDay = 12}).IssuanceDay)
        ' A FamilyIssuanceDay of 9 is kept for a participant name.
        InMemoryDataService.Keep(New FamilyIssuanceDay(9) With {.ParticipantName = "AreaC participant"})
        ' A family whose day is 0 is expected to fall back to 9, the day just kept.
        Assert.Equal(9, FamilyIssuanceDay.GetFamilyIssuanceDay(New Family With {.ID = 9302, .IssuanceDay = 0}).IssuanceDay)
    End Sub

    ''' <summary>
    ''' The rows count whole calendar months: 3/15/2023 to 5/14/2024 is a day short of 14 months, so
    ''' 13; on 5/15 it reaches 14; 1/31 to 2/29 is not a full month, so 0.
    ''' </summary>
    <Theory>
    <InlineData("2023-03-15", "2024-05-14", 13)>
    <InlineData("2023-03-15", "2024-05-15", 14)>
    <InlineData("2024-01-31", "2024-02-29", 0)>
    Public Sub PrescriptionAgeCountsCalendarMonths(born As String, asOf As String, months As Integer)
        Assert.Equal(months, New FoodPrescriptionAge(Date.Parse(born), Date.Parse(asOf)).AgeInMonths)
    End Sub

    <Fact>
    Public Sub OrOptionAndAlternateIDsEncodeAndDecode()
        ' The or-option form of 42 is -1000042, and converting it back gives 42.
        Assert.Equal(-1000042, FoodPrescriptionDetail.DetermineCorrectedFoodSubcategoryIDBasedOnOrOption(42))
        Assert.Equal(42, FoodPrescriptionDetail.ConvertFoodSubcategoryIDBack(-1000042))
        ' The alternate form of an ID also converts back to the same ID.
        Assert.Equal(42, FoodPrescriptionDetail.ConvertFoodSubcategoryIDBack(FoodPrescriptionDetail.DetermineCorrectedFoodSubcategoryIDBasedOnAlternate(42)))
        ' A positive ID is returned unchanged.
        Assert.Equal(42, FoodPrescriptionDetail.ConvertFoodSubcategoryIDBack(42))
        ' -1000042 is read as the or-option, while -42 is read only as the alternate option.
        Assert.True(FoodPrescriptionDetail.IsOrOptionUtilized(-1000042))
        Assert.False(FoodPrescriptionDetail.IsOrOptionUtilized(-42))
        Assert.True(FoodPrescriptionDetail.IsAlternateOptionUtilized(-42))
        ' 0 is not taken as an alternate ID.
        Assert.False(FoodPrescriptionDetail.IsAlternateOptionUtilized(0))
        Dim a As New FoodSubcategory With {.ID = 5}, b As New FoodSubcategory With {.ID = 7}
        ' Quantities are summed per subcategory: 2.5 + 1 = 3.5 for ID 5 and 3 for ID 7, in the
        ' order the subcategories first appear.
        Dim summed = FoodPrescriptionDetail.AggregagateByFoodSubcategory(New List(Of FoodPrescriptionDetail) From {MakeRxDetail(a, 2.5D), MakeRxDetail(a, 1), MakeRxDetail(b, 3)})
        ' The invariant culture keeps the decimal point as "." whatever the machine's locale.
        Assert.Equal({"5 3.5", "7 3"}, summed.Select(Function(d) d.FoodSubcategoryID & " " & d.Quantity.ToString(Globalization.CultureInfo.InvariantCulture)).ToArray())
    End Sub

    <Fact>
    Public Sub PrescriptionTotals()
        Dim formulaA = MakeSubcat("21"), formulaB = MakeSubcat("31"), milk = MakeSubcat("51")
        ' Milk appears in two details, and formulaB is prescribed with quantity 0.
        Dim p = MakeRx(0, MakeRxDetail(formulaA, 26), MakeRxDetail(formulaB, 0), MakeRxDetail(milk, 4), MakeRxDetail(milk, 2))
        ' The total is taken over the category ID: 4 + 2 = 6.
        Assert.Equal(6D, p.TotalQtyPrescribed(milk.FoodCategoryID))
        ' Codes "21" and "31" both count as formula, and 26 + 0 = 26.
        Assert.Equal(26D, p.TotalQtyPrescribedForFormula())
        ' formulaB, at quantity 0, is not counted as a second formula.
        Assert.True(p.IsOnlyOneFormulaPrescribed())
        Assert.Equal(formulaA.ID, p.ReturnOnlyFormulaPrescribedSubcategoryID(p.GetFoodPrescriptionDetails()))
        Assert.True(p.IsFoodPrescriptionEstablished())
        ' A prescription whose only detail has quantity 0 is not established.
        Assert.False(MakeRx(0, MakeRxDetail(milk, 0)).IsFoodPrescriptionEstablished())
        Dim added = MakeRxDetail(formulaB, 3)
        ' Giving formulaB 3 units makes two formulas prescribed; removing that detail makes
        ' formulaA the only one again.
        p.AddFoodPrescriptionDetail(added)
        Assert.False(p.IsOnlyOneFormulaPrescribed())
        p.RemoveFoodPrescriptionDetail(added)
        Assert.True(p.IsOnlyOneFormulaPrescribed())
    End Sub

    <Fact>
    Public Sub SubstitutesForMilkEggsAndCash()
        ' Cheese is allowed to stand in for milk only through its flag, while beans have neither a
        ' flag nor a qualifying code.
        Dim cheese As New FoodSubcategory With {.FoodCategory = MakeCategory("02"), .CanSubstituteForMilk = True}
        Dim beans As New FoodSubcategory With {.FoodCategory = MakeCategory("06")}
        ' A category code of "52" stands in for milk without any flag being set.
        Assert.True(FoodPrescription.CanSubstituteForMilk(New FoodSubcategory With {.FoodCategory = MakeCategory("52")}))
        Assert.True(FoodPrescription.CanSubstituteForMilk(cheese))
        Assert.False(FoodPrescription.CanSubstituteForMilk(beans))
        ' Code "03" stands in for eggs by its code, and beans do so only after CanSubstituteForEgg
        ' is set.
        Assert.True(FoodPrescription.CanSubstituteForEggs(New FoodSubcategory With {.FoodCategory = MakeCategory("03")}))
        Assert.False(FoodPrescription.CanSubstituteForEggs(beans))
        beans.CanSubstituteForEgg = True
        Assert.True(FoodPrescription.CanSubstituteForEggs(beans))
        ' Code "54" stands in for cash, and cheese's milk flag does not carry over to cash.
        Assert.True(FoodPrescription.CanSubstituteForCash(New FoodSubcategory With {.FoodCategory = MakeCategory("54")}))
        Assert.False(FoodPrescription.CanSubstituteForCash(cheese))
    End Sub

End Class
