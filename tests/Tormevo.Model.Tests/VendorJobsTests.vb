''' <summary>Vendor records, buys, investigations and stock kept through the data services (IDs 78xx).</summary>
Public Class VendorJobsTests

    <Fact>
    Public Sub AMassEvaluationFilterSearchesItsVendorsOrElseTheActiveOnes()
        Dim ids As New List(Of Integer) From {7801, 7802}
        ' Given vendor IDs, the search filter takes the very same list instance and leaves the
        ' status list Nothing, so the IDs alone decide the search; RecordsPerPage comes out as -1.
        Dim chosen = MassPeerGroupEvalFilter.ToVendorSearchFilter(New MassPeerGroupEvalFilter With {.VendorIDs = ids})
        Assert.Same(ids, chosen.VendorIDs)
        Assert.Null(chosen.VendorStatusIDs)
        Assert.Equal(-1, chosen.RecordsPerPage)
        ' A Nothing filter falls back to searching by status ID 1 alone.
        Assert.Equal({1}, MassPeerGroupEvalFilter.ToVendorSearchFilter(Nothing).VendorStatusIDs)
    End Sub

    <Fact>
    Public Sub ATerminationAndADisqualificationAreSavedBeforeTheirPushToEbt()
        Dim t As New VendorTermination With {.VendorID = 7803, .Comment = "AreaJ closed"}
        ' Passing False still saves the termination: the new ID is both returned and written onto
        ' the object.
        Dim id = VendorTermination.AddOrUpdateVendorTermination(t, False)
        Assert.True(id > 0)
        Assert.Equal(id, t.ID)
        Assert.Equal("AreaJ closed", VendorTermination.GetVendorTermination(id).Comment)
        ' The disqualification is saved with True and handed back carrying its new ID. ReapplyDate
        ' is nullable, so the expected date is cast to Date? for the comparison.
        Dim d = VendorDisqualification.Save(New VendorDisqualification With {.VendorID = 7803, .ReapplyDate = #1/1/2092#}, True)
        Assert.True(d.ID > 0)
        Assert.Equal(CType(#1/1/2092#, Date?), VendorDisqualification.GetLatestDisqualification(7803).ReapplyDate)
    End Sub

    <Fact>
    Public Sub TheVendorsWicIDIsTheHistoryEntryThatStartedLast()
        ' Vendor 7804 has two entries, and the one starting later ("V7804B") must win. The 7805
        ' entry starts later still but belongs to another vendor, so it shows the lookup is
        ' limited to the vendor asked for.
        KeepVendorData(New VendorWICIdHistory With {.VendorID = 7804, .VendorWICId = "V7804A", .StartDate = #1/1/2090#},
              New VendorWICIdHistory With {.VendorID = 7804, .VendorWICId = "V7804B", .StartDate = #1/1/2091#},
              New VendorWICIdHistory With {.VendorID = 7805, .VendorWICId = "V7805", .StartDate = #1/1/2095#})
        Assert.Equal("V7804B", Vendor.GetVendorWIC(7804).VendorWICId)
        ' A vendor with no history entry gets Nothing, not an empty record.
        Assert.Null(Vendor.GetVendorWIC(7806))
    End Sub

    <Fact>
    Public Sub CorporateBankInfoIsFoundByItsParentAndDeletedByItsOwnID()
        Dim info As New CorporateBankInfo With {.VendorParentID = 7807}
        Dim id = info.InsertOrUpdateCorporateBankInfo()
        Assert.True(id > 0)
        ' Assert.Same shows the lookup by parent ID hands back the very instance that was saved,
        ' not a copy.
        Assert.Same(info, CorporateBankInfo.GetCorporateBankInfo(7807))
        ' Deleting goes by the record's own ID, and afterwards the parent lookup finds nothing.
        Assert.True(CorporateBankInfo.DeleteCorporateBankInfo(id))
        Assert.Null(CorporateBankInfo.GetCorporateBankInfo(7807))
    End Sub

    <Fact>
    Public Sub PortalUsersAreCountedPerVendorAndAnAccountWithoutAVendorIsUnsubmitted()
        KeepVendorData(New VendorPortalAppUser With {.VendorID = 7808, .AppUserID = 1}, New VendorPortalAppUser With {.VendorID = 7808, .AppUserID = 2},
              New VendorPortalAppUser With {.VendorID = 7809, .AppUserID = 3})
        ' Only the two links of vendor 7808 are counted; the one for 7809 is left out.
        Assert.Equal(2, VendorPortalAppUser.GetCountOfVendorPortalAppUsers(7808, Nothing))
        Dim user As New AppUser
        ' With no vendor data given, the account reads as "UnSubmitted" and keeps the exact user
        ' object passed in.
        Dim account = New VendorPortalAppUser().PopulateVendorData(Nothing, Nothing, user)
        Assert.Equal("UnSubmitted", account.Status)
        Assert.Same(user, account.LoggedInUser)
    End Sub

    <Fact>
    Public Sub AnAppealsHearingsAreListedUnderIt()
        Dim appeal = VendorAppeal.Save(New VendorAppeal With {.VendorID = 7810})
        Assert.True(appeal.ID > 0)
        Dim hearing = VendorAppealHearing.Save(New VendorAppealHearing With {.VendorAppealID = appeal.ID})
        ' The hearing is found by its appeal's ID, and exactly one hearing is listed.
        Assert.Equal({hearing.ID}, VendorAppealHearing.GetVendorAppealHearings(appeal.ID).Select(Function(h) h.ID))
    End Sub

    <Fact>
    Public Sub AVendorIsHighRiskWhileAFlagIsCurrentAndRereadsItOnlyAfterAReset()
        KeepVendorData(New VendorHighRisk With {.VendorID = 7811})
        ' The flag is kept before this vendor is first read, so the first read sees it.
        Assert.True(New Vendor With {.ID = 7811}.IsHighRisk)
        Dim v As New Vendor With {.ID = 7812}
        ' Vendor 7812 is read once with no flag, and that false answer is kept.
        Assert.False(v.IsHighRisk)
        VendorHighRisk.InsertOrUpdateHighRisk(New VendorHighRisk With {.VendorID = 7812})
        ' Inserting a flag afterwards does not change the kept answer; only ResetHighRisk makes
        ' the next read look again and see it.
        Assert.False(v.IsHighRisk)
        v.ResetHighRisk()
        Assert.True(v.IsHighRisk)
    End Sub

    <Fact>
    Public Sub ATrainingRegistrationIsSavedAndAnswersItsID()
        Dim reg As New VendorTrainingEventHistory With {.VendorID = 7813, .StaffEventID = 7813, .Registered = True}
        ' The returned ID and the ID written onto the registration are the same value.
        Dim id = VendorTrainingEventHistory.AddOrUpdateVendorTrainingEventHistory(reg)
        Assert.True(id > 0)
        Assert.Equal(reg.ID, id)
    End Sub

    <Fact>
    Public Sub ANewComplianceBuyTakesItsIDAndItsViolationsPointBackAtIt()
        Dim buy As New ComplianceBuy With {.VendorID = 7814, .OpenedDate = #7/1/2091#}
        ' The buy must be saved first, because the violations saved below take their
        ' triggering-event ID from buy.ID.
        ComplianceBuy.InsertOrUpdateComplianceBuy(Nothing, buy)
        Assert.True(buy.ID > 0)
        Assert.Equal(CType(#7/1/2091#, Date?), ComplianceBuy.GetComplianceBuy(buy.ID).OpenedDate)
        Dim violations As New List(Of VendorViolation) From {New VendorViolation With {.VendorID = 7814}}
        ' Saving the violations points each one's TriggeringEvent at this buy by type and ID, and
        ' saves each violation so it gets an ID of its own.
        buy.SaveViolations(violations)
        Assert.Equal(TriggeringEvent.TriggeringEventType.ComplianceBuy, violations(0).TriggeringEvent.TriggeringEventTypeId)
        Assert.Equal(buy.ID, violations(0).TriggeringEvent.TriggeringEventId)
        Assert.True(violations(0).ID > 0)
    End Sub

    <Fact>
    Public Sub AnEducationalBuyIsSaved()
        ' The save returns the stored buy with its new ID and unchanged vendor.
        Dim buy = EducationalBuy.InsertOrUpdateEducationalBuy(New EducationalBuy With {.VendorID = 7815, .MockParticipantID = 7815})
        Assert.True(buy.ID > 0)
        Assert.Equal(7815, buy.VendorID)
    End Sub

    <Fact>
    Public Sub AMockParticipantBecomesAParentWithItsNamesAndBirthDate()
        Dim p As New MockParticipant With {.FirstName = "Ann", .MiddleName = "B", .LastName = "Mock", .DateOfBirth = #3/4/1990#}
        ' The parent copies all three name parts and the birth date from the mock participant.
        Dim parent = MockParticipant.CreateParentGuardian(p)
        Assert.Equal({"Ann", "B", "Mock"}, {parent.FirstName, parent.MiddleName, parent.LastName})
        Assert.Equal(CType(#3/4/1990#, Date?), parent.DateOfBirth)
    End Sub

    <Fact>
    Public Sub TheOpenInvestigationIsTheNewestOneNotClosed()
        ' The record with a ClosedDate must be passed over even though it belongs to the same
        ' vendor.
        Dim closed As New Investigation With {.VendorID = 7816, .CaseNumber = "AJ-1", .ClosedDate = #1/1/2091#}
        Dim older As New Investigation With {.VendorID = 7816, .CaseNumber = "AJ-2"}
        Dim newer As New Investigation With {.VendorID = 7816, .CaseNumber = "AJ-3"}
        KeepVendorData(closed, older, newer)
        ' The expected case is the open one holding the highest ID after both are kept, rather
        ' than one assumed from the order they were made in.
        Dim newest = {older, newer}.OrderByDescending(Function(i) i.ID).First()
        Assert.Equal(newest.CaseNumber, Investigation.GetOpenInvestigationByVendorID(7816).CaseNumber)
        KeepVendorData(New Investigation With {.VendorID = 7817, .ClosedDate = #1/1/2091#})
        ' A vendor whose only investigation is closed has no open one, so the answer is Nothing.
        Assert.Null(Investigation.GetOpenInvestigationByVendorID(7817))
    End Sub

    <Fact>
    Public Sub AFoodBasketIsSavedAndItsDeleteReportsSuccess()
        Dim basket = FoodBasket.InsertOrUpdateFoodBasket(New FoodBasket With {.Name = "AreaJ basket", .IsActive = True})
        Assert.Contains(FoodBasket.GetAllFoodBaskets(), Function(b) b.ID = basket.ID)
        ' The delete reports True and the basket drops out of the full list.
        Assert.True(FoodBasket.DeleteFoodBasket(basket.ID))
        Assert.DoesNotContain(FoodBasket.GetAllFoodBaskets(), Function(b) b.ID = basket.ID)
    End Sub

    <Fact>
    Public Sub ASavedAlternateUnitTakesTheIDTheServiceGives()
        Dim uom As New AlternateUnitOfMeasure With {.AlternateUnitOfMeasureDesc = "AreaJ dozen", .ConversionFactor = 12D}
        ' Save writes the service's ID back onto the same object, so no return value is needed.
        uom.Save()
        Assert.True(uom.ID > 0)
        Assert.Contains(AlternateUnitOfMeasure.GetAllAlternateUOMs(), Function(u) u.ID = uom.ID)
    End Sub

    <Fact>
    Public Sub TheAuditMinimumIsTheCurrentRequirementOfTheSubcategoryAndEmptyLinesAreDropped()
        ' Peer group 7818 gets three lines: subcategory 71 twice (4 and 2) and subcategory 72 with
        ' quantity 0.
        Dim inv As New VendorMinimumInventory With {.PeerGroupID = 7818}
        inv.VendorMinimumInventoryDetails.Add(New VendorMinimumInventoryDetail With {.FoodSubCategoryID = 71, .Quantity = 4})
        inv.VendorMinimumInventoryDetails.Add(New VendorMinimumInventoryDetail With {.FoodSubCategoryID = 71, .Quantity = 2})
        inv.VendorMinimumInventoryDetails.Add(New VendorMinimumInventoryDetail With {.FoodSubCategoryID = 72, .Quantity = 0})
        KeepVendorData(inv)
        ' The minimum for subcategory 71 is the sum of its lines, 4 + 2 = 6.
        Assert.Equal(6, VendorMinimumInventory.GetInventoryAuditMinimumAllowedQuantity(7818, 71))
        Assert.Equal(0, VendorMinimumInventory.GetInventoryAuditMinimumAllowedQuantity(7818, 72))
        ' A subcategory with quantity 0 and a peer group with no inventory both answer 0 rather
        ' than fail.
        Assert.Equal(0, VendorMinimumInventory.GetInventoryAuditMinimumAllowedQuantity(7819, 71))
        ' Three lines go in and two come back from the current inventory.
        Assert.Equal(2, VendorMinimumInventory.GetCurrentVendorMinimumInventory(7818).VendorMinimumInventoryDetails.Count)
    End Sub

    <Fact>
    Public Sub AnInventorySurveyIsSavedAndFoundAsTheVendorsCurrentOne()
        Dim survey = InventorySurvey.Save(New InventorySurvey With {.VendorID = 7820})
        Assert.True(survey.ID > 0)
        Assert.Equal(survey.ID, InventorySurvey.GetCurrentInventorySurvey(7820).ID)
        ' A detail with no unit of measure gives an empty string, not Nothing.
        Assert.Equal(String.Empty, New InventorySurveyDetail().GetUnitOfMeasureString())
    End Sub

    <Fact>
    Public Sub ATerminationEventTellsWhetherItHasTakenEffect()
        ' An effective date of today already counts as taken effect, so this event reads in the
        ' past tense; tomorrow's date reads as "will be".
        Dim past = New VendorEvent(New VendorTermination With {.ID = 7821, .EffectiveTerminationDate = Date.Today})
        Dim future = New VendorEvent(New VendorTermination With {.ID = 7822, .EffectiveTerminationDate = Date.Today.AddDays(1)})
        Assert.Equal(VendorEventType.VendorTermination, past.EventType)
        Assert.Equal("Termination", past.ShortDescription)
        Assert.Equal($"This vendor has been terminated effective {Date.Today.ToShortDateString}.", past.LongDescription)
        Assert.Equal($"This vendor will be terminated effective {Date.Today.AddDays(1).ToShortDateString}.", future.LongDescription)
    End Sub

    <Fact>
    Public Sub ThePriceSurveyTemplateStartsWithTheWicIDAndTheColumnHeadings()
        KeepVendorData(New Vendor With {.ID = 7823, .Name = "AreaJ Template Mart"})
        Dim text = System.Text.Encoding.UTF8.GetString(PriceSurvey.DownloadTemplate(7823))
        Dim lines = text.Split({vbCrLf}, StringSplitOptions.None)
        ' The template's first line is an empty quoted field followed by the vendor's quoted WIC
        ' ID. The expected WIC ID is read from a new Vendor object with the same ID rather than
        ' being hard-coded.
        Assert.Equal(""""",""" & New Vendor With {.ID = 7823}.WicId & """", lines(0))
        ' The second line holds the eight quoted column headings, comma-separated with no spaces,
        ' in this order.
        Assert.Equal("""Food Category"",""Food Subcategory"",""Product"",""UPC Code"",""Price"",""Required"",""Quantity"",""Package Type/UOM""", lines(1))
    End Sub

End Class
