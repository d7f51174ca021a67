''' <summary>Food instruments, their benefit lines and EBT outcomes (pure rules).</summary>
Public Class FoodInstrumentTests

    ''' <summary>
    ''' Builds a bare FI; the status defaults to 3, and the details start as an empty list so tests
    ''' can add lines directly.
    ''' </summary>
    Private Shared Function FI(id As Integer, serial As Decimal, Optional fdtu As Date? = Nothing, Optional ldtu As Date? = Nothing, Optional status As Integer = 3) As FoodInstrument
        Return New FoodInstrument With {.ID = id, .SerialNumber = serial, .FirstUseDate = fdtu, .LastUseDate = ldtu, .ctFICreationStatusID = status, .FoodInstrumentDetails = New List(Of FoodInstrumentDetail)}
    End Function

    ''' <summary>
    ''' A benefit line; a null funding value means no alternate funding source.
    ''' </summary>
    Private Shared Function Detail(subcat As Integer, qty As Decimal, Optional orOption As Boolean = False, Optional funding As Integer? = Nothing) As FoodInstrumentDetail
        Return New FoodInstrumentDetail With {.FoodSubcategoryID = subcat, .Quantity = qty, .IsOrOptionSelected = orOption, .AlternateFundingSourceID = funding}
    End Function

    <Fact>
    Public Sub SerialNumbersBecomeRanges()
        ' The serials are given out of order; the result is sorted, so 101, 102 and 103 form one
        ' range and 107, 108 another.
        Dim list = {108D, 101D, 103D, 102D, 107D}.Select(Function(s) FI(0, s)).ToList()
        Assert.Equal("101 - 103 and 107 - 108", FoodInstrument.CreateFINumberString(list))
        ' A single serial is shown on its own, with no range.
        Assert.Equal("55", FoodInstrument.CreateFINumberString(New List(Of FoodInstrument) From {FI(0, 55D)}))
        ' Nothing gives "0", while an empty list gives "" in the next test.
        Assert.Equal("0", FoodInstrument.CreateFINumberString(Nothing))
    End Sub

    <Fact>
    Public Sub AnEmptyListGivesAnEmptyFINumberString()
        Assert.Equal("", FoodInstrument.CreateFINumberString(New List(Of FoodInstrument)))
    End Sub

    <Fact>
    Public Sub RemainingBenefitsAfterATransfer()
        Dim current = FI(0, 1)
        current.FoodInstrumentDetails.AddRange({Detail(5, 4), Detail(6, 2), Detail(7, 3, True)})
        Dim moving = FI(0, 2)
        moving.FoodInstrumentDetails.AddRange({Detail(5, 1), Detail(7, 3, False)})
        ' Subtraction is by subcategory: 5 drops from 4 to 3 after the moved 1, and 6 stays at 2;
        ' the moving line for 7 differs in its or-option flag and takes nothing away, so 7 stays
        ' at 3.
        Dim rest = FoodInstrument.GetRemainingBenefits(current, moving).FoodInstrumentDetails
        Assert.Equal({3D, 2D, 3D}, rest.Select(Function(d) d.Quantity).ToArray())
        ' The remaining lines keep the current FI's order.
        Assert.Equal({5, 6, 7}, rest.Select(Function(d) d.FoodSubcategoryID).ToArray())
    End Sub

    <Fact>
    Public Sub ReasonsThatPreventAVoid()
        Dim past = Date.Today.AddDays(-3)
        ' 91 is redeemed and its last use date has passed, 92 is issued and still open, and 93 is
        ' voided.
        Dim fis = New List(Of FoodInstrument) From {
            FI(91, 1, ldtu:=past, status:=Lookup.FICreationStatusEnum.Redeemed),
            FI(92, 2, ldtu:=Date.Today.AddDays(10), status:=Lookup.FICreationStatusEnum.Issued),
            FI(93, 3, ldtu:=Date.Today.AddDays(10), status:=Lookup.FICreationStatusEnum.Voided)}
        ' The second list names the FIs that have CAP orders, here 92.
        Dim reasons = FoodInstrument.GetReasonsWhichPreventsVoidFoodInstruments(fis, New List(Of Integer) From {92})
        ' The reasons are joined with commas, with "or" before the last one.
        Assert.Equal("redeemed, voided, expired or CAP Order has been placed", FoodInstrument.AppendReasons(reasons))
        ' 92 is open but has a CAP order; nothing else may be voided.
        Assert.Empty(FoodInstrument.FindFoodInstrumentsCanBeVoided(fis, New List(Of Integer) From {92}))
        ' With no CAP list, 92 alone can be voided.
        Assert.Equal({92}, FoodInstrument.FindFoodInstrumentsCanBeVoided(fis, Nothing).Select(Function(f) f.ID).ToArray())
    End Sub

    <Theory>
    <InlineData(-1, True)>
    <InlineData(0, False)>
    Public Sub AnFIExpiresTheDayAfterItsLastUseDate(daysFromToday As Integer, expired As Boolean)
        ' A last use date of yesterday means expired, but today's does not, so an FI stays usable
        ' through its whole last day.
        Assert.Equal(expired, FI(0, 1, ldtu:=Date.Today.AddDays(daysFromToday)).IsExpired())
        ' An FI with no last use date is not expired.
        Assert.False(FI(0, 1).IsExpired())
    End Sub

    <Fact>
    Public Sub AnFIIssuedDuringTheClinicsLastEBTDayIsEBT()
        ' The EBT window ends on 5/31 with no time given.
        Dim clinic As New Clinic With {.IsEBTEnabled = True, .EBTStartDate = #1/1/2024#, .EBTEndDate = #5/31/2024#}
        Dim issued = FI(0, 1)
        issued.Clinic = clinic
        ' 2:30 PM on the end date still counts as EBT, so the end date covers its whole day.
        issued.IssuedDate = #5/31/2024 2:30:00 PM#
        Assert.Equal(FoodInstrumentIssuedFormat.EBT, issued.IssuedFormat)
        issued.IssuedDate = #6/1/2024 8:00:00 AM#
        ' The next morning falls outside the window, so the FI is paper.
        Assert.Equal(FoodInstrumentIssuedFormat.Paper, issued.IssuedFormat)
    End Sub

    <Fact>
    Public Sub ReasonsJoinWithCommasAndOr()
        Assert.Equal("", FoodInstrument.AppendReasons(New List(Of String)))
        ' With only two reasons there is no comma, just "or".
        Assert.Equal("a or b", FoodInstrument.AppendReasons(New List(Of String) From {"a", "b"}))
    End Sub

    <Fact>
    Public Sub FIsAreOrderedLatestFirstForIssuance()
        ' a and d share the last use date 1/31; c has no dates at all.
        Dim a = FI(1, 10, #1/1/2024#, #1/31/2024#)
        Dim b = FI(2, 11, #2/1/2024#, #2/29/2024#)
        Dim c = FI(3, 12, Nothing, Nothing)
        Dim d = FI(4, 13, #1/15/2024#, #1/31/2024#)
        Dim ordered = FoodInstrument.GetOrderedFoodInstrumentsForIssuance({a, b, c, d})
        ' c, which has no dates, comes first, then b with the latest last use date; for the same
        ' last use date, d (first use 1/15) comes before a (1/1). Both methods give the same
        ' order.
        Assert.Equal({3, 2, 4, 1}, ordered.Select(Function(f) f.ID).ToArray())
        Assert.Equal({3, 2, 4, 1}, FoodInstrument.GetOrderedFoodInstrumentIDsForIssuance({a, b, c, d}).ToArray())
    End Sub

    <Fact>
    Public Sub FIsFollowTheGivenIDOrder()
        Dim a = FI(1, 10, #1/1/2024#, #1/31/2024#)
        Dim b = FI(2, 11, #2/1/2024#, #2/29/2024#)
        Dim c = FI(3, 12, #3/1/2024#, #3/31/2024#)
        Dim ids = New List(Of Integer) From {1, 3}
        ' Only the listed IDs are returned, in the list's order, so b is left out.
        Assert.Equal({1, 3}, FoodInstrument.GetOrderedFoodInstrumentsForIssuance({a, b, c}, ids).Select(Function(f) f.ID).ToArray())
        Assert.Equal({1, 3}, FoodInstrument.GetOrderedFoodInstrumentIDsForIssuance({a, b, c}, ids).ToArray())
    End Sub

    <Fact>
    Public Sub TheFIValidTodayIsFound()
        ' old ended eleven days ago; now runs from ten days ago through today.
        Dim old = FI(1, 1, Date.Today.AddDays(-40), Date.Today.AddDays(-11))
        Dim now = FI(2, 2, Date.Today.AddDays(-10), Date.Today)
        Assert.Same(now, FoodInstrument.GetCurrentMonthFoodInstrument(New List(Of FoodInstrument) From {old, now}))
        ' When no FI covers today, Nothing is returned.
        Assert.Null(FoodInstrument.GetCurrentMonthFoodInstrument(New List(Of FoodInstrument) From {old}))
    End Sub

    <Fact>
    Public Sub FIsAreAggregatedByLastDateToUse()
        Dim a = FI(0, 1, #1/1/2024#, #1/31/2024#)
        a.FoodInstrumentDetails.AddRange({Detail(5, 2), Detail(6, 1)})
        Dim b = FI(0, 2, #1/15/2024#, #1/31/2024#)
        b.FoodInstrumentDetails.Add(Detail(5, 3, True, 2))
        Dim c = FI(0, 3, #2/1/2024#, #2/29/2024#)
        c.FoodInstrumentDetails.Add(Detail(6, 4))
        ' a and b share a last use date and are merged; c stands alone. The input order c, a, b
        ' does not decide the result order.
        Dim result = FoodInstrument.GetAggregatedFoodInstrumentsByLDTU(New List(Of FoodInstrument) From {c, a, b})
        Assert.Equal(2, result.Count)
        ' The merged FI takes the earliest first use date (1/1) and keeps the latest (1/15) as
        ' MaxFirstUseDate.
        Assert.Equal(#1/1/2024#, result(0).FirstUseDate.Value)
        Assert.Equal(#1/15/2024#, result(0).MaxFirstUseDate.Value)
        ' Subcategory 5 sums 2 from a and 3 from b to 5, even though b's line has an or-option and
        ' funding 2; subcategory 6 stays at 1.
        Assert.Equal({5D, 1D}, result(0).FoodInstrumentDetails.Select(Function(d) d.Quantity).ToArray())
        Assert.Equal({4D}, result(1).FoodInstrumentDetails.Select(Function(d) d.Quantity).ToArray())
    End Sub

    <Fact>
    Public Sub BenefitLinesMergeBySubcategoryOptionAndFunding()
        Dim milk As New FoodSubcategory With {.ID = 501}
        Dim eggs As New FoodSubcategory With {.ID = 502}
        Dim lines = New List(Of FoodIssuanceAggregation) From {
            New FoodIssuanceAggregation(milk, 2), New FoodIssuanceAggregation(milk, 3),
            New FoodIssuanceAggregation(milk, 1, True), New FoodIssuanceAggregation(eggs, 1, False, 7),
            New FoodIssuanceAggregation(eggs, 1), New FoodIssuanceAggregation(eggs, -1)}
        ' Lines merge only when subcategory, or-option and funding all match: milk 2 and 3 make 5,
        ' milk with the or-option stays a separate 1, eggs with funding 7 stay at 1, and eggs 1
        ' and −1 net to 0 and are dropped.
        Dim merged = FoodIssuanceAggregation.AggregateBenefits(lines)
        ' A null funding value concatenates as empty, which is why the strings have double spaces.
        Assert.Equal({"501 False  5", "501 True  1", "502 False 7 1"},
                     merged.Select(Function(m) m.FoodSubCategory.ID & " " & m.IsOrOptionSelected & " " & m.AlternateFundingSourceID & " " & m.Quantity).ToArray())

        Dim details = New List(Of FoodInstrumentDetail) From {
            New FoodInstrumentDetail With {.FoodSubcategory = milk, .Quantity = 2, .IsOrOptionSelected = False},
            New FoodInstrumentDetail With {.FoodSubcategory = milk, .Quantity = 1.5D, .IsOrOptionSelected = False},
            New FoodInstrumentDetail With {.FoodSubcategory = eggs, .Quantity = 1, .IsOrOptionSelected = False, .AlternateFundingSourceID = 7}}
        ' The detail version sums decimal quantities, 2 plus 1.5 giving 3.5, and the eggs line
        ' keeps its funding of 7.
        Dim mergedDetails = FoodInstrumentDetail.AggregateBenefits(details)
        Assert.Equal({3.5D, 1D}, mergedDetails.Select(Function(d) d.Quantity).ToArray())
        Assert.Equal(7, mergedDetails(1).AlternateFundingSourceID)
    End Sub

    <Fact>
    Public Sub FILinesComeInSubcategoryDisplayOrder()
        Dim first As New FoodSubcategory With {.ID = 511, .DisplayOrder = 1}
        Dim second As New FoodSubcategory With {.ID = 512, .DisplayOrder = 2}
        Dim f = FI(0, 1)
        ' The second subcategory is added first, with the or-option set and funding 3, to show
        ' that sorting carries these values along.
        f.FoodInstrumentDetails.Add(New FoodInstrumentDetail With {.FoodSubcategory = second, .Quantity = 4, .IsOrOptionSelected = True, .AlternateFundingSourceID = 3})
        f.FoodInstrumentDetails.Add(New FoodInstrumentDetail With {.FoodSubcategory = first, .Quantity = 2, .IsOrOptionSelected = False})
        Dim lines = FoodIssuanceAggregation.CreateFoodIssuanceAggregations(f)
        ' The lines are sorted by DisplayOrder, not by the order they were added.
        Assert.Equal({511, 512}, lines.Select(Function(l) l.FoodSubCategory.ID).ToArray())
        Assert.True(lines(1).IsOrOptionSelected)
        Assert.Equal(3, lines(1).AlternateFundingSourceID)
    End Sub

    <Fact>
    Public Sub PrintListFollowsDisplayOrder()
        Dim p As New PrepareFoodInstument(#3/1/2024#, #3/31/2024#, #2/28/2024#, "P", "F", "L")
        Dim late As New FoodSubcategory With {.ID = 521, .DisplayOrder = 9}
        Dim early As New FoodSubcategory With {.ID = 522, .DisplayOrder = 3}
        ' late is given before early, but the print list is sorted by DisplayOrder, so 3 comes
        ' before 9.
        p.CreateFoodIssuanceAggregationList(New List(Of FoodIssuanceAggregation) From {New FoodIssuanceAggregation(late, 1), New FoodIssuanceAggregation(early, 2)})
        Assert.Equal(2, p.FoodIssuanceAggregationList.Count)
        Assert.Equal(522, p.FoodIssuanceAggregationList(0).FoodIssuanceAggregation.FoodSubCategory.ID)
    End Sub

    <Fact>
    Public Sub ANewFIIsBuiltFromBenefitLines()
        Dim s As New FoodSubcategory With {.ID = 531}
        Dim lines = New List(Of FoodIssuanceAggregation) From {New FoodIssuanceAggregation(s, 3, True, 4)}
        ' The FI gets one detail per benefit line, carrying over the subcategory, quantity,
        ' funding and or-option.
        Dim f = FoodInstrument.CreateFoodInstrument(#4/1/2024#, #4/30/2024#, 77, 8, 2, "Print", "First", "Last", lines)
        Assert.Equal(#4/30/2024#, f.LastUseDate.Value)
        Assert.Equal(77, f.FamilyID)
        Assert.Equal(2, f.ctFICreationStatusID)
        Dim d = Assert.Single(f.FoodInstrumentDetails)
        Assert.Equal(531, d.FoodSubcategoryID)
        Assert.Equal(3D, d.Quantity)
        Assert.Equal(4, d.AlternateFundingSourceID)
        Assert.True(d.IsOrOptionSelected)

        ' The overload that takes prescription details keeps their decimal quantity, here 1.5.
        Dim fromRx = FoodInstrument.CreateFoodInstrument(#4/1/2024#, #4/30/2024#, 77, 8, 2, "P", "F", "L", New List(Of FoodPrescriptionDetail) From {New FoodPrescriptionDetail With {.FoodSubcategoryID = 532, .Quantity = 1.5D}})
        Assert.Equal(1.5D, Assert.Single(fromRx.FoodInstrumentDetails).Quantity)
    End Sub

    <Fact>
    Public Sub TheParticipationMonthComesFromTheFirstLink()
        Dim f = FI(0, 1)
        f.DelayedSignatureFoodInstrumentParticipations = New List(Of DelayedSignatureFoodInstrumentParticipation) From {
            New DelayedSignatureFoodInstrumentParticipation With {.DelayedSignatureParticipation = New DelayedSignatureParticipation With {.ParticipationMonthID = 4455}}}
        ' The participation month is copied from the participation of the first link.
        f.DetermineParticipationMonthID()
        Assert.Equal(4455, f.ParticipationMonthID)
    End Sub

    Private Shared Function Pair(code As String, Optional reason As Integer? = 1) As EBTRequestResponsePair(Of EBTAdjustBenefitsRequest)
        ' A request with the given benefit reason, paired with a response carrying the given
        ' result code.
        Return New EBTRequestResponsePair(Of EBTAdjustBenefitsRequest)(New EBTAdjustBenefitsRequest With {.BenefitReasonID = reason}, New EBTResponseMessage("AdjustBenefits", code))
    End Function

    <Fact>
    Public Sub IssuanceResultsCombineAndJudgeTheEBTOutcome()
        ' total starts empty and takes in the other results.
        Dim total As New FoodIssuanceReturnObject
        Dim first As New FoodIssuanceReturnObject With {.EBTErrorCode = "1111", .FormulaInsufficient = True}
        first.FoodInstrumentIDList.Add(1)
        first.EBTResponses.Add(Pair("0000"))
        Dim second As New FoodIssuanceReturnObject With {.EBTErrorCode = "2002"}
        second.FoodInstrumentIDList.Add(2)
        second.EBTResponses.Add(Pair("9999"))
        second.EBTResponses.Add(Pair("2002"))
        ' Combine appends FI IDs, keeps FormulaInsufficient once it is true, and takes the later
        ' error code.
        total.Combine(first)
        total.Combine(second)
        ' Combining with Nothing changes nothing.
        total.Combine(Nothing)
        Assert.Equal({1, 2}, total.FoodInstrumentIDList.ToArray())
        Assert.True(total.FormulaInsufficient)
        Assert.Equal("2002", total.EBTErrorCode)
        ' 2002 is unrecoverable: it comes first, the batch is not a success, and one issuance was voided.
        Assert.Equal("2002", total.GetEBTErrorCode())
        Assert.True(total.IsUnrecoverableFailure())
        Assert.False(total.IsSuccessfullyCommunicated())
        Assert.Equal(1, total.GetAutomaticallyVoidedFoodInstrumentCount())
        ' first, whose only response is 0000, counts as successfully communicated.
        Assert.True(first.IsSuccessfullyCommunicated())
        ' A result with no responses reports "0000".
        Assert.Equal("0000", New FoodIssuanceReturnObject().GetEBTErrorCode())
        ' Across several results, the 9999 from the second result is returned and first's 0000 is
        ' passed over.
        Assert.Equal("9999", FoodIssuanceReturnObject.GetEBTErrorCode(New List(Of FoodIssuanceReturnObject) From {first, New FoodIssuanceReturnObject With {.EBTResponses = New List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest)) From {Pair("9999")}}}))
    End Sub

    <Fact>
    Public Sub IssuedFIsAreGroupedPerFosterChildAndFamily()
        Dim mom As New Woman With {.ID = 9101}
        Dim foster As New Child With {.ID = 9102, .IsFosterChild = True}
        Dim kid As New Child With {.ID = 9103}
        Dim f1 = FI(801, 1), f2 = FI(802, 2), f3 = FI(803, 3)
        ' f1 is linked to the mother and the non-foster child; f2 and f3 are linked to the foster
        ' child, and f3 also to 9999, an individual who is not in the list.
        Dim links = New List(Of DelayedSignatureFoodInstrumentParticipation) From {
            Link(9101, f1), Link(9103, f1), Link(9102, f2), Link(9102, f3), Link(9999, f3)}
        Dim groups = FoodIssuance.CreateFoodInstrumentsForEachFamilyAggregation(New List(Of Individual) From {mom, foster, kid}, links)
        Assert.Equal(2, groups.Count)
        ' The foster child gets a group of its own holding f2 and f3.
        Assert.Same(foster, groups(0).Item1)
        Assert.Equal({802, 803}, groups(0).Item2.Select(Function(f) f.ID).ToArray())
        ' The family group has no individual (Nothing) and holds f1 only once, although f1 is
        ' linked twice.
        Assert.Null(groups(1).Item1)
        Assert.Equal({801}, groups(1).Item2.Select(Function(f) f.ID).ToArray())
    End Sub

    Private Shared Function Link(individualID As Integer, f As FoodInstrument) As DelayedSignatureFoodInstrumentParticipation
        Return New DelayedSignatureFoodInstrumentParticipation With {.DelayedSignatureParticipation = New DelayedSignatureParticipation With {.IndividualID = individualID}, .FoodInstrument = f}
    End Function

    <Fact>
    Public Sub DelayedParticipationsBecomeTransportObjects()
        Dim links = New List(Of DelayedSignatureFoodInstrumentParticipation) From {New DelayedSignatureFoodInstrumentParticipation With {.FoodInstrumentID = 5}}
        Dim p As New DelayedSignatureParticipation With {.ID = 31, .ParticipationToFoodInstruments = links}
        ' One transport object per participation, carrying the participation's ID.
        Dim t = Assert.Single(FinalParticipationTransportObject.ConvertToTransportObjects(New List(Of DelayedSignatureParticipation) From {p}))
        Assert.Equal(31, t.ParticipationID)
        ' The transport object shares the same link list instance rather than a copy.
        Assert.Same(links, t.FIParticipations)
    End Sub

    <Theory>
    <InlineData(1, "Signature Pending")>
    <InlineData(2, "Issued")>
    <InlineData(5, "Not Eligible")>
    <InlineData(0, "Unknown")>
    Public Sub FutureIssuanceStatusText(status As Integer, text As String)
        ' Status 0 reads "Unknown".
        Assert.Equal(text, New IndividualFutureIssuanceStatus With {.StatusID = CType(status, FutureIssuanceStatusEnum)}.StatusDescription)
    End Sub

    <Fact>
    Public Sub PeopleAreOrderedYoungestFirst()
        Dim older As New Woman With {.ID = 1, .DateOfBirth = #1/1/1990#}
        Dim baby As New Child With {.ID = 2, .DateOfBirth = #1/1/2024#}
        Dim kid As New Child With {.ID = 3, .DateOfBirth = #1/1/2021#}
        Dim people = New List(Of Individual) From {older, baby, kid}
        ' The comparer puts the youngest first: the 2024 baby, then the 2021 child, then the 1990
        ' adult.
        people.Sort(New IndividualComparerForFoodIssuance)
        Assert.Equal({2, 3, 1}, people.Select(Function(p) p.ID).ToArray())
    End Sub

    <Fact>
    Public Sub NTEArithmetic()
        ' 1.2345 × 2 = 2.469, which rounds to 2.47.
        Assert.Equal(2.47D, New NTEPrices With {.OverrideNTE = 1.2345D}.DetermineUPCsPerUnitNTE(2))
        Dim prices = New List(Of NTEPrices) From {
            New NTEPrices With {.FoodSubcategoryID = 40, .PricingTierID = 1, .OverrideNTE = 3.1D},
            New NTEPrices With {.FoodSubcategoryID = 40, .PricingTierID = 2, .OverrideNTE = 4.2D}}
        ' Prices are matched on both subcategory and pricing tier: tier 2 gives 4.2.
        Assert.Equal(4.2D, NTEPrices.GetNteFromList(prices, New UPC With {.FoodSubcategoryID = 40, .FoodSubcategoryPricingTierID = 2}))
        ' A UPC with no pricing tier matches no price and gets 0.
        Assert.Equal(0D, NTEPrices.GetNteFromList(prices, New UPC With {.FoodSubcategoryID = 40}))
        ' (2.5 − 2) / 2 gives a difference of 25 percent.
        Assert.Equal(25D, New NTEResult With {.CurrentNte = 2D, .NtePrice = New NTEPrices With {.OverrideNTE = 2.5D}}.PercentageDifference)
        ' A current NTE of 0 gives 0 instead of dividing by zero.
        Assert.Equal(0D, New NTEResult With {.CurrentNte = 0D, .NtePrice = New NTEPrices With {.OverrideNTE = 1.5D}}.PercentageDifference)
    End Sub

End Class
