' Computes per-vendor risk scores by pooling WIC participation figures against SNAP or total sales
' across the years where both sources have data, then writes a percentage score onto each record
' in the bulk collection. The entry method loads the food instrument summaries and vendor
' operations once and passes the same inputs to every analysis in turn. Each working analysis
' groups both sources by vendor and year and joins them on that pair. It then resets its score
' field to zero on every record and overwrites it for vendors that produced a ratio. The phone
' complaint and EBT violation analyses return at once and change nothing.
Imports System.Collections.Concurrent
Imports System.Diagnostics.CodeAnalysis
Imports System.Text.RegularExpressions
Imports Tormevo.Model.DataContainers
Imports Tormevo.Model.ErrorHandling
Imports Tormevo.Model.ResourceAccess

Partial Public NotInheritable Class VendorHighRiskAnalyzer

#Region "Risk Scoring Methods"
  Private Shared Sub PerformRiskAnalysesForAllVendors(RiskAnalyses As DataContainers.BulkCollection(Of VendorToVendorRiskAnalysis))

    Dim FoodInstrumentSummaries = DataSource.GetFoodInstrumentSummaries()
    ' ToArray pulls the vendor operations into memory once, so the six analyses below reuse that
    ' array instead of each re-running a database query.
    Dim VendorOperations = DbContext.VendorOperations.ToArray()

    PerformRiskAnalysis_HighWICToSNAPRatio(RiskAnalyses, FoodInstrumentSummaries, VendorOperations)
    PerformRiskAnalysis_HighWICPlusSNAPToTotalSalesRatio(RiskAnalyses, FoodInstrumentSummaries, VendorOperations)
    PerformRiskAnalysis_HighPhoneComplaintToSNAPRatio(RiskAnalyses, FoodInstrumentSummaries, VendorOperations)
    PerformRiskAnalysis_HighPhoneComplaintPlusSNAPToTotalSalesRatio(RiskAnalyses, FoodInstrumentSummaries, VendorOperations)
    PerformRiskAnalysis_HighEBTViolationInspectionToSNAPRatio(RiskAnalyses, FoodInstrumentSummaries, VendorOperations)
    PerformRiskAnalysis_HighEBTViolationInspectionPlusSNAPToTotalSalesRatio(RiskAnalyses, FoodInstrumentSummaries, VendorOperations)
  End Sub


  <SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
  Private Shared Sub PerformRiskAnalysis_HighWICToSNAPRatio(RiskAnalyses As DataContainers.BulkCollection(Of VendorToVendorRiskAnalysis), FoodInstrumentSummaries As IEnumerable(Of FoodInstrumentSummary), VendorOperations As IEnumerable(Of VendorOperation))
    ' Sums WIC participation per vendor and year, so several summary rows for the same vendor and
    ' year collapse into one value.
    Dim WICPartiticpationSumsByVendorByYear = From fiq In FoodInstrumentSummaries
                                              Group By VendorID = fiq.VendorID, Year = fiq.Year Into g = Group
                                              Select VendorID, Year, Part = g.Sum(Function(m) m.Part), Weight = g.Sum(Function(m) m.Weight)

    ' This analysis divides by SNAP sales. A year with no actual figure uses the projected figure
    ' instead.
    Dim TotalSalesByVendorByYear = From fiq In VendorOperations
                                   Group By VendorID = fiq.VendorID, Year = fiq.SalesYear Into g = Group
                                   Select VendorID, Year, Total = g.Sum(Function(m) If(m.ActualSNAPSales Is Nothing, m.ProjectedSNAPSales, m.ActualSNAPSales))

    ' Years pair up only when the vendor and year both match. SalesYear is converted with CDbl so
    ' it compares with the summary's year. Years whose SNAP total is zero are dropped. The
    ' remaining years are pooled into one ratio, so the sums are divided rather than averaged year
    ' by year. Example: Part 20 over SNAP 100 and Part 30 over SNAP 200 gives 50/300, about
    ' 0.1667. A year with Part 10 over SNAP 0 is excluded. Grouping by VendorID keeps
    ' ToDictionary's keys unique.
    Dim WICToTotalSalesRatioByVendor = (From v In WICPartiticpationSumsByVendorByYear
                                        Join pg In TotalSalesByVendorByYear On v.VendorID Equals pg.VendorID And v.Year Equals CDbl(pg.Year)
                                        Where pg.Total <> 0
                                        Group By VendorID = v.VendorID Into g = Group
                                        Select VendorID, Part = g.Sum(Function(m) m.v.Part) / g.Sum(Function(m) m.pg.Total)).
                                       ToDictionary(Function(m) m.VendorID, Function(m) m.Part)

    ' Zeroing every record first means a vendor with no matching years ends up at 0, not with a
    ' score left over from an earlier run.
    RiskAnalyses.ToList.ForEach(Sub(m)
                                  m.HighWICToSNAPRatioScore = 0D
                                End Sub)

    ' The inner join keeps only records whose VendorID has a ratio, so unmatched records keep the
    ' zero just set.
    Dim VendorScores = From v In RiskAnalyses
                       Join d In WICToTotalSalesRatioByVendor On v.VendorID Equals d.Key
                       Select Vendor = v, Value = d.Value

    VendorScores.ToList.ForEach(Sub(m)
                                  ' The ratio becomes a percentage before rounding, so the 0.1667
                                  ' example is passed to SafeRound as about 16.67.
                                  m.Vendor.HighWICToSNAPRatioScore = SafeRound(100D * m.Value)
                                End Sub)

  End Sub

  <SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
  Private Shared Sub PerformRiskAnalysis_HighWICPlusSNAPToTotalSalesRatio(RiskAnalyses As DataContainers.BulkCollection(Of VendorToVendorRiskAnalysis), FoodInstrumentSummaries As IEnumerable(Of FoodInstrumentSummary), VendorOperations As IEnumerable(Of VendorOperation))
    ' Same per-vendor, per-year WIC summation as the previous analysis.
    Dim WICPartiticpationSumsByVendorByYear = From fiq In FoodInstrumentSummaries
                                              Group By VendorID = fiq.VendorID, Year = fiq.Year Into g = Group
                                              Select VendorID, Year, Part = g.Sum(Function(m) m.Part), Weight = g.Sum(Function(m) m.Weight)

    ' This analysis adds SNAP sales to WIC and divides by total sales, taking the projected figure
    ' when the actual figure is Nothing.
    Dim TotalSalesByVendorByYear = From fiq In VendorOperations
                                   Group By VendorID = fiq.VendorID, Year = fiq.SalesYear Into g = Group
                                   Select VendorID, Year, SNAP = g.Sum(Function(m) If(m.ActualSNAPSales Is Nothing, m.ProjectedSNAPSales, m.ActualSNAPSales)), Total = g.Sum(Function(m) If(m.ActualTotalSales Is Nothing, m.ProjectedTotalSales, m.ActualTotalSales))

    ' Same pooling and zero-total exclusion as above, applied here to WIC plus SNAP over total sales.
    Dim WICToTotalSalesRatioByVendor = (From v In WICPartiticpationSumsByVendorByYear
                                        Join pg In TotalSalesByVendorByYear On v.VendorID Equals pg.VendorID And v.Year Equals CDbl(pg.Year)
                                        Where pg.Total <> 0
                                        Group By VendorID = v.VendorID Into g = Group
                                        Select VendorID, Part = g.Sum(Function(m) m.v.Part.GetValueOrDefault + CDbl(m.pg.SNAP.GetValueOrDefault)) / g.Sum(Function(m) m.pg.Total)).
                                       ToDictionary(Function(m) m.VendorID, Function(m) m.Part)

    ' Resets this score on every record so vendors without a usable ratio are left at 0.
    RiskAnalyses.ToList.ForEach(Sub(m)
                                  m.HighWICPlusSNAPToTotalSalesRatioScore = 0D
                                End Sub)

    ' Only records with a computed ratio are joined and updated below.
    Dim VendorScores = From v In RiskAnalyses
                       Join d In WICToTotalSalesRatioByVendor On v.VendorID Equals d.Key
                       Select Vendor = v, Value = d.Value

    ' Example: WIC 50 plus SNAP 150 over total sales 1000 gives 0.2, so SafeRound receives 20.
    VendorScores.ToList.ForEach(Sub(m)
                                  m.Vendor.HighWICPlusSNAPToTotalSalesRatioScore = SafeRound(100D * m.Value)
                                End Sub)

  End Sub

