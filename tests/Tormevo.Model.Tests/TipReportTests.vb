Imports System.IO

''' <summary>Risk-analysis records and settings, and TIP report files (IDs 74xx).</summary>
Public Class TipReportTests

    ''' <summary>
    ''' Builds a detail row fixed to agency "K1", fiscal year "2091", FNS number "1234" and
    ''' redemption months "05". The export tests depend on these values: the reads pass the same
    ''' year and agency, and the fixed-width check expects each record to open with "K12091".
    ''' </summary>
    Private Shared Function Detail(reportID As Integer, wicID As String, name As String) As TIPReportDetail
        Return New TIPReportDetail With {.TIPReportID = reportID, .AgencyCode = "K1", .FiscalYear = "2091", .WICID = wicID, .VendorName = name, .FNSNumber = "1234", .RedemptionMonths = "05"}
    End Function

    ''' <summary>
    ''' Each call names a new file in the temp folder using a 32-character GUID, so tests running
    ''' side by side never share a file; each caller deletes it in a Finally block.
    ''' </summary>
    Private Shared Function TempFile() As String
        Return Path.Combine(Path.GetTempPath(), "areak-" & Guid.NewGuid().ToString("N") & ".txt")
    End Function

    <Fact>
    Public Sub ASavedRiskAnalysisTakesItsIDAndIsFoundAgain()
        ' The settings ID 7401 is only carried on the record; the test checks the positive ID
        ' given on save and that the end date reads back by that ID.
        Dim a As New VendorRiskAnalysis With {.StartDate = #1/1/2091#, .EndDate = #3/31/2091#, .VendorRiskAnalysisSettingsID = 7401}
        a.SaveRiskAnalysis()
        Assert.True(a.ID > 0)
        Assert.Equal(#3/31/2091#, VendorRiskAnalysis.GetVendorRiskAnalysisByID(a.ID).EndDate)
    End Sub

    <Fact>
    Public Sub MissingRiskSettingsAreBuiltFromTheTipCatalogueWithFormattedCodes()
        ' Keeps one calculation row that points at column 7401, whose risk code is "A"; these
        ' defaults are what the settings get built from.
        Global.DataServices.InMemoryDataService.Keep(
            New Lookup.TipReportColumnCalculation With {.ID = 1, .ctTipReportColumnID = 7401, .DefaultDisplayOrder = 4, .DefaultThreshold = 12D, .DefaultWeight = 2D},
            New Lookup.TipReportColumn With {.ID = 7401, .RiskCode = "A"})
        ' This test keeps no settings under 7499, so order 4, threshold 12 and weight 2 come from
        ' the calculation row. The code is the risk code put through the format "[{0}]", giving
        ' "[A]".
        Dim s = VendorRiskAnalysis.GetRiskSettings(7499, "[{0}]")
        Assert.Equal(4, s.LowVarianceInPriceOrder)
        Assert.Equal(12, s.LowVarianceInPriceThreshold)
        Assert.Equal(2D, s.LowVarianceInPriceWeight)
        Assert.Equal("[A]", s.LowVarianceInPriceCode)
    End Sub

    <Fact>
    Public Sub StandardDeviationIsThePopulationOneAndZeroForNoData()
        Dim a As New VendorRiskAnalysis
        ' The mean is 5 and the squared deviations sum to 32. Dividing by the count 8 gives 4 and
        ' a root of 2, while dividing by 7 would give about 2.14, so this pins the population
        ' formula; an empty array must give 0 rather than fail.
        Assert.Equal(2.0R, a.CalculateStandardDeviation({2.0R, 4, 4, 4, 5, 5, 7, 9}))
        Assert.Equal(0.0R, a.CalculateStandardDeviation(New Double() {}))
    End Sub

    <Fact>
    Public Sub ATipReportAndItsDetailsAreSavedFoundAndPaddedOnlyInStore()
        ' Save hands back the report, so its new ID can be used at once for the details.
        Dim report = New TIPReport With {.FiscalYear = 2091}.Save()
        Assert.True(report.ID > 0)
        Assert.Equal(2091, TIPReport.GetTIPReport(report.ID).FiscalYear)
        Dim d = Detail(report.ID, "V7401", "Corner Market")
        Assert.True(d.Save())
        Assert.Equal("Corner Market", Assert.Single(TIPReportDetail.GetTIPReportDetails(report.ID)).VendorName)
    End Sub

    <Fact>
    Public Sub TipDetailsExportToFixedWidthTextAndReadBack()
        Dim report = New TIPReport With {.FiscalYear = 2091}.Save()
        Detail(report.ID, "V7411", "First Store").Save()
        Detail(report.ID, "V7412", "Second Store").Save()
        Dim file = TempFile()
        Try
            TIPReportDetail.CreateTXTFile(report.ID, file)
            Dim lines = System.IO.File.ReadAllLines(file)
            Assert.Equal(2, lines.Length)
            ' Every record is 282 characters wide, whatever the length of the vendor name.
            Assert.All(lines, Sub(l) Assert.Equal(282, l.Length))
            ' The record opens with agency "K1" and year "2091", then the WIC ID padded with
            ' spaces to 13 characters, so "V7411" plus 8 spaces puts the "N" at position 20.
            Assert.Equal("K12091V7411        N", lines(0).Substring(0, 20))
            ' Reading back passes the same year and agency the details were written with; records
            ' come back in the order they were saved.
            Dim back = TIPReportDetail.ReadTXTFile(file, "2091", "K1")
            Assert.Equal({"V7411", "V7412"}, back.Select(Function(b) b.WICID))
            ' The FNS number "1234" comes back as "0001234", zero-padded to seven characters by
            ' the round trip.
            Assert.Equal("0001234", back(0).FNSNumber)
            Assert.Equal("Second Store", back(1).VendorName)
        Finally
            System.IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub TipDetailsExportToCsvAndAnotherAgencysFileIsRefused()
        Dim report = New TIPReport With {.FiscalYear = 2091}.Save()
        Detail(report.ID, "V7421", "Csv Store").Save()
        Dim file = TempFile()
        Try
            TIPReportDetail.CreateCSVFile(report.ID, file)
            Dim back = TIPReportDetail.ReadCSVFile(file, "2091", "K1")
            Assert.Equal("Csv Store", Assert.Single(back).VendorName)
            ' Reading the same file as agency "K9" is refused with InvalidDataException, whose
            ' message names the field that did not match.
            Dim ex = Assert.Throws(Of InvalidDataException)(Function() TIPReportDetail.ReadCSVFile(file, "2091", "K9"))
            Assert.Equal("AgencyCode", ex.Message)
        Finally
            System.IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub TheFnsTextFileHoldsTheReportsFixedWidthRecords()
        Dim report = New TIPReport With {.FiscalYear = 2091}.Save()
        Detail(report.ID, "V7431", "Fns Store").Save()
        Dim text = report.CreateFNSFormattedTextFile()
        ' One 282-character record plus the two characters of the closing vbCrLf makes 284.
        Assert.Equal(284, text.Length)
        Assert.StartsWith("K12091V7431", text)
        Assert.EndsWith(vbCrLf, text)
    End Sub

End Class
