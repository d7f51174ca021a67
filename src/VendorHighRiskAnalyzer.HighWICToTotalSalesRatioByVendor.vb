' Computes, per vendor, food-instrument Part as a share of total sales, pooled over years present
' in both inputs.
Partial Public NotInheritable Class VendorHighRiskAnalyzer

#Region " Summary/Detail Processing "

    Private Shared Function CalculateHighWICToTotalSalesRatioScore(FoodInstrumentSales As IEnumerable(Of FoodInstrumentSummary), VendorOperationSales As IEnumerable(Of VendorOperation)) As IDictionary(Of Int32?, Double?)

        Dim rqWICPartAndWeight = (From fiq In FoodInstrumentSales Group By fiq.VendorID, fiq.Year Into g = Group _
            Select New With {.VendorID = VendorID, .Year = Year, .Part = g.Sum(Function(m) m.Part), .Weight = g.Sum(Function(m) m.Weight)}).ToList()

        ' Each sales row counts its actual total, or its projected total when the actual is
        ' Nothing.
        Dim rqTotalSales = From fiq In VendorOperationSales Group By fiq.VendorID, Year = fiq.SalesYear Into g = Group _
            Select New With {.VendorID = VendorID, .Year = Year, .Total = g.Sum(Function(m) If(m.ActualTotalSales, m.ProjectedTotalSales))}

        ' The inner join drops vendor-years missing on either side, and zero-total years are
        ' skipped; Part 30 and 20 over totals 100 and 400 yields 50/500 = 0.1.
        Dim rqPartSalesRatio = From v In rqWICPartAndWeight
                               Join pg In rqTotalSales On v.VendorID Equals pg.VendorID And v.Year Equals pg.Year
                               Where pg.Total <> 0
                               Group By v.VendorID Into g = Group
                               Select New With {.VendorID = VendorID, .Part = g.Sum(Function(m) m.v.Part) / g.Sum(Function(m) m.pg.Total)}

        ' Vendors without a qualifying year get no entry.
        Return rqPartSalesRatio.ToDictionary(Function(m) m.VendorID, Function(m) m.Part)

    End Function

#End Region

End Class
