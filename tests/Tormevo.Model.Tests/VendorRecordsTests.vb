Imports System.ComponentModel

''' <summary>Helpers of the vendor tests: objects kept in the data-service stand-in (IDs 7xxx).</summary>
Friend Module VendorTestData

    ''' <summary>
    ''' Hands every item to the in-memory data service as one array, so a test can keep mixed record
    ''' types in one call.
    ''' </summary>
    Public Sub KeepVendorData(ParamArray items As Object())
        Global.DataServices.InMemoryDataService.Keep(items)
    End Sub

    ''' <summary>
    ''' Adds the item only when no entry with the same ID is listed. This matters because
    ''' Configuration.Current's lists outlive a single test, and adding again would duplicate them.
    ''' </summary>
    Public Sub EnsureLookupItem(Of T As ModelBase)(list As IList(Of T), item As T)
        If Not list.Any(Function(o) o.ID = item.ID) Then list.Add(item)
    End Sub

End Module

''' <summary>Vendors, peer groups, violations and areas kept through the data services (IDs 7xxx).</summary>
Public Class VendorRecordsTests

    <Fact>
    Public Sub SearchCriteriaBecomeParametersWithCsvListsAndASortString()
        ' A non-paging filter starts at row 1 with 1000000 records per page, as the asserts below
        ' show.
        Dim f = VendorSearchFilter.CreateNonPagingFilter()
        f.VendorName = "Corner"
        f.PeerGroupIDs = New List(Of Integer) From {3, 7}
        ' An empty status list must not produce a parameter at all, just like the agency list that
        ' is never set.
        f.VendorStatusIDs = New List(Of Integer)
        ' A sort with no direction defaults to ASC, and the field name "FullAddress" is sent as
        ' the column Address1.
        f.AddSortFields("FullAddress", Nothing)
        f.AddSortFields("Name", "desc")
        ' A blank field name is dropped, so only two sort terms reach the string.
        f.AddSortFields(" ", "asc")
        Dim p = f.ToObjectParameters().ToDictionary(Function(o) o.Name, Function(o) o.Value)
        ' The ID list is sent as one comma-joined string, "3,7".
        Assert.Equal("3,7", p("PeerGroupIDs"))
        Assert.Equal("Corner", p("VendorName"))
        Assert.Equal(1, p("StartRow"))
        Assert.Equal(1000000, p("RecordsPerPage"))
        ' Each term is written as column, direction and a trailing space, joined by ", ", which
        ' gives "Address1 ASC , Name DESC ".
        Assert.Equal("Address1 ASC , Name DESC ", p("Sort"))
        Assert.False(p.ContainsKey("StatusIDs"))
        Assert.False(p.ContainsKey("LocalAgencyIDs"))
    End Sub

    <Fact>
    Public Sub ADisqualifiedVendorMayReapplyOnceEveryReapplyDateHasPassed()
        ' Authorization status 7 is kept for the vendor before the reapply rule is checked.
        KeepVendorData(New VendorAuthorization With {.VendorID = 7001, .VendorAuthorizationStatusID = 7})
        Dim v As New Vendor With {.ID = 7001}
        ' A reapply date of today already counts as passed, so with the appeal's outcome 2 the
        ' vendor may reapply.
        v.VendorDisqualifications.Add(New VendorDisqualification With {.VendorID = 7001, .EffectiveDate = Date.Today.AddYears(-1), .ReapplyDate = Date.Today})
        v.VendorAppeals.Add(New VendorAppeal With {.VendorAppealOutcomeID = 2})
        Assert.True(v.IsDisqualifiedReapplyEnabled)
        ' Adding a second disqualification whose reapply date is tomorrow blocks reapplying, since
        ' every reapply date must have passed.
        v.VendorDisqualifications.Add(New VendorDisqualification With {.VendorID = 7001, .EffectiveDate = Date.Today.AddMonths(-1), .ReapplyDate = Date.Today.AddDays(1)})
        Assert.False(v.IsDisqualifiedReapplyEnabled)
    End Sub

    <Fact>
    Public Sub AVendorIsCompletelyAppealedWhenNoAppealAwaitsAnOutcome()
        Dim v As New Vendor With {.ID = 7002}
        ' A vendor with no appeals counts as completely appealed.
        Assert.True(v.IsCompletelyAppealed)
        v.VendorAppeals.Add(New VendorAppeal With {.VendorAppealOutcomeID = Nothing})
        ' A single appeal whose outcome ID is Nothing is enough to make the answer False.
        Assert.False(v.IsCompletelyAppealed)
    End Sub

    <Fact>
    Public Sub ANewWicIDShowsWithItsVPrefix()
        Dim v As New Vendor With {.ID = 7003}
        ' The number is stored bare and shown with a "V" before it, so "7003" reads as "V7003".
        v.AddNewWicId("7003")
        Assert.Equal("V7003", v.WicId)
    End Sub

    <Fact>
    Public Sub TheHiddenMARPeerGroupIsLeftOutOfTheLists()
        KeepVendorData(New PeerGroup With {.ID = 7101, .Name = "AreaJ Small"}, New PeerGroup With {.ID = 7102, .Name = "AreaJ MAR"})
        Dim settings = SystemConfiguration.Current
        ' The flag is saved as 1 or 0 so both settings fit one Integer array. The Finally block
        ' puts both back, because SystemConfiguration.Current is shared by every test.
        Dim saved = {settings.HiddenMARPeerGroupID, If(settings.IsDedicatedAbove50PctPeerGroup, 1, 0)}
        Try
            settings.HiddenMARPeerGroupID = 7102
            settings.IsDedicatedAbove50PctPeerGroup = False
            Dim ids = PeerGroup.GetPeerGroupsExcludingMAR().Select(Function(g) g.ID).ToList()
            Assert.Contains(7101, ids)
            Assert.DoesNotContain(7102, ids)
            ' The "If" variant still lists the hidden group while IsDedicatedAbove50PctPeerGroup
            ' is False.
            Assert.Contains(7102, PeerGroup.GetPeerGroupsExcludingMARIf().Select(Function(g) g.ID))
            ' The MAR peer group ID is whatever HiddenMARPeerGroupID holds.
            Assert.Equal(7102, PeerGroup.GetMARPeerGroupID())
        Finally
            settings.HiddenMARPeerGroupID = saved(0)
            settings.IsDedicatedAbove50PctPeerGroup = saved(1) = 1
        End Try
    End Sub

    <Fact>
    Public Sub AuthorizedStatesReadAsSortedNamesAndUnknownStatesAreSkipped()
        ' The states are added to the shared lookup only when missing, so a rerun does not add
        ' them twice.
        EnsureLookupItem(Configuration.Current.AddressStates, New Lookup.State With {.ID = 7201, .Name = "Texas"})
        EnsureLookupItem(Configuration.Current.AddressStates, New Lookup.State With {.ID = 7202, .Name = "Ohio"})
        Dim op As New VendorOperation With {.ID = 7201}
        op.VendorOperationToStates.Add(New VendorOperationToState With {.StateID = 7201})
        ' State 7299 is in no lookup, so it is skipped rather than shown blank or raising an
        ' error.
        op.VendorOperationToStates.Add(New VendorOperationToState With {.StateID = 7299})
        op.VendorOperationToStates.Add(New VendorOperationToState With {.StateID = 7202})
        ' Names come back sorted and joined by ", ", so Texas, then Ohio, reads "Ohio, Texas".
        Assert.Equal("Ohio, Texas", op.GetAuthorizedStatesString())
    End Sub

    <Fact>
    Public Sub OperationsAreEqualFieldByFieldWithSalesToTheCent()
        Dim a As New VendorOperation With {.ID = 7202, .VendorID = 7004, .NumberOfRegisters = 3, .ActualTotalSales = 12.344D}
        Dim b As New VendorOperation With {.ID = 7202, .VendorID = 7004, .NumberOfRegisters = 3, .ActualTotalSales = 12.341D}
        ' Sales of 12.344 and 12.341 both come to 12.34 at the cent, so they compare equal; a
        ' different register count does not.
        Assert.True(a.IsEqualTo(b))
        b.NumberOfRegisters = 4
        Assert.False(a.IsEqualTo(b))
    End Sub

    <Fact>
    Public Sub AManagedFormIsSavedAndItsDeleteReportsSuccess()
        Dim form = New VendorManageForm With {.ctVendorFormID = 7301, .StartDate = #1/1/2091#, .IsActive = True}.Save()
        Assert.True(form.ID > 0)
        Assert.True(VendorManageForm.DeleteManageVendorForm(form.ID))
    End Sub

    <Fact>
    Public Sub ATypeThreeViolationIsSavedWithoutItsPenalties()
        Dim v As New Violation With {.ctViolationTypeID = 3, .ShortDescription = "AreaJ state rule"}
        v.ViolationPenalties.Add(New ViolationPenalty With {.Occurrence = 1, .Fine = 50D})
        ' Save returns the new ID, and the record reads back by it.
        Dim id = v.Save()
        Assert.True(id > 0)
        Assert.Equal("AreaJ state rule", Violation.GetViolation(id).ShortDescription)
        ' For a type 3 violation the object's own penalty list is emptied on save, not just left
        ' unsaved.
        Assert.Empty(v.ViolationPenalties)
    End Sub

    <Fact>
    Public Sub SuggestedPenaltiesAreCopiedFromTheViolationPenaltyAndAssessingSaves()
        Dim vv As New VendorViolation With {.VendorID = 7005, .ViolationPenalty = New ViolationPenalty With {.Fine = 75D, .DisqualificationPeriod = 6, .SanctionPoints = 4}}
        ' Fine, disqualification period and sanction points are copied from the linked penalty,
        ' and the date is set to today.
        vv.PopulateSuggestedPenalties()
        Assert.Equal(75D, vv.Fine)
        Assert.Equal(6, vv.DisqualificationPeriod)
        Assert.Equal(4, vv.SanctionPoints)
        Assert.Equal(Date.Today, vv.Date)
        ' Assess returns the saved violation, marked assessed and carrying an ID.
        Dim saved = vv.Assess()
        Assert.True(saved.IsAssessed)
        Assert.True(saved.ID > 0)
    End Sub

    <Theory>
    <InlineData(1, 6)>
    <InlineData(2, 9)>
    Public Sub SuggestedMonthsTakeTheHighestOrTheSumOfPeriods(implementation As Integer, expected As Integer)
        Dim settings = SystemConfiguration.Current
        Dim saved = settings.MultipleDisqualificationsImplementationId
        Try
            ' Implementation 1 takes the highest period and 2 adds them. With periods 3, none and
            ' 6, that gives max 6 or 3 + 6 = 9; the setting is restored in Finally.
            settings.MultipleDisqualificationsImplementationId = implementation
            Dim list As New List(Of VendorViolation) From {New VendorViolation With {.DisqualificationPeriod = 3}, New VendorViolation(), New VendorViolation With {.DisqualificationPeriod = 6}}
            Assert.Equal(expected, VendorViolation.GetSuggestedMonthsOfDisqualification(list))
        Finally
            settings.MultipleDisqualificationsImplementationId = saved
        End Try
    End Sub

    <Fact>
    Public Sub NoDisqualificationPeriodSuggestsNoMonthsUnderTheHighestRule()
        Dim settings = SystemConfiguration.Current
        Dim saved = settings.MultipleDisqualificationsImplementationId
        Try
            settings.MultipleDisqualificationsImplementationId = 1
            ' One violation with no period gives 0 under the highest rule rather than failing.
            Assert.Equal(0, VendorViolation.GetSuggestedMonthsOfDisqualification(New List(Of VendorViolation) From {New VendorViolation()}))
        Finally
            settings.MultipleDisqualificationsImplementationId = saved
        End Try
    End Sub

    <Fact>
    Public Sub AnAssessmentWithADisqualificationPeriodLeadsToTheDisqualificationScreen()
        Dim settings = SystemConfiguration.Current
        Dim saved = settings.IsSanctionPoints
        Try
            ' With sanction points off, a single violation with a period of 2 among the list is
            ' enough to lead to the disqualification screen.
            settings.IsSanctionPoints = False
            Dim list As New List(Of VendorViolation) From {New VendorViolation With {.VendorID = 7006}, New VendorViolation With {.VendorID = 7006, .DisqualificationPeriod = 2}}
            Assert.Equal(VendorViolation.NavigateAfterVendorViolationAssessment.Disqualification, VendorViolation.GetNavigationAfterVendorViolationAssessment(list))
        Finally
            settings.IsSanctionPoints = saved
        End Try
    End Sub

    <Fact>
    Public Sub FormulaSuppliersListOtherSourceFirstThenByName()
        FormulaSupplier.InsertOrUpdateFormulaSupplier(New FormulaSupplier With {.Name = "AreaJ Zeta Supply"})
        ' "Other Source" is added second and sorts after the "AreaJ" names by letter, yet it must
        ' still come first.
        FormulaSupplier.InsertOrUpdateFormulaSupplier(New FormulaSupplier With {.Name = "Other Source"})
        FormulaSupplier.InsertOrUpdateFormulaSupplier(New FormulaSupplier With {.Name = "AreaJ Alpha Supply"})
        Dim names = FormulaSupplier.GetAllFormulaSuppliers().Select(Function(s) s.Name).ToList()
        Assert.Equal("Other Source", names(0))
        ' The remaining suppliers follow in name order, Alpha before Zeta.
        Assert.True(names.IndexOf("AreaJ Alpha Supply") < names.IndexOf("AreaJ Zeta Supply"))
    End Sub

    <Fact>
    Public Sub ANewGeographicAreaIsInsertedAndListed()
        ' The insert hands back the area with its new ID.
        Dim area = GeographicArea.InsertOrUpdateGeographicArea(New GeographicArea With {.Name = "AreaJ North", .IsActive = True})
        Assert.True(area.ID > 0)
        Assert.Contains(GeographicArea.GetAllGeographicArea(), Function(a) a.Name = "AreaJ North")
    End Sub

End Class
