' Scores each vendor by the share of its total sales that came from food instrument sales plus
' SNAP sales. Food instrument summaries and vendor operations are each totalled per vendor and
' year, then matched on both keys, and the matched years are pooled into one ratio per vendor.
Imports Tormevo.Framework.Components.Caching
Imports Tormevo.Framework.Excel
Imports System.Net.Mail

Partial Public NotInheritable Class VendorHighRiskAnalyzer

    Private Shared Function CalculateHighWICPlusSNAPToTotalSalesRatioScore(ByVal FoodInstrumentSales As IEnumerable(Of FoodInstrumentSummary), ByVal VendorOperationSales As IEnumerable(Of VendorOperation)) As IDictionary(Of Integer?, Double?)
        Dim FoodInstrumentData = (From fiq In FoodInstrumentSales
                                  Group By fiq.VendorID, fiq.Year Into g = Group
                                  Select VendorID, Year, Part = g.Sum(Function(m) m.Part), Weight = g.Sum(Function(m) m.Weight)).ToList

        ' Each row uses its actual SNAP and total sales and falls back to the projected figures
        ' only when the actual value is Nothing.
        Dim VendorOperationData = From fiq In VendorOperationSales
                                  Group By fiq.VendorID, Year = fiq.SalesYear Into g = Group
                                  Select VendorID, Year, Part = g.Sum(Function(m) If(m.ActualSNAPSales, m.ProjectedSNAPSales)), Total = g.Sum(Function(m) If(m.ActualTotalSales, m.ProjectedTotalSales))

        ' The inner join drops vendor-years missing from either source, and years are pooled
        ' before dividing, so (30+20)/200 and (10+0)/100 give 60/300 = 0.2, not their average.
        Dim Report = From v In FoodInstrumentData
                     Join pg In VendorOperationData
                     On v.VendorID Equals pg.VendorID And v.Year Equals CDbl(pg.Year)
                     Where pg.Total <> Zero
                     Group By v.VendorID Into g = Group
                     Select VendorID,
                            Part = g.Sum(Function(m) m.v.Part.GetValueOrDefault + CDbl(m.pg.Part.GetValueOrDefault)) / g.Sum(Function(m) m.pg.Total)

        ' The result is keyed by vendor ID, with one ratio per vendor.
        Return Report.ToDictionary(Function(m) m.VendorID, Function(m) m.Part)
    End Function
End Class
