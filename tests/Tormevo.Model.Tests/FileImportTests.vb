Imports System.IO
Imports Tormevo.Model.Lookup

''' <summary>
''' Importing a potential-eligible population file (src/PotentialEligible.vb) and running
''' batch groups on demand (src/BatchProcessGroup.vb).
''' </summary>
Public Class FileImportTests

    ''' <summary>Writes the lines ("|" between them) to a new file with the given extension.</summary>
    Private Shared Function PopulationFile(extension As String, lines As String) As String
        ' A fresh GUID in the name keeps each file apart. The extension passes through untouched
        ' because the importer rejects ".txt" by it. Each "|" becomes a line break, so "||" leaves
        ' an empty line.
        Dim name = Path.Combine(Path.GetTempPath(), "areaE-pe-" & Guid.NewGuid().ToString("N") & extension)
        File.WriteAllText(name, lines.Replace("|", vbCrLf))
        Return name
    End Function

    <Fact>
    Public Sub PopulationFileKeepsTheMatchedRowsAndCountsTheOthersAgainstTheTrailer()
        ' The header holds the set name, the date 06012024 read in month-day-year order, the
        ' represented year, the description and unit type Y. Each row puts the ZCTA ninth, the
        ' count tenth and an optional category eleventh. The third row has a blank ZCTA, so it is
        ' reported unmatched. The trailer 3 still covers all three rows, while only two details
        ' are kept.
        Dim name = PopulationFile(".csv",
            "AreaE PE set,06012024,2024,AreaE ZCTA estimates,Y|" &
            ",,,,,,,,24001,150,P|" &
            ",,,,,,,,24002,75|" &
            ",,,,,,,, ,40,B|" &
            "3")
        Try
            Dim population As New PotentialEligible
            Dim message As String = Nothing
            Assert.True(population.ProcessPotentialEligibleData(name, message))
            Assert.Equal("1 record(s) not matched to location type: ZIP Code Tabulation Area . ", message)
            Assert.NotEqual(0, population.ID)
            Assert.Equal({"AreaE PE set", "AreaE ZCTA estimates"}, {population.Name, population.Description})
            Assert.Equal(#6/1/2024#, population.TrackingDate)
            Assert.Equal({2024, 7}, {population.RepresentedYear, population.PotentialEligibleTypeID})
            ' The category "P" is expected as WICCategoryID 1, and a row without a category leaves
            ' it empty.
            Assert.Equal({"24001:150:1", "24002:75:"},
                population.PotentialEligibleDetail.Select(Function(d) d.ZCTA & ":" & d.Count & ":" & d.WICCategoryID).ToArray())
        Finally
            ' Deleting in Finally removes the temporary file even when an assertion fails.
            File.Delete(name)
        End Try
    End Sub

    <Theory>
    <InlineData("C", ",,,,Nowhere County,,,,,10", "County")>
    <InlineData("T", ",,,,,,,,,10", "Census Tract")>
    Public Sub ARowFailingTwoLevelChecksCountsOnceAgainstTheTrailer(unitType As String, row As String, levelName As String)
        ' Unit type C with only a county name, or T with no locating value, leaves the row
        ' unmatched. The message still counts it once and names the level, which agrees with the
        ' trailer of 1.
        Dim name = PopulationFile(".csv", "AreaE unmatched set,06012024,2024,AreaE unmatched rows," & unitType & "|" & row & "|1")
        Try
            Dim population As New PotentialEligible
            Dim message As String = Nothing
            Assert.True(population.ProcessPotentialEligibleData(name, message))
            Assert.Equal("1 record(s) not matched to location type: " & levelName & " . ", message)
        Finally
            File.Delete(name)
        End Try
    End Sub

    <Theory>
    <InlineData(".txt", "AreaE set,06012024,2024,Desc,Y|,,,,,,,,24001,1|1", "Uploaded file format is invalid. ")>
    <InlineData(".csv", "AreaE set,06012024,2024,Desc", "Either the file is empty or the header row has more than expected values. ")>
    <InlineData(".csv", "", "Either the file is empty or the header row has more than expected values. ")>
    <InlineData(".csv", ",06012024,2024,Desc,Y", "Potential eligible population set name is missing. ")>
    <InlineData(".csv", "AreaE set,2024-06,2024,Desc,Y", "Potential eligible population estimated date is missing or is not in the correct format. ")>
    <InlineData(".csv", "AreaE set,06012024,0,Desc,Y", "Potential eligible population represented year is missing. ")>
    <InlineData(".csv", "AreaE set,06012024,2024,,Y", "Potential Eligible data set description is missing. ")>
    <InlineData(".csv", "AreaE set,06012024,2024,Desc,y", "Potential eligible population unit type is missing. ")>
    <InlineData(".csv", "AreaE set,06012024,2024,Desc,Y|,,,,,,,,24001,none|1", "Missing Unit Population count value (s). ")>
    <InlineData(".csv", "AreaE set,06012024,2024,Desc,Y|,,,,,,,,24001,10|5", "Error importing Potential Eligible Data.  Expected 5 records, received 1. ")>
    <InlineData(".csv", "AreaE set,06012024,2024,Desc,Y|,,,,,,,,24001,10||1", "Missing Trailer value. ")>
    <InlineData(".csv", "AreaE set,06012024,2024,Desc,Y|,,,,24001,10|1", "Potential eligible population record has fewer than expected values. ")>
    <InlineData(".CSV", "AreaE set,06012024,2024,Desc,Y|,,,,,,,,24001,10|5", "Error importing Potential Eligible Data.  Expected 5 records, received 1. ")>
    Public Sub PopulationFileWithAMissingOrWrongValueIsNotSaved(extension As String, lines As String, expected As String)
        ' Every row fails before saving, so ID stays 0. The failures are: the .txt extension; a
        ' four-value header or an empty file; a missing name; a date not in month-day-year digits;
        ' year 0; a blank description; lowercase "y"; a count of "none"; a trailer of 5 for one
        ' row; an empty line where the trailer belongs; and a six-value row. ".CSV" passes the
        ' extension check and reaches the trailer count.
        Dim name = PopulationFile(extension, lines)
        Try
            Dim population As New PotentialEligible
            Dim message As String = Nothing
            Assert.False(population.ProcessPotentialEligibleData(name, message))
            Assert.Equal(expected, message)
            Assert.Equal(0, population.ID)
        Finally
            File.Delete(name)
        End Try
    End Sub

    Private Shared Function RestartedGroups() As String()
        ' The listener collects whatever the batch code writes through Trace, so the log lines can
        ' be returned along with the results.
        Dim logged As New StringWriter
        Trace.Listeners.Add(New TextWriterTraceListener(logged))
        Dim results As New List(Of String)
        ' no state agency kept: the Medicaid claims file cannot tell the state
        results.Add("837 " & BatchProcessGroup.RestartProcess(BatchGroups.VaMedicaidClaims837File))
        ' the first agency is in West Virginia: the Virginia-only files have nothing to do
        DataServices.InMemoryDataService.Keep(New StateAgency With {.StateID = StateID.WV}, New StateAgency With {.StateID = StateID.VA})
        results.Add("837 " & BatchProcessGroup.RestartProcess(BatchGroups.VaMedicaidClaims837File))
        results.Add("835 " & BatchProcessGroup.RestartProcess(BatchGroups.VaMedicaidAdvice835File))
        results.Add("compliance " & BatchProcessGroup.RestartProcess(BatchGroups.ComplianceBuyUpdate))
        ' 9999 is cast to BatchGroups although no named group has that value, and its restart is
        ' expected to return False.
        results.Add("unknown " & BatchProcessGroup.RestartProcess(CType(9999, BatchGroups)))
        Trace.Flush()
        ' Log lines may end in CR LF or in LF alone. For a restartable-group error only the last
        ' two " | " parts are kept, and exception lines starting with "System." are kept whole.
        For Each line In logged.ToString().Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            If line.Contains("restartable") Then
                Dim parts = line.Split({" | "}, StringSplitOptions.None)
                results.Add(parts(parts.Length - 2) & " | " & parts(parts.Length - 1))
            ElseIf line.StartsWith("System.") Then
                results.Add(line)
            End If
        Next
        Return results.ToArray()
    End Function

    <Fact>
    Public Sub RestartingAGroupRunsItsJobAndLogsAFailureUnderTheGroupsName()
        Dim lines = OwnStoreRunner.RunInOwnStore(AddressOf RestartedGroups)
        ' Without an agency, the 837 restart fails with a NullReferenceException and returns
        ' False. Once agencies are kept, the 837, 835 and compliance restarts return True.
        ' Failures are logged under the group's name and number, or under the number twice when no
        ' name exists.
        Assert.Equal({"837 False", "837 True", "835 True", "compliance True", "unknown False",
            "Batch | Error while executing restartable process group VaMedicaidClaims837File (58).",
            "System.NullReferenceException: Object reference not set to an instance of an object",
            "Batch | Error while executing restartable process group 9999 (9999).",
            "System.ArgumentException: Invalid batch group argument: 9999"}, lines)
    End Sub

End Class
