' Computes, for each vendor, the ratio of its summed WIC instrument Part to its summed SNAP sales,
' matched year by year.
Partial Public NotInheritable Class VendorHighRiskAnalyzer

    Private Shared Function CalculateHighWICToSnapRatioScore(FoodInstrumentSales As IEnumerable(Of FoodInstrumentSummary), VendorOperationSales As IEnumerable(Of VendorOperation)) As IDictionary(Of Integer?, Double?)

        Dim wicsums = (From fiq In FoodInstrumentSales
                       Group fiq By VendorID = fiq.VendorID, Year = fiq.Year Into g = Group
                       Select VendorID, Year, Part = g.Sum(Function(m) m.Part), Weight = g.Sum(Function(m) m.Weight)).ToList()

        ' Each sale counts its actual SNAP amount, or its projected amount when the actual is
        ' Nothing.
        Dim fnssales = From fiq In VendorOperationSales
                       Group fiq By VendorID = fiq.VendorID, Year = fiq.SalesYear Into g = Group
                       Select VendorID, Year, Total = g.Sum(Function(m) If(m.ActualSNAPSales, m.ProjectedSNAPSales))

        ' Inner join keeps only vendor-years on both sides and drops those whose SNAP total equals
        ' Zero, so Part 30 with SNAP 100 plus Part 20 with SNAP Zero gives 30 / 100 = 0.3.
        Dim fnsratio = From v In wicsums
                       Join pg In fnssales
                        On v.VendorID Equals pg.VendorID And
                           v.Year Equals pg.Year
                       Where pg.Total <> Zero
                       Group By VendorID = v.VendorID Into g = Group
                       Select VendorID, Part = g.Sum(Function(m) m.v.Part) / g.Sum(Function(m) m.pg.Total)

        Return fnsratio.ToDictionary(Function(m) m.VendorID, Function(m) m.Part)

    End Function


End Class
