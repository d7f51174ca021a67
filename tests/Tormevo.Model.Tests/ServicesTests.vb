Imports System.Data
Imports Tormevo.Framework

''' <summary>Cache, configuration, lookups, reference tables and services (IDs 981xx).</summary>
Public Class ServicesTests

    Private Shared Sub Keep(ParamArray items As Object())
        ' Puts the given objects into the in-memory data service so the configuration, lookup and
        ' service calls below find them.
        Global.DataServices.InMemoryDataService.Keep(items)
    End Sub

    <Fact>
    Public Sub CachedItemIsCreatedOnceAndReloadedWhenTheSourceIsNewer()
        Dim created As Integer = 0
        Dim sourceModified As Date = Date.MinValue
        ' The cache is built from a tuple of type, two integers, a function that creates the item
        ' for an ID and a function that gives the source's last-modified time for an ID.
        Dim cache As New CacheFramework(Tuple.Create(Of Type, Integer, Integer, Func(Of Integer, ICacheableWithID), Func(Of Integer, Date))(
            GetType(County), 10, 600,
            Function(id)
                ' created counts calls to the create function, so the number in the name shows
                ' which load produced the item.
                created += 1
                Return New County With {.ID = id, .CountyName = "AreaN " & created}
            End Function,
            Function(id) sourceModified))
        Assert.Equal("AreaN 1", cache.Retrieve(Of County)(98101).CountyName)
        Threading.Thread.Sleep(20)
        ' The source time is still MinValue, not newer than the cached item, so the second read
        ' returns the first load.
        Assert.Equal("AreaN 1", cache.Retrieve(Of County)(98101).CountyName)
        ' MaxValue is later than any time the item could have been cached, so the next read
        ' reloads it as "AreaN 2".
        sourceModified = Date.MaxValue
        Threading.Thread.Sleep(20)
        Assert.Equal("AreaN 2", cache.Retrieve(Of County)(98101).CountyName)
        cache.Remove(GetType(County), 98101)
        ' Remove drops the item, so the next read calls the create function a third time.
        Assert.Equal("AreaN 3", cache.Retrieve(Of County)(98101).CountyName)
    End Sub

    <Fact>
    Public Sub AnItemOfATypeRegisteredWithoutFunctionsStaysCachedByID()
        ' The type is registered with no create or modified functions, so the cache can only hand
        ' back what was added to it.
        Dim cache As New CacheFramework(Tuple.Create(GetType(County), 10, 600))
        Dim county As New County With {.ID = 98104, .CountyName = "AreaN kept"}
        cache.Add(county)
        Threading.Thread.Sleep(20)
        ' Same: the cached instance itself comes back by ID.
        Assert.Same(county, cache.Retrieve(Of County)(98104))
    End Sub

    <Fact>
    Public Sub AnUncachedItemOfABaseRegisteredTypeIsNothingByID()
        Dim cache As New CacheFramework
        cache.AddCacheableBaseType(GetType(ModelBase))
        ' The registered base type has no create function, so a County that was never added reads
        ' as Nothing.
        Assert.Null(cache.Retrieve(Of County)(98105))
    End Sub

    ' the cache's own isolated-storage setting, switched on for one instance only
    Private Shared Function StoringCache(cache As CacheFramework) As CacheFramework
        ' Reflection replaces the private field with a Lazy that yields True, affecting only this
        ' instance; if the field name did not match, GetField would return Nothing and SetValue
        ' would throw NullReferenceException.
        GetType(CacheFramework).GetField("m_CacheUtilizesIsolatedStorage", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(cache, New Lazy(Of Boolean)(Function() True))
        Return cache
    End Function

    <Fact>
    Public Sub AStoredItemRewrittenShorterIsReadBackFromStorage()
        Dim created As Integer = 0
        Dim names = {"AreaN county with a long name", "AreaN short", "AreaN read again"}
        Dim sourceModified As Date = #1/1/2024#
        Dim cache = StoringCache(New CacheFramework)
        cache.AddCacheableType(GetType(County), 10, 600, 0, True,
            Function(id)
                created += 1
                Return New County With {.ID = id, .CountyName = names(created - 1)}
            End Function,
            Function(id) sourceModified)
        ' This clears anything stored under 98102 by an earlier run, so the first read below has
        ' to create the item.
        cache.RemoveList(GetType(County), 98102)
        Try
            Assert.Equal(names(0), cache.Retrieve(Of County)(98102).CountyName)
            cache.Remove(GetType(County), 98102)
            sourceModified = Date.MaxValue
            Threading.Thread.Sleep(20)
            ' After the cache entry is removed and the source made newer, the item is created
            ' again with the shorter name, and the shorter text must read back intact.
            Assert.Equal(names(1), cache.Retrieve(Of County)(98102).CountyName)
            cache.Remove(GetType(County), 98102)
            ' The third read returns the second name without a new create call, which the count of
            ' 2 below confirms.
            Assert.Equal(names(1), cache.Retrieve(Of County)(98102).CountyName)
            Assert.Equal(2, created)
        Finally
            ' Clearing storage here means later runs do not start with this test's stored item.
            cache.RemoveList(GetType(County), 98102)
        End Try
    End Sub

    <Fact>
    Public Sub AStoredListRewrittenShorterIsReadBackFromStorage()
        Dim source As County() = {New County With {.ID = 1, .CountyName = "AreaN north"}, New County With {.ID = 2, .CountyName = "AreaN south"}}
        ' Each call builds a fresh cache, so no in-memory entry carries over and every read after
        ' the first goes through storage.
        Dim makeCache = Function(sourceModified As Date)
                            Dim cache = StoringCache(New CacheFramework)
                            cache.AddCacheableListType(GetType(County), 10, 600, 0, True, Function(id) source, Function(id) sourceModified)
                            Return cache
                        End Function
        makeCache(Date.MinValue).RemoveList(GetType(County), 98103)
        Try
            ' the second read finds the file, so the store's version marker is written by now
            makeCache(Date.MinValue).RetrieveList(Of County)(98103)
            makeCache(Date.MinValue).RetrieveList(Of County)(98103)
            source = {source(0)}
            Threading.Thread.Sleep(20)
            ' The source now holds one county, and with a newer modified time the stored list is
            ' replaced by it.
            Assert.Equal(1, makeCache(Date.MaxValue).RetrieveList(Of County)(98103).Count())
            source = {}
            ' The source is empty but not newer, so the one-item list comes from storage rather
            ' than from the source.
            Assert.Equal(1, makeCache(Date.MinValue).RetrieveList(Of County)(98103).Count())
        Finally
            makeCache(Date.MinValue).RemoveList(GetType(County), 98103)
        End Try
    End Sub

    <Fact>
    Public Sub ApplicationCacheLoadsTheAgencyListFromTheService()
        Keep(New LocalAgency With {.ID = 98110, .LocalAgencyName = "AreaN Agency"})
        ' Dropping the cached agency list makes GetLocalAgency load it again from the service,
        ' which now holds the kept agency.
        Cache.RemoveList(GetType(LocalAgency), 0)
        Assert.Equal("AreaN Agency", LocalAgency.GetLocalAgency(98110).LocalAgencyName)
    End Sub

    <Fact>
    Public Sub RefreshedLookupGivesTheBatchProcessNameByID()
        Keep(New Lookup.BatchProcess With {.ID = 98120, .Name = "AreaN nightly run"})
        ' The lookup is refreshed by name so the kept batch process is read in.
        Configuration.Current.RequestRefreshLookup("BatchProcesses")
        Assert.Equal("AreaN nightly run", Lookup.BatchProcess.GetName(CType(98120, Lookup.BatchProcessEnum)))
        ' An ID with no kept batch process gives Nothing.
        Assert.Null(Lookup.BatchProcess.GetName(CType(98129, Lookup.BatchProcessEnum)))
    End Sub

    ' the clean copy must leave the cached lookup alone
    <Fact>
    Public Sub CleanCopyOfHealthConditionsLeavesTheCachedLookupsCommentThread()
        Keep(New Lookup.HealthCondition With {.ID = 98130, .Name = "AreaN anemia", .HealthConditionTypeID = 98131, .CommentThreadID = 7})
        ' Clearing the cached list makes the next call load health conditions again, including the
        ' kept one.
        Configuration.Current.HealthConditions = Nothing
        Dim copy = Configuration.Current.GetCleanCopyOfHealthConditions(98131).Single()
        Assert.Equal("AreaN anemia", copy.Name)
        ' The copy has its CommentThreadID cleared, while the cached record keeps 7, as the next
        ' assert checks.
        Assert.Null(copy.CommentThreadID)
        Assert.Equal(CType(7, Integer?), Configuration.Current.HealthConditions.Single(Function(h) h.ID = 98130).CommentThreadID)
    End Sub

    <Fact>
    Public Sub BooleanFlagIsReadByNameAndUnknownNamesCountAsEnabled()
        Dim current = SystemConfiguration.Current
        ' The shared value is saved here and restored in Finally, so other tests see the original
        ' setting.
        Dim previous = current.RestrictVendorManagementToLocalAgencies
        Try
            current.RestrictVendorManagementToLocalAgencies = False
            ' The all-lower-case name still matches the property, so name matching ignores case.
            Assert.False(SystemConfiguration.GetEnabledValue("restrictvendormanagementtolocalagencies"))
            ' GetDisabledValue gives the opposite of GetEnabledValue for the same flag.
            Assert.True(SystemConfiguration.GetDisabledValue("RestrictVendorManagementToLocalAgencies"))
            current.RestrictVendorManagementToLocalAgencies = True
            Assert.True(SystemConfiguration.GetEnabledValue("RestrictVendorManagementToLocalAgencies"))
            ' A name that matches no flag counts as enabled.
            Assert.True(SystemConfiguration.GetEnabledValue("NoSuchAreaNFlag"))
        Finally
            current.RestrictVendorManagementToLocalAgencies = previous
        End Try
    End Sub

    <Fact>
    Public Sub SavedConfigurationIsTheXmlTheLoginServiceGivesBack()
        SystemConfiguration.Current.Save()
        Dim text = DataServicesFactory.GetLoginDataservice().GetSystemConfiguration()
        ' The text the login service returns deserializes back into a SystemConfiguration, so Save
        ' stores the configuration as XML.
        Dim back = CType(New System.Xml.Serialization.XmlSerializer(GetType(SystemConfiguration)).Deserialize(New IO.StringReader(text)), SystemConfiguration)
        Assert.Equal(SystemConfiguration.Current.EMailFromAddress, back.EMailFromAddress)
    End Sub

    <Theory>
    <InlineData(True, 90)>
    <InlineData(False, 0)>
    Public Sub ProbationDaysAddUpOnlyForProbationableVendors(probationable As Boolean, days As Integer)
        Dim configuration As New SystemConfiguration With {.Probationable = probationable, .FirstProbationAlertDays = 30, .ProbationEndDays = 60}
        ' With Probationable set, the days add up to 30 + 60 = 90; without it they are 0.
        Assert.Equal(days, configuration.GetVendorProbationaryDays())
        ' A new instance already carries the default from-address.
        Assert.Equal("no-reply@WIC.com", configuration.EMailFromAddress)
    End Sub

    <Fact>
    Public Sub ForeignTableRecordsKeepTheirKeyButDropAuditColumns()
        Dim table As New DataTable("AreaNRegion")
        For Each column In {"ID", "Name", "CreatedDate", "CreatedByAppUserID", "LastModifiedDate"}
            table.Columns.Add(column)
        Next
        ' The kept table has the key, a name and three audit columns.
        Keep(table)
        ' "…Parent" names the same table a second time
        Dim records = Lookup.ReferenceTable.GetForeignTableRecords("AreaNRegionParent")
        ' The name with the "Parent" suffix reads the same table, and only ID and Name survive;
        ' the audit columns are dropped.
        Assert.Equal({"ID", "Name"}, records.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName))
        ' a table the metadata does not list may be added to, and has no foreign-table mapping
        Assert.True((New Lookup.ReferenceTable With {.Name = "AreaNRegion"}).IsAllowAdd)
        Assert.Null(Lookup.ReferenceTable.GetActualForeignTableName("FormulaSupplier", "MailingAddressID"))
    End Sub

    <Fact>
    Public Sub FtpSettingsAreSavedAndABlankPasswordClearsTheStoredOne()
        Dim ftp As New FtpConfig With {.FtpConfigTypeID = 98160, .UserName = "arean"}
        ftp.Password = "   "
        ' A blank password clears the stored encrypted value to Nothing.
        Assert.Null(ftp.PasswordE)
        ' Whitespace is trimmed, so the password reads as an empty string.
        Assert.Equal("", ftp.Password)
        ftp.Save()
        ' The saved settings are read back by their FtpConfigTypeID.
        Assert.Equal("arean", FtpConfig.GetFtpConfig(98160).UserName)
    End Sub

    ' a password cleared and then given again is stored again
    <Fact>
    Public Sub AnFtpPasswordClearedAndSetAgainIsStoredAgain()
        Dim ftp As New FtpConfig With {.FtpConfigTypeID = 98161}
        ftp.Password = "arean-secret"
        ' A non-blank password fills PasswordE.
        Assert.NotNull(ftp.PasswordE)
        ftp.Password = ""
        Assert.Null(ftp.PasswordE)
        ftp.Password = "arean-secret"
        Assert.NotNull(ftp.PasswordE)
    End Sub

    <Fact>
    Public Sub AMachineNeverForcedToCheckInIsNotReportedSo()
        ' A machine name with no forced check-in record gives False.
        Assert.False(ForcedCheckIn.CheckIfMachineWasForceCheckedIn("AREAN-LAPTOP"))
    End Sub

    <Theory>
    <InlineData(120.0, 4L, 30.0)>
    <InlineData(Nothing, 4L, Nothing)>
    Public Sub AverageFunctionTimeIsTheTotalOverTheCount(total As Double?, count As Long, expected As Double?)
        Dim statistics As New FunctionalStatistics With {.AggregateTime = total, .FunctionFrequency = count}
        ' 120 / 4 = 30; a Nothing total gives a Nothing average.
        Assert.Equal(expected, statistics.AverageFunctionTime)
    End Sub

    <Fact>
    Public Sub FunctionStatisticsComeFromTheService()
        Keep(New FunctionalStatistics With {.AggregateTime = 98190.0, .FunctionFrequency = 10})
        ' The record is picked out by its unique AggregateTime, and its average is 98190 / 10 =
        ' 9819.
        Dim row = (New FunctionalStatistics).GetAggregateRecordsForAllFunctions(Nothing, #1/1/2024#, #1/31/2024#, Nothing, Nothing).Single(Function(s) s.AggregateTime = 98190.0)
        Assert.Equal(9819.0, row.AverageFunctionTime)
    End Sub

    ' per-clinic configuration through the cache
    <Fact>
    Public Sub ClinicConfigurationIsReadThroughTheCacheByClinic()
        Keep(New ClinicConfiguration With {.ClinicID = 98170})
        ' The configuration is found through the cache by ClinicID.
        Assert.Equal(98170, ClinicConfiguration.GetClinicConfiguration(98170).ClinicID)
        Dim configuration As New ClinicConfiguration
        configuration.PrinterPassword = " "
        ' A whitespace printer password is trimmed to an empty string.
        Assert.Equal("", configuration.PrinterPassword)
    End Sub

    ' a printer password set again after it was cleared is stored again
    <Fact>
    Public Sub APrinterPasswordSetAgainAfterClearingIsStored()
        Dim configuration As New ClinicConfiguration
        configuration.PrinterPassword = "G33 secret"
        configuration.PrinterPassword = ""
        ' Clearing the password also clears the encrypted value.
        Assert.Null(configuration.PrinterPasswordE)
        configuration.PrinterPassword = "G33 secret"
        Assert.NotNull(configuration.PrinterPasswordE)
    End Sub

    <Fact>
    Public Sub MonitoringAreasAreListedPerClinicMonitoring()
        Keep(New ClinicMonitoringToMonitoringFunctionalArea With {.ClinicMonitoringID = 98180}, New ClinicMonitoringToMonitoringFunctionalArea With {.ClinicMonitoringID = 98181})
        ' Two rows are kept for different monitoring IDs, and only the one for 98180 comes back.
        Assert.Single(LocalAgencyMonitoring.GetAllMonitoringFunctionalAreasByClinicMonitoringID(98180))
    End Sub

End Class
