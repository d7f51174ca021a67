Imports System.Reflection
Imports DataServices

''' <summary>
''' Caseload assignments, state accounting (transactions, planned and
''' unallocated transactions, expense reports, year-end conversion and close, invoices), monthly
''' WIC-category totals, obligation percentages, Medicaid billing and sanctions, kept and read
''' through the data-service stand-in. IDs and names of these tests start at 92.
''' </summary>
Public Class AccountingTests

    ''' <summary>A participation month of these tests, kept and in the configured months.</summary>
    Private Shared Function ConfiguredMonth(id As Integer, year As Integer, month As Integer) As ParticipationMonth
        ' An existing configured month with the same ID is returned as it is, and the year and
        ' month of this call are then ignored. Tests can share a month such as 9220 this way
        ' without adding it twice.
        Dim months = Configuration.Current.ParticipationMonths
        Dim found = months.FirstOrDefault(Function(m) m.ID = id)
        If found IsNot Nothing Then Return found
        found = New ParticipationMonth With {.ID = id, .Year = year, .Month = month, .Description = "AreaI month"}
        ' The new month is kept in the in-memory data and also added to
        ' Configuration.Current.ParticipationMonths. Configuration.Current is reached statically,
        ' so the month stays in that list for later tests in the same run.
        InMemoryDataService.Keep(found)
        months.Add(found)
        Return found
    End Function

    <Fact>
    Public Sub ACaseloadAssignmentIsSavedAndAMissingOneReadsAsZero()
        ' Caseload assignments are keyed by state agency and fiscal year.
        CaseloadStateAgency.Save(New CaseloadStateAgency With {.StateAgencyID = 9201, .FiscalYearID = 92, .CaseloadAmount = 1200})
        Assert.Equal(1200, CaseloadStateAgency.GetCaseloadAssignmentValue(9201, 92))
        ' Fiscal year 93 has nothing saved for agency 9201, and the lookup must give 0 rather than
        ' Nothing or an exception.
        Assert.Equal(0, CaseloadStateAgency.GetCaseloadAssignmentValue(9201, 93))
        ' a trial allocation: caseload, state allocation and fund; none kept gives zeros
        CaseloadTrialStateAgency.Save(New CaseloadTrialStateAgency With {.StateAgencyID = 9202, .FiscalYearID = 92, .TrialAllocationName = "AreaI trial", .CaseloadAmount = 800, .StateAllocation = 5000D, .FundID = 9})
        ' The trial lookup returns caseload, a nullable allocation and a nullable fund ID. The
        ' expected values are cast to Decimal? and Integer? so the Tuple type arguments match and
        ' equality holds.
        Assert.Equal(Tuple.Create(800, CType(5000D, Decimal?), CType(9, Integer?)), CaseloadTrialStateAgency.GetCaseloadAssignmentValue(9202, 92, "AreaI trial"))
        ' Another trial name under the same agency and year finds nothing, and each slot of the
        ' tuple comes back as zero, not Nothing.
        Assert.Equal(Tuple.Create(0, CType(0D, Decimal?), CType(0, Integer?)), CaseloadTrialStateAgency.GetCaseloadAssignmentValue(9202, 92, "AreaI other"))
    End Sub

    <Fact>
    Public Sub TheFoodCostOfAMonthSumsOnlyThatMonthsEntries()
        ' May 2094 is registered so a date in that month maps to month ID 9203. June is registered
        ' so that its entry of 70 has a month of its own and can be shown to be left out.
        Dim may = ConfiguredMonth(9203, 2094, 5)
        ConfiguredMonth(9204, 2094, 6)
        Dim costs As New List(Of FoodInstrumentCostByMonth) From {
            New FoodInstrumentCostByMonth With {.ParticipationMonthID = 9203, .MonthlyFoodCost = 100D},
            New FoodInstrumentCostByMonth With {.ParticipationMonthID = 9203, .MonthlyFoodCost = 50D},
            New FoodInstrumentCostByMonth With {.ParticipationMonthID = 9204, .MonthlyFoodCost = 70D}}
        ' 17 May 2094 falls in month 9203, so only 100 + 50 = 150 is summed and June's 70 is
        ' excluded.
        Assert.Equal(150D, EBCICalculationResult.GetTotalFoodCostForMonth(costs, #5/17/2094#))
        ' A Nothing list of costs gives 0 instead of throwing.
        Assert.Equal(0D, EBCICalculationResult.GetTotalFoodCostForMonth(Nothing, #5/17/2094#))
    End Sub

    <Fact>
    Public Sub ALocalAgencysExpenditureDetailsAreKeptUnderItsNegatedID()
        ' The transaction is stored with the local agency's ID negated, -9205.
        Dim local As New StateAccountingTransaction With {.StateAgencyID = -9205, .TransactionAmount = 92.05D, .AccountingString = "AreaI-9205"}
        ' SaveTransaction returns the new ID, which the lookup by ID then uses.
        Dim id = local.SaveTransaction()
        Assert.True(id > 0)
        Assert.Equal("AreaI-9205", StateAccountingTransaction.GetStateAccountingTransactionByID(id).AccountingString)
        ' The local-agency query finds the transaction whether it is given 9205 or -9205, so
        ' callers may pass either sign.
        Assert.Contains(StateAccountingTransaction.GetLocalAgencyExpenditureDetailsByLevelinfoes(9205, 1, #10/1/2093#, #9/30/2094#), Function(t) t.ID = id)
        Assert.Contains(StateAccountingTransaction.GetLocalAgencyExpenditureDetailsByLevelinfoes(-9205, 1, #10/1/2093#, #9/30/2094#), Function(t) t.ID = id)
        ' The plain expenditure query with the positive ID 9205 must not return a row stored under
        ' -9205.
        Assert.DoesNotContain(StateAccountingTransaction.GetExpenditureDetailsByLevelinfoes(9205, 1, #10/1/2093#, #9/30/2094#), Function(t) t.ID = id)
    End Sub

    <Fact>
    Public Sub APlannedTransactionIsSavedFoundAndDeleted()
        Dim planned As New StateAccountingPreTransaction With {.Name = "AreaI encumbrance", .Amount = 92.06D, .StartDate = #1/6/2094#}
        ' no category loaded: the name is empty
        Assert.Equal(String.Empty, planned.AccountingPreTransactionCategoryName)
        ' Save returns the new ID, which is used to find the planned transaction before it is
        ' deleted.
        Dim id = planned.Save()
        Assert.True(id > 0)
        Assert.Equal("AreaI encumbrance", StateAccountingPreTransaction.GetTransactionsByID(id).Name)
        ' Delete is called on the same instance whose Save returned the ID. Afterwards
        ' GetTransactionsByID gives Nothing rather than throwing.
        Assert.True(planned.Delete())
        Assert.Null(StateAccountingPreTransaction.GetTransactionsByID(id))
    End Sub

    <Fact>
    Public Sub UnallocatedTransactionsAreListedByYearAndDeletedTogether()
        ' Both transactions carry the amount 92.07, which marks them so they can be picked out
        ' from rows kept by other tests.
        Dim first As New StateAccountingUnallocatedTransaction With {.TransactionAmount = 92.07D, .Description = "AreaI first"}
        Dim second As New StateAccountingUnallocatedTransaction With {.TransactionAmount = 92.07D, .Description = "AreaI second"}
        Assert.True(first.SaveTransaction() > 0)
        Assert.True(second.SaveTransaction() > 0)
        ' Only the ID and start date of the fiscal year are set, and the query for agency 1 must
        ' still find both transactions.
        Dim fy As New FiscalYear With {.ID = 92, .StartDate = #10/1/2093#}
        ' Filtering on 92.07 leaves exactly this test's two rows, even when other rows exist in
        ' the shared data.
        Dim found = StateAccountingUnallocatedTransaction.GetUnallocatedTransactionsByFiscalYear(1, fy).Where(Function(u) u.TransactionAmount = 92.07D).ToList()
        Assert.Equal(2, found.Count)
        ' The whole list is deleted in one call, and success is reported as True.
        Assert.True(StateAccountingUnallocatedTransaction.DeleteUnallocatedTransacions(found))
        Assert.DoesNotContain(StateAccountingUnallocatedTransaction.GetUnallocatedTransactionsByFiscalYear(1, fy), Function(u) u.TransactionAmount = 92.07D)
        ' first still holds the ID that SaveTransaction gave it. An allocation can link to that ID
        ' and be saved even after the unallocated row is deleted.
        Dim allocated As New StateAccountingAllocatedTransaction With {.StateAccountingUnallocatedTransactionID = first.ID, .AllocationAmount = 92.07D}
        Assert.True(allocated.Save() > 0)
    End Sub

    <Fact>
    Public Sub AnExpenseReportTakesItsSavedIDAndReportsOnItsMonth()
        ConfiguredMonth(9208, 2094, 8)
        Dim report As New StateAccountingExpenseReport With {.LocalAgencyID = 9208, .ParticipationMonthID = 9208}
        ' A new report starts at version 1, before any save.
        Assert.Equal(1, report.Version)
        ' Save's result is not checked here; the test relies on the new ID being written back to
        ' report.ID.
        report.Save()
        Assert.True(report.ID > 0)
        Assert.Contains(StateAccountingExpenseReport.GetAllNotDetailsByLocalAgency(9208), Function(r) r.ID = report.ID)
        ' ReportMonth comes from participation month 9208, which is August 2094, and reads as the
        ' first day of that month.
        Assert.Equal(#8/1/2094#, StateAccountingExpenseReport.GetByID(report.ID).ReportMonth)
    End Sub

    <Fact>
    Public Sub AYearEndConversionIsKeptFoundAndDeleted()
        Dim conversion As New StateAccountingYearEndConversion With {.ConversionFederalFiscalYearID = 9209, .IsBackSpend = True, .CalculatedAmount = 92.09D}
        ' Update saves a new conversion and writes its assigned ID onto the object passed in.
        StateAccountingYearEndConversion.UpdateStateAccYearEndConversion(conversion)
        Assert.True(conversion.ID > 0)
        Assert.Equal(92.09D, StateAccountingYearEndConversion.GetByID(conversion.ID).CalculatedAmount)
        ' Deleting by ID returns True, and GetByID then gives Nothing.
        Assert.True(StateAccountingYearEndConversion.DeleteStateAccountingYearEndConversion(conversion.ID))
        Assert.Null(StateAccountingYearEndConversion.GetByID(conversion.ID))
    End Sub

    <Fact>
    Public Sub AYearEndCloseIsSavedForTheLoggedInUserAndFoundByYearAndAgency()
        ' The logged-in user is held in a private shared field of AppUser, set here through
        ' reflection so that the close is saved with user 9210 logged in.
        Dim loggedIn = GetType(AppUser).GetField("m_LoggedInUser", BindingFlags.NonPublic Or BindingFlags.Static)
        ' The old value is kept so the Finally block can put it back.
        Dim previous = loggedIn.GetValue(Nothing)
        loggedIn.SetValue(Nothing, New AppUser With {.ID = 9210})
        Try
            Dim close As New YearEndClose With {.FiscalYearID = 9210, .StateAgencyID = 9210}
            Assert.True(close.Save() > 0)
        Finally
            ' Restoring the user in Finally means later tests see the logged-in user unchanged,
            ' even if Save throws.
            loggedIn.SetValue(Nothing, previous)
        End Try
        ' A lookup by fiscal year alone returns the close.
        Assert.Equal(9210, YearEndClose.GetYearEndCloseByFiscalYear(9210).StateAgencyID)
        ' GetInRange filters by date range and state agency, and exactly one close for agency 9210
        ' falls within fiscal-year dates.
        Assert.Equal(9210, Assert.Single(YearEndClose.GetInRange(#10/1/2093#, #9/30/2094#, 9210)).FiscalYearID)
    End Sub

    <Fact>
    Public Sub AnInvoiceItsSettingsAndAdjustmentsAreSaved()
        Dim invoice As New StateAgencyInvoice With {.StateAgencyID = 9211, .IsEBT = True, .LastRedemptionDate = #1/11/2094#}
        ' SaveOrUpdateStateAgencyInvoice returns the ID, which the settings below link to.
        Dim id = invoice.SaveOrUpdateStateAgencyInvoice()
        Assert.True(id > 0)
        ' Only IsEBT is checked, so any EBT invoice that is latest would also pass.
        Assert.True(StateAgencyInvoice.GetLastStateAgencyInvoiceTransaction(True).IsEBT)
        Assert.True(New StateAgencyInvoiceSetting With {.StateAgencyInvoiceID = id, .EBTFeePerMonth = 9.211D}.Save() > 0)
        ' An adjustment with no fields set is still saved and given a positive ID.
        Assert.True(New StateAgencyInvoiceAdjustment().SaveAdjustment() > 0)
    End Sub

    <Fact>
    Public Sub AMonthsWICCategoryTotalsGiveFoodExpendituresAtTheRoundedAverageCost()
        ' This total is kept directly, with no FoodClassification attached.
        InMemoryDataService.Keep(New MonthlyTotalWICCategory With {.StateAgencyID = 9212, .ParticipationMonthID = 9212, .ParticipationCount = 120, .AverageFoodCost = 4.12345D})
        ' The lookup takes the state agency and the participation month, both 9212, and must find
        ' exactly this one row.
        Dim total = Assert.Single(MonthlyTotalWICCategory.GetByParticipationMonthID(9212, 9212))
        ' 120 x 4.123 (the cost rounds to 3 places)
        Assert.Equal(494.76D, total.FoodExpenditures)
        ' no classification: no WIC category and formula not applicable
        Assert.Equal(0, total.WICCategoryID)
        Assert.Equal(FormulaGivenAmountEnum.NotApplicable, total.FormulaGivenAmount)
    End Sub

    <Fact>
    Public Sub RedemptionPercentagesAreSavedAndFoundByTheirCalculationDate()
        Dim percentage As New ObligationRedemptionPercentage With {.CalculationDate = #2/13/2094#, .RedemptionPercentage = 0.92D}
        percentage.Save()
        Assert.True(percentage.ID > 0)
        ' The lookup by the exact calculation date must find exactly this one percentage.
        Assert.Equal(0.92D, Assert.Single(ObligationRedemptionPercentage.GetObligationRedemptionPercentagesbyCalculationDate(#2/13/2094#)).RedemptionPercentage)
        InMemoryDataService.Keep(New ObligationEbtRedemptionPercentage With {.CalculationDate = #2/13/2094#, .FoodCategoryID = 92, .RedemptionPercentage = 0.5D})
        ' GetLatestByDate for the same date returns exactly the single EBT percentage kept here.
        Assert.Equal(92, Assert.Single(ObligationEbtRedemptionPercentage.GetLatestByDate(#2/13/2094#)).FoodCategoryID)
    End Sub

    <Fact>
    Public Sub ABillingFileAndItsDetailsAreSavedAndFoundByFile()
        Dim file As New MedicaidBillingFile With {.StateAgencyID = 9214, .FileName = "AreaI.txt"}
        ' Save writes the new ID back onto the file, and the details below link to it.
        file.Save()
        Assert.True(file.ID > 0)
        Assert.Equal("AreaI.txt", MedicaidBillingFile.GetByID(file.ID).FileName)
        ' SaveList saves both details in one call, each linked to the file by its ID.
        MedicaidBillingDetail.SaveList(New List(Of MedicaidBillingDetail) From {
            New MedicaidBillingDetail With {.MedicaidBillingFileID = file.ID, .RequestedAmount = 10D},
            New MedicaidBillingDetail With {.MedicaidBillingFileID = file.ID, .RequestedAmount = 20D}})
        ' Both details are found by the file ID: 10 + 20 = 30.
        Assert.Equal(30D, MedicaidBillingDetail.GetByMedicaidBillingFileID(file.ID).Sum(Function(d) d.RequestedAmount))
    End Sub

    <Theory>
    <InlineData("", 0, 0, MedicaidBillingFile.ResolutionStatus.Submitted)>
    <InlineData("A", 0, 0, MedicaidBillingFile.ResolutionStatus.Acknowledged)>
    <InlineData("A", 10, 5, MedicaidBillingFile.ResolutionStatus.PartiallyResolved)>
    <InlineData("A", 10, 0, MedicaidBillingFile.ResolutionStatus.Resolved)>
    Public Sub ABillingFilesStatusFollowsItsReceiptAndReimbursement(code As String, resolved As Integer, unresolved As Integer, status As MedicaidBillingFile.ResolutionStatus)
        ' Status is derived from the fields alone. With an empty receipt code it is Submitted.
        ' With code "A" and no reimbursement counts it is Acknowledged. Any unresolved count makes
        ' it PartiallyResolved, and resolved counts with none unresolved make it Resolved.
        Dim file As New MedicaidBillingFile With {.ReceiptStatusCode = code, .ReimbursementResolved = resolved, .ReimbursementUnresolved = unresolved}
        Assert.Equal(status, file.Status)
    End Sub

    <Fact>
    Public Sub ASanctionPaymentIsSavedAndAScanBelongsToItsSanction()
        Dim payment As New SanctionToPayment With {.SanctionID = 9215, .AdjustmentAmount = 92.15D, .AdjustmentDate = #3/15/2094#}
        ' SaveTransaction returns the new ID and also writes it onto the payment object.
        Dim id = Sanction.SaveTransaction(payment)
        Assert.True(id > 0)
        Assert.Equal(payment.ID, id)
        Dim vendorSanction As New Sanction With {.ID = 9215}
        Dim scan As New SanctionScannedDocument
        ' AddScannedDocument stamps the scan with the sanction's ID. It adds that same instance,
        ' not a copy, to ScannedDocuments.
        vendorSanction.AddScannedDocument(scan)
        Assert.Equal(9215, scan.SanctionID)
        Assert.Same(scan, Assert.Single(vendorSanction.ScannedDocuments))
    End Sub

    <Fact>
    Public Sub FoodCostInflatesLinearlyOverItsDurationAndThenHolds()
        Dim start = ConfiguredMonth(9220, 2095, 1)
        ' July 2095 is six months after the January 2095 start.
        Dim sixth = ConfiguredMonth(9223, 2095, 7)
        ' July 2096 is eighteen months after the start, beyond the twelve-month duration.
        Dim eighteenth = ConfiguredMonth(9224, 2096, 7)
        Dim inflation As New ForecastComponentFoodCostInflation With {.OverallInflationRate = 0.06D, .DurationInMonths = 12}
        ' 0.06 spread over 12 months is 0.005 a month, so six months give 1 + 0.03 = 1.03.
        Assert.Equal(1.03D, inflation.AdjustmentToFoodCost(9220, sixth.ID, start.ID))
        ' Past the duration the factor holds at 1 + 0.06 = 1.06 instead of going on to 1.09.
        Assert.Equal(1.06D, inflation.AdjustmentToFoodCost(9220, eighteenth.ID, start.ID))
        ' no inflation before or at the start month
        Assert.Equal(1D, inflation.AdjustmentToFoodCost(9220, start.ID, sixth.ID))
    End Sub

    <Fact>
    Public Sub ParticipationGrowsByTheMonthlyRateOfItsCategoryOrWeightedByCategories()
        Dim start = ConfiguredMonth(9220, 2095, 1)
        ' The month IDs are not in date order (April is 9222, May is 9221), so the months elapsed
        ' come from year and month, not from the IDs.
        Dim april = ConfiguredMonth(9222, 2095, 4)
        Dim may = ConfiguredMonth(9221, 2095, 5)
        Dim growth As New ForecastComponentParticipationGrowth With {.ForecastComponentParticipationGrowthDetails = New List(Of ForecastComponentParticipationGrowthDetail) From {
            New ForecastComponentParticipationGrowthDetail With {.WICCategoryID = 1, .GrowthRate = 0.06D},
            New ForecastComponentParticipationGrowthDetail With {.WICCategoryID = 2, .GrowthRate = 0.12D}}}
        ' one category: 0.06 / 12 * 4 months + 1
        Assert.Equal(1.02D, growth.AdjustmentToParticipation(9221, may.ID, start.ID, CByte(1)))
        ' all categories, weighted by the start month's participants: 1000 at 0.12 for 3 months
        ' adds 30, 500 in a category without growth add none: 1530 / 1500
        InMemoryDataService.Keep(
            New MonthlyTotalWICCategory With {.StateAgencyID = 9221, .ParticipationMonthID = start.ID, .ParticipationCount = 1000, .FoodClassification = New FoodClassification With {.ctWicCategoryID = 2}},
            New MonthlyTotalWICCategory With {.StateAgencyID = 9221, .ParticipationMonthID = start.ID, .ParticipationCount = 500, .FoodClassification = New FoodClassification With {.ctWicCategoryID = 3}})
        ' Without the category argument the factor is weighted by the start month's
        ' MonthlyTotalWICCategory rows for agency 9221. April is three months after January.
        Assert.Equal(1.02D, growth.AdjustmentToParticipation(9221, april.ID, start.ID))
        ' the start month itself and an unknown month do not grow
        Assert.Equal(1D, growth.AdjustmentToParticipation(9221, start.ID, start.ID, CByte(1)))
        ' Month ID -9221 is not configured, so no elapsed time can be found and the factor stays
        ' 1.
        Assert.Equal(1D, growth.AdjustmentToParticipation(9221, -9221, start.ID, CByte(1)))
    End Sub

    <Fact>
    Public Sub AWaitListComponentIsSavedAndLeavesOtherAgenciesAndEarlierMonthsAlone()
        Dim criteria As New WaitListCriteria With {.StateAgencyID = 9225, .EffectiveDate = #3/1/2095#}
        ' The criteria are kept first so they get the ID that the component refers to.
        InMemoryDataService.Keep(criteria)
        ' This ensures month 9220 (January 2095) exists for the adjustment calls below.
        ConfiguredMonth(9220, 2095, 1)
        Dim component As New ForecastComponentWaitList With {.WaitListCriteriaID = criteria.ID}
        ' Save returns the new ID, which is then looked for among all wait-list components.
        Dim id = component.Save()
        Assert.True(id > 0)
        Assert.Contains(ForecastComponentWaitList.GetAllWaitListForecastComponents(), Function(c) c.ID = id)
        ' the criteria belong to another state agency
        Assert.Equal(1D, component.AdjustmentToParticipation(9226, 9220, 9220))
        ' they take effect after January 2095 ends
        Assert.Equal(1D, component.AdjustmentToParticipation(9225, 9220, 9220))
        ' no criteria: no loss
        Assert.Equal(1D, New ForecastComponentWaitList().AdjustmentToParticipation(9225, 9220, 9220))
    End Sub

End Class
