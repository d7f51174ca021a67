''' <summary>Vendor rules computed in memory (sorting, display text, audits, survey lines, hours).</summary>
Public Class VendorRulesTests

    <Fact>
    Public Sub VendorResultsSortByTheChosenKeyAndShowNameWicIDAndAddress()
        Dim a As New VendorSearchResult With {.ID = 2, .WicID = "V200", .Name = "Zed Market", .Address1 = "1 Elm St", .City = "Salem", .StateName = "Oregon", .ZipCode = "97301"}
        Dim b As New VendorSearchResult With {.ID = 9, .WicID = "V100", .Name = "Acme Foods", .Address1 = "", .City = "Bend", .StateName = "Oregon", .ZipCode = ""}
        Dim list As New List(Of VendorSearchResult) From {a, b}
        ' SortOrder is Shared, so setting it changes how every VendorSearchResult list sorts. By
        ' WIC ID, "V100" sorts before "V200", which puts b first.
        VendorSearchResult.SortOrder = VendorSortMethod.WicID
        list.Sort()
        Assert.Same(b, list(0))
        ' By vendor ID, 2 sorts before 9, which puts a first.
        VendorSearchResult.SortOrder = VendorSortMethod.VendorID
        list.Sort()
        Assert.Same(a, list(0))
        Assert.Equal("Zed Market (V200)", a.NamePlusWicID)
        ' A WIC ID of just a space counts as blank, so the name shows with no parentheses.
        b.WicID = " "
        Assert.Equal("Acme Foods", b.NamePlusWicID)
        Assert.Equal("1 Elm St, Salem, Oregon 97301", a.FullAddress)
        ' An empty street and an empty ZIP are left out together with their separators, leaving
        ' "Bend, Oregon".
        Assert.Equal("Bend, Oregon", b.FullAddress)
    End Sub

    <Fact>
    Public Sub AVendorBundleListsEveryAddressItHoldsAndItsAnsweredQuestions()
        Dim parentHome As New Address With {.StreetAddress1 = "parent owner"}
        Dim ownerHome As New Address With {.StreetAddress1 = "vendor owner"}
        Dim shop As New Address With {.StreetAddress1 = "shop"}
        ' The second parent owner and the second vendor owner have no address at all, so they test
        ' the skipping of missing addresses.
        Dim info As New VendorInformation With {
            .VendorPhysicalAddress = shop,
            .VendorParentOwners = {New VendorParentOwner With {.ResidentialAddress = parentHome}, New VendorParentOwner()},
            .VendorOwners = {New VendorToVendorOwner With {.VendorOwner = New VendorOwner With {.Address = ownerHome}}, New VendorToVendorOwner()},
            .VendorAuthorizationQuestionAnswers = {New AssessmentAnswer With {.AssessmentQuestionID = 41}, New AssessmentAnswer With {.AssessmentQuestionID = 43}}}
        ' Addresses come back as the physical address, then parent owners' homes, then vendor
        ' owners' addresses, with the missing ones left out.
        Assert.Equal({shop, parentHome, ownerHome}, info.GetAddresses().ToArray())
        Assert.Equal({41, 43}, info.GetAssessmentQuestionIDs().ToArray())
        ' A bundle with nothing set gives an empty sequence, not Nothing.
        Assert.Empty(New VendorInformation().GetAddresses())
    End Sub

    <Fact>
    Public Sub PortalEmailBodiesNameTheUserAndCloseTheBodyBeforeTheHtml()
        Dim setup = VendorPortalAppUser.GetNewUserSetupEmailBody("Ann Lee", "alee", "Pw-1")
        Dim reset = VendorPortalAppUser.GetResetPasswordEmailBody("Ann Lee", "alee", "Pw-2")
        ' Both bodies open with the html and body tags and a greeting by full name, and close both
        ' tags at the end.
        Assert.StartsWith("<html><body>Dear Ann Lee,", setup)
        Assert.Contains("Username: alee", setup)
        Assert.Contains("Password: Pw-1", setup)
        Assert.Contains("user account 'alee' was generated", reset)
        Assert.EndsWith("</body></html>", setup)
        Assert.EndsWith("</body></html>", reset)
    End Sub

    <Theory>
    <InlineData(1, 7, "F007")>
    <InlineData(2, 7, "S007")>
    Public Sub MandatoryTrainingViolationsAreFederalOrStateWithThreeDigits(typeID As Integer, violationID As Integer, expected As String)
        ' Type 1 gives "F" and type 2 gives "S", and the violation ID is zero-padded to three
        ' digits, so 7 reads "007".
        Assert.Equal(expected, New MandatoryTrainingVendor With {.ViolationTypeID = typeID, .ViolationID = violationID}.ViolationIdentifier)
    End Sub

    <Fact>
    Public Sub ASurveyLineScalesPricesByUnitsAndPackageAndBackSolvesTheUnitPrice()
        ' The base and alternate unit IDs are both 3 here, so the unit count applies to the
        ' package size.
        Dim item As New PriceSurveyItemVM With {.UnitCount = 2D, .PackageSize = 16D, .UnitPrice = 0.1D, .NTEUnitPrice = 0.125D, .BaseUnitOfMeasureID = 3, .AlternateUnitOfMeasureID = 3}
        ' 2 units × 16 = 32.
        Assert.Equal(32D, item.AdjustedPackageSize)
        ' 32 × unit price 0.1 = 3.2, and 32 × NTE unit price 0.125 = 4.
        Assert.Equal(3.2D, item.AdjustedSurveyPrice)
        Assert.Equal(4D, item.AbsoluteNTEPrice)
        ' Setting the adjusted price solves back for the unit price: 4.8 / 32 = 0.15.
        item.AdjustedSurveyPrice = 4.8D
        Assert.Equal(0.15D, item.UnitPrice)
        ' With an alternate unit (5) that differs from the base (3), the adjusted size is 16, not
        ' 32.
        item.AlternateUnitOfMeasureID = 5
        Assert.Equal(16D, item.AdjustedPackageSize)
        ' With no NTE unit price, the absolute NTE falls back to the 999.99 cap.
        item.NTEUnitPrice = Nothing
        Assert.Equal(999.99D, item.AbsoluteNTEPrice)
    End Sub

    <Fact>
    Public Sub ASurveyPriceIsRequiredWhenAskedForAndCappedAt999Dollars99()
        Dim item As New PriceSurveyItemVM With {.UpcCode = "0001", .UpcDescription = "Milk", .IsRequired = True, .UnitCount = 1D}
        item.Validate()
        ' The message starts with the UPC code and description, joined by " - ".
        Assert.Equal("0001 - Milk price is a required field.", item.ValidationString)
        ' ValidationString is read again after the price changes, without a second Validate call,
        ' and now reports the cap instead of the missing price.
        item.UnitPrice = 1000D
        Assert.Equal("0001 - Milk price must be less than or equal to $999.99.", item.ValidationString)
        ' Exactly 999.99 is still allowed.
        item.UnitPrice = 999.99D
        Assert.True(item.IsValid)
    End Sub

    <Fact>
    Public Sub AuditSummariesMayChangeOnlyWhileOpenWithBothDatesSourceAndLevel()
        Dim audit As New InventoryAudit With {.Date1 = #1/2/2091#, .Date2 = #2/2/2091#, .lkInventoryAuditDataSourceID = InventoryAuditDataSourceEnum.PriceSurvey, .lkInventoryAuditPriceFactorLevelID = InventoryAuditPriceFactorLevelEnum.Low}
        ' Both dates, a data source and a price factor level are set, and there is no completed
        ' date, so the summaries may change.
        Assert.True(audit.CanUpdateSummaryFields())
        audit.lkInventoryAuditPriceFactorLevelID = 0
        ' A level of 0 counts as unset and blocks updates.
        Assert.False(audit.CanUpdateSummaryFields())
        audit.lkInventoryAuditPriceFactorLevelID = InventoryAuditPriceFactorLevelEnum.High
        audit.CompletedDate = #3/2/2091#
        ' With the level set again, a completed date alone blocks updates.
        Assert.False(audit.CanUpdateSummaryFields())
    End Sub

    <Fact>
    Public Sub InvoiceSummariesCountRowsAndSumQuantitiesAndReportAChange()
        Dim d As New InventoryAuditDetail With {.InvoiceQuantity = 0D, .InvoicedTotal = 0D}
        d.InventoryAuditInvoices.Add(New InventoryAuditInvoice With {.QuantityReceived = 12D})
        d.InventoryAuditInvoices.Add(New InventoryAuditInvoice With {.QuantityReceived = 8D})
        Dim audit As New InventoryAudit With {.InventoryAuditDetails = New List(Of InventoryAuditDetail) From {d}}
        ' InvoiceQuantity counts the invoice rows (2), while InvoicedTotal sums QuantityReceived
        ' (12 + 8 = 20); True means a value changed.
        Assert.True(audit.UpdateInvoiceSummaryFields())
        Assert.Equal(2D, d.InvoiceQuantity)
        Assert.Equal(20D, d.InvoicedTotal)
        ' A second run finds nothing to change, so it returns False.
        Assert.False(audit.UpdateInvoiceSummaryFields())
    End Sub

    <Fact>
    Public Sub AUpcMayBeAddedOnlyWithAPositiveIDNotAlreadyListed()
        Dim items As New List(Of UPCSummaryItem) From {New UPCSummaryItem With {.UPC = New UPC With {.ID = 71}}}
        Assert.True(InventoryAudit.CanAddUpcByID(72, items))
        Assert.False(InventoryAudit.CanAddUpcByID(71, items))
        ' A Nothing ID with a Nothing list is refused rather than raising an error.
        Assert.False(InventoryAudit.CanAddUpcByID(Nothing, Nothing))
    End Sub

    <Fact>
    Public Sub AuditLinesNetStockAndInvoicesAgainstRedemptionsAtThePriceFactor()
        Dim over As New InventoryAuditDetail With {.PriceFactor = 2.5D, .ShelfQuantity1 = 10D, .StorageQuantity1 = 5D, .InvoicedTotal = 20D, .ShelfQuantity2 = 8D, .StorageQuantity2 = 2D, .RedeemedTotal = 30D}
        Dim fine As New InventoryAuditDetail With {.PriceFactor = 1D, .ShelfQuantity1 = 4D, .RedeemedTotal = 3D}
        ' Start stock is shelf plus storage: 10 + 5 = 15, priced at factor 2.5 as 37.5.
        Assert.Equal(15D, over.TotalQuantity1())
        Assert.Equal(37.5D, over.TotalPrice1())
        ' Invoiced 20 × 2.5 = 50 and redeemed 30 × 2.5 = 75.
        Assert.Equal(50D, over.InvoicedPrice())
        Assert.Equal(75D, over.RedeemedPrice())
        ' The figures fit start 15 + invoiced 20 − end stock (8 + 2) − redeemed 30 = −5, and a
        ' negative net marks the line over-redeemed.
        Assert.Equal(-5D, over.NetAmount())
        Assert.True(over.IsOverRedeemed())
        ' The second line has 4 in stock against 3 redeemed, so it is not over-redeemed.
        Assert.False(fine.IsOverRedeemed())
        Dim audit As New InventoryAudit With {.InventoryAuditDetails = New List(Of InventoryAuditDetail) From {over, fine}}
        ' Only the over-redeemed line counts: 5 × 2.5 = 12.5.
        Assert.Equal(12.5D, audit.TotalOverRedeemedPrice())
    End Sub

    <Theory>
    <InlineData(True, True, 570S, 1020S, "Closed")>
    <InlineData(False, True, 570S, 1020S, "24 Hours")>
    <InlineData(False, False, 570S, 1020S, "09:30 AM - 05:00 PM")>
    <InlineData(False, False, 570S, Nothing, "09:30 AM - ")>
    <InlineData(False, False, Nothing, Nothing, "")>
    Public Sub OpeningHoursReadAsClosedAllDayOrAFromToRange(closed As Boolean, allDay As Boolean, start As Short?, finish As Short?, expected As String)
        ' Times are minutes from midnight: 570 reads 09:30 AM and 1020 reads 05:00 PM. Closed wins
        ' over 24-hour, a missing end leaves "09:30 AM - ", and no times give an empty string.
        Dim h As New HoursOfOperation With {.Closed = closed, .TwentyFourHour = allDay, .StartTime = start, .EndTime = finish}
        Assert.Equal(expected, h.GetTimeSpanString())
    End Sub

    <Fact>
    Public Sub HoursSetOnAnOperationJoinItsListAndTakeItsID()
        Dim op As New VendorOperation With {.ID = 7301}
        Dim h As New HoursOfOperation With {.DayOfWeek = 2}
        ' Setting the operation copies its ID onto the hours and adds them to the operation's
        ' list.
        h.VendorOperation = op
        Assert.Equal(7301, h.VendorOperationID)
        Assert.Contains(h, op.HoursOfOperations)
    End Sub

    <Fact>
    Public Sub AnUploadWithAnUnknownWicIDAndMissingColumnsListsEveryError()
        ' The first row names a state and WIC ID, and the heading row has only two of the expected
        ' columns.
        Dim csv = """OH"",""V79999""" & vbCrLf & """UPC Code"",""Price""" & vbCrLf
        Using stream As New IO.MemoryStream(Text.Encoding.UTF8.GetBytes(csv))
            Dim ex = Assert.Throws(Of ValidationExceptions.PriceSurveyValidationException)(Function() PriceSurvey.ConvertUploadedFileToPriceSurvey(stream, "survey.csv", 7901))
            ' All problems are collected into one exception, each message followed by a newline,
            ' the WIC ID check first and then each missing column in turn.
            Assert.Equal(String.Join(Environment.NewLine, "WIC ID of V79999 is not valid.", "Quantity column is a required field.",
                                     "Required column is a required field.", "Package Type/UoM column is a required field.", ""), ex.Message)
        End Using
    End Sub

    <Fact>
    Public Sub ValidationRulesDecideTheSurveyStatus()
        Dim r As New PriceSurveyValidationSearchResult
        Dim over As New PriceSurveyUpc With {.UpcID = 7901, .SurveyPrice = 12.5D, .NTE = 10D}
        ' A survey price of 12.5 over an NTE of 10 breaks only the ExceedNTE rule, which denies
        ' the survey for price overage.
        Assert.Equal({CInt(PriceSurvey.PriceSurveyValidationRules.ExceedNTE)}, r.Validate(Nothing, New List(Of PriceSurveyUpc) From {over}))
        Assert.Equal(PriceSurvey.PriceSurveyStatuses.DeniedPriceOverage, r.GetPriceSurveyStatusID())
        Dim required As New PriceSurveyUpc With {.UpcID = 7902, .IsRequiredOnPriceSurvey = True, .UPC = New UPC With {.Code = "0790200000", .Description = "AreaJ milk"}}
        ' The required UPC is missing from the surveyed list, and that outranks the overage: the
        ' status falls back to Unsubmitted.
        r.Validate(New List(Of PriceSurveyUpc) From {required}, New List(Of PriceSurveyUpc) From {over})
        Assert.True(r.IsMissingMinimumInventoryItems())
        ' Missing items are keyed by UPC code and map to their description.
        Assert.Equal("AreaJ milk", r.MissingMinimumInventoryUPCs("0790200000"))
        Assert.Equal(PriceSurvey.PriceSurveyStatuses.Unsubmitted, r.GetPriceSurveyStatusID())
        Dim clean As New PriceSurveyValidationSearchResult
        ' A price of 9 under an NTE of 10 breaks no rule, so the survey is Active.
        clean.Validate(Nothing, New List(Of PriceSurveyUpc) From {New PriceSurveyUpc With {.UpcID = 7903, .SurveyPrice = 9D, .NTE = 10D}})
        Assert.Equal(PriceSurvey.PriceSurveyStatuses.Active, clean.GetPriceSurveyStatusID())
    End Sub

    <Fact>
    Public Sub ASurveyResubmittedBeforeTheWaitAfterItsDenialIsAnEarlySubmission()
        Dim settings = SystemConfiguration.Current
        Dim saved = {settings.MinimumWaitDaysToResubmitPriceSurvey, settings.MaximumDaysGracePriceSurveyResubmissionAllowed, settings.PriceSurveyResubmissionsAllowed}
        Try
            settings.MinimumWaitDaysToResubmitPriceSurvey = 14
            settings.MaximumDaysGracePriceSurveyResubmissionAllowed = 30
            settings.PriceSurveyResubmissionsAllowed = 3
            ' The survey comes 5 days after its only denial, short of the 14-day wait.
            Dim r As New PriceSurveyValidationSearchResult With {.DenialCount = 1, .FirstDenialDate = #3/1/2024#, .LastDenialDate = #3/1/2024#, .SurveyDate = #3/6/2024#}
            Assert.Equal({CInt(PriceSurvey.PriceSurveyValidationRules.EarlySubmission)}, r.Validate())
            Assert.Equal(PriceSurvey.PriceSurveyStatuses.DeniedEarlySubmission, r.GetPriceSurveyStatusID())
            ' 19 days after the denial the wait is met, and no rule is broken.
            r.SurveyDate = #3/20/2024#
            Assert.Empty(r.Validate())
        Finally
            ' The three settings are shared, so they are put back whatever the outcome.
            settings.MinimumWaitDaysToResubmitPriceSurvey = saved(0)
            settings.MaximumDaysGracePriceSurveyResubmissionAllowed = saved(1)
            settings.PriceSurveyResubmissionsAllowed = saved(2)
        End Try
    End Sub

    <Theory>
    <InlineData(2, 1, Nothing, "Pending")>
    <InlineData(2, -30, -1, "Expired")>
    <InlineData(2, 0, 0, "Current")>
    <InlineData(1, 0, Nothing, "Unsubmitted")>
    <InlineData(6, 0, Nothing, "Deleted")>
    <InlineData(4, 0, Nothing, "Denied Price Overage")>
    Public Sub SurveyStatusTextFollowsStatusAndDates(statusID As Integer, effectiveInDays As Integer, expiresInDays As Integer?, expected As String)
        ' Status 2 reads Pending while the effective date is ahead, Expired once the expiry has
        ' passed and Current when both are today; statuses 1, 6 and 4 map straight to their text.
        Dim r As New PriceSurveySearchResult With {.PriceSurveyStatusID = statusID, .EffectiveDate = Date.Today.AddDays(effectiveInDays)}
        If expiresInDays.HasValue Then r.ExpirationDate = Date.Today.AddDays(expiresInDays.Value)
        Assert.Equal(expected, r.PriceSurveyStatusDisplay)
    End Sub

    <Fact>
    Public Sub AnUnknownSurveyStatusHasNoTextAndOnlyUnsubmittedOrStaffCurrentSurveysMayBeDeletedByTheVendor()
        ' Status 99 has no text, and reading it throws instead of giving an empty string.
        Assert.Throws(Of NotImplementedException)(Function() New PriceSurveySearchResult With {.PriceSurveyStatusID = 99}.PriceSurveyStatusDisplay)
        ' The vendor may delete status 1, and status 2 only when staff submitted it; a
        ' vendor-submitted status 2 or status 3 may not be deleted.
        Assert.True(New PriceSurveySearchResult With {.PriceSurveyStatusID = 1}.CanVendorDelete)
        Assert.True(New PriceSurveySearchResult With {.PriceSurveyStatusID = 2}.CanVendorDelete)
        Assert.False(New PriceSurveySearchResult With {.PriceSurveyStatusID = 2, .IsVendorSubmitted = True}.CanVendorDelete)
        Assert.False(New PriceSurveySearchResult With {.PriceSurveyStatusID = 3}.CanVendorDelete)
    End Sub

    <Fact>
    Public Sub ASubmittedSurveyIsActiveFromItsEffectiveDateUntilItExpires()
        Dim ps As New PriceSurvey With {.ID = 7901, .PriceSurveyStatusID = 2, .EffectiveDate = TormevoDate.Today, .ExpirationDate = TormevoDate.Today}
        ' Effective and expiring today still counts as active, so both ends are inclusive.
        Assert.True(ps.IsActive())
        ps.ExpirationDate = TormevoDate.Today.AddDays(-1)
        Assert.False(ps.IsActive())
        ' CloneAsNew clears the ID to 0 so the copy saves as a new survey, keeps the vendor, and
        ' marks itself as a copy.
        Dim copy = New PriceSurvey With {.ID = 7902, .VendorID = 7901, .PriceSurveyStatusID = 2}.CloneAsNew()
        Assert.Equal(0, copy.ID)
        Assert.Equal(7901, copy.VendorID)
        Assert.True(copy.IsACopy)
    End Sub

    <Fact>
    Public Sub ARepresentativeShowsNameAddressAndPhoneAndClonesWithThem()
        Dim home As New Address With {.StreetAddress1 = "2 Oak Rd", .City = "DAYTON", .ZipCode = "45402", .State = New Lookup.State With {.ID = 7951, .Abbreviation = "OH"}}
        Dim rep As New VendorRepresentative With {.FirstName = "Ann", .LastName = "Lee", .Address = home, .Phone = New Phone With {.ID = 7952, .Number = "9375550123"}}
        Assert.Equal("Ann Lee", rep.FullName)
        ' The state shows by its abbreviation with two spaces before the ZIP code.
        Assert.Equal("2 Oak Rd, DAYTON, OH  45402", rep.ViewAddress)
        ' A ten-digit number is formatted as (937) 555-0123; a seven-digit one is shown as stored.
        Assert.Equal("(937) 555-0123", rep.ViewPhone)
        rep.Phone.Number = "5550123"
        Assert.Equal("5550123", rep.ViewPhone)
        Dim copy = DirectCast(rep.Clone(), VendorRepresentative)
        Assert.Equal("Ann Lee", copy.FullName)
        ' The clone shares the same Address instance, and its PhoneID reads 7952 although only
        ' Phone.ID was ever set.
        Assert.Same(home, copy.Address)
        Assert.Equal(7952, copy.PhoneID)
    End Sub

End Class