#Region "unused risk analyses"
  ''' <summary>
  ''' These analyses return immediately without touching the collection, so whatever values the
  ''' records already hold for these risks stay as they are.
  ''' </summary>
  <SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
  Private Shared Sub PerformRiskAnalysis_HighPhoneComplaintToSNAPRatio(RiskAnalyses As DataContainers.BulkCollection(Of VendorToVendorRiskAnalysis), FoodInstrumentSummaries As IEnumerable(Of FoodInstrumentSummary), VendorOperations As IEnumerable(Of VendorOperation))
    Return ' phone complaints are not currently available, so this risk will not be assessed
  End Sub

  <SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
  Private Shared Sub PerformRiskAnalysis_HighPhoneComplaintPlusSNAPToTotalSalesRatio(RiskAnalyses As DataContainers.BulkCollection(Of VendorToVendorRiskAnalysis), FoodInstrumentSummaries As IEnumerable(Of FoodInstrumentSummary), VendorOperations As IEnumerable(Of VendorOperation))
    Return ' phone complaints are not currently available, so this risk will not be assessed
  End Sub
#End Region

  ''' <summary>
  ''' Returns at once like the phone complaint analyses, leaving the records unchanged.
  ''' </summary>
  <SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
  Private Shared Sub PerformRiskAnalysis_HighEBTViolationInspectionToSNAPRatio(RiskAnalyses As DataContainers.BulkCollection(Of VendorToVendorRiskAnalysis), FoodInstrumentSummaries As IEnumerable(Of FoodInstrumentSummary), VendorOperations As IEnumerable(Of VendorOperation))
    Return ' EBT Violation inspections are not currently available, so this risk will not be assessed
  End Sub

  <SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
  Private Shared Sub PerformRiskAnalysis_HighEBTViolationInspectionPlusSNAPToTotalSalesRatio(RiskAnalyses As DataContainers.BulkCollection(Of VendorToVendorRiskAnalysis), FoodInstrumentSummaries As IEnumerable(Of FoodInstrumentSummary), VendorOperations As IEnumerable(Of VendorOperation))
    Return ' EBT Violation inspections are not currently available, so this risk will not be assessed
  End Sub


#End Region


End Class
