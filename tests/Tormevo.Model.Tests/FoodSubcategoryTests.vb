Imports DataServices

''' <summary>Subcategory timeframes, formula reconstitution, quantities as text, NTE and FI records.</summary>
Public Class FoodSubcategoryTests

    <Fact>
    Public Sub ASubcategoryIsActiveWithinItsTimeframes()
        ' There are two timeframes with a gap over 2021, and the second is open-ended, so activity
        ' is checked inside a timeframe, in the gap and after the open start.
        Dim s = MakeSubcat("05", timeframes:={MakeTimeframe(#1/1/2020#, #12/31/2020#), MakeTimeframe(#1/1/2022#, Nothing)})
        Assert.True(s.GetIsActive(#6/1/2020#))
        Assert.False(s.GetIsActive(#6/1/2021#))
        Assert.True(s.GetIsActive(#1/1/2023#))
        ' The only timeframe covering 1 Jun 2020 is the first one, which ends on 31 Dec 2020.
        Assert.Equal(#12/31/2020#, s.GetOnlyActiveTimeframe(#6/1/2020#).EndDate.Value)
        ' The open-ended 2022 timeframe keeps this subcategory active today.
        Assert.True(s.IsActiveNow)
        Assert.True(s.IsActiveNowOrInTheFuture)
        Dim ended = MakeSubcat("05", timeframes:={MakeTimeframe(#1/1/2020#, #12/31/2020#)})
        Assert.False(ended.IsActiveNow)
        Assert.False(ended.IsActiveNowOrInTheFuture)
        ' A timeframe starting 30 days from today is not active now but still counts for
        ' now-or-future.
        Dim future = MakeSubcat("05", timeframes:={MakeTimeframe(Date.Today.AddDays(30), Nothing)})
        Assert.False(future.IsActiveNow)
        Assert.True(future.IsActiveNowOrInTheFuture)
        ' No timeframe is active today, so there is no authorization start date either.
        Assert.Null(future.AuthorizationStartDate)
    End Sub

    <Fact>
    Public Sub FormulaOuncesAndCansFollowTheRFOOfTheDate()
        ' The formula RFO is set per timeframe: 13 up to the end of 2023 and 12 from 2024.
        Dim formula = MakeSubcat("21", timeframes:={MakeTimeframe(#1/1/2000#, #12/31/2023#, 13D), MakeTimeframe(#1/1/2024#, Nothing, 12D)})
        Assert.Equal(13D, formula.GetRFO(#6/1/2023#, #6/1/2023#))
        Assert.Equal(12D, formula(#2/1/2024#, #2/1/2024#))
        ' 1999 comes before both timeframes, so the RFO is 0.
        Assert.Equal(0D, formula.GetRFO(#1/1/1999#, #1/1/1999#))
        ' 52 ounces at RFO 13 is exactly 4 cans; 53 ounces is about 4.08 and rounds up to 5, so a
        ' partial can counts as a whole one.
        Assert.Equal(4D, formula.ConvertToCans(52, #6/1/2023#, #6/1/2023#))
        Assert.Equal(5D, formula.ConvertToCans(53, #6/1/2023#, #6/1/2023#))
        ' In 2024 the RFO is 12, so 4 cans convert back to 4 × 12 = 48 ounces, and the EBT reverse
        ' conversion gives the same 48.
        Assert.Equal(48D, formula.ConvertToOunces(4, #2/1/2024#, #2/1/2024#))
        Assert.Equal(48D, formula.ConvertEBTQuantityBackToWICQuantity(4, #2/1/2024#, #2/1/2024#))
        ' Without an RFO the quantity passes through (but EBT formula goes to 0).
        Assert.Equal(7D, formula.ConvertToCans(7, #1/1/1999#, #1/1/1999#))
        ' For category 19 the EBT quantity 3.5 is multiplied by 100 to give 350, while category 05
        ' on the next line passes 3.5 through unchanged.
        Assert.Equal(350D, New FoodSubcategory With {.FoodCategory = MakeCategory("19")}.ConvertEBTQuantityBackToWICQuantity(3.5D, Date.Today, Date.Today))
        Assert.Equal(3.5D, New FoodSubcategory With {.FoodCategory = MakeCategory("05")}.ConvertEBTQuantityBackToWICQuantity(3.5D, Date.Today, Date.Today))
    End Sub

    ''' <summary>
    ''' Each row names the classifier checks expected to be true for a category code, joined by
    ''' spaces in the order tested below; "52 " with a trailing space must still read as milk, and
    ''' "06" matches none.
    ''' </summary>
    <Theory>
    <InlineData("21", "formula")>
    <InlineData("31", "formula special")>
    <InlineData("41", "formula wemf")>
    <InlineData("52 ", "milk")>
    <InlineData("02", "cheese")>
    <InlineData("03", "egg")>
    <InlineData("54", "juice")>
    <InlineData("19", "cash")>
    <InlineData("13", "meats")>
    <InlineData("12", "fruitveg")>
    <InlineData("09", "cereal")>
    <InlineData("06", "")>
    <InlineData("02", "cheese tofu", "Firm Tofu")>
    Public Sub ASubcategoryIsClassifiedByItsCategoryCode(code As String, kinds As String, Optional description As String = "Cheddar")
        ' Description defaults to Cheddar, so tofu is recognised from the description only in the
        ' last row, while its category code 02 still reports cheese.
        Dim s As New FoodSubcategory With {.FoodCategory = MakeCategory(code), .Description = description}
        Dim found As New List(Of String)
        If s.IsFormula() Then found.Add("formula")
        If s.IsInfantSpecialFormula() Then found.Add("special")
        If s.IsWEMF() Then found.Add("wemf")
        If s.IsMilk() Then found.Add("milk")
        If s.IsCheese() Then found.Add("cheese")
        If s.IsTofu() Then found.Add("tofu")
        If s.IsEgg() Then found.Add("egg")
        If s.IsJuice() Then found.Add("juice")
        If s.IsFruitAndVegetablesCashValue() Then found.Add("cash")
        If s.IsInfantMeats() Then found.Add("meats")
        If s.IsInfantFruitAndVegetable() Then found.Add("fruitveg")
        If s.IsInfantCereal() Then found.Add("cereal")
        ' Joining in a fixed order makes the expected text exact, so any extra or missing match
        ' fails the row.
        Assert.Equal(kinds, String.Join(" ", found))
    End Sub

    <Fact>
    Public Sub CategoryTypesAndIDByCode()
        ' The trailing space in "19 " is ignored when classifying the category.
        Assert.True(MakeCategory("19 ").IsCashValue())
        Assert.True(MakeCategory("41").IsFormula())
        Assert.True(MakeCategory("52").IsMilk())
        Assert.False(MakeCategory("05").IsMilk())
        Dim kept As New FoodCategory With {.CategoryCode = "08", .Description = "AreaC padded code"}
        InMemoryDataService.Keep(kept)
        ' Clearing the cache makes the lookups below see the category just kept.
        FoodCategory.ClearCache()
        ' The unpadded code "8" finds the category stored as "08".
        Assert.Equal(kept.ID, FoodCategory.GetFoodCategoryID("8"))
        Assert.Equal("08", FoodCategory.GetFoodCategory(kept.ID).CategoryCode)
        ' An unknown code yields 0.
        Assert.Equal(0, FoodCategory.GetFoodCategoryID("97"))
        ' The food-type mapping for these IDs is pinned here: 15 gives 3, 16 gives 2 and 4 gives
        ' 1.
        Assert.Equal(3, FoodCategory.DetermineFoodTypeID(15))
        Assert.Equal(2, FoodCategory.DetermineFoodTypeID(16))
        Assert.Equal(1, FoodCategory.DetermineFoodTypeID(4))
    End Sub

    <Fact>
    Public Sub QuantitiesAsText()
        Dim formula = MakeSubcat("21", 13D)
        Dim cash As New FoodSubcategory With {.FoodCategory = MakeCategory("19")}
        Dim cereal As New FoodSubcategory With {.FoodCategory = MakeCategory("09"), .Description = "Infant cereal, 8 oz", .ShortDescription = ""}
        ' Cash value is held in cents, so 350 shows as $3.50; 53 ounces of formula at RFO 13 shows
        ' as 5 cans.
        Assert.Equal("$3.50", cash.GetQuantityStringbyCategoryCode(350, Date.Today, Date.Today))
        Assert.Equal("5", formula.GetQuantityStringbyCategoryCode(53, Date.Today, Date.Today))
        ' Whole quantities show without decimals and fractional ones with two, so 2.5 shows as
        ' "2.50".
        Assert.Equal("3", cereal.GetQuantityStringbyCategoryCode(3, Date.Today, Date.Today))
        Assert.Equal("2.50", cereal.GetQuantityStringbyCategoryCode(2.5D, Date.Today, Date.Today))
        Assert.Equal("$3.50", cash.ConvertCVBQuantity(350))
        Assert.Equal("1.25", cereal.ConvertCVBQuantity(1.25D))
        ' The prescription text keeps the figure 53 as given instead of converting it to cans.
        Assert.Equal("53", formula.GetQuantityStringbyCategoryCodeForPrescription(53))
        ' RoundUp acts as a ceiling: 2.1 becomes 3 and 3 stays 3.
        Assert.Equal(3, FoodSubcategory.RoundUp(2.1D))
        Assert.Equal(3, FoodSubcategory.RoundUp(3D))
        ' The flag forces two decimals even on a whole number, and without it only fractions get
        ' decimals.
        Assert.Equal("3.00", FoodSubcategory.ConvertToString(True, 3D))
        Assert.Equal("3", FoodSubcategory.ConvertToString(False, 3D))
        Assert.Equal("2.50", FoodSubcategory.ConvertToString(False, 2.5D))
        ' With an empty ShortDescription the full Description is used, and once a short one is set
        ' it wins.
        Assert.Equal("Infant cereal, 8 oz", cereal.ShortenedDescription)
        cereal.ShortDescription = "Cereal"
        Assert.Equal("Cereal", cereal.ShortenedDescription)
    End Sub

    <Fact>
    Public Sub AQuantityIsSplitIntoPurchaseSizesLargestFirst()
        Dim juice = MakeSubcat("54")
        ' The sizes are added out of order (1, 12, 6) to show that the lookup sorts them.
        For Each size In {New FoodPurchaseSize With {.Name = "single", .ConversionFactor = 1D}, New FoodPurchaseSize With {.Name = "dozen", .ConversionFactor = 12D}, New FoodPurchaseSize With {.Name = "half dozen", .ConversionFactor = 6D}}
            size.FoodSubcategoryID = juice.ID
            size.AddFoodPurchaseSize(juice.ID)
        Next
        ' Clearing the configured size list forces a reload that includes the sizes just added.
        Configuration.Current.FoodPurchaseSizes = Nothing
        ' Sizes come back largest conversion factor first.
        Assert.Equal({12D, 6D, 1D}, FoodPurchaseSize.GetFoodPurchaseSizesBySubcategoryID(juice.ID).Select(Function(p) p.ConversionFactor).ToArray())
        Dim parts = juice.ConvertToFoodPurchaseSize(25, "units", False)
        ' 25 units are split greedily: 2 dozen make 24, the half dozen fits 0 times and is left
        ' out, and 1 single covers the rest.
        Assert.Equal({"2 dozen", "1 single"}, parts.Select(Function(p) p.Quantity & " " & p.UoM).ToArray())
        ' Without sizes the whole quantity is one line.
        Dim plain = MakeSubcat("05")
        Assert.Equal(7D, Assert.Single(plain.ConvertToFoodPurchaseSize(7, "units", True)).Quantity)
    End Sub

    <Fact>
    Public Sub SubcategoriesOfACategoryByDescriptionAndActivity()
        Dim categoryID = 7990
        Dim b = MakeSubcat("05", description:="AreaC B beans", categoryID:=categoryID)
        ' a is created after b but sorts first by description, and its only timeframe is January
        ' 2020.
        Dim a = MakeSubcat("05", description:="AreaC A beans", categoryID:=categoryID, timeframes:={MakeTimeframe(#1/1/2020#, #1/31/2020#)})
        b.SubcategoryCode = "007"
        b.ctUnitOfMeasureID = 3
        ' Dropping the cached list for the category makes the next call read the two new
        ' subcategories.
        Cache.RemoveList(GetType(FoodSubcategory), categoryID)
        ' The subcategories are listed in description order, A before B, whatever order they were
        ' created in.
        Assert.Equal({a.ID, b.ID}, FoodSubcategory.GetFoodSubcategories(categoryID).Select(Function(s) s.ID).ToArray())
        ' a ended in January 2020, so only b is active today, while on 15 Jan 2020 both are
        ' active.
        Assert.Equal({b.ID}, FoodSubcategory.GetFoodSubcategoriesActiveNow(categoryID).Select(Function(s) s.ID).ToArray())
        Assert.Equal({b.ID}, FoodSubcategory.GetActiveSubcategories(categoryID, Date.Today).Select(Function(s) s.ID).ToArray())
        Assert.Equal({a.ID, b.ID}, FoodSubcategory.GetActiveSubcategories(categoryID, #1/15/2020#).Select(Function(s) s.ID).ToArray())
        Assert.Equal({b.ID}, FoodSubcategory.GetFoodSubcategoriesWithoutCashValueUOM(categoryID).Select(Function(s) s.ID).ToArray())
    End Sub

    <Fact>
    Public Sub ACategorysSubcategoriesWithAlternatesReadTheSameEachTime()
        Dim milk = MakeSubcat("05", description:="AreaC milk", categoryID:=0)
        Dim soy = MakeSubcat("05", description:="AreaC soy", categoryID:=0)
        Dim rice = MakeSubcat("05", description:="AreaC rice", categoryID:=0)
        ' The three alternates form a cycle: milk to soy, soy to rice, rice back to milk.
        milk.CanAlter = True : milk.AlternateSubcategory = soy.ID
        soy.CanAlter = True : soy.AlternateSubcategory = rice.ID
        rice.CanAlter = True : rice.AlternateSubcategory = milk.ID
        Dim category = MakeCategory("05", 0)
        Dim first = category.FoodSubcategories.Count
        ' A second read must give the same count, so following the alternate cycle must not add
        ' entries on each read.
        Assert.Equal(first, category.FoodSubcategories.Count)
    End Sub

    <Fact>
    Public Sub CategoryQuantityAsText()
        Dim cereal As New FoodSubcategory With {.FoodCategory = MakeCategory("09")}
        Dim formula As New FoodSubcategory With {.FoodCategory = MakeCategory("21")}
        Dim plain As New CatHelper With {.CatQuantity = 2.5D, .SubCats = New List(Of SubcatHelper) From {New SubcatHelper With {.FoodSubCategory = cereal, .SubCatQuantity = 2.5D}}}
        ' A fractional cereal quantity shows with two decimals, and the decimal value stays 2.5.
        Assert.Equal("2.50", plain.DisplayOfCatQuantity)
        Assert.Equal(2.5D, plain.DecimalCatQuantity)
        Dim cans As New CatHelper With {.CatQuantity = 4, .SubCats = New List(Of SubcatHelper) From {New SubcatHelper With {.FoodSubCategory = formula, .SubCatQuantity = 4}}}
        ' Formula cans show as a whole number.
        Assert.Equal("4", cans.DisplayOfCatQuantity)
        ' With no subcategories there is nothing to display, so the text is empty even with a
        ' quantity of 4.
        Assert.Equal("", New CatHelper With {.CatQuantity = 4, .SubCats = New List(Of SubcatHelper)}.DisplayOfCatQuantity)
        ' Cash is held in cents, so 1200 shows as $12.00.
        Assert.Equal("$12.00", New SubcatHelper With {.FoodSubCategory = New FoodSubcategory With {.FoodCategory = MakeCategory("19")}, .SubCatQuantity = 1200}.DisplayOfSubCatQuantity)
    End Sub

    <Fact>
    Public Sub ABenefitLinesTextAndDescriptions()
        Dim cereal As New FoodSubcategory With {.FoodCategory = MakeCategory("09", description:="Infant Cereal"), .Description = "Rice cereal"}
        ' The quantity 2.5 formats as "2.50", and the two descriptions come from the category and
        ' the subcategory.
        Dim line As New FoodIssuanceAggregation(cereal, 2.5D)
        Assert.Equal("2.50", line.QuantityString)
        Assert.Equal("Infant Cereal", line.FoodCategoryDescription)
        Assert.Equal("Rice cereal", line.FoodSubCategoryDescription)
        ' Wrapped in the helper with dates, the whole quantity 3 shows as "3".
        Dim helper As New FoodIssuanceAggregationHelper(New FoodIssuanceAggregation(cereal, 3, True), Date.Today, Date.Today)
        Assert.Equal("3", helper.StringQuantity)
        Assert.Equal("Rice cereal", helper.FoodSubCategoryDescription)
    End Sub

    <Fact>
    Public Sub AnEBTBalanceIsSplitRoundRobinFollowingPrescriptions()
        Dim milk = MakeSubcat("51")
        ' Half steps let the split hand out 0.5 at a time.
        milk.MinimumProratedQuantity = 0.5D
        Dim a As New Child With {.ID = 9401, .DateOfBirth = #1/1/2022#}
        Dim b As New Woman With {.ID = 9402, .DateOfBirth = #1/1/1990#}
        Dim rxA = MakeRx(9411, MakeRxDetail(milk, 1)), rxB = MakeRx(9412, MakeRxDetail(milk, 3))
        rxA.IndividualID = a.ID : rxA.GetFoodPrescriptionDetails()(0).FoodPrescriptionID = rxA.ID
        rxB.IndividualID = b.ID : rxB.GetFoodPrescriptionDetails()(0).FoodPrescriptionID = rxB.ID
        ' Both people share the same FDTU date.
        Dim fdtu = New List(Of Tuple(Of Integer, Date)) From {Tuple.Create(a.ID, #5/1/2024#), Tuple.Create(b.ID, #5/1/2024#)}
        ' 3 units in half steps: the child (prescribed 1) is served first and filled, the woman gets 2.
        Dim balance = New List(Of FoodIssuanceAggregation) From {New FoodIssuanceAggregation(milk, 3)}
        ' The individuals are listed woman first, and only the share of the requested IDs is
        ' returned, here the woman's 2.
        Dim forB = FoodIssuanceAggregation.GetIndividualsBenefitBalance(balance, New List(Of Individual) From {b, a}, New List(Of Integer) From {b.ID}, New List(Of FoodPrescription) From {rxA, rxB}, fdtu)
        Assert.Equal(2D, Assert.Single(forB).Quantity)
        ' Asking for the child alone gives 1, so the two calls together account for the full 3.
        Dim forA = FoodIssuanceAggregation.GetIndividualsBenefitBalance(balance, New List(Of Individual) From {b, a}, New List(Of Integer) From {a.ID}, New List(Of FoodPrescription) From {rxA, rxB}, fdtu)
        Assert.Equal(1D, Assert.Single(forA).Quantity)
        ' The split leaves the woman's prescribed quantity of 3 unchanged.
        Assert.Equal(3D, rxB.GetFoodPrescriptionDetails()(0).Quantity)
    End Sub

    ' A person matched through two FDTU rows, with balance left once the prescription is full
    <Fact>
    Public Sub AnEBTBalanceSplitEndsWhenAPersonWithTwoFDTURowsIsFull()
        Dim eggs = MakeSubcat("03")
        Dim a As New Child With {.ID = 9403, .DateOfBirth = #1/1/2022#}
        Dim rx = MakeRx(9413, MakeRxDetail(eggs, 2))
        rx.IndividualID = a.ID : rx.GetFoodPrescriptionDetails()(0).FoodPrescriptionID = rx.ID
        ' The child appears in two FDTU rows, so the split meets the same prescription twice.
        Dim fdtu = New List(Of Tuple(Of Integer, Date)) From {Tuple.Create(a.ID, #5/1/2024#), Tuple.Create(a.ID, #6/1/2024#)}
        Dim balance = New List(Of FoodIssuanceAggregation) From {New FoodIssuanceAggregation(eggs, 5)}
        ' The split runs on a task with a 10-second wait, so a split that never stops fails the
        ' test instead of hanging it.
        Dim split = Task.Run(Function() FoodIssuanceAggregation.GetIndividualsBenefitBalance(balance, New List(Of Individual) From {a}, New List(Of Integer) From {a.ID}, New List(Of FoodPrescription) From {rx}, fdtu))
        Assert.True(split.Wait(TimeSpan.FromSeconds(10)), "the split never ends")
        ' Only the prescribed 2 of the 5 units are given out; the remaining 3 are not assigned.
        Assert.Equal(2D, Assert.Single(split.Result).Quantity)
    End Sub

    <Fact>
    Public Sub AlternatingQuantitiesFollowTheParticipationMonth()
        Dim classificationID = 9501
        Dim cheese = MakeSubcat("02")
        ' In this classification cheese gets 3 in Month1 and 2 in Month2.
        FoodAlternatingQuantity.SaveAlternatingQuantityDefinition(classificationID, New List(Of FoodAlternatingQuantity) From {New FoodAlternatingQuantity With {.FoodClassificationID = classificationID, .FoodSubcategoryID = cheese.ID, .Month1Quantity = 3, .Month2Quantity = 2}})
        InMemoryDataService.Keep(New ParticipationMonth With {.Year = 2031, .Month = 3}, New ParticipationMonth With {.Year = 2031, .Month = 4})
        ' Clearing the cached months makes the two kept months visible.
        Configuration.Current.ParticipationMonths = Nothing
        Dim odd = MakeRx(0, MakeRxDetail(cheese, 4)), even = MakeRx(0, MakeRxDetail(cheese, 4)), small = MakeRx(0, MakeRxDetail(cheese, 2))
        For Each p In {odd, even, small}
            p.FoodClassificationID = classificationID
        Next
        Dim rxs = New List(Of Tuple(Of Date, FoodPrescription)) From {Tuple.Create(#3/1/2031#, odd), Tuple.Create(#4/1/2031#, even), Tuple.Create(#3/1/2031#, small)}
        ' The next LDTU after 1 Mar is 31 Mar (March, odd); after 1 Apr it is 30 Apr (April, even).
        FoodAlternatingQuantity.ApplyAlternatingQuantityRules(rxs, New List(Of Date) From {#4/30/2031#, #3/31/2031#})
        ' March is odd, so the prescribed 4 is replaced by Month1Quantity 3; April takes
        ' Month2Quantity 2.
        Assert.Equal(3D, odd.GetFoodPrescriptionDetails()(0).Quantity)
        Assert.Equal(2D, even.GetFoodPrescriptionDetails()(0).Quantity)
        ' The small prescription, already 2, stays at 2 in March instead of rising to the Month1
        ' value of 3.
        Assert.Equal(2D, small.GetFoodPrescriptionDetails()(0).Quantity)
    End Sub

    <Fact>
    Public Sub ASubcategoryHasTheMaximumQuantityPerFIOfItsRule()
        Dim three As New Lookup.MaximumQuantityPerFI With {.MaximumQuantity = 3D}, five As New Lookup.MaximumQuantityPerFI With {.MaximumQuantity = 5D}
        InMemoryDataService.Keep(three, five)
        ' A subcategory reaches its maximum in two steps: from the rule ID to
        ' MaximumQuantityPerFIID, then to MaximumQuantity.
        Dim rules = {New FoodDistributionRuleMaximumQuantityPerFI With {.MaximumQuantityPerFIID = three.ID}, New FoodDistributionRuleMaximumQuantityPerFI With {.MaximumQuantityPerFIID = five.ID}}
        InMemoryDataService.Keep(rules)
        ' Both configured lists are cleared so that the kept lookups and rules are read.
        Configuration.Current.MaximumQuantityPerFIs = Nothing
        Configuration.Current.FoodDistributionRuleMaximumQuantityPerFIs = Nothing
        ' Pointing at the second rule yields 5, not the first rule's 3.
        Assert.Equal(5D, New FoodSubcategory With {.FoodDistributionRuleMaximumQuantityPerFIID = rules(1).ID}.MaximumQuantityPerFI)
    End Sub

    <Fact>
    Public Sub AnFIOverrideIsKeptAndFoundByItsFI()
        Dim o As New FoodInstrumentOverride With {.FoodInstrumentID = 96001}
        ' Adding returns a positive ID, and the override can be found by that ID as well as by its
        ' FI ID.
        Dim id = FoodInstrumentOverride.AddOrUpdateFoodInstrumentOverride(o)
        Assert.True(id > 0)
        Assert.Same(o, FoodInstrumentOverride.GetFoodInstrumentOverride(96001))
        Assert.Same(o, FoodInstrumentOverride.GetFoodInstrumentOverrideByID(id))
        Assert.Null(FoodInstrumentOverride.GetFoodInstrumentOverride(96002))
    End Sub

    <Fact>
    Public Sub NTERuleDescriptions()
        ' Algorithm ID 1 shows the factor as a number with a thousands separator; ID 9901 shows it
        ' as a percentage with one decimal, so 0.25 becomes 25.0%.
        Assert.Equal("1,234.5", New NTERule With {.NTEAlgorithmID = 1, .AlgorithmFactor = 1234.5D}.RuleDescription)
        Assert.Equal("25.0%", New NTERule With {.NTEAlgorithmID = 9901, .AlgorithmFactor = 0.25D}.RuleDescription)
    End Sub

    <Fact>
    Public Sub NTEPricesAreFoundByUPCAndPeerGroup()
        Dim price As New NTEPrices With {.FoodSubcategoryID = 40, .PeerGroupID = 97001, .PricingTierID = 1, .OverrideNTE = 2.75D}
        InMemoryDataService.Keep(price)
        ' The price is found under peer group 97001; 97002 has no price and yields Nothing.
        Assert.Same(price, NTEPrices.GetNtePrice(0, 97001, Date.Today))
        Assert.Null(NTEPrices.GetNtePrice(0, 97002, Date.Today))
    End Sub

    <Fact>
    Public Sub AMedicallyPrescribedSubcategoryIsListedOnceForItsClassification()
        Dim tuna = MakeSubcat("06", categoryID:=0)
        Dim other = MakeSubcat("06", categoryID:=0)
        ' tuna has a maximum of 0 in classification 9601 and 5 in 9602, while other has 2 in both.
        InMemoryDataService.Keep(New Food With {.FoodSubcategoryID = tuna.ID, .FoodClassificationID = 9601, .MaximumQuantity = 0D},
                                 New Food With {.FoodSubcategoryID = tuna.ID, .FoodClassificationID = 9602, .MaximumQuantity = 5D},
                                 New Food With {.FoodSubcategoryID = other.ID, .FoodClassificationID = 9601, .MaximumQuantity = 2D},
                                 New Food With {.FoodSubcategoryID = other.ID, .FoodClassificationID = 9602, .MaximumQuantity = 2D})
        Cache.RemoveList(GetType(Food), 1)
        ' Passing tuna as medically prescribed brings it back despite its 0 maximum, and it
        ' appears once although it has two Food rows; the IDs are sorted before comparing because
        ' the result order is not fixed.
        Dim allowed = Food.GetPrescribableFoodSubcategoriesByFoodClassificationAndFoodCategory(9601, 0, New List(Of Integer) From {tuna.ID})
        Assert.Equal({tuna.ID, other.ID}, allowed.Select(Function(f) f.ID).OrderBy(Function(i) i).ToArray())
        ' Without that list, the 0 maximum keeps tuna out.
        Assert.Equal({other.ID}, Food.GetPrescribableFoodSubcategoriesByFoodClassificationAndFoodCategory(9601, 0, Nothing).Select(Function(f) f.ID).ToArray())
    End Sub

    <Fact>
    Public Sub FormulaFromLocalInventoryIsCountedInCans()
        ' This formula has an RFO of 13, so its ounces convert to cans.
        Dim formula = MakeSubcat("21", 13D, "AreaC soy formula", categoryID:=0)
        Dim cereal = MakeSubcat("09", categoryID:=0)
        Dim a As New FoodInstrument With {.FirstUseDate = #5/1/2024#, .IssuedDate = #4/20/2024#}
        a.FoodInstrumentDetails.Add(New FoodInstrumentDetail With {.FoodSubcategory = formula, .Quantity = 26})
        a.FoodInstrumentDetails.Add(New FoodInstrumentDetail With {.FoodSubcategory = cereal, .Quantity = 2})
        Dim b As New FoodInstrument
        b.FoodInstrumentDetails.Add(New FoodInstrumentDetail With {.FoodSubcategory = formula, .Quantity = 26})
        ' The formula from both FIs is summed, 26 + 26 = 52 ounces, which makes 4 cans; the cereal
        ' line is not formula and is left out.
        Dim text = FoodInstrument.CreateLocalInventoryString(New List(Of FoodInstrument) From {a, b}, True)
        Assert.Equal(" and for the following Formula issued from Local Inventory. " & vbCrLf & vbCrLf & "AreaC soy formula" & vbTab & "4 Cans" & vbCrLf & vbCrLf, text)
        ' Passing False switches the heading to formula now on order.
        Assert.StartsWith(" and for the following Formula now on order.", FoodInstrument.CreateLocalInventoryString(New List(Of FoodInstrument) From {b}, False))
        ' An FI with no details yields an empty string with no heading.
        Assert.Equal("", FoodInstrument.CreateLocalInventoryString(New List(Of FoodInstrument) From {New FoodInstrument}, True))
    End Sub

    <Fact>
    Public Sub AnFIIsSavedUnderItsSerialNumber()
        Dim f As New FoodInstrument With {.FamilyID = 9701, .SerialNumber = 1}
        ' The serial number passed to Save replaces the 1 set earlier.
        f.Save(9700555D)
        Assert.Equal(9700555D, f.SerialNumber)
        ' The FI is found under the new serial number, and the next number up finds nothing.
        Assert.Same(f, FoodInstrument.GetFoodInstrumentBySerialNumber(9700555D))
        Assert.Null(FoodInstrument.GetFoodInstrumentBySerialNumber(9700556D))
    End Sub

    <Fact>
    Public Sub AVoidAndAManualTemplateAreFound()
        Dim v As New FoodInstrumentVoid With {.FoodInstrumentID = 97501}
        Dim t As New ManualTemplate
        InMemoryDataService.Keep(v, t)
        Assert.Same(v, FoodInstrumentVoid.GetFoodInstrumentVoid(97501))
        ' The same void can be found through either class's lookup by FI ID.
        Assert.Same(v, FoodIssuance.GetFoodInstrumentVoid(97501))
        Assert.Null(FoodIssuance.GetFoodInstrumentVoid(97502))
        Assert.Same(t, FoodIssuance.GetManualTemplate(t.ID))
        Dim saved = FoodIssuance.SaveorUpdateManualTemplateDetailsList(New List(Of ManualTemplateDetail) From {New ManualTemplateDetail With {.ManualTemplateID = t.ID}})
        ' Each saved template detail comes back with an assigned ID.
        Assert.True(Assert.Single(saved).ID > 0)
    End Sub

End Class
