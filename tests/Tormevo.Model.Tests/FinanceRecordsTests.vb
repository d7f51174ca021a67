Imports [Op] = Tormevo.Model.Lookup.AlgorithmOperator.Operator
Imports Tormevo.Model.Lookup

''' <summary>
''' Finance jobs that keep or read their records through the data-service stand-in: saved
''' formulas run as budget, caseload and rebate algorithms, and the finance records (bank transfers,
''' ACH requests, funds, external factors, chart-of-account levels, grants, forecast models, month-end
''' and fund year-end closes, 798 records). IDs and names of these tests start at 91.
''' </summary>
Public Class FinanceRecordsTests

    ''' <summary>
    ''' Num, Sign and Placeholder each build a stack item with a single field set: an operand, an
    ''' operator or a placeholder ID. The tests list these items in written order, matching the
    ''' display text.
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

    ''' <summary>Saves a formula through Algorithm.Save and gives its new ID.</summary>
    Private Shared Function SavedFormula(domain As AlgorithmDomain.Domain, display As String, ParamArray items() As AlgorithmStack) As Integer
        ' The name gets the "AreaI " prefix. The display text is kept unchanged, and GetByID later
        ' returns it.
        Dim a As New Algorithm With {.ctAlgorithmDomainID = domain, .Name = "AreaI " & display, .AlgorithmDisplay = display, .AlgorithmStack = items.ToList()}
        a.Save()
        Return a.ID
    End Function

    Private Shared Function SavedFiscalYear(start As Date) As FiscalYear
        ' Each test passes its own start year (2090, 2091, 2092). The algorithms then take the
        ' saved fiscal year's ID.
        Return FiscalYear.SaveOrUpdateFiscalYear(New FiscalYear With {.StartDate = start, .YearTypeID = YearTypeEnum.Federal, .Description = "AreaI FY"})
    End Function

    <Fact>
    Public Sub AFormulaIsSavedFoundAgainAndTheNCEntryIsNamedWithoutTheDatabase()
        ' Integer.MinValue is answered with the NC name. The value -91, which names no saved
        ' formula, gives "N/A".
        Dim id = SavedFormula(AlgorithmDomain.Domain.Budget, "1 + 2", Num(1), Sign(Op.Plus), Num(2))
        Assert.True(id > 0)
        Assert.Equal("1 + 2", Algorithm.GetByID(id).AlgorithmDisplay)
        Assert.Equal("NC Caseload Formula", Algorithm.GetFormula(Integer.MinValue))
        Assert.Equal("N/A", Algorithm.GetFormula(-91))
    End Sub

    <Fact>
    Public Sub ABudgetFormulaRunsForAnAgencyAndYear()
        ' 1000 * 5 % + [current target caseload], the caseload coming from the service (none kept: 0)
        Dim id = SavedFormula(AlgorithmDomain.Domain.Budget, "1000 * 5 % + [13]", Num(1000), Sign(Op.Multiply), Num(5), Sign(Op.Percentage), Sign(Op.Plus), Placeholder(AlgorithmPlaceholder.Budget.AgencyCurrentTargetCaseload))
        Dim fy = SavedFiscalYear(#10/1/2090#)
        ' Traced: 1000 * 5 = 5000, and the % sign turns that into 5 % of 1000, which is 50. Adding
        ' the caseload of 0 leaves 50.
        Assert.Equal(50D, New BudgetAlgorithm(id).Execute(fy.ID, 9101))
    End Sub

    <Fact>
    Public Sub AnAgencyPlaceholderInACaseloadFormulaNeedsAnAgency()
        ' [agency caseload assignment] + 5: without an agency the placeholder is unknown and the sum is 0
        Dim id = SavedFormula(AlgorithmDomain.Domain.Caseload, "[20] + 5", Placeholder(AlgorithmPlaceholder.Caseload.AgencyCurrentYearCaseloadAssignment), Sign(Op.Plus), Num(5))
        Dim fy = SavedFiscalYear(#10/1/2091#)
        ' The counts keep agency-level and clinic-level placeholders apart: here one agency
        ' placeholder and no clinic placeholder.
        Dim formula As New CaseloadAlgorithm(id)
        Assert.Equal(1, formula.CountOfAgencyPlaceholders)
        Assert.Equal(0, formula.CountOfClinicPlaceholders)
        ' With agency 9102 the placeholder is known, but nothing is kept for it. It counts as 0,
        ' so 0 + 5 gives 5.
        Assert.Equal(5D, formula.Execute(fy.ID, 9102, Nothing))
        Assert.Equal(0D, New CaseloadAlgorithm(id).Execute(fy.ID, Nothing, Nothing))
    End Sub

    <Fact>
    Public Sub TheNCCaseloadRuleGivesZeroWhenTheCurrentYearIsUnknown()
        Dim fy = SavedFiscalYear(#10/1/2092#)
        ' Integer.MinValue builds the NC rule without any saved formula. The rule has its fixed
        ' name and a single agency placeholder.
        Dim nc As New CaseloadAlgorithm(Integer.MinValue)
        Assert.Equal("NC Caseload Formula", nc.Name)
        Assert.Equal(1, nc.CountOfAgencyPlaceholders)
        Assert.Equal(0, nc.CountOfClinicPlaceholders)
        ' no participation is kept for agency 9103, so the current year is 0
        Assert.Equal(0D, nc.Execute(fy.ID, 9103, Nothing))
    End Sub

    <Fact>
    Public Sub ARebateFormulaGivesOneRoundedAmountPerFoodInstrument()
        ' [contract rebate] * 2 + [wholesale]
        Dim id = SavedFormula(AlgorithmDomain.Domain.Rebate, "[53] * 2 + [54]", Placeholder(AlgorithmPlaceholder.Rebate.ContractRebateAmount), Sign(Op.Multiply), Num(2), Sign(Op.Plus), Placeholder(AlgorithmPlaceholder.Rebate.ContractWholesaleAmount))
        ' 1.25 * 2 + 0.25 = 2.75 -> 3 for each instrument; without a wholesale amount the sum is unknown: 0
        Assert.Equal(New Integer?() {3, 3}, New RebateAlgorithm(id).Execute(New List(Of Integer) From {9104, 9105}, 91, 1.25D, 0.25D).ToArray())
        ' The results are Integer?, yet an unknown sum still comes back as 0, not Nothing.
        Assert.Equal(New Integer?() {0}, New RebateAlgorithm(id).Execute(New List(Of Integer) From {9104}, 91, 1.25D, Nothing).ToArray())
    End Sub

    <Fact>
    Public Sub BankTransfersAreSavedAndFoundByDates()
        ' The transfer is saved through a list, and the January range includes the 9th. The check
        ' matches on comment and amount because other transfers may also be kept.
        Dim transfer As New BankTransfer With {.BankTransferDate = #1/9/2091#, .RequestedAmount = 9106D, .Comments = "AreaI transfer"}
        BankTransfer.SaveBankTransfer(New List(Of BankTransfer) From {transfer})
        Dim found = BankTransfer.GetAllBankTransfersBasedOnDates(#1/1/2091#, #1/31/2091#)
        Assert.Contains(found, Function(t) t.Comments = "AreaI transfer" AndAlso t.RequestedAmount = 9106D)
    End Sub

    <Fact>
    Public Sub WithoutAnEstimateTheRebatePaymentDayIsThe15th()
        ' the service gives 0 (no estimate)
        Assert.Equal(15, BankTransfer.CalculateEstimatedRebateInvoicePaymentDayOfMonth())
    End Sub

    <Fact>
    Public Sub AnACHPaymentRequestGetsAnIDAndIsListed()
        ' a complete corporate request, as the ACH batch file (which takes every request) expects
        Dim payee As New VendorParent With {.Name = "AreaI payee"}
        ' The payee is kept first so that its ID exists. PayorVendorID then takes that ID as a
        ' string.
        Global.DataServices.InMemoryDataService.Keep(payee)
        Dim request As New EBTACHPaymentRequest With {.PaymentTraceNumber = 9107, .PayorVendorID = CStr(payee.ID), .VendorFlag = "N", .PaymentAmount = 91.07D,
            .PaymentEffectiveDate = #1/9/2091#, .BankName = "AreaI Bank", .RoutingNumber = "091000019", .AccountNumber = "9107", .BankingAccountTypeID = 11}
        ' Save both returns the new ID and writes it into request.ID.
        Dim id = request.Save()
        Assert.True(id > 0)
        Assert.Equal(id, request.ID)
        Assert.Contains(EBTACHPaymentRequest.GetAllEBTACHPaymentsRequest(), Function(r) r.PaymentTraceNumber = 9107)
    End Sub

    <Fact>
    Public Sub AnExternalFactorAndItsCorrelationAreSavedAndFound()
        Dim factor As New ExternalFactor With {.Name = "AreaI unemployment"}
        ' The correlation points at the factor through factor.ID, so the factor must be saved
        ' first. LagTimeInMonths comes back as a Byte, hence CByte(3).
        Assert.True(factor.Save() > 0)
        Assert.Equal("AreaI unemployment", ExternalFactor.GetByID(factor.ID).Name)
        Dim correlation As New ExternalFactorCorrelation With {.ExternalFactorID = factor.ID, .XCoefficient = 0.5, .LagTimeInMonths = 3}
        Assert.True(correlation.Save() > 0)
        Assert.Equal(CByte(3), ExternalFactorCorrelation.GetByID(correlation.ID).LagTimeInMonths)
    End Sub

    <Fact>
    Public Sub AFundIsSavedAndFoundByID()
        ' SaveorUpdateFund returns the saved fund carrying its new ID, which GetFundByID then
        ' reads.
        Dim saved = Fund.SaveorUpdateFund(New Fund With {.Name = "AreaI fund", .IsBasedOnFiscalYear = True})
        Assert.True(saved.ID > 0)
        Assert.Equal("AreaI fund", Fund.GetFundByID(saved.ID).Name)
        Assert.Contains(Fund.GetAllFunds(), Function(f) f.Name = "AreaI fund")
    End Sub

    <Fact>
    Public Sub CopyingAnAgencyBudgetCopiesItsDetailsButNotTheirIDs()
        Dim source As New FundBudgetAgency With {.StateAgencyID = 91, .LocalAgencyID = 9108, .FundAllocatedAmount = 500D,
            .Details = New List(Of FundBudgetAgencyDetail) From {New FundBudgetAgencyDetail With {.ID = 7, .ctExpenseRevenueCategoryID = 2, .BudgetAmount = 120D}}}
        ' Copy builds new detail objects with ID 0. It keeps the local agency, the allocated
        ' amount and the detail amounts, so the copied details are separate from the source's
        ' rows.
        Dim copy = source.Copy()
        Assert.Equal(CType(9108, Integer?), copy.LocalAgencyID)
        Assert.Equal(500D, copy.FundAllocatedAmount)
        Dim detail = Assert.Single(copy.Details)
        Assert.NotSame(source.Details(0), detail)
        Assert.Equal(0, detail.ID)
        Assert.Equal(120D, detail.BudgetAmount)
        ' an empty detail list is not copied
        Assert.Null(New FundBudgetAgency With {.Details = New List(Of FundBudgetAgencyDetail)}.Copy().Details)
    End Sub

    <Fact>
    Public Sub AFundYearEndCloseIsFoundByItsFund()
        Dim close As New FundYearEndClose With {.FundID = 9109, .StateAgencyID = 91, .FiscalYearID = 91}
        ' After Save, the lookup by fund 9109 must return exactly this one close, with its fiscal
        ' year.
        close.Save()
        Assert.Equal(91, Assert.Single(FundYearEndClose.GetFundYearsEndCloseByFundID(9109)).FiscalYearID)
    End Sub

    <Fact>
    Public Sub ASavedGrantGivesEachChildItsID()
        Dim grant As New Grant With {.GrantTypeID = 1}
        Dim allocations = {New GrantAllocation With {.ID = 9120}, New GrantAllocation}
        Dim documents = {New GrantAwardDocument With {.ID = 9121, .EffectiveDate = #10/1/2024#}, New GrantAwardDocument With {.EffectiveDate = #1/1/2025#}}
        ' Each list mixes a row that already has an ID with one that has none.
        For Each a In allocations : grant.AddGrantAllocation(a) : Next
        For Each d In documents : grant.AddGrantAwardDocument(d) : Next ' the newest document comes first
        grant.AddLetterOfCredit(New LetterOfCredit)
        grant.AddLetterOfCredit(New LetterOfCredit)
        ' After AddorUpdate, rows with an ID keep it, and rows without one get a larger new ID.
        ' The new document gets the grant's ID. The two letters of credit get rising IDs in the
        ' order added, and no allocation change is left pending.
        Assert.True(grant.AddorUpdate())
        Assert.False(grant.HasGrantAllocationChanges)
        Assert.Equal({9120, 9121}, {allocations(0).ID, documents(0).ID})
        Assert.True(allocations(1).ID > 9120 AndAlso documents(1).ID > 9121)
        Assert.Equal(grant.ID, documents(1).GrantID)
        Assert.True(grant.LetterOfCredits(1).ID > grant.LetterOfCredits(0).ID)
    End Sub

    <Fact>
    Public Sub ChartOfAccountLevelsAreSavedAndServedFromTheCache()
        Dim level As New Level1 With {.Name = "AreaI level", .Code = "I91", .IsEnabled = True}
        ' Save gives the level its ID. GetEnabledLevel1 lists only levels with IsEnabled set, so
        ' "I92" is absent.
        level.Save()
        Assert.True(level.ID > 0)
        Dim disabled As New Level1 With {.Name = "AreaI off", .Code = "I92", .IsEnabled = False}
        disabled.Save()
        Assert.Equal("I91", Level1.GetLevelbyID(level.ID).Code)
        Assert.Contains(Level1.GetEnabledLevel1(), Function(l) l.Code = "I91")
        Assert.DoesNotContain(Level1.GetEnabledLevel1(), Function(l) l.Code = "I92")
    End Sub

    <Fact>
    Public Sub AForecastModelIsSavedAndFoundAgain()
        Dim model As New ForecastModel With {.StateAgencyID = 9110, .Name = "AreaI forecast"}
        Dim factors = {New ForecastModelForecastComponentExternalFactor With {.ID = 9115}, New ForecastModelForecastComponentExternalFactor}
        model.ForecastModelForecastComponentExternalFactors.AddRange(factors)
        ' Besides the IDs, the new factor row gets the model's ID. The model is found both by ID
        ' and as the single model of agency 9110.
        Assert.True(model.AddOrUpdate())
        Assert.True(model.ID > 0)
        Assert.Equal(9115, factors(0).ID) ' each factor row keeps or gets its ID
        Assert.True(factors(1).ID > 9115)
        Assert.Equal(model.ID, factors(1).ForecastModelID)
        Assert.Equal("AreaI forecast", ForecastModel.GetByID(model.ID).Name)
        Assert.Equal("AreaI forecast", Assert.Single(ForecastModel.GetAllForecastModels(9110)).Name)
    End Sub

    <Fact>
    Public Sub AForecastWithoutComponentsLeavesParticipationUnchanged()
        Dim model As New ForecastModel With {.StateAgencyID = 9111}
        ' With no components selected, AdjustmentToParticipation gives 1.
        Assert.Empty(model.SelectedForecastComponents)
        Assert.Equal(1D, model.AdjustmentToParticipation(1, 1))
    End Sub

    <Fact>
    Public Sub AMonthEndCloseIsSavedThenUpdatedAndReopenedMonthsAreNotClosed()
        Dim close As New MonthEndClose With {.StateAgencyID = 9112, .ParticipationCount = 91}
        ' an unsaved close cannot be updated
        Assert.False(close.Update())
        ' Save returns the new ID, after which the month counts as closed. Setting IsMonthReopen
        ' and updating makes IsMonthClosed False.
        Assert.True(close.Save() > 0)
        Assert.True(close.IsMonthClosed())
        close.IsMonthReopen = True
        Assert.True(close.Update())
        Assert.False(close.IsMonthClosed())
    End Sub

    <Fact>
    Public Sub AnFns798RecordTakesTheIDItIsSavedUnderAndItsFileAPath()
        Dim report As New FNS798Report With {.StateAgencyID = 91, .ParticipationMonthID = 9113, .Description = "AreaI 798"}
        ' The first Save, without a file, gives the record its ID. A second object with that ID,
        ' saved with bytes, keeps the ID. It names its file by that ID and writes the bytes under
        ' PathName.
        report.Save()
        Assert.True(report.ID > 0)
        Dim again As New FNS798Report With {.ID = report.ID, .Description = "AreaI 798 v2"}
        again.Save(New Byte() {9, 1, 3})
        Assert.Equal(report.ID, again.ID)
        Assert.Equal(CStr(report.ID), again.Filename)
        Assert.Equal({9, 1, 3}, IO.File.ReadAllBytes(IO.Path.Combine(again.PathName, again.Filename)).Select(Function(b) CInt(b)))
    End Sub

    <Fact>
    Public Sub The798ReportBelongsToTheFederalYearOfItsMonthAndNotToAFutureOne()
        ' Month 12 of 2019 falls in federal year 2020, since the federal year starts in October,
        ' while month 3 stays in 2019. A year two past TormevoDate.Year is refused with an
        ' ApplicationException.
        Assert.Equal(2020, New Report798(91, 12, 2019).ReportFiscalYear)
        Assert.Equal(2019, New Report798(91, 3, 2019).ReportFiscalYear)
        Dim ex = Assert.Throws(Of ApplicationException)(Function() New Report798(91, 1, TormevoDate.Year + 2))
        Assert.Contains("future fiscal year", ex.Message)
    End Sub

    <Fact>
    Public Sub AFundAllocationIsSavedAndIsTheLatestOfItsFundAndYear()
        Dim allocation As New FundAllocation With {.FundID = 9114, .FiscalYearID = 91, .Version = 1, .StateAllocation = 9114D}
        allocation.FundAllocationDetails.AddRange({New FundAllocationDetail With {.ID = 9116}, New FundAllocationDetail})
        allocation.FundAllocationDetailClinics.AddRange({New FundAllocationDetailClinic, New FundAllocationDetailClinic With {.ID = 9117}})
        ' AddOrUpdate gives the allocation and its detail rows their IDs. The clinic rows are
        ' checked only after SaveClinics: it keeps 9117, gives the other row a larger ID and sets
        ' the allocation's ID on it.
        allocation.AddOrUpdate()
        Assert.True(allocation.ID > 0)
        Assert.Equal(9116, allocation.FundAllocationDetails(0).ID) ' the details and clinic rows keep or get their IDs
        Assert.True(allocation.FundAllocationDetails(1).ID > 9116)
        allocation.SaveClinics()
        Assert.Equal(9117, allocation.FundAllocationDetailClinics(1).ID)
        Assert.True(allocation.FundAllocationDetailClinics(0).ID > 9117)
        Assert.Equal(allocation.ID, allocation.FundAllocationDetailClinics(0).FundAllocationID)
        ' GetLatestAllocation picks by fund and fiscal year. With only one version kept, it
        ' returns this allocation.
        Assert.Equal(9114D, FundAllocation.GetLatestAllocation(9114, 91).StateAllocation)
    End Sub

    <Theory>
    <InlineData(1200, 1000, 200)>
    Public Sub TheVarianceAgainstThePriorVersionIsTheChangeInAmount(amount As Integer, prior As Integer, variance As Integer)
        ' Traced: 1200 - 1000 = 200. With no prior amount the variance is Nothing rather than
        ' 1200.
        Dim row As New FundAllocationDetailSearchResult With {.AllocationAmount = amount, .PriorVersionAllocationAmount = prior}
        Assert.Equal(CType(variance, Decimal?), row.PriorVersionVariance)
        ' without a prior version there is no variance
        Assert.Null(New FundAllocationDetailSearchResult With {.AllocationAmount = amount}.PriorVersionVariance)
    End Sub

    <Fact>
    Public Sub TheRebateContractInEffectIsFoundBySupplierAndContract()
        ' The lookup date lies between the contract's start and end, so the contract in effect is
        ' found and its start date returned.
        Dim contract = RebateContract.SaveOrUpdateRebateContract(New RebateContract With {.FormulaSupplierID = 9115, .ContractId = "AreaI-C1", .ContractStartDate = #10/1/2090#, .ContractEndDate = #9/30/2093#})
        Assert.True(contract.ID > 0)
        Assert.Equal(#10/1/2090#, RebateContract.GetRebateContractThatWasEffective(9115, "AreaI-C1", #1/1/2091#).ContractStartDate)
        Assert.Equal("AreaI-C1", RebateContract.GetRebateContractbyId(contract.ID).ContractId)
    End Sub

    <Fact>
    Public Sub AFundConversionIsSavedAndFoundByYearAndStateAgency()
        ' SaveFundConversion returns the conversion with its ID. It is then found once by year and
        ' agency, and again by ID.
        Dim conversion = FundConversion.SaveFundConversion(New FundConversion With {.FiscalYearID = 9116, .StateAgencyID = 91, .FundConversionTypeID = 2})
        Assert.True(conversion.ID > 0)
        Assert.Equal(2, Assert.Single(FundConversion.GetFundConversionByFiscalYearAndStateAgency(9116, 91)).FundConversionTypeID)
        Assert.Equal(9116, FundConversion.GetFundConversionByID(conversion.ID).FiscalYearID)
    End Sub

End Class
