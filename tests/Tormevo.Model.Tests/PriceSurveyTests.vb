Imports Tormevo.Model.ValidationExceptions

''' <summary>Peer-group evaluation, authorization steps, complaints, food-basket analysis and price surveys (IDs 75xx).</summary>
Public Class PriceSurveyTests

    ''' <summary>
    ''' Arguments are read in pairs as (peer group ID, score), so Scores(7502, 30, 7501, 10) maps
    ''' 7502 to 30 and 7501 to 10; this needs an even count, and Dictionary.Add throws on a repeated
    ''' group ID.
    ''' </summary>
    Private Shared Function Scores(ParamArray pairs As Integer()) As Tuple(Of MassPeerGroupEvalItem, Dictionary(Of Integer, Integer))
        Dim d As New Dictionary(Of Integer, Integer)
        For i = 0 To pairs.Length - 1 Step 2
            d.Add(pairs(i), pairs(i + 1))
        Next
        Return Tuple.Create(New MassPeerGroupEvalItem, d)
    End Function

    <Fact>
    Public Sub PeerGroupsAreScoredByTheServiceAndListedBestFirstWithUnscoredOnesLast()
        ' All three groups start at 9, so the final scores can only come from the service's
        ' result.
        Dim a As New PeerGroup With {.ID = 7501, .Score = 9}, b As New PeerGroup With {.ID = 7502, .Score = 9}, c As New PeerGroup With {.ID = 7503, .Score = 9}
        ' 7599 is scored but not in the list and is ignored; 7503 gets no score at all.
        KeepVendorData(Scores(7502, 30, 7501, 10, 7599, 50))
        Dim ranked = Vendor.EvaluatePeerGroups(7500, New List(Of PeerGroup) From {a, b, c})
        ' The groups are ordered 30 then 10, with the unscored 7503 last.
        Assert.Equal({7502, 7501, 7503}, ranked.Select(Function(g) g.ID))
        ' The starting 9 is replaced by 0 for the unscored group.
        Assert.Equal({30, 10, 0}, ranked.Select(Function(g) CInt(g.Score)))
    End Sub

    <Fact>
    Public Sub AVendorIsAssignedItsBestPeerGroupOnlyWithACurrentOperation()
        ' One scored peer group, a criteria setting and an operation only for vendor 7505.
        KeepVendorData(New PeerGroup With {.ID = 7504, .Name = "AreaJ auto"}, Scores(7504, 20),
              New PeerGroupCriteriaSetting With {.PopulationCenterActive = True, .PopulationCenterPriority = 1},
              New VendorOperation With {.VendorID = 7505})
        Assert.True(New PeerGroupAssignmentEvaluator(7505).AutoAssignPeerGroup())
        ' Vendor 7506 has no operation, so no peer group is assigned and False is returned.
        Assert.False(New PeerGroupAssignmentEvaluator(7506).AutoAssignPeerGroup())
    End Sub

    <Fact>
    Public Sub AnAssignmentGivenAnotherPeerGroupTakesItsID()
        Dim assignment As New PeerGroupAssignment With {.PeerGroupID = 7540}
        assignment.PeerGroup = New PeerGroup With {.ID = 7541}
        ' Setting the PeerGroup object replaces the earlier PeerGroupID 7540 with the group's own
        ' 7541.
        Assert.Equal(7541, assignment.PeerGroupID)
    End Sub

    <Fact>
    Public Sub AnAuthorizationStepIsCompletedOnceWithTheCommentGiven()
        Dim endorse As New VendorAuthorizationStep With {.VendorAuthorizationID = 7507, .SystemDefinedVendorAuthorizationStepID = VendorAuthorization.SystemVendorAuthorizationSteps.Endorse}
        Dim deny As New VendorAuthorizationStep With {.VendorAuthorizationID = 7507, .SystemDefinedVendorAuthorizationStepID = VendorAuthorization.SystemVendorAuthorizationSteps.Deny}
        KeepVendorData(endorse, deny)
        ' Only the Endorse step of authorization 7507 is completed, with the comment and the
        ' logged-in user; the Deny step stays untouched.
        Dim result = VendorAuthorization.UpdateVendorAuthorizationStep(CType(7507, Integer?), VendorAuthorization.SystemVendorAuthorizationSteps.Endorse, "checked")
        Assert.True(result.Item1)
        Assert.Equal("checked", endorse.Comment)
        Assert.Equal(CType(AppUser.LoggedInUserID, Integer?), endorse.CompletedByAppUserID)
        Assert.Null(deny.CompletedByAppUserID)
        Dim firstDone = endorse.CompletedDatetime
        ' A different user ID is set to see whether a second update overwrites a step already
        ' completed.
        endorse.CompletedByAppUserID = -75
        VendorAuthorization.UpdateVendorAuthorizationStep(endorse, Nothing)
        ' The second update keeps the user and the completion time and only replaces the comment
        ' with the Nothing passed.
        Assert.Equal(CType(-75, Integer?), endorse.CompletedByAppUserID)
        Assert.Null(endorse.Comment)
        Assert.Equal(firstDone, endorse.CompletedDatetime)
    End Sub

    <Fact>
    Public Sub AStepUpdateWithoutVendorAuthorizationOrStepFailsWithAMessage()
        Dim steps = VendorAuthorization.SystemVendorAuthorizationSteps.FoodBasketAnalyses
        ' Each guard returns its message in Item2: a Nothing vendor, an authorization ID of 0, and
        ' an ID with no authorization behind it.
        Assert.Equal("The vendor for the vendor authorization step cannot be null.", VendorAuthorization.UpdateVendorAuthorizationStep(CType(Nothing, Vendor), steps).Item2)
        Assert.Equal("The vendor authorization id for the vendor authorization step cannot be null or zero.", VendorAuthorization.UpdateVendorAuthorizationStep(CType(0, Integer?), steps).Item2)
        Dim missing = VendorAuthorization.UpdateVendorAuthorizationStep(CType(7508, Integer?), steps)
        Assert.False(missing.Item1)
        Assert.Equal("The id for the vendor authorization cannot be null or zero.", missing.Item2)
    End Sub

    <Fact>
    Public Sub AComplaintAndItsVendorPartyAreSavedAndTheVendorsPartiesListed()
        ' Save returns the issue itself, so it can be called on the new object and the result used
        ' with its ID set.
        Dim issue = New CustomerServiceIssue With {.Description = "AreaJ short weight"}.Save()
        Assert.True(issue.ID > 0)
        Dim doc As New CustomerServiceIssueToScannedDocument
        ' Adding a document to the saved issue stamps the issue's ID onto it.
        issue.AddScannedDocument(doc)
        Assert.Equal(issue.ID, doc.CustomerServiceIssueID)
        Dim party = New CustomerServiceIssueParty With {.VendorID = 7509, .IsComplaintee = True}.Save()
        ' The lookup by vendor returns the party rows, so it is the party's ID that is compared,
        ' and another vendor gets nothing.
        Assert.Equal({party.ID}, CustomerServiceIssue.GetCustomerServiceIssueByVendor(7509).Select(Function(p) p.ID))
        Assert.Empty(CustomerServiceIssue.GetCustomerServiceIssueByVendor(7510))
    End Sub

    <Fact>
    Public Sub ARedemptionAnalysisKeepsTheVendorAndPeersWhoseRedemptionsCoverTheBasket()
        Dim basket As New FoodBasket
        KeepVendorData(basket)
        ' Per basket line: 7511 needs 5 redemptions of quantity 2 and size 16, and 7512 needs 3 of
        ' quantity 1 and size 1.
        KeepVendorData(New FoodBasketDetail With {.FoodBasketID = basket.ID, .FoodSubcategoryID = 7511, .Quantity = 2, .Size = 16, .RequiredRedemptionCount = 5},
              New FoodBasketDetail With {.FoodBasketID = basket.ID, .FoodSubcategoryID = 7512, .Quantity = 1, .Size = 1, .RequiredRedemptionCount = 3})
        Dim row = Function(v As Integer, s As Integer, w As Decimal) New FoodAnalysisSummaryItem With {.VendorID = v, .FoodSubCategoryID = s, .Weight = w, .PartAverage = 1D}
        ' 7513 (the vendor) falls short in 7511 (100 < 5*2*16), 7514 covers both, 7515 falls short in 7512 (2 < 3)
        KeepVendorData(Tuple.Create(New List(Of FoodAnalysisSummaryItem) From {row(7513, 7511, 100), row(7513, 7512, 4), row(7514, 7511, 200), row(7514, 7512, 5), row(7515, 7511, 170), row(7515, 7512, 2)},
                           New List(Of FoodAnalysisSummaryItem) From {New FoodAnalysisSummaryItem With {.VendorID = 7514}}))
        Dim analysis As New FoodBasketAnalysis With {.VendorID = 7513}
        analysis.Analyze(basket.ID, FoodBasketAnalysis.DataSourceEnum.Redemption)
        ' Only the vendor's and 7514's rows remain, 2 each; 7515 is dropped for falling short.
        Assert.Equal({7513, 7513, 7514, 7514}, analysis.FoodSubCategorySummary.Select(Function(m) m.VendorID.Value))
        Dim redemption = FoodBasketAnalysis.DataSourceEnum.Redemption
        Assert.True(analysis.HasVendorData(redemption))
        Assert.True(analysis.HasPeerGroupData(redemption))
        Assert.True(analysis.HasRedemptionData(redemption))
        ' Asked about 7515 alone, there is no redemption data, since its rows were removed.
        Assert.False(analysis.HasRedemptionData(redemption, 7515))
        ' the vendor's own 100 in 7511 is 100 / 2 / 16 = 3.125 redemptions of the 5 required; with the peer, 300 gives 9.375
        Assert.Equal(Tuple.Create(False, CType(3.125D, Decimal?), CType(5D, Decimal?)), analysis.HasFoodSubCategoryData(redemption, 7511, 7513))
        ' 9.375 is at least the 5 required, so the group covers 7511 (True), while the vendor
        ' alone, at 3.125, does not.
        Assert.Equal(Tuple.Create(True, CType(9.375D, Decimal?), CType(5D, Decimal?)), analysis.HasFoodSubCategoryData(redemption, 7511))
    End Sub

    <Fact>
    Public Sub APeerGroupSummaryCountsTheSameMonthOfTwoYearsTwice()
        Dim item = Function(y As Integer, m As Integer, part As Decimal) New FoodAnalysisSummaryItem With {.VendorID = 7537, .Year = y, .Month = m, .Part = part}
        Dim items = {item(2023, 3, 10D), item(2024, 3, 20D), item(2024, 4, 30D)}
        Dim summary = FoodAnalysisSummaries.GetPeerGroupAnalysisSummaryByVendorID(items, #1/1/2023#, #12/31/2024#).Single()
        ' Parts are summed across all three items: 10 + 20 + 30 = 60.
        Assert.Equal(CType(60D, Decimal?), summary.Part)
        ' March 2023, March 2024 and April 2024
        Assert.Equal(CType(3D, Decimal?), summary.Weight)
    End Sub

    <Fact>
    Public Sub SubmittingAnAnalysisCompletesTheFoodBasketStepOfTheCurrentAuthorization()
        ' The vendor and its authorization are kept together; the authorization's ID is then used
        ' for the step.
        Dim auth As New VendorAuthorization With {.VendorID = 7516, .VendorAuthorizationStatusID = 2}
        KeepVendorData(New Vendor With {.ID = 7516, .Name = "AreaJ basket mart"}, auth)
        Dim stepDone As New VendorAuthorizationStep With {.VendorAuthorizationID = auth.ID, .SystemDefinedVendorAuthorizationStepID = VendorAuthorization.SystemVendorAuthorizationSteps.FoodBasketAnalyses, .Comment = "old"}
        KeepVendorData(stepDone)
        Dim analysis As New FoodBasketAnalysis With {.VendorID = 7516}
        ' Submit stores the analysis, returns its ID and completes the vendor's FoodBasketAnalyses
        ' step.
        Dim id = analysis.Submit()
        Assert.True(id > 0)
        Assert.Same(analysis, FoodBasketAnalysis.GetFoodBasketAnalysis(id))
        Assert.Equal(CType(AppUser.LoggedInUserID, Integer?), stepDone.CompletedByAppUserID)
        ' The step gets the logged-in user and its old comment is cleared.
        Assert.Null(stepDone.Comment)
    End Sub

    Private Shared Function Upc(price As Decimal, Optional id As Integer = 0) As PriceSurveyUpc
        Return New PriceSurveyUpc With {.ID = id, .SurveyPrice = price}
    End Function

    <Fact>
    Public Sub SavingASurveyDropsItsZeroPricedLines()
        ' One priced line, one new zero line and one zero line that already has ID 7518.
        Dim survey As New PriceSurvey With {.VendorID = 7517}
        Dim priced = Upc(2.5D)
        survey.PriceSurveyUpcs.Add(priced)
        survey.PriceSurveyUpcs.Add(Upc(0D))
        survey.PriceSurveyUpcs.Add(Upc(0D, 7518))
        Dim id = survey.Save(False, False)
        Assert.True(id > 0)
        ' Both zero-priced lines are dropped, even the one with an ID, leaving only the priced
        ' line.
        Assert.Equal({priced}, survey.PriceSurveyUpcs)
        Dim kept As New PriceSurvey With {.VendorID = 7517}
        kept.PriceSurveyUpcs.Add(Upc(0D))
        ' With a third argument of False the zero line is kept.
        kept.Save(False, False, False)
        Assert.Equal(1, kept.PriceSurveyUpcs.Count)
    End Sub

    <Fact>
    Public Sub ASubmittedSurveyIsSavedAsSubmittedUnlessValidationDeniesOrStopsIt()
        Dim plain As New PriceSurvey With {.VendorID = 7519}
        ' With no validation result kept for 7519, the survey is saved as Submitted.
        plain.Submit(False, False)
        Assert.Equal(CInt(PriceSurvey.PriceSurveyStatuses.Submitted), plain.PriceSurveyStatusID)
        Assert.True(plain.ID > 0)

        KeepVendorData(New PriceSurveyValidationSearchResult With {.VendorID = 7520, .ValidationRules = New List(Of Integer) From {PriceSurvey.PriceSurveyValidationRules.EarlySubmission}})
        Dim early As New PriceSurvey With {.VendorID = 7520}
        ' The EarlySubmission rule still saves the survey, but with status DeniedEarlySubmission.
        early.Submit(False, False)
        Assert.Equal(CInt(PriceSurvey.PriceSurveyStatuses.DeniedEarlySubmission), early.PriceSurveyStatusID)
        Assert.True(early.ID > 0)

        Dim missing As New Dictionary(Of String, String) From {{"000111", "AreaJ milk"}}
        KeepVendorData(New PriceSurveyValidationSearchResult With {.VendorID = 7521, .MissingMinimumInventoryUPCs = missing,
              .ValidationRules = New List(Of Integer) From {PriceSurvey.PriceSurveyValidationRules.MissingMinimumInventory}})
        Dim short1 As New PriceSurvey With {.VendorID = 7521}
        ' The missing-inventory rule throws instead of saving, and the message is built as "UPC -
        ' name price is a required field."
        Dim ex = Assert.Throws(Of PriceSurveyValidationException)(Sub() short1.Submit(False, False))
        Assert.Equal(PriceSurvey.PriceSurveySubmissionRule.MinimumInventoryViolated, ex.PriceSurveySubmissionRule)
        Assert.Equal("000111 - AreaJ milk price is a required field.", ex.Message)
        Assert.Equal(CInt(PriceSurvey.PriceSurveyStatuses.Unsubmitted), short1.PriceSurveyStatusID)
        ' The status stays Unsubmitted and no ID is given, so nothing was stored.
        Assert.Equal(0, short1.ID)
    End Sub

    <Fact>
    Public Sub TheScreensSubmitStoresTheSurveyAndHandsBackItsID()
        Dim vm As New PriceSurveyVM With {.VendorID = 7535, .Items = New List(Of PriceSurveyItemVM)}
        ' The screen model has no items; submitting writes the new ID back onto the model and
        ' stores the survey as Submitted.
        PriceSurveyVM.SubmitPriceSurvey(vm)
        Assert.True(vm.ID > 0)
        Assert.Equal(CInt(PriceSurvey.PriceSurveyStatuses.Submitted), PriceSurvey.GetPriceSurvey(vm.ID, 7535).PriceSurveyStatusID)
    End Sub

    <Fact>
    Public Sub AnUploadWithoutWicIDForAnUnknownVendorReportsTheVendorNotFound()
        ' A first row whose second field is empty, then column headings and no data rows; vendor
        ' 7536 is unknown.
        Dim csv = """OR"",""""" & vbCrLf & """UPC"",""Price"",""Quantity"",""Required"",""UOM""" & vbCrLf
        Using stream As New IO.MemoryStream(System.Text.Encoding.UTF8.GetBytes(csv))
            Dim ex = Assert.Throws(Of PriceSurveyValidationException)(Function() PriceSurvey.ConvertUploadedFileToPriceSurvey(stream, "areaj.csv", 7536))
            ' The message must match exactly, including the trailing Environment.NewLine.
            Assert.Equal("Vendor not found." & Environment.NewLine, ex.Message)
        End Using
    End Sub

    <Fact>
    Public Sub SurveyLinesGetTheNteOfTheirSubcategoryAndTierForThePeerGroup()
        KeepVendorData(New NTEPrices With {.PeerGroupID = 7522, .FoodSubcategoryID = 7523, .PricingTierID = 2, .OverrideNTE = 4.25D},
              New NTEPrices With {.PeerGroupID = 7522, .FoodSubcategoryID = 7523, .PricingTierID = 3, .OverrideNTE = 9D})
        ' The tiered line matches the tier-2 row for subcategory 7523; the untiered one has no
        ' tier to match.
        Dim tiered As New PriceSurveyUpc With {.UPC = New UPC With {.ID = 7524, .FoodSubcategoryID = 7523, .FoodSubcategoryPricingTierID = 2}}
        Dim untiered As New PriceSurveyUpc With {.UPC = New UPC With {.ID = 7525, .FoodSubcategoryID = 7523}}
        PriceSurveyUpc.PopulateNTEPrices(New List(Of PriceSurveyUpc) From {tiered, untiered}, 7522)
        Assert.Equal(4.25D, tiered.NTE)
        ' The untiered line gets 0, not the tier-3 price of 9.
        Assert.Equal(0D, untiered.NTE)
    End Sub

    <Fact>
    Public Sub SurveyLinesTakeTheAlternateUnitOfTheirSubcategorysMinimumInventoryRule()
        Dim uom As New AlternateUnitOfMeasure With {.ID = 7526, .IsActive = True}
        Dim inv As New VendorMinimumInventory With {.PeerGroupID = 7527}
        inv.VendorMinimumInventoryDetails.Add(New VendorMinimumInventoryDetail With {.FoodSubCategoryID = 7528, .AlternateUnitOfMeasureID = 7526})
        KeepVendorData(uom, inv)
        Dim ruled As New PriceSurveyUpc With {.UPC = New UPC With {.FoodSubcategoryID = 7528}}
        Dim own As New AlternateUnitOfMeasure
        ' This line's subcategory 7529 has no rule, and it already carries its own unit.
        Dim other As New PriceSurveyUpc With {.UPC = New UPC With {.FoodSubcategoryID = 7529}, .AlternateUnitOfMeasure = own}
        PriceSurveyUpc.PopulateAlternateUoMs(New List(Of PriceSurveyUpc) From {ruled, other}, 7527)
        ' The ruled line gets the very unit object kept in the service for 7526.
        Assert.Same(uom, ruled.AlternateUnitOfMeasure)
        ' A line with no rule keeps the unit it already had.
        Assert.Same(own, other.AlternateUnitOfMeasure)
        Dim noRules As New PriceSurveyUpc With {.UPC = New UPC With {.FoodSubcategoryID = 7528}}
        PriceSurveyUpc.PopulateAlternateUoMs(New List(Of PriceSurveyUpc) From {noRules}, 7530)
        ' Peer group 7530 has no minimum inventory, so no unit is set.
        Assert.Null(noRules.AlternateUnitOfMeasure)
    End Sub

    <Fact>
    Public Sub ASurveyIsOnlyFoundForItsOwnVendorAndIsGoneOnceDeleted()
        Dim survey As New PriceSurvey With {.VendorID = 7531}
        Dim id = survey.Save(False, False)
        ' The lookup checks the vendor as well, so the right vendor gets the same object and
        ' vendor 7532 gets Nothing.
        Assert.Same(survey, PriceSurvey.GetPriceSurvey(id, 7531))
        Assert.Null(PriceSurvey.GetPriceSurvey(id, 7532))
        PriceSurvey.DeletePriceSurvey(id)
        ' After the delete, even a lookup by ID alone finds nothing.
        Assert.Null(PriceSurvey.GetPriceSurvey(id))
    End Sub

    <Fact>
    Public Sub AVendorsOverpaymentIsTheSumOfItsSelectedChecks()
        Dim row As New VendorPriceSurveyOverpayment With {.Vendor = New VendorSearchResult With {.ID = 7533, .ContactEmailAddress = "a@b.c"}}
        ' Only selected checks count: 2.5 + 4 = 6.5; the unselected 1 is left out.
        row.FoodInstrumentOverpaymentList = New List(Of FoodInstrumentOverpayment) From {
            New FoodInstrumentOverpayment With {.AmountOverPS = 2.5D, .IsSelected = True},
            New FoodInstrumentOverpayment With {.AmountOverPS = 1D, .IsSelected = False},
            New FoodInstrumentOverpayment With {.AmountOverPS = 4D, .IsSelected = True}}
        KeepVendorData(row)
        ' Filtered to 7533 because the service may hold rows kept by other tests.
        Dim found = VendorPriceSurveyOverpayment.GetVendorFoodInstrumentOverpayment(#1/1/2020#, #12/31/2020#).Single(Function(o) o.Vendor.ID = 7533)
        Assert.Equal(6.5D, found.Overpayment)
        ' Email is offered here from the contact address with the preference left at its default
        ' of 0.
        Assert.True(found.EmailEnabled)
    End Sub

    ''' <summary>
    ''' With preference 1 only the parent address counts; with 2 a parent address alone is not
    ''' enough and a contact address of one space does not count; with 0 the contact address is
    ''' enough.
    ''' </summary>
    <Theory>
    <InlineData(1, "p@x.org", Nothing, True)>
    <InlineData(1, Nothing, "c@x.org", False)>
    <InlineData(2, "p@x.org", " ", False)>
    <InlineData(0, Nothing, "c@x.org", True)>
    Public Sub EmailIsOfferedWhenThePreferredAddressExists(preference As Integer, parent As String, contact As String, expected As Boolean)
        Dim row As New VendorPriceSurveyOverpayment With {.Vendor = New VendorSearchResult With {.ctCommunicationPreferenceID = preference, .ParentEmailAddress = parent, .ContactEmailAddress = contact}}
        Assert.Equal(expected, row.EmailEnabled)
    End Sub

    <Fact>
    Public Sub NoTemplateIsMadeForAnUnknownVendor()
        ' The vendor is first shown to be unknown, so the Nothing template follows from that.
        Assert.Null(Vendor.GetVendor(7534))
        Assert.Null(PriceSurvey.DownloadTemplate(7534))
    End Sub

End Class
