Imports DataServices

''' <summary>
''' Prescriptions, age categories, dyads and the manual FI validator. The tests that set
''' Configuration.Current.FoodAgeCategories sit in this one class, so they never run side by side.
''' </summary>
Public Class FoodPrescriptionTests

    ''' <summary>Runs the action with these food age categories configured, then puts the old list back.</summary>
    Private Shared Sub WithFoodAgeCategories(action As Action)
        ' The shared configuration list is saved before it is replaced, and it is put back in the
        ' Finally below even when the action throws.
        Dim saved = Configuration.Current.FoodAgeCategories
        ' The inactive ID 91 covers the same 4..11 range as ID 4 and is listed before it, so age
        ' lookups must pass over inactive entries.
        Configuration.Current.FoodAgeCategories = New List(Of Lookup.FoodAgeCategory) From {
            New Lookup.FoodAgeCategory With {.ID = 1, .LowValue = 0, .HighValue = 0, .IsActive = True},
            New Lookup.FoodAgeCategory With {.ID = 2, .LowValue = 1, .HighValue = 3, .IsActive = True},
            New Lookup.FoodAgeCategory With {.ID = 91, .LowValue = 4, .HighValue = 11, .IsActive = False},
            New Lookup.FoodAgeCategory With {.ID = 4, .LowValue = 4, .HighValue = 11, .IsActive = True},
            New Lookup.FoodAgeCategory With {.ID = FoodAgeCategoryEnum.AgeOver12, .LowValue = 12, .HighValue = 60, .IsActive = True}}
        Try
            action()
        Finally
            Configuration.Current.FoodAgeCategories = saved
        End Try
    End Sub

    ''' <summary>Loads every food list first, so the foods kept next show up once (only list 1 is reloaded).</summary>
    Private Shared Sub KeepFoods(ParamArray foods As Food())
        ' The food lists are loaded before the foods are kept; otherwise the new foods would
        ' appear twice, once from the load and once as kept.
        Food.GetFoodsForAllSubcategories()
        InMemoryDataService.Keep(foods)
        Cache.RemoveList(GetType(Food), 1)
    End Sub

    ''' <summary>Validates a new FI holding these lines for participant AREAC-V1 today.</summary>
    Private Shared Function ValidFI(ParamArray lines As Tuple(Of FoodSubcategory, Decimal)()) As Boolean
        ' The FI is issued today, the same date given to the validator.
        Dim f As New FoodInstrument With {.IssuedDate = Date.Today}
        For Each l In lines
            ' Each tuple becomes one detail, with the subcategory's ID and the quantity.
            f.FoodInstrumentDetails.Add(New FoodInstrumentDetail With {.FoodSubcategoryID = l.Item1.ID, .Quantity = l.Item2})
        Next
        ' "AREAC-V1" must match the ParticipantID of the child kept by the test that calls this.
        Return New FoodInstrumentQuantityValidator("AREAC-V1", Date.Today, f).IsValid()
    End Function

    <Fact>
    Public Sub FoodAndFarmersMarketAgeCategoriesFollowTheAgeInMonths()
        ' The farmers market categories are saved here and restored in the Finally below, in the
        ' same way as WithFoodAgeCategories.
        Dim savedFM = Configuration.Current.FarmersMarketAgeCategories
        Configuration.Current.FarmersMarketAgeCategories = New List(Of Lookup.FarmersMarketAgeCategory) From {
            New Lookup.FarmersMarketAgeCategory With {.ID = 1, .LowValue = 0, .HighValue = 11},
            New Lookup.FarmersMarketAgeCategory With {.ID = 2, .LowValue = 12, .HighValue = 59}}
        Try
            WithFoodAgeCategories(
                Sub()
                    ' 5 months: the inactive 4..11 range listed first is passed over.
                    Assert.Equal(4, New Child With {.DateOfBirth = Date.Today.AddMonths(-5).AddDays(-3)}.GetFoodAgeCategory().ID)
                    ' At 2 months and 3 days old the child falls in 1..3, category 2.
                    Assert.Equal(2, New Child With {.DateOfBirth = Date.Today.AddMonths(-2).AddDays(-3)}.GetFoodAgeCategory().ID)
                    ' A woman of 30 is 360 months old, above every range, so there is no category.
                    Assert.Null(New Woman With {.DateOfBirth = Date.Today.AddYears(-30)}.GetFoodAgeCategory())
                End Sub)
            ' 5 months falls in 0..11, and 30 months falls in 12..59.
            Assert.Equal(1, New Child With {.DateOfBirth = Date.Today.AddMonths(-5)}.GetFarmersMarketAgeCategory().ID)
            Assert.Equal(2, New Child With {.DateOfBirth = Date.Today.AddMonths(-30)}.GetFarmersMarketAgeCategory().ID)
            ' At 6 years, 72 months, the age is past 59 and no category applies.
            Assert.Null(New Child With {.DateOfBirth = Date.Today.AddYears(-6)}.GetFarmersMarketAgeCategory())
        Finally
            Configuration.Current.FarmersMarketAgeCategories = savedFM
        End Try
    End Sub

    <Fact>
    Public Sub AnInfantsFoodAgeCategoryComesFromTheAgeOnThePrescriptionDate()
        WithFoodAgeCategories(
            Sub()
                ' The infant is 7 months old today.
                Dim infant As New Child With {.DateOfBirth = Date.Today.AddMonths(-7)}
                ' On a date two months after birth the infant was 2 months old: category 2 (1..3).
                Assert.Equal(2, New FoodPrescription With {.Individual = infant, .PrescriptionDate = infant.DateOfBirth.AddMonths(2).AddDays(3)}.GetFoodAgeCategoryIDForInfant())
                ' On today's date the infant is 7 months old, which puts it in the active 4..11
                ' range, category 4.
                Assert.Equal(4, New FoodPrescription With {.Individual = infant, .PrescriptionDate = Date.Today}.GetFoodAgeCategoryIDForInfant())
                ' Anyone but an infant gets 0.
                Assert.Equal(0, New FoodPrescription With {.Individual = New Child With {.DateOfBirth = Date.Today.AddYears(-3)}, .PrescriptionDate = Date.Today}.GetFoodAgeCategoryIDForInfant())
            End Sub)
    End Sub

    <Fact>
    Public Sub AManualFIIsCheckedAgainstTheParticipantsItemAndCategoryMaxima()
        ' A two-year-old is kept under the participant ID that ValidFI checks.
        Dim kid As New Child With {.ParticipantID = "AREAC-V1", .DateOfBirth = Date.Today.AddYears(-2)}
        Dim fc As New FoodClassification With {.ctWicCategoryID = 5}
        InMemoryDataService.Keep(kid, fc)
        ' categoryID 0 places all three subcategories under the same category key 0, and formula's
        ' RFO of 8 sets its can size.
        Dim cheese = MakeSubcat("02", categoryID:=0), milk = MakeSubcat("51", categoryID:=0), formula = MakeSubcat("21", 8D, categoryID:=0)
        ' A medical documentation quantity below the maximum does not lower it; milk has none.
        KeepFoods(New Food With {.FoodSubcategoryID = cheese.ID, .FoodClassificationID = fc.ID, .MaximumQuantity = 3D, .MedicalDocumentationQuantity = 2D},
                  New Food With {.FoodSubcategoryID = milk.ID, .FoodClassificationID = fc.ID, .MaximumQuantity = 4D},
                  New Food With {.FoodSubcategoryID = formula.ID, .FoodClassificationID = fc.ID, .MaximumQuantity = 10D})
        Dim saved = SystemConfiguration.Current.IsManualTemplateSelected
        ' The manual template setting is switched on for this test and restored in the Finally.
        SystemConfiguration.Current.IsManualTemplateSelected = True
        Try
            WithFoodAgeCategories(
                Sub()
                    ' Cheese 2 is within its 3, milk 2 is within its 4, and the total of 4 is
                    ' within the category limit.
                    Assert.True(ValidFI(Tuple.Create(cheese, 2D), Tuple.Create(milk, 2D)))
                    ' Cheese 4 exceeds its maximum of 3.
                    Assert.False(ValidFI(Tuple.Create(cheese, 4D)))
                    ' The category (0 for all three here) allows the largest item maximum, 4, in total.
                    Assert.False(ValidFI(Tuple.Create(cheese, 3D), Tuple.Create(milk, 2D)))
                    ' Formula's maximum of 10 rounds up to whole cans of 8: 16.
                    Assert.True(ValidFI(Tuple.Create(formula, 16D)))
                    ' 17 is one unit above the 16 allowed.
                    Assert.False(ValidFI(Tuple.Create(formula, 17D)))
                End Sub)
        Finally
            SystemConfiguration.Current.IsManualTemplateSelected = saved
        End Try
    End Sub

    <Fact>
    Public Sub AStandardPackageFIMustCarryAClassificationOfTheParticipantsGroup()
        ' A second participant ID keeps this test apart from the manual FI test.
        Dim kid As New Child With {.ParticipantID = "AREAC-V2", .DateOfBirth = Date.Today.AddYears(-2)}
        Dim childClass As New FoodClassification With {.ctWicCategoryID = 5}, infantClass As New FoodClassification With {.ctWicCategoryID = 4}
        InMemoryDataService.Keep(kid, childClass, infantClass)
        ' The lambda builds an FI that carries only a manual template with the given
        ' classification ID and no details.
        Dim valid = Function(classificationID As Integer?) New FoodInstrumentQuantityValidator("AREAC-V2", Date.Today, New FoodInstrument With {.ManualTemplate = New ManualTemplate With {.FoodClassificationID = classificationID}}).IsValid()
        Dim saved = SystemConfiguration.Current.IsManualTemplateSelected
        ' With manual template selection off, the classification is checked instead of the item
        ' quantities.
        SystemConfiguration.Current.IsManualTemplateSelected = False
        Try
            WithFoodAgeCategories(
                Sub()
                    ' childClass is accepted for the two-year-old, while infantClass and a missing
                    ' classification are both rejected.
                    Assert.True(valid(childClass.ID))
                    Assert.False(valid(infantClass.ID))
                    Assert.False(valid(Nothing))
                End Sub)
        Finally
            SystemConfiguration.Current.IsManualTemplateSelected = saved
        End Try
    End Sub

    <Fact>
    Public Sub TheMaximumFormulaAllowedUsesMedicalDocumentationAboveTheMaximum()
        Dim formulaA = MakeSubcat("21", categoryID:=0), formulaB = MakeSubcat("31", categoryID:=0), cheese = MakeSubcat("02", categoryID:=0)
        ' All three foods share classification 9811, which is also set on the prescription below.
        KeepFoods(New Food With {.FoodSubcategoryID = formulaA.ID, .FoodClassificationID = 9811, .MaximumQuantity = 26D, .MedicalDocumentationQuantity = 40D},
                  New Food With {.FoodSubcategoryID = formulaB.ID, .FoodClassificationID = 9811, .MaximumQuantity = 30D},
                  New Food With {.FoodSubcategoryID = cheese.ID, .FoodClassificationID = 9811, .MaximumQuantity = 99D})
        Dim rx = MakeRx(0, MakeRxDetail(formulaA, 35D), MakeRxDetail(formulaB, 10D), MakeRxDetail(cheese, 1D))
        rx.FoodClassificationID = 9811
        ' formulaA's 35 is above its maximum of 26, so its medical documentation quantity of 40 is
        ' used.
        Assert.Equal(40, rx.GetMaximumFormulaAmountAllowed())
        rx.GetFoodPrescriptionDetails()(0).Quantity = 20D
        ' At 20, formulaA stays within 26, so the answer is the larger of the plain maxima,
        ' formulaB's 30; cheese's 99 is not counted as formula.
        Assert.Equal(30, rx.GetMaximumFormulaAmountAllowed())
    End Sub

    <Fact>
    Public Sub PrescribedFormulaIsSpreadIntoCansPerAgeMonth()
        ' The infant is 1 month and 10 days old, and the certification began a month ago.
        Dim infant As New Child With {.DateOfBirth = Date.Today.AddMonths(-1).AddDays(-10)}
        Dim cert As New Certification With {.StartDate = Date.Today.AddMonths(-1)}
        ' The age category spans months 4 and 5, which gives the two months traced below.
        Dim months4To5 As New Lookup.FoodAgeCategory With {.ID = 3, .LowValue = 4, .HighValue = 5, .IsActive = True}
        Dim formula = MakeSubcat("21", 13D)
        formula.IsExcessFrontLoaded = True
        formula.CanRoundUp = True
        ' Two months of 30 ounces are 60 / 13 = 4.6, rounded up to 5 cans; the odd can comes first.
        Dim calc As New FormulaCalculation(infant, cert, formula, 30D, FormulaGivenAmountEnum.FullyFormulaFed, 1, months4To5)
        ' Each entry reads month, prescribed ounces and cans: month 4 gets 3 cans and month 5 gets
        ' 2.
        Assert.Equal({"4 30 3", "5 30 2"}, calc.FormulaDistributions.Select(Function(m) m.Month & " " & CInt(m.PrescribedQuantity) & " " & m.CalculatedCans).ToArray())
        Assert.Equal(5, calc.TotalNumberOfCans)
        Assert.Equal(2, calc.NumberOfMonths)
        Assert.Equal("60 / 13", calc.CalculationSummary)
        ' Without front-loading or rounding up each month gets the whole cans of its own 30 ounces.
        formula.IsExcessFrontLoaded = False
        formula.CanRoundUp = False
        calc = New FormulaCalculation(infant, cert, formula, 30D, FormulaGivenAmountEnum.FullyFormulaFed, 1, months4To5)
        ' 30 / 13 is 2.3, so each month gets 2 whole cans, 4 in all.
        Assert.Equal(4, calc.TotalNumberOfCans)
        ' Update re-spreads 39 ounces: 39 / 13 = 3 cans a month, 6 in all.
        calc.Update(39D)
        Assert.Equal(6, calc.TotalNumberOfCans)
        Assert.Equal("39 / 13", calc.CalculationSummary)
    End Sub

    <Fact>
    Public Sub AnInfantsDyadMotherIsTheFirstBreastfeedingOrPregnantWoman()
        Dim familyID = 98201
        ' The older woman, with category data "N", is passed over in favour of the woman with "B".
        Dim other As New Woman With {.FamilyID = familyID, .WicCategoryData = "N", .DateOfBirth = #1/1/1990#}
        Dim mother As New Woman With {.FamilyID = familyID, .WicCategoryData = "B", .DateOfBirth = #1/1/1995#}
        Dim infant As New Child With {.FamilyID = familyID, .DateOfBirth = Date.Today.AddMonths(-3)}
        Dim toddler As New Child With {.FamilyID = familyID, .DateOfBirth = Date.Today.AddYears(-3)}
        ' The family and all its members are kept so that the dyad lookup can find them through
        ' the family ID.
        InMemoryDataService.Keep(New Family With {.ID = familyID}, other, mother, infant, toddler)
        Assert.Equal(mother.ID, FoodPrescription.GetDyadParent(infant).ID)
        ' DyadIndividual on a prescription resolves to the same mother as GetDyadParent.
        Assert.Equal(mother.ID, New FoodPrescription With {.Individual = infant}.DyadIndividual.ID)
        ' The three-year-old has no dyad parent.
        Assert.Null(FoodPrescription.GetDyadParent(toddler))
        ' The mother's children come back in the order infant, then toddler.
        Assert.Equal({infant.ID, toddler.ID}, FoodPrescription.GetChildren(mother).Select(Function(c) c.ID).ToArray())
        Assert.Null(FoodPrescription.GetChildren(Nothing))
    End Sub

    <Fact>
    Public Sub ACopyTakesTheFieldsAndNewDetails()
        Dim cheese As New FoodSubcategory With {.ID = 12}
        ' The detail carries its own ID 77, its prescription ID, the or-option flag and a funding
        ' source, so each of these can be checked on the copy.
        Dim original = MakeRx(5, New FoodPrescriptionDetail With {.ID = 77, .FoodPrescriptionID = 5, .FoodSubcategoryID = 12, .Quantity = 2D, .IsOrOptionSelected = True, .ctAlternateFundingSouceID = 3})
        original.IndividualID = 9830
        original.FoodClassificationID = 44
        original.PrescriptionDate = #3/4/2024#
        Dim copy As New FoodPrescription
        ' CreateCopy fills the object passed in rather than returning a new one.
        original.CreateCopy(copy)
        Assert.Equal({5, 9830, 44}, {copy.ID, copy.IndividualID, copy.FoodClassificationID})
        Assert.Equal(#3/4/2024#, copy.PrescriptionDate)
        Dim d = Assert.Single(copy.GetFoodPrescriptionDetails())
        ' The copy holds a new detail object, not the original's.
        Assert.NotSame(original.GetFoodPrescriptionDetails()(0), d)
        ' The copied detail's ID is reset to 0, while its other fields are carried over.
        Assert.Equal(0, d.ID)
        Assert.Equal({5, 12, 3}, {d.FoodPrescriptionID, d.FoodSubcategoryID, d.ctAlternateFundingSouceID.Value})
        Assert.Equal(2D, d.Quantity)
        Assert.True(d.IsOrOptionSelected)
    End Sub

    <Fact>
    Public Sub OnlyReasonsMarkedInactiveAreLeftOut()
        ' IsActive Nothing counts as active; only False is left out.
        InMemoryDataService.Keep(New Lookup.FIVoidReason With {.Name = "AreaC lost", .IsActive = True},
                                 New Lookup.FIVoidReason With {.Name = "AreaC damaged", .IsActive = Nothing},
                                 New Lookup.FIVoidReason With {.Name = "AreaC retired", .IsActive = False})
        ' Only names beginning with "AreaC" are compared, so reasons kept by other tests do not
        ' affect the result.
        Dim names = Lookup.FIVoidReason.GetActiveFIVoidReasons().Select(Function(r) r.Name).Where(Function(n) n IsNot Nothing AndAlso n.StartsWith("AreaC")).ToArray()
        Assert.Equal({"AreaC lost", "AreaC damaged"}, names)
    End Sub

    <Fact>
    Public Sub AProrationTypeTakesItsNewID()
        Dim t As New ProrationType With {.Description = "AreaC half month"}
        ' SaveProrationType returns the same instance and gives it an ID greater than 0.
        Assert.Same(t, t.SaveProrationType())
        Assert.True(t.ID > 0)
    End Sub

End Class
