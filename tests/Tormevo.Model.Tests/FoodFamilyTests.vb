Imports DataServices

''' <summary>
''' Who in a family gets food, linked infants, default packages, classification
''' rules and the FI search filter. Tests that set Configuration or SystemConfiguration put the old
''' values back.
''' </summary>
Public Class FoodFamilyTests

    ''' <summary>A child of the family, kept (for its ID), with an active certification when WIC category given.</summary>
    Private Shared Function KeptChild(familyID As Integer, dob As Date, Optional certWicCategoryID As Integer = 0, Optional onWaitList As Boolean = False) As Child
        ' Keep runs before the certification is built because the certification copies c.ID, which
        ' Keep assigns; the first name carries the family ID.
        Dim c As New Child With {.FamilyID = familyID, .DateOfBirth = dob, .FirstName = "AreaC" & familyID}
        InMemoryDataService.Keep(c)
        ' A WIC category of 0, the default, skips the certification, so the child is returned
        ' without one.
        If certWicCategoryID <> 0 Then
            ' The window runs from one month ago to five months ahead, so the certification is
            ' active today and still active for months after.
            InMemoryDataService.Keep(New Certification With {.IndividualID = c.ID, .ctWICCategoryID = certWicCategoryID, .IsOnWaitList = onWaitList, .StartDate = Date.Today.AddMonths(-1), .EndDate = Date.Today.AddMonths(5)})
        End If
        Return c
    End Function

    ''' <summary>Keeps the foods and drops the cached food lists, so the next read finds them.</summary>
    Private Shared Sub KeepFoods(ParamArray foods As Food())
        InMemoryDataService.Keep(foods)
        Food.RemoveFoodsForAllSubcategories()
    End Sub

    <Fact>
    Public Sub CategoricallyEligibleChildrenComeFirstAndOthersNeedAnActiveCertification()
        ' Each test works under its own family ID, so rows other tests keep in the shared
        ' in-memory store do not join this family.
        Const familyID = 95101
        ' Two years old: under five, so this child is expected to join even without a
        ' certification.
        Dim toddler = KeptChild(familyID, Date.Today.AddYears(-2))
        ' Six years old with a WIC category 5 certification: past the age where no certification
        ' is needed, so the certification is what lets this child in.
        Dim older = KeptChild(familyID, Date.Today.AddYears(-6), 5)
        ' Not held in a variable because this seven-year-old has no certification and is expected
        ' to be left out.
        KeptChild(familyID, Date.Today.AddYears(-7))
        Dim certOlder = older.ActiveCertification
        ' Set on the same certification object the member later reports, so the end date read back
        ' below shows which date won.
        certOlder.TemporaryEndDate = Date.Today.AddMonths(2)
        Dim monthly As New Lookup.IssuanceFrequency With {.ID = 9511}

        ' The family carries the issuance frequency; the enabled member is expected to take over
        ' that very instance rather than a copy.
        Dim members = FoodIssuance.GetEligibleFoodInstrumentIssuanceMembers(New Family With {.ID = familyID, .IssuanceFrequency = monthly})
        ' The under-5 joins without a certification, disabled; the 6-year-old with one; the 7-year-old without none.
        Assert.Equal({toddler.ID, older.ID}, members.Select(Function(m) m.Individual.ID).ToArray())
        ' The toddler without a certification is listed but not enabled.
        Assert.False(members(0).IsEnable)
        Assert.Same(monthly, members(1).IssuanceFrequency)
        ' A temporary end date replaces the certification's end date.
        Assert.Equal(Date.Today.AddMonths(2), members(1).Certification.EndDate)
    End Sub

    <Fact>
    Public Sub FarmersMarketMembersGetTheMaximumOfTheirAgeAndWicCategory()
        Const familyID = 95102
        ' Configuration.Current is shared by every test, so the age categories are saved here and
        ' put back in Finally.
        Dim saved = Configuration.Current.FarmersMarketAgeCategories
        Configuration.Current.FarmersMarketAgeCategories = New List(Of Lookup.FarmersMarketAgeCategory) From {
            New Lookup.FarmersMarketAgeCategory With {.ID = 9801, .LowValue = 0, .HighValue = 59}}
        Try
            ' WIC 5 is eligible with a maximum of 30; WIC 3 is marked ineligible with 50, so 50
            ' must never appear in the results.
            InMemoryDataService.Keep(New FarmersMarketCategoryEligibility With {.FarmersMarketAgeCategoryID = 9801, .WICCategoryID = 5, .IsEligible = True, .MaximumBenefit = 30D},
                                     New FarmersMarketCategoryEligibility With {.FarmersMarketAgeCategoryID = 9801, .WICCategoryID = 3, .IsEligible = False, .MaximumBenefit = 50D})
            Dim child = KeptChild(familyID, Date.Today.AddYears(-3), 5)
            Dim infant = KeptChild(familyID, Date.Today.AddMonths(-4), 4)
            ' This WIC 3 child meets the ineligible row and is expected to be left out.
            KeptChild(familyID, Date.Today.AddYears(-2), 3)
            ' Same WIC category as the eligible child, but on the wait list, so it is excluded.
            KeptChild(familyID, Date.Today.AddYears(-4), 5, onWaitList:=True)
            Dim members = FoodIssuance.GetEligibleFarmersMarketFoodInstrumentIssuanceMembers(New Family With {.ID = familyID})
            ' An infant (WIC 4) takes the child row (WIC 5); the ineligible row and the wait list give nothing.
            Assert.Equal({infant.ID, child.ID}, members.Select(Function(m) m.Individual.ID).ToArray())
            ' Both members get 30: the infant borrows the child row's maximum rather than having
            ' one of its own.
            Assert.Equal({30D, 30D}, members.Select(Function(m) m.MaximumBenefit).ToArray())
        Finally
            Configuration.Current.FarmersMarketAgeCategories = saved
        End Try
    End Sub

    <Fact>
    Public Sub AMothersLinkedInfantsAreHerNonFosterChildrenUpToOneYear()
        Const familyID = 95103
        ' The mother is listed in the summaries too, yet she is not among her own linked infants.
        Dim mother As New Woman With {.FamilyID = familyID, .DateOfBirth = #3/1/1995#}
        InMemoryDataService.Keep(mother)
        Dim infant = KeptChild(familyID, Date.Today.AddMonths(-3))
        ' Exactly one year old today: the upper edge, still counted as a linked infant.
        Dim oneYear = KeptChild(familyID, Date.Today.AddYears(-1))
        ' One day past one year: just outside the range, so left out.
        Dim toddler = KeptChild(familyID, Date.Today.AddYears(-1).AddDays(-1))
        Dim foster = KeptChild(familyID, Date.Today.AddMonths(-2))
        ' Only two months old, but the foster flag keeps this child out of the mother's linked
        ' infants.
        foster.IsFosterChild = True
        ' The infant's ID appears twice; the expected result holds it once, so duplicate summaries
        ' do not repeat an infant.
        Dim summaries = {mother.ID, infant.ID, oneYear.ID, toddler.ID, foster.ID, infant.ID}.Select(Function(id) New FamilyFormulaAmountSummary With {.IndividualID = id}).ToList()

        Dim infants = FamilyFormulaAmountSummary.GetLinkedInfants(mother.ID, summaries, Date.Today)
        Assert.Equal({infant.ID, oneYear.ID}, infants.Select(Function(c) c.ID).ToArray())

        ' Only the infant with a prescription on the date has one in the result.
        Dim rx As New FoodPrescription With {.IndividualID = infant.ID, .PrescriptionDate = Date.Today}
        InMemoryDataService.Keep(rx)
        Assert.Equal({rx.ID}, FamilyFormulaAmountSummary.GetLinkedFoodPrescriptions(mother.ID, Date.Today, infants).Select(Function(p) p.ID).ToArray())
        ' A null summary list gives an empty result rather than an error.
        Assert.Empty(FamilyFormulaAmountSummary.GetLinkedInfants(mother.ID, Nothing, Date.Today))
    End Sub

    <Fact>
    Public Sub PrescriptionsByFirstDayToUseComeWithTheirDetails()
        Dim cheese = MakeSubcat("02")
        Dim rx As New FoodPrescription With {.IndividualID = 95104}
        ' The in-memory store keeps a prescription together with its first day to use and its
        ' details as one tuple, the same shape GetFoodPrescriptions returns.
        InMemoryDataService.Keep(Tuple.Create(#6/1/2024#, rx, New List(Of FoodPrescriptionDetail) From {MakeRxDetail(cheese, 2)}))
        ' Queried by individual IDs and first days to use; Single picks this prescription by
        ' reference in case other rows match the same keys.
        Dim found = FoodPrescription.GetFoodPrescriptions(New List(Of Integer) From {95104}, New List(Of DateTime) From {#6/1/2024#}).Single(Function(t) t.Item2 Is rx)
        Assert.Equal(#6/1/2024#, found.Item1)
        ' A prescription that has details counts as established.
        Assert.True(found.Item2.IsFoodPrescriptionEstablished())
        ' The total is per food category: the single cheese detail of 2.
        Assert.Equal(2D, found.Item2.TotalQtyPrescribed(cheese.FoodCategoryID))
    End Sub

    <Fact>
    Public Sub AnIssuanceBatchListsEachFoodInstrumentOnce()
        ' Three FIs; a is placed in both the normal and warehouse lists, and b in both the normal
        ' and local inventory lists.
        Dim a As New FoodInstrument With {.SerialNumber = 95105001}, b As New FoodInstrument With {.SerialNumber = 95105002}, c As New FoodInstrument With {.SerialNumber = 95105003}
        Dim p As New FoodIssuanceParameter
        p.FoodInstrumentsNormal.AddRange({a, b})
        p.FoodInstrumentsFormulaWarehouse.AddRange({c, a})
        p.FoodInstrumentsLocalInventory.Add(b)
        ' First-seen order with repeats dropped: the normal list gives a and b, the warehouse list
        ' adds only c, and local inventory adds nothing.
        Assert.Equal({a, b, c}, p.AllFoodInstruments().ToArray())
    End Sub

    <Fact>
    Public Sub TheFISearchQueryHoldsTheFiltersGiven()
        ' Each With call returns the filter so the calls chain; calling WithFamily twice collects
        ' both IDs into one IN list.
        Dim filter = New FoodInstrumentSearchFilter().WithFamily(New Family With {.ID = 4}).WithFamily(New Family With {.ID = 9}).WithIndividual(New Child With {.ID = 7}).WithIssuedCreationStatuses().WithUsageStartingOn(#3/5/2024#).WithUsageEndingOn(#3/5/2024 10:00:00 AM#)
        Dim sql = filter.CreateSQLQueryForIndividuals()
        Assert.Contains("AND FI.FamilyID IN (4,9)" & vbCrLf, sql)
        Assert.Contains("AND P.IndividualID = 7" & vbCrLf, sql)
        ' The issued creation statuses are a fixed list of IDs whose exact order the query keeps.
        Assert.Contains("AND FI.ctFICreationStatusID IN (3,6,8,7)" & vbCrLf, sql)
        ' Both usage dates on one day: the FI must be usable on that day.
        Assert.Contains("AND FI.FirstUseDate <= '03/05/2024'" & vbCrLf & "AND '03/05/2024' <= FI.LastUseDate" & vbCrLf, sql)
        ' Naming a family or an individual is enough to allow the search.
        Assert.True(filter.AllowSearch())

        ' The issued start has a time of 3 PM and the issued end has none, which shows how each
        ' bound is widened.
        Dim issued = New FoodInstrumentSearchFilter With {.IssuedStartDate = #3/1/2024 3:00:00 PM#, .IssuedEndDate = #3/31/2024#, .UsageEndDate = #4/2/2024#}
        sql = issued.CreateSQLQueryForIndividuals()
        ' The start bound drops its time: 3 PM on March 1 becomes '03/01/2024', so the whole first
        ' day is included.
        Assert.Contains("AND '03/01/2024' <= FI.IssuedDate" & vbCrLf, sql)
        ' The end bound is stretched to the last moment of its day, so FIs issued late on March 31
        ' still match.
        Assert.Contains("AND FI.IssuedDate <= '03/31/2024 23:59:59.99'" & vbCrLf, sql)
        ' A usage end date on its own bounds only the first use date, again to the end of that
        ' day; LastUseDate is not used at all.
        Assert.Contains("AND FI.FirstUseDate <= '04/02/2024 23:59:59.99'" & vbCrLf, sql)
        Assert.DoesNotContain("LastUseDate", sql)
        ' Neither family nor person: no search, and the query only leaves out deleted rows.
        Assert.False(issued.AllowSearch())
        ' Even with a null filter the query is still built, and it ends right after the
        ' deleted-row condition.
        Assert.EndsWith("WHERE P.IsDeleted = 0" & vbCrLf, CType(Nothing, FoodInstrumentSearchFilter).CreateSQLQueryForIndividuals())
    End Sub

    <Fact>
    Public Sub TheDefaultPackageCountsMilkWithItsSubstitutesAndEachOtherFood()
        ' A classification ID used only here, so only the foods below belong to it.
        Const fc = 95106
        Dim milk = MakeSubcat("51", categoryID:=0), cheese = MakeSubcat("02", categoryID:=0), eggs = MakeSubcat("03", categoryID:=0)
        Dim juice = MakeSubcat("54", categoryID:=0), cash = MakeSubcat("19", categoryID:=0), cereal = MakeSubcat("09", categoryID:=0)
        ' These two settings together make the cheese food count toward the milk total.
        cheese.CanSubstituteForMilk = True
        cheese.MilkSubstitutionRate = 3D
        ' One food per subcategory under classification fc; the Determine methods below read these
        ' InitialQuantity values.
        KeepFoods(New Food With {.FoodSubcategoryID = milk.ID, .FoodClassificationID = fc, .InitialQuantity = 4D},
                  New Food With {.FoodSubcategoryID = cheese.ID, .FoodClassificationID = fc, .InitialQuantity = 1D},
                  New Food With {.FoodSubcategoryID = eggs.ID, .FoodClassificationID = fc, .InitialQuantity = 1D},
                  New Food With {.FoodSubcategoryID = juice.ID, .FoodClassificationID = fc, .InitialQuantity = 2D},
                  New Food With {.FoodSubcategoryID = cash.ID, .FoodClassificationID = fc, .InitialQuantity = 900D},
                  New Food With {.FoodSubcategoryID = cereal.ID, .FoodClassificationID = fc, .InitialQuantity = 0D, .MaximumQuantity = 3D})
        ' Milk 4 plus 1 cheese at 3 quarts each.
        Assert.Equal(7D, FoodPrescription.DetermineMilkQuantityForDefaultPrescription(fc))
        ' Eggs, juice and cash value come straight from their foods' InitialQuantity, with no
        ' conversion.
        Assert.Equal(1D, FoodPrescription.DetermineEggQuantityForDefaultPrescription(fc))
        Assert.Equal(2D, FoodPrescription.DetermineJuiceQuantityForDefaultPrescription(fc))
        Assert.Equal(900D, FoodPrescription.DetermineCashValueQuantityForDefaultPrescription(fc))
        ' A classification without a default package has none of them.
        Assert.Equal(0D, FoodPrescription.DetermineMilkQuantityForDefaultPrescription(95199))
    End Sub

    <Fact>
    Public Sub AnInfantsDefaultPackageSuggestsFormulaUpToTheMaximum()
        ' Kept so it gets an ID for the foods to link to; WIC category 4 is the infant category
        ' this test relies on.
        Dim fc As New FoodClassification With {.ctWicCategoryID = 4, .ctFormulaGivenAmountID = 3}
        InMemoryDataService.Keep(fc)
        Dim formula = MakeSubcat("21", 13D, categoryID:=0), cereal = MakeSubcat("09", categoryID:=0)
        ' Initial 400 and maximum 806; the asserts below show that neither formula setting yields
        ' 400.
        Dim formulaFood As New Food With {.FoodSubcategoryID = formula.ID, .FoodClassificationID = fc.ID, .InitialQuantity = 400D, .MaximumQuantity = 806D}
        KeepFoods(formulaFood, New Food With {.FoodSubcategoryID = cereal.ID, .FoodClassificationID = fc.ID, .InitialQuantity = 24D, .MaximumQuantity = 24D})
        Dim infant = KeptChild(95107, Date.Today.AddMonths(-2))
        ' 30 ounces a day for 30 days is 900, above the maximum of 806.
        InMemoryDataService.Keep(New BreastFeedingContact With {.ChildID = infant.ID, .IsBreastfeeding = True, .FormulaAmountInOunces = 30D})
        ' SystemConfiguration.Current is shared, so the setting is saved here and restored in
        ' Finally.
        Dim saved = SystemConfiguration.Current.IsSuggestDefaultFormulaAmount
        Try
            SystemConfiguration.Current.IsSuggestDefaultFormulaAmount = False
            Dim rx As New FoodPrescription With {.Individual = infant, .FoodClassification = fc, .PrescriptionDate = Date.Today}
            ' With suggestion off, the formula line is 0 while cereal keeps its 24; the lines come
            ' in the order formula, then cereal.
            Assert.Equal({0D, 24D}, rx.GetDefaultFoodPrescription().Select(Function(f) f.InitialQuantity).ToArray())
            ' The kept food still reads 400, so building the default package does not write into
            ' the food records.
            Assert.Equal(400D, formulaFood.InitialQuantity)
            SystemConfiguration.Current.IsSuggestDefaultFormulaAmount = True
            ' The package is cleared before asking again, so it is rebuilt under the new setting;
            ' the 900-ounce suggestion is then capped at 806.
            rx.ClearDefaultPrescription()
            Assert.Equal(806D, rx.GetDefaultFoodPrescription()(0).InitialQuantity)

            ' The default items at or under their maxima are no medical foods; more, or another count, are.
            rx.SetFoodPrescriptionDetails(New List(Of FoodPrescriptionDetail) From {MakeRxDetail(formula, 806), MakeRxDetail(cereal, 24)})
            ' Both lines match the default package and stay at or under their maxima.
            Assert.False(rx.HasMedicalFoods())
            rx.SetFoodPrescriptionDetails(New List(Of FoodPrescriptionDetail) From {MakeRxDetail(formula, 807), MakeRxDetail(cereal, 24)})
            ' 807 is one ounce over the formula maximum of 806, which is enough to count as
            ' medical food.
            Assert.True(rx.HasMedicalFoods())
            rx.SetFoodPrescriptionDetails(New List(Of FoodPrescriptionDetail) From {MakeRxDetail(cereal, 24)})
            Assert.True(rx.HasMedicalFoods())
        Finally
            SystemConfiguration.Current.IsSuggestDefaultFormulaAmount = saved
        End Try
    End Sub

    <Fact>
    Public Sub AnInfantPastElevenMonthsOnThePrescriptionDateIsClassifiedAsAChild()
        ' The WIC category list is swapped for two known codes and put back in Finally, because
        ' the configuration is shared.
        Dim saved = Configuration.Current.WICCategories
        Configuration.Current.WICCategories = New List(Of Lookup.WICCategory) From {
            New Lookup.WICCategory With {.ID = 4, .CategoryCode = "I"}, New Lookup.WICCategory With {.ID = 5, .CategoryCode = "C"}}
        Try
            ' Ten months old today.
            Dim infant As New Child With {.DateOfBirth = Date.Today.AddMonths(-10)}
            ' On today's date the child is still an infant, category 4.
            Assert.Equal(4, New FoodClassificationCalculation(infant, Nothing, Date.Today).DetermineWicCategory().ID)
            ' Three months later the child is thirteen months old, past eleven months, so it is
            ' classified as category 5.
            Assert.Equal(5, New FoodClassificationCalculation(infant, Nothing, Date.Today.AddMonths(3)).DetermineWicCategory().ID)
            ' Without a prescription date the individual's own category stands.
            Assert.Equal(4, New FoodClassificationCalculation(infant, Nothing).DetermineWicCategory().ID)
        Finally
            Configuration.Current.WICCategories = saved
        End Try
    End Sub

    ''' <summary>
    ''' Each row gives an override ID, ounces of formula, an age category ID and the expected
    ''' result; an override of 0 means none, and a nonzero override is returned as is, even with 0
    ''' ounces.
    ''' </summary>
    <Theory>
    <InlineData(0, 0, 1, FormulaGivenAmountEnum.FullyBreastfed)>
    <InlineData(0, 364, 1, FormulaGivenAmountEnum.PartiallyBreastfedLessThan50)>
    <InlineData(0, 104, 9, FormulaGivenAmountEnum.PartiallyBreastfedLessThan50)>
    <InlineData(0, 312, 4, FormulaGivenAmountEnum.PartiallyBreastfedLessThan50)>
    <InlineData(0, 442, 3, FormulaGivenAmountEnum.PartiallyBreastfedLessThan50)>
    <InlineData(FormulaGivenAmountEnum.FullyFormulaFed, 0, 1, FormulaGivenAmountEnum.FullyFormulaFed)>
    Public Sub FormulaUpToHalfTheFullNutritionBenefitIsPartialBreastfeeding(overrideID As Integer, ounces As Integer, ageCategoryID As Integer, expected As FormulaGivenAmountEnum)
        ' The infant is three months old, and the override is passed as the last constructor
        ' argument.
        Dim calc As New FoodClassificationCalculation(New Child With {.DateOfBirth = Date.Today.AddMonths(-3)}, Nothing, 0, overrideID)
        ' The rows show that the ounce limit depends on the age category: 364 ounces with category
        ' 1 and 442 with category 3 are both still partial breastfeeding.
        Assert.Equal(expected, calc.DetermineFormulaGivenAmountBasedOn(ounces, ageCategoryID))
    End Sub

    <Fact>
    Public Sub FIsWithCAPOrdersSentLeaveOutOrdersStillWaiting()
        ' 95201 has two sent orders, 95202 has only a waiting order, and 95203 has an order with
        ' no status; 95204 has no order rows at all.
        InMemoryDataService.Keep(New CAPOrderData With {.FoodInstrumentID = 95201, .OrderStatus = "S"},
                                 New CAPOrderData With {.FoodInstrumentID = 95202, .OrderStatus = "W"},
                                 New CAPOrderData With {.FoodInstrumentID = 95203},
                                 New CAPOrderData With {.FoodInstrumentID = 95201, .OrderStatus = "S"})
        ' One ID per order line sent, a missing status counting as sent.
        Assert.Equal({95201, 95203, 95201}, CAPOrderData.FindFoodInstrumentIDListWithCAPOrdersSent(New List(Of Integer) From {95201, 95202, 95203, 95204}).ToArray())
        ' An FI whose only order is still waiting gives an empty list.
        Assert.Empty(CAPOrderData.FindFoodInstrumentIDListWithCAPOrdersSent(New List(Of Integer) From {95202}))
        ' An FI with no order rows at all gives Nothing rather than an empty list, so callers must
        ' handle both cases.
        Assert.Null(CAPOrderData.FindFoodInstrumentIDListWithCAPOrdersSent(New List(Of Integer) From {95204}))

        Dim link As New FormulaInventoryFoodInstrument With {.FoodInstrumentID = 95201, .WarehouseID = 3}
        ' AddOrUpdate on a new link stores it and assigns it an ID.
        link.AddOrUpdate()
        Assert.NotEqual(0, link.ID)
    End Sub

    <Fact>
    Public Sub ASavedSubcategoryIsFoundAtOnceInTheCachedList()
        Dim known = MakeSubcat("09", categoryID:=0)
        Assert.NotNull(FoodSubcategory.GetFoodSubcategory(known.ID))
        Dim s As New FoodSubcategory With {.FoodCategory = MakeCategory("09", 0), .Description = "AreaC saved cereal"}
        ' SaveFoodSubcategory returns the same instance after giving it an ID.
        Assert.Same(s, s.SaveFoodSubcategory())
        Assert.NotEqual(0, s.ID)
        ' The saved subcategory is found right away by ID with its description, with no cache
        ' reset as KeepFoods needs for foods.
        Assert.Equal("AreaC saved cereal", FoodSubcategory.GetFoodSubcategory(s.ID).Description)
    End Sub

    <Fact>
    Public Sub DelayedSignatureRowsAreRegroupedUnderTheirParticipations()
        Dim p1 As New DelayedSignatureParticipation With {.ID = 95301, .IndividualID = 1}, p2 As New DelayedSignatureParticipation With {.ID = 95302, .IndividualID = 2}
        ' The rows for FIs 95311 and 95313 point at p1, 95312 points at p2, and 95314 has no
        ' participation.
        InMemoryDataService.Keep(New DelayedSignatureFoodInstrumentParticipation With {.FoodInstrumentID = 95311, .DelayedSignatureParticipation = p1},
                                 New DelayedSignatureFoodInstrumentParticipation With {.FoodInstrumentID = 95312, .DelayedSignatureParticipation = p2},
                                 New DelayedSignatureFoodInstrumentParticipation With {.FoodInstrumentID = 95313, .DelayedSignatureParticipation = p1},
                                 New DelayedSignatureFoodInstrumentParticipation With {.FoodInstrumentID = 95314})
        ' The participations come back in the order they are first met among the rows.
        Dim grouped = DelayedSignatureParticipation.GetDelayedSignatureParticipations(New List(Of Integer) From {95311, 95312, 95313, 95314})
        ' The row without a participation is dropped; the copies' rows point back at none.
        Assert.Equal({95301, 95302}, grouped.Select(Function(p) p.ID).ToArray())
        ' The copy of p1 holds its rows in input order.
        Assert.Equal({95311, 95313}, grouped(0).ParticipationToFoodInstruments.Select(Function(r) r.FoodInstrumentID).ToArray())
        Assert.Null(grouped(0).ParticipationToFoodInstruments(0).DelayedSignatureParticipation)
        ' The returned participations are new objects, not the ones the rows pointed at.
        Assert.NotSame(p1, grouped(0))
    End Sub

    <Fact>
    Public Sub ADelayedParticipationCopiesThePreviousOneForEachFI()
        ' Every field to be copied gets a distinct value, so each one can be checked separately.
        Dim previous As New Participation With {.ID = 95321, .IndividualID = 95322, .ParticipationMonthID = 40, .FamilyCountyID = 7, .IsMigrant = True, .ctPriorityLevelID = 3, .FoodClassificationID = 12, .OperationalParticipationMonthID = 39}
        ' The clinic, 5, comes from the argument rather than from the previous participation; one
        ' row is made for each FI ID given.
        Dim dsp = DelayedSignatureParticipation.CreateDelayedSignatureParticipation(previous, 5, New List(Of Integer) From {95323, 95324})
        ' The checked order is participation month, individual, clinic, county, priority,
        ' classification, then operational month.
        Assert.Equal({40, 95322, 5, 7, 3, 12, 39}, {dsp.ParticipationMonthID, dsp.IndividualID, dsp.ClinicID, dsp.FamilyCountyID, dsp.ctPriorityLevelID, dsp.FoodClassificationID, dsp.OperationalParticipationMonthID})
        Assert.True(dsp.IsMigrant)
        Assert.Equal({95323, 95324}, dsp.ParticipationToFoodInstruments.Select(Function(r) r.FoodInstrumentID).ToArray())
        ' Without a food classification no participation is made.
        Assert.Null(DelayedSignatureParticipation.CreateParticipation(0, New Child, Nothing, 40, Date.Today, New Family))
    End Sub

    <Fact>
    Public Sub EachIssuanceMonthIsLabelledForTheParticipant()
        Dim fc As New FoodClassification With {.ctWicCategoryID = 5}
        InMemoryDataService.Keep(fc)
        Dim cereal = MakeSubcat("09", categoryID:=0)
        Dim kid As New Child With {.DateOfBirth = Date.Today.AddYears(-3)}
        ' Four first days to use, June to September 2030; the certification ends on 9/30/2030,
        ' after all of them.
        Dim fdtus = {#6/1/2030#, #7/1/2030#, #8/1/2030#, #9/1/2030#}
        ' Participation month IDs 95401 to 95404 pair with the four dates by position.
        Dim months = Enumerable.Range(0, 4).Select(Function(i) New ParticipationMonth With {.ID = 95401 + i}).ToList()
        Dim prepared = fdtus.Select(Function(d) New PrepareFoodInstument With {.FDTU = d}).ToList()
        ' The first benefit proration's description becomes the label of the first month.
        Dim issuance As New FoodInstrumentIssuance With {.Individual = kid, .Certification = New Certification With {.EndDate = #9/30/2030#}, .FirstBenefitProration = New ProrationRule With {.ProrationDescription = "AreaC half"}}
        ' Only the first three months get a prescription, so the fourth is labelled "No Food Rx".
        For Each d In fdtus.Take(3)
            Dim rx As New FoodPrescription With {.Individual = kid, .FoodClassification = fc}
            rx.SetFoodPrescriptionDetails(New List(Of FoodPrescriptionDetail) From {MakeRxDetail(cereal, 2)})
            issuance.AddFoodPrescription(d, rx)
        Next
        ' Operational month 95402 already has an issued participation, so the second month reads
        ' "Issued".
        Dim issued As New List(Of Participation) From {New Participation With {.OperationalParticipationMonthID = 95402}}
        ' Operational month 95403 has a delayed-signature participation, so the third month reads
        ' "Signature Pending".
        Dim pending As New List(Of DelayedSignatureParticipation) From {New DelayedSignatureParticipation With {.OperationalParticipationMonthID = 95403}}

        ' The last argument allows a fourth month of issuance.
        Dim helper As New FoodInstrumentIssuanceHelper(issuance, issued, pending, prepared, months, True)
        helper.UpdateEligibility()
        Assert.Equal({"AreaC half", "Issued", "Signature Pending", "No Food Rx"}, helper.IssuanceMonthBenefitDescriptions.Take(4).ToArray())
        ' Only the first month is eligible: the issued and pending months are not offered again,
        ' and the fourth has no prescription.
        Assert.Equal({True, False, False, False}, helper.IsEligibleForIssuanceMonthBenefits.Take(4).ToArray())
        ' Without the fourth month only three are judged; past the certification's end a month is not eligible.
        issuance.Certification.TemporaryEndDate = #6/30/2030#
        ' Changing these properties changes the labels without another UpdateEligibility call: the
        ' fourth month's label becomes empty and the first month reads "Full".
        helper.AllowFourthMonthOfIssuance = False
        helper.FirstBenefitProration = Nothing
        ' A temporary end of 6/30 still covers the first month, which starts on 6/1, so it is not
        ' yet affected.
        Assert.Equal({"Full", "Issued", "Signature Pending", ""}, helper.IssuanceMonthBenefitDescriptions.Take(4).ToArray())
        issuance.Certification.TemporaryEndDate = #5/31/2030#
        ' With the end moved to 5/31, the first month (6/1) lies after the certification, so it
        ' becomes "Not Eligible"; the issued and pending labels stay.
        helper.UpdateEligibility()
        Assert.Equal({"Not Eligible", "Issued", "Signature Pending", ""}, helper.IssuanceMonthBenefitDescriptions.Take(4).ToArray())
        ' Without a certification no month is eligible.
        issuance.Certification = Nothing
        helper.UpdateEligibility()
        ' Without a certification even the issued and pending months read "Not Eligible".
        Assert.Equal({"Not Eligible", "Not Eligible", "Not Eligible"}, helper.IssuanceMonthBenefitDescriptions.Take(3).ToArray())
    End Sub

End Class
