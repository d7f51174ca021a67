' Runs the vendor risk analysis in one pass. It loads a base vendor list for the filter, attaches
' high-risk and under-investigation flags, then passes that list through a series of scoring
' steps, each switched on by its own Active setting and given its own threshold and weight. Data
' sets that several steps need are loaded once up front and shared, while data needed by a single
' step is loaded only inside that step's If block. Each scoring call takes the list returned by
' the previous one, and its result replaces vendors, so the steps run as a chain in the order
' written. LogStart and LogEnd calls bracket every step, a timed pair brackets the whole run, and
' the final list is sorted by vendor name.
Imports Tormevo.Model.StoredProcedures
Imports Tormevo.Logging

Partial Public NotInheritable Class VendorHighRiskAnalyzer

    ''' <summary>
    ''' Returns the scored vendor list for Filter, or the GetVendors result unchanged when that
    ''' result is Nothing or empty. DataService serves vendor-level lookups directly and is also
    ''' wrapped by the FoodContext used for food-instrument queries. Filter supplies the date range,
    ''' the food instrument type IDs and the Settings that switch each test on or off.
    ''' </summary>
    Public Shared Function RunAnalysis(DataService As IDataService, logger As ILogger, Filter As VendorHighRiskAnalysisFilter) As List(Of VendorToVendorRiskAnalysis)

        ' The context is disposed when the Using block ends, including when a step throws. Query
        ' results built from it, such as the IQueryable food instrument sets, are handed to
        ' scoring calls that all sit inside this block, so any consumer of them must stay inside
        ' it too.
        Using context As New FoodContext(DataService)
            'add overall timing for combined analysis
            Dim fullAnalysisTimer As DateTime = TormevoDateTime.Now
            LogStart(logger, VendorHighRiskAnalyzer.LogStep.VendorHighRiskAnalyzerRunFullAnalysis)

            ' Each test below reads three members from settings: an Active flag that decides
            ' whether it runs, plus a Threshold and a Weight handed to its Calculate method.
            Dim settings = Filter.Settings

            ' Get our base set of vendors (returns empty VendorHighRiskAnalysis objects instead of trying to fill the object in one huge step)
            LogStart(logger, VendorHighRiskAnalyzer.LogStep.GetVendors)
            Dim vendors As List(Of VendorToVendorRiskAnalysis) = GetVendors(DataService, Filter)
            LogEnd(logger, VendorHighRiskAnalyzer.LogStep.GetVendors)

            ' With no vendors there is nothing to score, so the run ends here. The full-run timing
            ' is still logged, and whatever GetVendors returned goes back to the caller unsorted,
            ' including Nothing. For example, an empty list comes back as an empty list, and none
            ' of the data queries below run.
            If vendors Is Nothing OrElse vendors.Count = 0 Then
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.VendorHighRiskAnalyzerRunFullAnalysis, fullAnalysisTimer)
                Return vendors
            End If

            ' All of the flags whether risky or not (albeit with possible 'grandfathered' status),
            ' for our base set of vendors on or before the end date, and SINCE the start date
            LogStart(logger, VendorHighRiskAnalyzer.LogStep.GetHighRiskFlags)
            ' Both flag lookups use the filter's start and end dates and replace vendors with
            ' their result. They run before any scoring step sees the list.
            vendors = GetHighRiskFlags(vendors, DataService, Filter.StartDate, Filter.EndDate)
            LogEnd(logger, VendorHighRiskAnalyzer.LogStep.GetHighRiskFlags)

            LogStart(logger, VendorHighRiskAnalyzer.LogStep.GetUnderInvestigationFlags)
            ' Receives the list already carrying the high-risk flags, so both kinds of flag are
            ' present before scoring starts.
            vendors = GetUnderInvestigationFlags(vendors, DataService, Filter.StartDate, Filter.EndDate)
            LogEnd(logger, VendorHighRiskAnalyzer.LogStep.GetUnderInvestigationFlags)

            ' Get the IDs for the appropriate food instrument types for analysis
            LogStart(logger, VendorHighRiskAnalyzer.LogStep.GetFoodInstrumentTypeIDs)
            ' These IDs restrict every food-instrument query below. All the Get methods that take
            ' FIIDs share this one list, so they all see the same instrument types.
            Dim FIIDs As List(Of Integer) = GetFoodInstrumentTypeIDs(context, Filter.FoodInstrumentTypeIDs)
            LogEnd(logger, VendorHighRiskAnalyzer.LogStep.GetFoodInstrumentTypeIDs)


            ' Get all of our food instruments
            LogStart(logger, VendorHighRiskAnalyzer.LogStep.GetFoodInstruments)
            ' Kept as an IQueryable and shared by six tests: same price, high-priced checks, high
            ' volume, low volume, total sales outside the service area and health-risk redemption.
            Dim foodInstruments As IQueryable(Of FoodInstrument) = GetFoodInstruments(context, Filter.StartDate, Filter.EndDate, FIIDs)
            LogEnd(logger, VendorHighRiskAnalyzer.LogStep.GetFoodInstruments)


            ' Shared by seven tests: low price variance, high average in peer group, high average
            ' compared to MAR, redeemed price above list price, consecutive check numbers, manual
            ' food instruments and check errors. The last five of these also receive their own
            ' per-test summary alongside it.
            LogStart(logger, VendorHighRiskAnalyzer.LogStep.GetFoodInstrumentsVendorSummary)
            ' This item used to calculate a large number of frequently used details. It is expensive, but 
            ' isolating it from some of the more complex calcualtions can mitigate some of the performance impact.
            Dim foodInstrumentsVendorSummary As IEnumerable(Of VendorHighRiskAnalyzer.FoodInstrumentSummary) = GetFoodInstrumentsVendorSummary(context, Filter.StartDate, Filter.EndDate, FIIDs)
            LogEnd(logger, VendorHighRiskAnalyzer.LogStep.GetFoodInstrumentsVendorSummary)


            LogStart(logger, VendorHighRiskAnalyzer.LogStep.GetFoodInstrumentsPeerGroupSummary)
            Dim foodInstrumentsPeerGroupSummary As IEnumerable(Of VendorHighRiskAnalyzer.FoodInstrumentSummary) = GetFoodInstrumentsPeerGroupSummary(context, Filter.StartDate, Filter.EndDate, FIIDs)
            LogEnd(logger, VendorHighRiskAnalyzer.LogStep.GetFoodInstrumentsPeerGroupSummary)

            LogStart(logger, VendorHighRiskAnalyzer.LogStep.GetFormulaFoodInstruments)
            ' Consumed only by the formula price variance step.
            Dim FormulaFoodInstruments As IQueryable(Of FoodInstrument) = GetFormulaFoodInstruments(context, Filter.StartDate, Filter.EndDate, FIIDs)
            LogEnd(logger, VendorHighRiskAnalyzer.LogStep.GetFormulaFoodInstruments)


            LogStart(logger, VendorHighRiskAnalyzer.LogStep.GetFoodInstrumentYears)
            ' Per-year summary shared by five tests: volume of WIC business, increase in volume
            ' over time, and the three ratio tests, which pair it with vendorOperations.
            Dim foodInstrumentYears As IEnumerable(Of VendorHighRiskAnalyzer.FoodInstrumentSummary) = GetFoodInstrumentYears(context, Filter.StartDate, Filter.EndDate, FIIDs)
            LogEnd(logger, VendorHighRiskAnalyzer.LogStep.GetFoodInstrumentYears)


            LogStart(logger, VendorHighRiskAnalyzer.LogStep.GetFoodInstrumentGeographicSales)
            ' Consumed only by the geographic areas step.
            Dim FISales As IEnumerable(Of VendorHighRiskAnalyzer.FoodInstrumentSummary) = GetFoodInstrumentGeographicSales(context, Filter.StartDate, Filter.EndDate, FIIDs)
            LogEnd(logger, VendorHighRiskAnalyzer.LogStep.GetFoodInstrumentGeographicSales)


            LogStart(logger, VendorHighRiskAnalyzer.LogStep.GetFoodInstrumentOutOfAreaSales)
            ' Shared by both outside-service-area tests. The total-sales test also receives
            ' foodInstruments.
            Dim FIOutOfArea As IEnumerable(Of VendorHighRiskAnalyzer.FoodInstrumentSummary) = GetFoodInstrumentOutOfAreaSales(context, Filter.StartDate, Filter.EndDate, FIIDs)
            LogEnd(logger, VendorHighRiskAnalyzer.LogStep.GetFoodInstrumentOutOfAreaSales)


            LogStart(logger, VendorHighRiskAnalyzer.LogStep.GetVendorOperationsBySalesYear)
            ' Comes from DataService rather than the context and receives only the date range,
            ' with no instrument type IDs. It feeds the three ratio tests.
            Dim vendorOperations As IEnumerable(Of VendorOperation) = GetVendorOperationsBySalesYear(DataService, Filter.StartDate, Filter.EndDate)
            LogEnd(logger, VendorHighRiskAnalyzer.LogStep.GetVendorOperationsBySalesYear)


            ' Every test below has the same shape. When its Active flag is off, the test is
            ' skipped entirely and vendors stays as the previous step returned it. When the flag
            ' is on, the test logs, scores and replaces vendors with the returned list.
            If settings.LowVarianceInPriceActive Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.LowVarianceInPrice)
                vendors = CalculateLowVarianceInPriceScore(vendors, settings.LowVarianceInPriceThreshold, settings.LowVarianceInPriceWeight, foodInstrumentsVendorSummary)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.LowVarianceInPrice)
            End If

            If settings.LowVarianceComparedToMaxPriceActive Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.LowVarianceComparedToMaxPrice)
                ' Only this test needs this summary, so it is queried inside the If block and is
                ' never fetched when the test is off.
                Dim FISalesWithMaxPrice As IEnumerable(Of VendorHighRiskAnalyzer.FoodInstrumentSummary) = GetLowVarianceComparedToMaxPrice(context, Filter.StartDate, Filter.EndDate, FIIDs)
                vendors = CalculateLowVarianceComparedToMaxPriceScore(vendors, settings.LowVarianceComparedToMaxPriceThreshold, settings.LowVarianceComparedToMaxPriceWeight, FISalesWithMaxPrice)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.LowVarianceComparedToMaxPrice)
            End If

            If (settings.HighPercentAtSamePriceActive) Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.HighPercentAtSamePrice)
                vendors = CalculateHighPercentAtSamePriceScore(vendors, settings.HighPercentAtSamePriceThreshold,
                                                        settings.HighPercentAtSamePriceWeight, foodInstruments)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.HighPercentAtSamePrice)
            End If

            If (settings.HighVarianceInFormulaPriceActive) Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.HighVarianceInFormulaPrice)
                vendors = CalculateHighVarianceInFormulaPriceScore(vendors, settings.HighVarianceInFormulaPriceThreshold,
                                                            settings.HighVarianceInFormulaPriceWeight, FormulaFoodInstruments)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.HighVarianceInFormulaPrice)
            End If

            ' Uses only the shared vendor summary, so no extra query is made for this test.
            If (settings.HighAverageinPeerGroupActive) Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.HighAverageInPeerGroup)
                vendors = CalculateHighAverageInPeerGroupScore(vendors, settings.HighAverageinPeerGroupThreshold,
                                                        settings.HighAverageinPeerGroupWeight, foodInstrumentsVendorSummary)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.HighAverageInPeerGroup)
            End If


            If (settings.HighAverageComparedToMARActive) Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.HighAverageComparedToMAR)
                ' The MAR comparison data is queried only when this test is active. It is scored
                ' together with the shared vendor summary.
                Dim highAvgComparedToMAR As IEnumerable(Of VendorHighRiskAnalyzer.FoodInstrumentSummary) = GetHighAverageComparedToMAR(context, Filter.StartDate, Filter.EndDate, FIIDs)
                vendors = CalculateHighAverageComparedToMARScore(vendors, settings.HighAverageComparedToMARThreshold,
                                                        settings.HighAverageComparedToMARWeight, foodInstrumentsVendorSummary, highAvgComparedToMAR)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.HighAverageComparedToMAR)
            End If


            If (settings.RedeemedPriceHigherThanListPriceActive) Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.RedeemedPriceHigherThanListPrice)
                ' Per-test data fetched only when this test runs, then paired with the shared
                ' vendor summary in the scoring call.
                Dim redeemedCheckes As IEnumerable(Of VendorHighRiskAnalyzer.FoodInstrumentSummary) = GetRedeemedPriceHigherThanListPrice(context, Filter.StartDate, Filter.EndDate, FIIDs)
                vendors = CalculateRedeemedPriceHigherThanListPriceScore(vendors, settings.RedeemedPriceHigherThanListPriceThreshold, settings.RedeemedPriceHigherThanListPriceWeight, foodInstrumentsVendorSummary, redeemedCheckes)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.RedeemedPriceHigherThanListPrice)
            End If

            ' Besides the shared food instruments, this step is handed HighPricedCheckNTE, a value
            ' taken from neither settings nor Filter.
            If (settings.HighPercentOfHighPricedChecksActive) Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.HighPercentOfHighPricedChecks)
                vendors = CalculateHighPercentOfHighPricedChecksScore(vendors, settings.HighPercentOfHighPricedChecksThreshold,
                                                        settings.HighPercentOfHighPricedChecksWeight, foodInstruments, HighPricedCheckNTE)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.HighPercentOfHighPricedChecks)
            End If

            ' High volume and low volume are separate tests scored from the same foodInstruments
            ' set, each with its own threshold and weight, so both can apply in one run.
            If settings.HighVolumeOfWICBusinessActive Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.HighVolumeOfWicBusiness)
                vendors = CalculateHighVolumeOfWICBusinessScore(vendors, settings.HighVolumeOfWICBusinessThreshold,
                                                       settings.HighVolumeOfWICBusinessWeight, foodInstruments)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.HighVolumeOfWicBusiness)
            End If

            If (settings.LowVolumeOfWICBusinessActive) Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.LowVolumeOfWicBusiness)
                vendors = CalculateLowVolumeOfWICBusinessScore(vendors, settings.LowVolumeOfWICBusinessThreshold,
                                                       settings.LowVolumeOfWICBusinessWeight, foodInstruments)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.LowVolumeOfWicBusiness)
            End If

            ' Unlike the high and low volume tests, this one works from the per-year summary
            ' rather than from individual instruments.
            If settings.VolumeOfWICBusinessActive Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.VolumeOfWicBusiness)
                vendors = CalculateVolumeOfWICBusinessScore(vendors, settings.VolumeOfWICBusinessThreshold,
                                                      settings.VolumeOfWICBusinessWeight, foodInstrumentYears)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.VolumeOfWicBusiness)
            End If

            If settings.InappropriateVolumeChangeActive Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.InappropriateVolumeChange)
                ' Fetched inside the If block, so the query is skipped when the test is off.
                Dim inappropriateVolumeChange As IEnumerable(Of VendorHighRiskAnalyzer.FoodInstrumentSummary) = GetInappropriateVolumeChange(context, Filter.StartDate, Filter.EndDate, FIIDs)
                vendors = CalculateInappropriateVolumeChangeScore(vendors, settings.InappropriateVolumeChangeThreshold,
                                                      settings.InappropriateVolumeChangeWeight, inappropriateVolumeChange)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.InappropriateVolumeChange)
            End If

            ' Reuses the per-year summary already loaded for the volume test, so no new query is
            ' made.
            If (settings.HighIncreaseInVolumeOverTimeActive) Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.HighIncreaseInVolumeOverTime)
                vendors = CalculateHighIncreaseInVolumeOverTimeScore(vendors, settings.HighIncreaseInVolumeOverTimeThreshold, settings.HighIncreaseInVolumeOverTimeWeight, foodInstrumentYears)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.HighIncreaseInVolumeOverTime)
            End If

            ' Scored from the geographic sales summary loaded once before the tests.
            If (settings.HighPercentOfGeographicAreasWICBusinessActive) Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.HighPercentOfGeographicAreasWICBusiness)
                vendors = CalculateHighPercentOfGeographicAreasWICBusinessScore(vendors, settings.HighPercentOfGeographicAreasWICBusinessThreshold, settings.HighPercentOfGeographicAreasWICBusinessWeight, FISales)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.HighPercentOfGeographicAreasWICBusiness)
            End If

            ' The three ratio tests below all combine foodInstrumentYears with vendorOperations.
            ' Only their settings and Calculate method differ.
            If (settings.HighWICToTotalSalesRatioActive) Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.HighWICToTotalSalesRatio)
                vendors = CalculateHighWICToTotalSalesRatioScore(vendors, settings.HighWICToTotalSalesRatioThreshold, settings.HighWICToTotalSalesRatioWeight, foodInstrumentYears, vendorOperations)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.HighWICToTotalSalesRatio)
            End If

            If (settings.HighWICToSNAPRatioActive) Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.HighWICToSnapRatio)
                vendors = CalculateHighWICToSnapRatioScore(vendors, settings.HighWICToSNAPRatioThreshold, settings.HighWICToSNAPRatioWeight, foodInstrumentYears, vendorOperations)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.HighWICToSnapRatio)
            End If

            If (settings.HighWICPlusSNAPToTotalSalesRatioActive) Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.HighWicPlusSnapToTotalSalesRatio)
                vendors = CalculateHighWICPlusSNAPToTotalSalesRatioScore(vendors, settings.HighWICPlusSNAPToTotalSalesRatioThreshold, settings.HighWICPlusSNAPToTotalSalesRatioWeight, foodInstrumentYears, vendorOperations)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.HighWicPlusSnapToTotalSalesRatio)
            End If


            If (settings.MultipleParticipantComplaintsActive) Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.MultipleParticipantComplaints)
                ' Complaints are read through DataService by date range only, without instrument
                ' type IDs.
                Dim complaintCounts As IEnumerable(Of VendorHighRiskAnalyzer.FoodInstrumentSummary) = GetVendorComplaints(DataService, Filter.StartDate, Filter.EndDate)

                vendors = CalculateMultipleParticipantComplaintsScore(vendors, settings.MultipleParticipantComplaintsThreshold, settings.MultipleParticipantComplaintsWeight, complaintCounts)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.MultipleParticipantComplaints)
            End If

            ' The count test uses only the out-of-area summary.
            If (settings.CountOfSalesOutsideServiceAreaActive) Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.CountOfSalesOutsideServiceArea)
                vendors = CalculateCountOfSalesOutsideServiceAreaScore(vendors, settings.CountOfSalesOutsideServiceAreaThreshold, settings.CountOfSalesOutsideServiceAreaWeight, FIOutOfArea)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.CountOfSalesOutsideServiceArea)
            End If

            ' Scored from both the full foodInstruments set and the out-of-area summary, whereas
            ' the count test above uses the summary alone.
            If (settings.TotalSalesOutsideServiceAreaActive) Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.TotalSalesOutsideServiceArea)
                vendors = CalculateTotalSalesOutsideServiceAreaScore(vendors, settings.TotalSalesOutsideServiceAreaThreshold, settings.TotalSalesOutsideServiceAreaWeight, foodInstruments, FIOutOfArea)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.TotalSalesOutsideServiceArea)
            End If

            If (settings.HighHealthRiskRedemptionActive) Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.HighHealthRiskRedemption)
                ' Per-test data, queried only when this test is active and combined with the
                ' shared foodInstruments set.
                Dim healthRiskRedemption As IEnumerable(Of VendorHighRiskAnalyzer.FoodInstrumentSummary) = GetHealthHighRiskRedemption(context, Filter.StartDate, Filter.EndDate, FIIDs)
                vendors = CalculateHighHealthRiskRedemptionScore(vendors, settings.HighHealthRiskRedemptionThreshold, settings.HighHealthRiskRedemptionWeight, foodInstruments, healthRiskRedemption)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.HighHealthRiskRedemption)
            End If


            If (settings.ConsecutiveCheckNumbersActive) Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.ConsecutiveCheckNumbers)
                ' Check number counts come from the context, limited by FIIDs, and are scored
                ' against the shared vendor summary.
                Dim checkNumberCounts As IEnumerable(Of VendorHighRiskAnalyzer.FoodInstrumentSummary) = GetConsecutiveCheckCounts(context, Filter.StartDate, Filter.EndDate, FIIDs)
                vendors = CalculateConsecutiveCheckNumbersScore(
                    vendors, settings.ConsecutiveCheckNumbersThreshold, settings.ConsecutiveCheckNumbersWeight, foodInstrumentsVendorSummary, checkNumberCounts)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.ConsecutiveCheckNumbers)
            End If

            If (settings.HighPercentOfManualFoodInstrumentsActive) Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.HighPercentOfManualFoodInstruments)
                ' Manual instrument counts are fetched only for this test and scored against the
                ' shared vendor summary.
                Dim manualCheckCounts As IEnumerable(Of VendorHighRiskAnalyzer.FoodInstrumentSummary) = GetManualFoodInstrumentsSummary(context, Filter.StartDate, Filter.EndDate, FIIDs)
                vendors = CalculateHighPercentOfManualFoodInstrumentsScore(
                    vendors, settings.HighPercentOfManualFoodInstrumentsThreshold, settings.HighPercentOfManualFoodInstrumentsWeight, foodInstrumentsVendorSummary, manualCheckCounts)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.HighPercentOfManualFoodInstruments)
            End If

            If (settings.ExcessiveNumberOfCheckErrosActive) Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.ExcessiveNumberOfCheckErrors)
                ' Read through DataService rather than the context, but still limited by FIIDs.
                ' The settings names are used here exactly as declared.
                Dim exceptionCheckCounts As IEnumerable(Of VendorHighRiskAnalyzer.FoodInstrumentSummary) = GetExceptionChecksSummary(DataService, Filter.StartDate, Filter.EndDate, FIIDs)
                vendors = CalculateExcessiveNumberOfCheckErrorsScore(
                    vendors, settings.ExcessiveNumberOfCheckErrosThreshold, settings.ExcessiveNumberOfCheckErrosWeight, foodInstrumentsVendorSummary, exceptionCheckCounts)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.ExcessiveNumberOfCheckErrors)
            End If

            If settings.VendorWithSanctionsActive Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.VendorWithSanctions)
                ' Sanctions are read through DataService by date range only.
                Dim vendorSanctions As IEnumerable(Of VendorHighRiskAnalyzer.FoodInstrumentSummary) = GetVendorsWithSanctions(DataService, Filter.StartDate, Filter.EndDate)
                vendors = CalculateVendorWithSanctionsScore(
                    vendors, settings.VendorWithSanctionsThreshold, settings.VendorWithSanctionsWeight, vendorSanctions)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.VendorWithSanctions)
            End If

            If settings.RecordedInvestigationsActive Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.RecordedInvestigations)
                ' Violations are read through DataService by date range only and scored with this
                ' test's own threshold and weight.
                Dim violations As IEnumerable(Of VendorHighRiskAnalyzer.FoodInstrumentSummary) = GetViolationSummary(DataService, Filter.StartDate, Filter.EndDate)
                vendors = CalculateRecordedInvestigationsScore(
                    vendors, settings.RecordedInvestigationsThreshold, settings.RecordedInvestigationsWeight, violations)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.RecordedInvestigations)
            End If

            ' Associations and ownerships each call GetVendorParentViolationSummary separately,
            ' differing only in the boolean argument. Both use Filter.EndDate alone, with no start
            ' date.
            If settings.AssociationsWithKnownViolatorsActive Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.AssociationsWithKnownViolators)
                'uses true for isAssociation
                Dim vendorsWithViolatedAddressMatch As IEnumerable(Of VendorHighRiskAnalyzer.FoodInstrumentSummary) = GetVendorParentViolationSummary(DataService, Filter.EndDate, True)
                vendors = CalculateAssociationsWithKnownViolatorsScore(
                    vendors, settings.AssociationsWithKnownViolatorsThreshold, settings.AssociationsWithKnownViolatorsWeight, vendorsWithViolatedAddressMatch)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.AssociationsWithKnownViolators)
            End If

            If settings.OwnershipsWithKnownViolatorsActive Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.OwnershipsWithKnownViolators)
                'uses false for isAssociation
                Dim vendorsWithViolatedOwnerMatch As IEnumerable(Of VendorHighRiskAnalyzer.FoodInstrumentSummary) = GetVendorParentViolationSummary(DataService, Filter.EndDate, False)
                ' Scored from the owner-match summary, using its own threshold and weight.
                vendors = CalculateOwnershipsWithKnownViolatorsScore(
                    vendors, settings.OwnershipsWithKnownViolatorsThreshold, settings.OwnershipsWithKnownViolatorsWeight, vendorsWithViolatedOwnerMatch)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.OwnershipsWithKnownViolators)
            End If

            If settings.OccurencesWithInsufficientInventoryActive Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.OccurencesWithInsufficientInventory)
                ' Keyed on Filter.EndDate alone, with no start date or instrument type IDs.
                Dim vendorInventoryLow As IEnumerable(Of VendorHighRiskAnalyzer.FoodInstrumentSummary) = GetOccurencesWithInsufficientInventory(DataService, Filter.EndDate)

                vendors = CalculateOccurencesWithInsufficientInventoryScore(
                    vendors, settings.OccurencesWithInsufficientInventoryThreshold, settings.OccurencesWithInsufficientInventoryWeight, vendorInventoryLow)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.OccurencesWithInsufficientInventory)
            End If

            If settings.NewVendorActive Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.NewVendor)
                ' New vendors are read through DataService by date range.
                Dim newVendors As IEnumerable(Of VendorHighRiskAnalyzer.FoodInstrumentSummary) = GetNewVendors(DataService, Filter.StartDate, Filter.EndDate)
                vendors = CalculateNewVendorsScore(
                    vendors, settings.NewVendorThreshold, settings.NewVendorWeight, newVendors)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.NewVendor)
            End If

            ' Randomly Selected should remain the last test to include in this sequential process, even if
            ' time isn't sequential for the other flags. This is because it functions uniquely from the
            ' others when setting a 'Cliff' limit; all other thresholds function by selecting over those
            ' above the established given threshold.
            ' Though the use of 'Take' is less efficient, this operation will consider those vendors below the
            ' set number or percentage. The cliff will limit the number of vendors selected for analysis if the
            ' number of available vendors is under the proposed Take. For example if the percentage is set at 1%,
            ' but the population size is only 400, then one vendor will still be selected. If the number is set
            ' to 5, but the population size is only 2, then only two vendors will be selected (regardless of the 
            ' population size being larger than the given Take amount.)
            If settings.RandomlySelectedActive Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.RandomlySelected)
                ' The random pick is drawn from vendors as it stands after all earlier steps, not
                ' from a database query. The same threshold both sizes the pick and is passed to
                ' the scoring call.
                Dim randomVendors As IEnumerable(Of VendorHighRiskAnalyzer.FoodInstrumentSummary) = GetRandomlySelectedVendors(vendors, settings.RandomlySelectedThreshold)
                vendors = CalculateRandomlySelectedScore(vendors, settings.RandomlySelectedThreshold,
                    settings.RandomlySelectedWeight, randomVendors)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.RandomlySelected)
            End If

            ' Monitor visits that resulted in suboptimal scores
            If (settings.MonitorVisitIssuesActive) Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.MonitorVisitIssues)
                ' Monitoring visits, shelf prices and missed training are scored after the random
                ' selection, so their results are not yet on the list that
                ' GetRandomlySelectedVendors receives.
                Dim problemVisits As IEnumerable(Of VendorHighRiskAnalyzer.FoodInstrumentSummary) = GetMonitoringVisitIssues(DataService, Filter.StartDate, Filter.EndDate)
                vendors = CalculateMonitoringVisitIssuesScore(vendors, settings.MonitorVisitIssuesThreshold, settings.MonitorVisitIssuesWeight, problemVisits)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.MonitorVisitIssues)
            End If

            ' Any of the shelf prices us found to be priced too high
            If (settings.HighShelfPricesInPeerGroupActive) Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.HighShelfPricesInPeerGroup)
                ' Shelf price data is read through DataService by date range only.
                Dim overpricedItems As IEnumerable(Of VendorHighRiskAnalyzer.FoodInstrumentSummary) = GetHighShelfPricesInPeerGroups(DataService, Filter.StartDate, Filter.EndDate)
                vendors = CalculateHighShelfPricesInPeerGroupsScore(vendors, settings.HighShelfPricesInPeerGroupThreshold, settings.HighShelfPricesInPeerGroupWeight, overpricedItems)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.HighShelfPricesInPeerGroup)
            End If

            ' Have they missed any training
            If (settings.MissedTrainingActive) Then
                LogStart(logger, VendorHighRiskAnalyzer.LogStep.MissedTraining)
                ' Unlike the other vendor-level lookups, missed training is read through the
                ' context rather than DataService, and without FIIDs.
                Dim missedTrainings As IEnumerable(Of VendorHighRiskAnalyzer.FoodInstrumentSummary) = GetVendorsWithMissedTraining(context, Filter.StartDate, Filter.EndDate)
                vendors = CalculateMissedTrainingsScore(vendors, settings.MissedTrainingThreshold, settings.MissedTrainingWeight, missedTrainings)
                LogEnd(logger, VendorHighRiskAnalyzer.LogStep.MissedTraining)
            End If

            ' The full-run LogEnd is written before the sort below, so sorting happens after the
            ' timing is logged.
            LogEnd(logger, VendorHighRiskAnalyzer.LogStep.VendorHighRiskAnalyzerRunFullAnalysis, fullAnalysisTimer)
            ' Builds a new list ordered by Name. For vendors named Oak, Birch and Elm, the caller
            ' receives Birch, Elm, Oak. Only this path sorts; the early return above does not.
            Return (From m In vendors
                    Order By m.Name Ascending).ToList

        End Using

    End Function

End Class
