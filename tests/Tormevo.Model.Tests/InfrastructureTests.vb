Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Xml.Linq
Imports Tormevo.Framework

''' <summary>Data services, clock, lookups, network and shared utilities (IDs 98xx).</summary>
Public Class InfrastructureTests

    Private Shared Sub Keep(ParamArray items As Object())
        ' Rows kept in the in-memory data service are what the lookups below, such as
        ' GetByFipsCode and GetStateZipcodes, find.
        Global.DataServices.InMemoryDataService.Keep(items)
    End Sub

    <Fact>
    Public Sub DataServiceAssemblyPathIsJoinedToTheModelsFolder()
        Dim folder = Path.GetDirectoryName(GetType(ModelBase).Assembly.Location)
        ' The relative path is joined with a backslash to the folder of the assembly that holds
        ' ModelBase.
        Assert.Equal(folder & "\Services\Data.dll", DataServicesFactory.AppendExecutingAssemblyLocation("Services\Data.dll"))
    End Sub

    <Fact>
    Public Sub ResettingConnectionsRecreatesEveryServiceTheLoginOneIncluded()
        Dim login = DataServicesFactory.GetLoginDataservice()
        Dim common = DataServicesFactory.GetCommonDataservice()
        ' The login service is handed out as the same instance on repeated calls until a reset.
        Assert.Same(login, DataServicesFactory.GetLoginDataservice())
        DataServicesFactory.ResetDataServiceConnections()
        Assert.NotSame(common, DataServicesFactory.GetCommonDataservice())
        ' After a reset, both the common and the login services are new instances.
        Assert.NotSame(login, DataServicesFactory.GetLoginDataservice())
    End Sub

    <Fact>
    Public Sub ServerClockGivesTheLastDayOfTheMonthAndCapsAdditions()
        Dim today = Date.Today
        Assert.Equal(New Date(today.Year, today.Month, Date.DaysInMonth(today.Year, today.Month)), TormevoDate.GetLastDayOfMonth())
        ' Ten days ahead on the server clock equals Date.Today plus ten days.
        Assert.Equal(today.AddDays(10), TormevoDate.AddDays(10))
        ' 5,000,000 days would run past Date.MaxValue, and the result is capped there instead of
        ' throwing.
        Assert.Equal(Date.MaxValue, TormevoDate.AddDays(5000000))
    End Sub

    <Fact>
    Public Sub CountyIsFoundByFipsCodeAndClonedWithoutItsID()
        Keep(New County With {.FIPSCode = "98001", .CountyName = "AreaN County", .State = "TX"})
        Dim found = County.GetByFipsCode("98001")
        Assert.Equal("AreaN County", found.CountyName)
        ' The clone copies FIPS code, name and state but leaves ID at 0.
        Dim copy = DirectCast(found.Clone(), County)
        Assert.Equal({"98001", "AreaN County", "TX"}, {copy.FIPSCode, copy.CountyName, copy.State})
        Assert.Equal(0, copy.ID)
    End Sub

    <Fact>
    Public Sub StateZipCodesAreThoseOfThatState()
        Keep(New ZipCode With {.Code = "98101", .StateID = 9801}, New ZipCode With {.Code = "98102", .StateID = 9801}, New ZipCode With {.Code = "98201", .StateID = 9802})
        ' The code of state 9802 is left out. The codes are sorted because the order returned is
        ' not asserted.
        Assert.Equal({"98101", "98102"}, ZipCode.GetStateZipcodes(9801).Select(Function(z) z.Code).OrderBy(Function(c) c))
    End Sub

    <Theory>
    <InlineData("12 Main St", "Suite 4", "Austin", "787011234", "12 Main St Suite 4, AUSTIN, TX 78701-1234")>
    <InlineData("12 Main St", Nothing, Nothing, "78701", "12 Main St, TX 78701")>
    Public Sub FullAddressReadsAsOneLine(street1 As String, street2 As String, city As String, zip As String, expected As String)
        Dim address As New Address With {.StreetAddress1 = street1, .StreetAddress2 = street2, .City = city, .ZipCode = zip, .State = New Lookup.State With {.Abbreviation = "TX"}}
        ' The first row joins the street lines with a space, upper-cases the city and splits a
        ' nine-digit zip as 5-4. The second drops the missing street line and city along with
        ' their separators.
        Assert.Equal(expected, address.GetFullAddress())
    End Sub

    <Fact>
    Public Sub GeocodingAsksTheServiceAboutTheGivenAddress()
        ' the test's App.config points GeoCoder_BaseAddress at the stand-in's loopback port
        Using service As New Global.Geocoder.GeocodeService(System.Configuration.ConfigurationManager.AppSettings("GeoCoder_BaseAddress"))
            ' This registers one known place with its coordinates before GeoCoder is asked about
            ' it.
            service.AddPlace("1 Capitol Ave, Austin, TX", 30.2747D, -97.7404D)
            Dim found = GeoCoder.GetGeocodeData("1 Capitol Ave, Austin, TX")
            Assert.Equal("OK", found.Root.Element("status").Value)
            Dim location = found.Root.Element("result").Element("geometry").Element("location")
            ' The coordinates come back as text, in the same digits that were registered.
            Assert.Equal("30.2747", location.Element("lat").Value)
            Assert.Equal("-97.7404", location.Element("lng").Value)
            ' An unknown address still returns a document, with the status ZERO_RESULTS.
            Assert.Equal("ZERO_RESULTS", GeoCoder.GetGeocodeData("nowhere at all").Root.Element("status").Value)
        End Using
        ' the service gone, the failure comes back as Nothing
        Assert.Null(GeoCoder.GetGeocodeData("1 Capitol Ave, Austin, TX"))
    End Sub

    <Theory>
    <InlineData("server at 10.20.30.40 port 80", True)>
    <InlineData("256.1.1.1", False)>
    Public Sub AnIPv4AddressIsFoundAnywhereInTheText(text As String, expected As Boolean)
        Assert.Equal(expected, TCPIPCommunications.IsIPAddress(text))
    End Sub

    <Fact>
    Public Sub ServerIsAvailableOnlyWhileItsPortListens()
        ' Port 0 lets the system choose a free port, which is read back from LocalEndpoint.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port = CType(listener.LocalEndpoint, IPEndPoint).Port
        Try
            Assert.Equal("127.0.0.1", TCPIPCommunications.GetIPAddress("127.0.0.1"))
            ' The last argument is a timeout of 3000 milliseconds.
            Assert.True(TCPIPCommunications.IsServerAvailable("127.0.0.1", port, 3000))
        Finally
            ' Finally stops the listener even when an assertion fails.
            listener.Stop()
        End Try
        ' Once the listener has stopped, the same port refuses connections and is reported
        ' unavailable within 1000 milliseconds.
        Assert.False(TCPIPCommunications.IsServerAvailable("127.0.0.1", port, 1000))
    End Sub

    <Fact>
    Public Sub StoreParametersSkipEmptyValuesAndNameThemWithAt()
        Dim parameters As New ObjectParameters
        parameters.Add("Active", CType(True, Boolean?))
        parameters.Add("Closed", CType(Nothing, Boolean?))
        parameters.Add("@Name", "")
        parameters.Add("Since", Date.MinValue)
        parameters.Add("ClinicID", 9801)
        ' A null Boolean?, an empty string and Date.MinValue are all left out. Names get an @
        ' prefix, and "@Name" drops out only because its value is empty.
        Dim sql = parameters.ToStoreQueryArray()
        Assert.Equal({"@Active", "@ClinicID"}, sql.Select(Function(p) p.ParameterName))
        Assert.Equal(System.Data.SqlDbType.Bit, sql(0).SqlDbType)
        ' True is sent as the Bit value 1.
        Assert.Equal(1, CInt(sql(0).Value))
    End Sub

    <Fact>
    Public Sub IsInComparesStringsWithoutCaseAndMergeRangeAddsOnlyNewItems()
        ' The string comparison ignores case.
        Assert.True("wic".IsIn("SNAP", "WIC"))
        ' A Nothing string is in no list.
        Assert.False(CType(Nothing, String).IsIn("WIC"))
        Assert.True(CType(3, Integer?).IsNotIn(1, 2))
        Dim list As New List(Of Integer) From {1, 2}
        ' 2 is already present and is skipped, and 3 is added once despite appearing twice.
        list.MergeRange({2, 3, 3})
        Assert.Equal({1, 2, 3}, list)
    End Sub

    <Fact>
    Public Sub NullTolerantHelpersReplacePadAndCast()
        ' Only the first occurrence is replaced.
        Assert.Equal("a+b-c", NullableExtensions.ReplaceFirst("a-b-c", "-", "+"))
        ' The list holds "7" left-padded with "0" to each length from 1 to 3.
        Assert.Equal({"7", "07", "007"}, "7".ToPaddedList(3, "0", True))
        ' A string that cannot be converted gives the type's default, 0.
        Assert.Equal(0, NullableExtensions.SafeCastToType(Of Integer)("x"))
        Assert.Equal(CType(12, Integer?), NullableExtensions.SafeCastToType(Of Integer?)("12"))
        Assert.True(CType(Nothing, Integer?).IsEmpty())
        ' A null decimal formats to empty text rather than to "0.00".
        Assert.Equal(String.Empty, NullableExtensions.ToString(CType(Nothing, Decimal?), "0.00"))
    End Sub

    <Fact>
    Public Sub SafeCastConvertsToNullableByteAndFallsBackForCharAndGuid()
        Assert.Equal(CType(12, Byte?), NullableExtensions.SafeCastToType(Of Byte?)("12"))
        ' A Char cannot be cast from 5 and falls back to ChrW(0).
        Assert.Equal(ChrW(0), NullableExtensions.SafeCastToType(Of Char)(5))
        ' An unparsable Guid falls back to Guid.Empty.
        Assert.Equal(Guid.Empty, NullableExtensions.SafeCastToType(Of Guid)("x"))
    End Sub

    <Fact>
    Public Sub CountyFilterAndQueriesFindCountiesByID()
        Dim a As New County With {.ID = 9811, .CountyName = "A"}
        Dim b As New County With {.ID = 9812, .CountyName = "B"}
        Dim c As New County With {.ID = 9813, .CountyName = "C"}
        ' The filter keeps the counties whose IDs are listed, in their original order.
        Assert.Equal({"A", "C"}, (New CountyFilter With {.IDs = {9811, 9813}}).Search(a, b, c).Select(Function(x) x.CountyName))
        ' The same instance is returned, not a copy.
        Assert.Same(b, Queries.GetCountyByID(9812, New List(Of County) From {a, b, c}))
    End Sub

    <Fact>
    Public Sub EachKindIsFoundByIDAmongTheGivenItemsAndNothingInNothing()
        Assert.True(FoundByID(Of Vendor)(AddressOf Queries.GetVendorByID))
        Assert.True(FoundByID(Of VendorAuthorization)(AddressOf Queries.GetVendorAuthorizationByID))
        Assert.True(FoundByID(Of Lookup.VendorAuthorizationStatus)(AddressOf Queries.GetVendorAuthorizationStatusByID))
        Assert.True(FoundByID(Of Lookup.VendorOwnershipType)(AddressOf Queries.GetVendorOwnershipTypeByID))
        Assert.True(FoundByID(Of Lookup.VendorStoreType)(AddressOf Queries.GetVendorStoreTypeByID))
        Assert.True(FoundByID(Of LocalAgency)(AddressOf Queries.GetLocalAgencyByID))
        Assert.True(FoundByID(Of ZipCode)(AddressOf Queries.GetZipCodeByID))
        Assert.True(FoundByID(Of VendorParent)(AddressOf Queries.GetVendorParentByID))
        Assert.True(FoundByID(Of Lookup.CommunicationPreference)(AddressOf Queries.GetCommunicationPreferenceByID))
        Dim current As New VendorWICIdHistory With {.VendorID = 7, .VendorWICId = "V2", .StartDate = #1/1/2020#}
        Dim history As New List(Of VendorWICIdHistory) From {New VendorWICIdHistory With {.VendorID = 7, .VendorWICId = "V1", .StartDate = #1/1/2019#, .EndDate = #12/31/2019#}, current}
        ' V1 ended in 2019, and the open-ended V2 record that starts in 2020 covers June 2024, so
        ' that very instance is returned.
        Assert.Same(current, Queries.GetVendorWicID(7, #6/1/2024#, #6/30/2024#, history))
    End Sub

    Private Shared Function FoundByID(Of T As {ModelBase, New})(find As Func(Of Integer?, IEnumerable(Of T), T)) As Boolean
        ' Each finder must return the very instance with ID 9822 out of two items, and Nothing
        ' when the list itself is Nothing.
        Dim wanted As New T With {.ID = 9822}
        Return find(9822, {New T With {.ID = 9821}, wanted}) Is wanted AndAlso find(9822, Nothing) Is Nothing
    End Function

    <Fact>
    Public Sub EntitiesCompareByIDAndTheFixupCollectionIgnoresDuplicates()
        Dim comparer As New EntityEqualityComparer
        ' Equality goes by ID alone, so different names do not matter.
        Assert.True(comparer.Equals(New County With {.ID = 5, .CountyName = "x"}, New County With {.ID = 5, .CountyName = "y"}))
        ' Three entities over two distinct IDs collapse to 2.
        Assert.Equal(2, {New County With {.ID = 1}, New County With {.ID = 1}, New County With {.ID = 2}}.Cast(Of ModelBase)().Distinct(comparer).Count())
        Dim item As New County
        Dim collection As New FixupCollection(Of County) From {item, item}
        ' Adding the same instance twice leaves one entry.
        Assert.Equal(1, collection.Count)
    End Sub

    <Fact>
    Public Sub ValidationMessagesSplitIntoErrorsAndWarnings()
        Dim model As New ModelBaseWithBindingNotification
        model.AddValidationError("Name", "Name is required.")
        model.AddValidationError("Name", "Name is required.")
        model.AddValidationError("Phone", "Phone looks short.", True)
        ' The duplicate error appears once, and the warning, added with True, is kept apart from
        ' the errors.
        Assert.Equal("Name is required.", model.ErrorString)
        Assert.Equal("Phone looks short.", model.WarningString)
        Assert.False(model.IsValid)
        model.ClearValidationError("Name")
        ' Clearing Name removes its error while the warning remains.
        Assert.False(model.HasError)
        model.ClearValidationErrors()
        ' Once every message is cleared, the model is valid.
        Assert.True(model.IsValid)
    End Sub

    <Fact>
    Public Sub TimeOfDayIsStoredAsUtcAndReadBackLocal()
        Dim span As New TimespanBase With {.StartTime = New TimeSpan(8, 30, 0), .EndTime = New TimeSpan(17, 0, 0)}
        Assert.Equal(New TimeSpan(8, 30, 0), span.StartTime)
        Assert.Equal(New TimeSpan(17, 0, 0), span.EndTime)
        ' The times are stored in UTC and read back as the local time of day that was set.
        Assert.Equal(DateTimeKind.Utc, span.StartUTCTime.Kind)
    End Sub

    <Fact>
    Public Sub EnumDescriptionsMapBothWays()
        Assert.Equal("Agency Level", Enums.GetDescription(Enums.CommunicationLevel.AgencyLevel))
        ' Parsing from the description ignores case.
        Assert.Equal(Enums.CommunicationLevel.CurrentUser, Enums.FromEnumStringValue(Of Enums.CommunicationLevel)("current user"))
        ' A numeric string parses as the underlying value.
        Assert.Equal(Enums.ReportCategoryToNavModule.Caseload, Enums.FromEnumStringValue(Of Enums.ReportCategoryToNavModule)("5"))
        ' Text that matches no member throws InvalidOperationException.
        Assert.Throws(Of InvalidOperationException)(Function() Enums.FromEnumStringValue(Of Enums.CommunicationLevel)("Nobody"))
    End Sub

    <Fact>
    Public Sub SortDescriptionsBecomeAnOrderByString()
        Dim sorts As New List(Of SortDescription) From {New SortDescription("Name", ListSortDirection.Ascending), New SortDescription("Date", ListSortDirection.Descending)}
        ' Each entry is the name, the direction and a trailing space, joined by ", ".
        Assert.Equal("Name ASC , Date DESC ", SortDescription.GetSortString(sorts))
        ' An empty list gives Nothing rather than empty text.
        Assert.Null(SortDescription.GetSortString(New List(Of SortDescription)))
        Assert.True(sorts(0) <> sorts(1))
        ' A blank property name throws ArgumentNullException.
        Assert.Throws(Of ArgumentNullException)(Function() New SortDescription(" ", ListSortDirection.Ascending))
    End Sub

    ' a CSV line written by WriteCSVValue (TIP report detail line)
    <Fact>
    Public Sub TipDetailLineIsWrittenAsCsvWithQuotedCommas()
        Dim detail As New TIPReportDetail With {.AgencyCode = " TX ", .FiscalYear = "2024", .VendorName = "Joe's, Market"}
        Dim stream As New MemoryStream
        ' Disposing the writer flushes it into the stream, and ToArray can still read the bytes
        ' afterwards.
        Using writer As New StreamWriter(stream)
            detail.WriteCSV(writer)
        End Using
        ' Any byte-order mark is trimmed before the text is compared.
        Dim line = System.Text.Encoding.UTF8.GetString(stream.ToArray()).TrimStart(ChrW(&HFEFF))
        ' Training and RiskDesignation default to N, the redemption amount to 0.00 and the months to 0
        Assert.StartsWith("TX,2024,,,N,,N,,""Joe's, Market"",,,,,,,,0.00,0,", line)
        Assert.EndsWith(Environment.NewLine, line)
    End Sub

End Class
