Imports DataServices

''' <summary>
''' A family's issuance grid (FamilyAggregationHelper) and the recalculation of a
''' family's remaining benefits after a prescription change or split (UpdateParticipantPrescriptions).
''' People of the grid have IDs 61xxx, those of the recalculation 63xxx.
''' </summary>
Public Class FamilyGridTests

    ''' <summary>A prescription of the person kept through the in-memory data service, its details pointing back at it.</summary>
    Private Shared Function KeptRx(individualID As Integer, ParamArray details As FoodPrescriptionDetail()) As FoodPrescription
        Dim rx = MakeRx(0, details)
        rx.IndividualID = individualID
        InMemoryDataService.Keep(rx)
        For Each d In details
            d.FoodPrescriptionID = rx.ID
            d.IsOrOptionSelected = False
        Next
        Return rx
    End Function

    ''' <summary>A subcategory in category 0 (the list GetFoodSubcategory reads) with a unit of measure.</summary>
    Private Shared Function Subcat(code As String) As FoodSubcategory
        Dim s = MakeSubcat(code, categoryID:=0)
        s.UnitOfMeasure = New Lookup.UnitOfMeasure With {.Name = "AreaC unit " & code}
        Return s
    End Function

    ''' <summary>Participation months January to April 2096 (kept and in the configuration) and one prepared FI per month.</summary>
    Private Shared Function Months2096(ByRef prepared As List(Of PrepareFoodInstument)) As List(Of ParticipationMonth)
        Dim months As New List(Of ParticipationMonth)
        prepared = New List(Of PrepareFoodInstument)
        For m = 1 To 4
            Dim month = Configuration.Current.ParticipationMonths.FirstOrDefault(Function(pm) pm.Year = 2096 AndAlso pm.Month = m)
            If month Is Nothing Then
                month = New ParticipationMonth With {.Year = 2096, .Month = m}
                InMemoryDataService.Keep(month)
                Configuration.Current.ParticipationMonths.Add(month)
            End If
            months.Add(month)
            Dim fdtu As New Date(2096, m, 1)
            prepared.Add(New PrepareFoodInstument(fdtu, fdtu.AddMonths(1).AddDays(-1), fdtu, "AreaC", "AreaC", "Grid"))
        Next
        Return months
    End Function

    ''' <summary>Every three months (ID 61901), kept in the configuration.</summary>
    Private Shared Function Quarterly() As Lookup.IssuanceFrequency
        Dim frequency = Configuration.Current.IssuanceFrequency.FirstOrDefault(Function(f) f.ID = 61901)
        If frequency Is Nothing Then
            frequency = New Lookup.IssuanceFrequency With {.ID = 61901, .NumberOfMonths = 3}
            Configuration.Current.IssuanceFrequency.Add(frequency)
        End If
        Return frequency
    End Function

    ''' <summary>A 2-year-old (category C), certified through 2096, enabled, with the same prescription each month.</summary>
    Private Shared Function GridChild(id As Integer, prepared As List(Of PrepareFoodInstument), rxs As List(Of Tuple(Of Date, FoodPrescription)), ParamArray details As Tuple(Of FoodSubcategory, Decimal)()) As FoodInstrumentIssuance
        Dim child As New Child With {.ID = id, .FirstName = "Grid" & id, .LastName = "AreaC", .DateOfBirth = Date.Today.AddYears(-2)}
        For Each pfi In prepared
            Dim rx = MakeRx(id * 10 + pfi.FDTU.Month, details.Select(Function(d) MakeRxDetail(d.Item1, d.Item2)).ToArray())
            rx.Individual = child
            rx.FoodClassification = New FoodClassification With {.ID = 61950}
            rxs.Add(Tuple.Create(pfi.FDTU, rx))
        Next
        Return New FoodInstrumentIssuance With {.Individual = child, .IsEnable = True, .IssuanceFrequency = Quarterly(),
            .Certification = New Certification With {.IsActive = True, .StartDate = #1/1/2095#, .EndDate = #12/31/2096#}}
    End Function

    Private Shared Function Quantities(pfi As PrepareFoodInstument) As String
        Return String.Join(" ", pfi.FoodIssuanceAggregationList.Select(Function(h) h.FoodSubCategory.FoodCategory.CategoryCode & "=" & h.FoodIssuanceAggregation.Quantity.ToString("0.##", Globalization.CultureInfo.InvariantCulture)))
    End Function

    ' The grid (members x months): who is issued in which month, each month's family totals, and the selection cascade
    <Fact>
    Public Sub TheGridIssuesEachMonthToTheSelectedMembersNotYetIssued()
        Dim prepared As List(Of PrepareFoodInstument) = Nothing
        Dim months = Months2096(prepared)
        Dim cereal = MakeSubcat("09"), eggs = MakeSubcat("03")
        Dim rxs As New List(Of Tuple(Of Date, FoodPrescription))
        Dim anna = GridChild(61001, prepared, rxs, Tuple.Create(cereal, 2D))
        Dim ben = GridChild(61002, prepared, rxs, Tuple.Create(cereal, 3D), Tuple.Create(eggs, 1D))
        ' Anna was already issued January.
        Dim issued As New Participation With {.IndividualID = 61001, .OperationalParticipationMonthID = months(0).ID, .CreatedDate = #1/1/2096#}

        Dim grid As New FamilyAggregationHelper(New List(Of FoodInstrumentIssuance) From {anna, ben}, prepared,
            New List(Of Participation) From {issued}, New List(Of DelayedSignatureParticipation), months, rxs)

        Assert.Equal({"Jan", "Feb", "Mar", "Apr"}, grid.IssuanceMonthHeaders.ToArray())
        Assert.False(grid.AllowFourthMonthOfIssuance)
        Assert.Equal({0, 2}, {grid.StartIssuanceMonthIndex, grid.EndIssuanceMonthIndex})
        Assert.True(grid.IsSelected)
        Assert.Equal("Issued", grid.FoodIssuanceMembers(0).IssuanceMonthBenefitDescriptions(0))
        Assert.Equal({61002}, grid.GetMonthlyFoodIssuanceMembers(0).Select(Function(m) m.Individual.ID).ToArray())
        Assert.Equal({61001, 61002}, grid.GetMonthlyFoodIssuanceMembers(1).Select(Function(m) m.Individual.ID).ToArray())
        ' Every three months: the fourth month is nobody's.
        Assert.Empty(grid.GetMonthlyFoodIssuanceMembers(3))
        Assert.Equal("09=3 03=1", Quantities(prepared(0)))
        Assert.Equal("09=5 03=1", Quantities(grid.PreparedFoodInstruments(1)))
        Assert.Empty(grid.PreparedFoodInstruments(3).FoodIssuanceAggregationList)

        ' Deselecting the family deselects every member and empties the months.
        grid.IsSelected = False
        Assert.False(grid.FoodIssuanceMembers.Any(Function(m) m.IsSelected))
        Assert.Empty(grid.GetMonthlyFoodIssuanceMembers(1))
        Assert.Empty(grid.PreparedFoodInstruments(1).FoodIssuanceAggregationList)
        grid.IsSelected = True
        Assert.Equal("09=5 03=1", Quantities(grid.PreparedFoodInstruments(1)))

        ' New participations (Ben issued February elsewhere) take him out of February.
        grid.Update(New List(Of Participation) From {issued, New Participation With {.IndividualID = 61002, .OperationalParticipationMonthID = months(1).ID}})
        Assert.Equal({61001}, grid.GetMonthlyFoodIssuanceMembers(1).Select(Function(m) m.Individual.ID).ToArray())
        Assert.Equal("09=2", Quantities(grid.PreparedFoodInstruments(1)))
    End Sub

    ' With a fourth month allowed, month 0 is the extra one and the range moves to 1..3
    <Fact>
    Public Sub AFourthMonthMovesTheRangeAndKeepsAQuarterlyMemberInTheLastMonth()
        Dim prepared As List(Of PrepareFoodInstument) = Nothing
        Dim months = Months2096(prepared)
        Dim cereal = MakeSubcat("09")
        Dim rxs As New List(Of Tuple(Of Date, FoodPrescription))
        Dim cara = GridChild(61011, prepared, rxs, Tuple.Create(cereal, 2D))
        Dim grid As New FamilyAggregationHelper(New List(Of FoodInstrumentIssuance) From {cara}, prepared,
            New List(Of Participation), New List(Of DelayedSignatureParticipation), months, rxs)

        grid.AllowFourthMonthOfIssuance = True
        grid.UpdateFamilyIssuanceAggregation()

        Assert.Equal({1, 3}, {grid.StartIssuanceMonthIndex, grid.EndIssuanceMonthIndex})
        Assert.Equal({61011}, grid.GetMonthlyFoodIssuanceMembers(3).Select(Function(m) m.Individual.ID).ToArray())
        Assert.Equal("09=2", Quantities(grid.PreparedFoodInstruments(3)))
    End Sub

    ' Once the first month has run out, a family whose certified members all had it (not today) is allowed the fourth month
    <Fact>
    Public Sub AFamilyIssuedTheFirstMonthIsAllowedAFourthMonthOnceThatMonthHasRunOut()
        Dim prepared As List(Of PrepareFoodInstument) = Nothing
        Dim months = Months2096(prepared)
        Dim rxs As New List(Of Tuple(Of Date, FoodPrescription))
        Dim dana = GridChild(61041, prepared, rxs, Tuple.Create(MakeSubcat("09"), 2D))
        ' The first FI ran out long ago (its month is configured for the headers).
        prepared(0).LDTU = #1/31/2001#
        If Not Configuration.Current.ParticipationMonths.Any(Function(m) m.Year = 2001 AndAlso m.Month = 1) Then Configuration.Current.ParticipationMonths.Add(New ParticipationMonth With {.Year = 2001, .Month = 1})
        Dim issued As New Participation With {.IndividualID = 61041, .OperationalParticipationMonthID = months(0).ID, .CreatedDate = #1/2/2001#}

        Dim grid As New FamilyAggregationHelper(New List(Of FoodInstrumentIssuance) From {dana}, prepared,
            New List(Of Participation) From {issued}, New List(Of DelayedSignatureParticipation), months, rxs)

        Assert.True(grid.AllowFourthMonthOfIssuance)
        Assert.Equal({1, 3}, {grid.StartIssuanceMonthIndex, grid.EndIssuanceMonthIndex})
    End Sub

    ''' <summary>The configured name of a formula given amount, added to the configuration when missing.</summary>
    Private Shared Function FormulaAmountName(id As Integer) As String
        Dim amount = Configuration.Current.FormulaGivenAmount.FirstOrDefault(Function(a) a.ID = id)
        If amount Is Nothing Then
            amount = New Lookup.FormulaGivenAmount With {.ID = id, .Name = "AreaC amount " & id}
            Configuration.Current.FormulaGivenAmount.Add(amount)
        End If
        Return amount.Name
    End Function

    ' A breastfeeding mother's prescription against her linked infant's formula (100 oz a month: PBF<50)
    <Theory>
    <InlineData(61021, 2, "Dyad Prescription Contradiction Notification", True)>
    <InlineData(61022, 5, "Dyad Prescription Warning", False)>
    <InlineData(61023, 3, Nothing, False)>
    Public Sub AMothersFormulaAmountIsCheckedAgainstHerLinkedInfant(momID As Integer, momFormulaAmountID As Integer, header As String, restricted As Boolean)
        Dim prepared As List(Of PrepareFoodInstument) = Nothing
        Dim months = Months2096(prepared)
        Dim cereal = MakeSubcat("09")
        ' The infant is linked through the family's formula summary (the first age category: half the budget is 364 oz).
        InMemoryDataService.Keep(New Child With {.ID = 61031, .FirstName = "Infant", .LastName = "AreaC", .DateOfBirth = #11/1/2095#})
        InMemoryDataService.Keep(New FamilyFormulaAmountSummary With {.IndividualID = 61031, .IsPrescribed = True, .FormulaAmountInOunces = 100, .ctFoodAgeCategoryID = 1})
        Dim mom As New Woman With {.ID = momID, .FamilyID = 61030, .FirstName = "Mom" & momID, .LastName = "AreaC", .WicCategoryData = "B"}
        Dim rxs As New List(Of Tuple(Of Date, FoodPrescription))
        For Each pfi In prepared
            Dim rx = MakeRx(momID * 10 + pfi.FDTU.Month, MakeRxDetail(cereal, 1))
            rx.Individual = mom
            rx.FoodClassification = New FoodClassification With {.ID = 61952, .ctWicCategoryID = WicCategory.B, .ctFormulaGivenAmountID = momFormulaAmountID}
            rxs.Add(Tuple.Create(pfi.FDTU, rx))
        Next
        Dim momIssuance As New FoodInstrumentIssuance With {.Individual = mom, .IsEnable = True, .IssuanceFrequency = Quarterly(),
            .Certification = New Certification With {.IsActive = True, .StartDate = #1/1/2095#, .EndDate = #12/31/2096#}}
        Dim sister = GridChild(momID + 100, prepared, rxs, Tuple.Create(cereal, 2D))
        Dim momsAmount = FormulaAmountName(momFormulaAmountID)
        FormulaAmountName(3)

        Dim grid As New FamilyAggregationHelper(New List(Of FoodInstrumentIssuance) From {momIssuance, sister}, prepared,
            New List(Of Participation), New List(Of DelayedSignatureParticipation), months, rxs)

        Assert.Equal(header, grid.WarningOrRestrictionHeader)
        Assert.Equal(Not restricted, grid.IsNotRestricted)
        If header IsNot Nothing Then
            ' A restriction stops at the first month; a warning is checked in months 0 to 2 and the last one is kept.
            Dim verb = If(restricted, "contradict", "do not exactly match")
            Dim fdtu = If(restricted, #1/1/2096#, #3/1/2096#)
            Assert.StartsWith("The infant and mother prescriptions " & verb & " for the FI beginning on " & fdtu.ToShortDateString() & ".", grid.WarningOrRestrictionMessage)
            Assert.Contains(mom.FullName & " has a " & momsAmount & " prescription.", grid.WarningOrRestrictionMessage)
        End If
        ' A restriction disables the whole family: nobody is issued, and selecting the family changes nothing.
        Assert.Equal(If(restricted, 0, 2), grid.GetMonthlyFoodIssuanceMembers(0).Count)
        grid.IsSelected = True
        Assert.Equal(If(restricted, 0, 2), grid.GetMonthlyFoodIssuanceMembers(0).Count)
        Assert.Equal(If(restricted, "", "09=3"), Quantities(grid.PreparedFoodInstruments(0)))
    End Sub

    ' A benefit split hands the family's balance back out per person, cheese counted in milk equivalents
    <Fact>
    Public Sub ABenefitSplitDeductsEachPersonsPrescriptionFromTheFamilyBalance()
        Dim milk = Subcat("51"), cheese = Subcat("02")
        cheese.CanSubstituteForMilk = True
        cheese.MilkSubstitutionRate = 3D
        Dim mom As New Woman With {.ID = 63001, .DateOfBirth = #3/1/1994#}
        Dim child As New Child With {.ID = 63002, .DateOfBirth = #3/1/2021#}
        KeptRx(mom.ID, MakeRxDetail(cheese, 1), MakeRxDetail(milk, 4))
        KeptRx(child.ID, MakeRxDetail(milk, 2))
        Dim current As New List(Of FoodIssuanceAggregation) From {New FoodIssuanceAggregation(milk, 5), New FoodIssuanceAggregation(cheese, 1)}

        Dim update As New UpdateParticipantPrescriptions(current, New List(Of Individual) From {mom, child}, #5/1/2024#, True, Nothing, Nothing, True, True)

        ' The 5 quarts are shared a quarter at a time: the child's 2 are full, the mother gets 3.
        ' She takes her cheese (3 equivalents) and her 3 quarts; the child takes 2.
        Assert.False(update.IsRxUpdated)
        Dim result = update.UpdatedFoodBenefits.ToDictionary(Function(b) b.FoodSubCategory.ID, Function(b) b.Quantity)
        Assert.Equal(2, result.Count)
        Assert.Equal(1D, result(cheese.ID))
        Assert.Equal(5D, result(milk.ID))
        ' The caller's list is left as it was.
        Assert.Equal({5D, 1D}, current.Select(Function(b) b.Quantity).ToArray())
    End Sub

    ' Without a changed prescription or a split the current benefits come back as they are
    <Fact>
    Public Sub WithoutAChangeTheCurrentBenefitsComeBackAsCopies()
        Dim eggs = Subcat("03")
        Dim adult As New Woman With {.ID = 63011, .DateOfBirth = #1/1/1990#}
        KeptRx(adult.ID, MakeRxDetail(eggs, 2))
        Dim current As New List(Of FoodIssuanceAggregation) From {New FoodIssuanceAggregation(eggs, 1, False, 5)}

        Dim update As New UpdateParticipantPrescriptions(current, New List(Of Individual) From {adult}, #5/1/2024#, True, Nothing, Nothing, False, True)

        Assert.False(update.IsRxUpdated)
        Assert.Equal(1, update.UpdatedFoodBenefits.Count)
        Assert.NotSame(current(0), update.UpdatedFoodBenefits(0))
        Assert.Equal(1D, update.UpdatedFoodBenefits(0).Quantity)
        Assert.Equal(CType(5, Integer?), update.UpdatedFoodBenefits(0).AlternateFundingSourceID)
    End Sub

    ' Prorating a prescription by a rule (package sizes, formula in whole cases, tiny amounts dropped)
    <Fact>
    Public Sub APrescriptionIsProratedDetailByDetail()
        Dim cereal = MakeSubcat("09"), formula = MakeSubcat("21", 8D)
        Dim update As New UpdateParticipantPrescriptions(New List(Of FoodIssuanceAggregation), New List(Of Individual), #5/1/2024#, True, Nothing, Nothing, False, True)
        Dim unknown As New FoodPrescriptionDetail With {.Quantity = 5}
        Dim rx = MakeRx(0, MakeRxDetail(cereal, 6), MakeRxDetail(formula, 26), MakeRxDetail(cereal, 0.005D), unknown)

        ' Without a rule nothing changes.
        update.ProrateFoodPrescription(rx, Nothing, #5/15/2024#)
        Assert.Equal({6D, 26D, 0.005D, 5D}, rx.GetFoodPrescriptionDetails.Select(Function(d) d.Quantity).ToArray())

        update.ProrateFoodPrescription(rx, New ProrationRule With {.ProrationPercentage = 0.5D}, #5/15/2024#)
        ' Cereal 6 at 50% is 3; formula 13 units is 2 cases of 8 = 16; under 0.01 is 0; no subcategory stays.
        Assert.Equal({3D, 16D, 0D, 5D}, rx.GetFoodPrescriptionDetails.Select(Function(d) d.Quantity).ToArray())
    End Sub

End Class
