''' <summary>
''' Farmers' market instruments, participations, seasons, vendors and EBT
''' records. Data kept through the in-memory data service uses IDs of the 882xxx range.
''' </summary>
Public Class FarmersMarketTests

    <Fact>
    Public Sub FarmersMarketInstrumentIsSavedAndFoundByFamilyAndSerial()
        ' AddOrUpdate returns True and gives a nonzero ID. The family lookup then yields exactly
        ' this one instrument. The serial lookup takes the Integer 882241 for the Decimal serial
        ' 882241D.
        Dim instrument As New FarmersMarketFoodInstrument With {.FamilyID = 882240, .SerialNumber = 882241D, .ObligationAmount = 30D}

        Assert.True(instrument.AddOrUpdate())

        Assert.NotEqual(0, instrument.ID)
        Assert.Equal({instrument.ID}, FarmersMarketFoodInstrument.GetFarmersMarketFoodInstrumentsByFamily(882240).Select(Function(i) i.ID).ToArray())
        Assert.Equal(30D, FarmersMarketFoodInstrument.GetFarmersMarketFoodInstrumentbySerialNumber(882241).ObligationAmount)
    End Sub

    ' the saved instruments and participations take the IDs the service returns, by position
    <Fact>
    Public Sub ReturnedIDsAreFilledIntoInstrumentsParticipationsAndTheirLinks()
        Dim instruments As New List(Of FarmersMarketFoodInstrument) From {New FarmersMarketFoodInstrument, New FarmersMarketFoodInstrument}
        Dim participations As New List(Of FarmersMarketParticipation) From {New FarmersMarketParticipation, New FarmersMarketParticipation}
        participations(0).ParticipationToFarmersMarketFoodInstruments.Add(New FarmersMarketFoodInstrumentParticipation)
        participations(1).ParticipationToFarmersMarketFoodInstruments.Add(New FarmersMarketFoodInstrumentParticipation)
        ' The three returned lists run in parallel with the two instruments and two
        ' participations. Instrument 0 gets ID 11 and serial 5001, and participation 0 gets ID 21.
        ' The one link of participation 0 is filled with instrument 11 and participation 21. Index
        ' 1 pairs 12, 5002 and 22 the same way.
        Dim returned As New FarmersMarketIssuanceReturnObject With {.FMFoodInstrumentIDs = New List(Of Integer) From {11, 12},
            .FMSerialNumbers = New List(Of Decimal) From {5001D, 5002D}, .ParticipationIDs = New List(Of Integer) From {21, 22}}

        FarmersMarketFIAndParticipation.PopulateIDs(returned, instruments, participations)

        Assert.Equal({11, 12}, instruments.Select(Function(i) i.ID).ToArray())
        Assert.Equal({5001D, 5002D}, instruments.Select(Function(i) i.SerialNumber).ToArray())
        Assert.Equal({21, 22}, participations.Select(Function(p) p.ID).ToArray())
        ' Links are gathered in participation order, so the first link belongs to participation 0
        ' and must carry instrument 11.
        Dim links = participations.SelectMany(Function(p) p.ParticipationToFarmersMarketFoodInstruments).ToList()
        Assert.Equal({11, 12}, links.Select(Function(l) l.FarmersMarketFoodInstrumentID).ToArray())
        Assert.Equal({21, 22}, links.Select(Function(l) l.FarmersMarketParticipationID).ToArray())
    End Sub

    <Fact>
    Public Sub ReturnedIDsOfAnotherCountAreIgnored()
        Dim instruments As New List(Of FarmersMarketFoodInstrument) From {New FarmersMarketFoodInstrument}
        ' One instrument stands against two returned IDs. Because the counts differ, PopulateIDs
        ' writes nothing, and the instrument keeps ID 0 and serial 0.
        Dim returned As New FarmersMarketIssuanceReturnObject With {.FMFoodInstrumentIDs = New List(Of Integer) From {11, 12},
            .FMSerialNumbers = New List(Of Decimal) From {5001D, 5002D}, .ParticipationIDs = New List(Of Integer)}

        FarmersMarketFIAndParticipation.PopulateIDs(returned, instruments, New List(Of FarmersMarketParticipation))

        Assert.Equal(0, instruments(0).ID)
        Assert.Equal(0D, instruments(0).SerialNumber)
    End Sub

    ' delayed-signature links grouped into one participation per parent
    <Fact>
    Public Sub DelayedSignatureLinksAreGroupedUnderTheirParticipation()
        Dim parent As New DelayedSignatureFarmersMarketParticipation With {.ID = 882260, .IndividualID = 882261, .ClinicID = 5}
        ' Links 1 and 2 name parent 882260, but only link 1 carries the parent object; link 3
        ' names 999 and carries none. The expected single result holds instruments 101 and 102. So
        ' link 2 joins through its parent ID, while link 3 yields no participation.
        Dim links As New List(Of DelayedSignatureFMFoodInstrumentFMParticipation) From {
            New DelayedSignatureFMFoodInstrumentFMParticipation With {.ID = 1, .FarmersMarketFoodInstrumentID = 101, .DelayedSignatureFarmersMarketParticipationID = 882260, .DelayedSignatureFarmersMarketParticipation = parent},
            New DelayedSignatureFMFoodInstrumentFMParticipation With {.ID = 2, .FarmersMarketFoodInstrumentID = 102, .DelayedSignatureFarmersMarketParticipationID = 882260},
            New DelayedSignatureFMFoodInstrumentFMParticipation With {.ID = 3, .FarmersMarketFoodInstrumentID = 103, .DelayedSignatureFarmersMarketParticipationID = 999}}

        Dim grouped = DelayedSignatureFarmersMarketParticipation.CreateDelayedSignatureFarmersMarketParticipations(links)

        Dim participation = grouped.Single()
        ' The grouped participation is a new object, not the parent, and takes the parent's ID and
        ' IndividualID. An empty link list gives an empty result, not Nothing.
        Assert.NotSame(parent, participation)
        Assert.Equal(882260, participation.ID)
        Assert.Equal(882261, participation.IndividualID)
        Assert.Equal({101, 102}, participation.FarmersMarketParticipationToFarmersMarketFoodInstruments.Select(Function(l) l.FarmersMarketFoodInstrumentID).ToArray())
        Assert.Empty(DelayedSignatureFarmersMarketParticipation.CreateDelayedSignatureFarmersMarketParticipations(New List(Of DelayedSignatureFMFoodInstrumentFMParticipation)))
    End Sub

    <Fact>
    Public Sub DelayedSignatureParticipationStartsFromThePreviousOneWithOneLink()
        Dim previous As New FarmersMarketParticipation With {.ID = 7, .IndividualID = 882262, .ClinicID = 3, .PriorityLevelID = 2, .IsMigrant = True, .FarmersMarketRedemptionPeriodID = 4}

        ' The new participation is unsaved, with ID 0. It copies the individual, the migrant flag
        ' and the redemption period from the previous one, and PriorityLevelID lands in
        ' ctPriorityLevelID. It holds a single link, to instrument 882263.
        Dim created = DelayedSignatureFarmersMarketParticipation.CreateDelayedSignatureFarmersMarketParticipation(previous, New FarmersMarketFoodInstrument With {.ID = 882263})

        Assert.Equal(0, created.ID)
        Assert.Equal(882262, created.IndividualID)
        Assert.Equal(2, created.ctPriorityLevelID)
        Assert.True(created.IsMigrant)
        Assert.Equal(4, created.FarmersMarketRedemptionPeriodID)
        Assert.Equal(882263, created.FarmersMarketParticipationToFarmersMarketFoodInstruments.Single().FarmersMarketFoodInstrumentID)
    End Sub

    ' seasons sharing a time frame are shown once, in order of their start
    ' (GetSeasonIdsWithTimeFrame reads GetFarmersMarketSeason(SeasonID), which the stand-in cannot match)
    <Fact>
    Public Sub DuplicateSeasonTimeFramesAreShownOnceInStartOrder()
        ' Inner and twin share both start and end, so only inner, the first of the pair, is kept.
        ' Outer shares only its end with inner and stays. The rest sort by start: early, then
        ' outer, then inner. Description prints both dates as two-digit month, day and year joined
        ' by " - ".
        Dim outer As New FarmersMarketSeason With {.ID = 882270, .SeasonStartDate = #6/1/2031#, .SeasonEndDate = #10/31/2031#}
        Dim inner As New FarmersMarketSeason With {.ID = 882271, .SeasonStartDate = #7/1/2031#, .SeasonEndDate = #10/31/2031#}
        Dim twin As New FarmersMarketSeason With {.ID = 882272, .SeasonStartDate = #7/1/2031#, .SeasonEndDate = #10/31/2031#}
        Dim early As New FarmersMarketSeason With {.ID = 882273, .SeasonStartDate = #5/1/2031#, .SeasonEndDate = #7/31/2031#}

        Dim shown = FarmersMarketSeason.SuppressDuplicateTimeFrames(New List(Of FarmersMarketSeason) From {outer, inner, twin, early})

        Assert.Equal({early, outer, inner}, shown.ToArray())
        Assert.Equal("07/01/31 - 10/31/31", shown(2).Description)
    End Sub

    <Fact>
    Public Sub StateEligibilityIsKeptPerFiscalYearAndState()
        ' The rule is kept per pair of fiscal year and state agency, and AddOrUpdate must give a
        ' nonzero result. The same year with agency 882273 finds nothing.
        Dim rules As New FarmersMarketStateEligibility With {.FiscalYearID = 882271, .StateAgencyID = 882272, .CheckDenomination = 5D}
        Assert.NotEqual(0, FarmersMarketStateEligibility.AddOrUpdateFarmersMarketStateEligibility(rules))
        Assert.Equal(5D, FarmersMarketStateEligibility.GetFarmersMarketStateEligibility(882271, 882272).CheckDenomination)
        Assert.Null(FarmersMarketStateEligibility.GetFarmersMarketStateEligibility(882271, 882273))
    End Sub

    <Fact>
    Public Sub MarketAndVendorAreReadByID()
        Dim market As New FarmersMarket With {.Code = "LM1", .Name = "LM Riverside Market"}
        Dim vendor As New FarmersMarketVendor With {.Name = "LM Orchard", .FarmersMarketSeasonID = 3}
        ' Keep gives both objects IDs, which the lookups then use. The vendor must also appear in
        ' the full vendor list.
        DataServices.InMemoryDataService.Keep(market, vendor)

        Assert.Equal("LM Riverside Market", FarmersMarket.GetFarmersMarketByID(market.ID).Name)
        Assert.Equal("LM Orchard", FarmersMarketVendor.GetFarmersMarketVendorbyID(vendor.ID).Name)
        Assert.Contains(FarmersMarketVendor.GetAllFarmersMarketVendors(), Function(v) v.Name = "LM Orchard")
    End Sub

    <Fact>
    Public Sub EbtTransactionShowsItsVendorsWicID()
        Dim vendor As New FarmersMarketVendor With {.Name = "LM Hillside Farm", .Stamp = "4417"}
        DataServices.InMemoryDataService.Keep(vendor)

        ' The transaction holds only the vendor's ID. VendorWicIdForDisplay must reach the kept
        ' vendor through that ID and show the vendor's Stamp.
        Dim transaction As New FarmersMarketEBTRedemptionTransaction With {.FarmersMarketVendorID = vendor.ID}

        Assert.Equal("4417", transaction.VendorWicIdForDisplay)
    End Sub

    <Fact>
    Public Sub EbaNumberIsSavedAndFoundByFamily()
        ' The saved number is found with 882290 in the lookup's second position and no other
        ' filter. Adding "LM-EBA-2" as the fourth filter narrows the result to nothing.
        Assert.True(FarmersMarketEBANumber.SaveFarmersMarketEBANumber(New FarmersMarketEBANumber(882290, Nothing, "LM-EBA-1")))

        Dim found = FarmersMarketEBANumber.GetFarmersMarketEBANumber(Nothing, 882290, Nothing, Nothing)

        Assert.Equal({"LM-EBA-1"}, found.Select(Function(n) n.FMNPAccountNumber).ToArray())
        Assert.Empty(FarmersMarketEBANumber.GetFarmersMarketEBANumber(Nothing, 882290, Nothing, "LM-EBA-2"))
    End Sub

    <Fact>
    Public Sub RejectionsAndReconciliationExceptionsAreKeptBySerial()
        ' Two rejections of one serial come back in the order they were kept, reasons 1 then 2.
        DataServices.InMemoryDataService.Keep(New FarmersMarketFoodInstrumentRejection With {.SerialNumber = 882291D, .FMRejectedReasonID = 1},
                                              New FarmersMarketFoodInstrumentRejection With {.SerialNumber = 882291D, .FMRejectedReasonID = 2})
        Assert.Equal({1, 2}, FarmersMarketFoodInstrumentRejection.GetFarmersMarketFoodInstrumentRejectionListBySerialNumber(882291D).Select(Function(r) r.FMRejectedReasonID).ToArray())

        Dim exception As New FarmersMarketFoodInstrumentReconciliationException With {.PresentedSerialNumber = "882292", .UpdatedSerialNumber = "882293"}
        ' Save gives the exception an ID. Read back, NewestSerialNumber turns the updated string
        ' "882293" into the number 882293.
        exception.Save()
        Assert.NotEqual(0, exception.ID)
        Assert.Equal(882293, FarmersMarketFoodInstrumentReconciliationException.GetFarmersMarketFoodInstrumentReconciliationExceptionbyId(exception.ID).NewestSerialNumber)
    End Sub

    <Theory>
    <InlineData("882292", "882293", 882293)>
    <InlineData("882292", " ", 882292)>
    <InlineData(Nothing, Nothing, 0)>
    Public Sub NewestSerialNumberIsTheUpdatedOneElseThePresentedOne(presented As String, updated As String, newest As Integer)
        ' An updated serial wins when present. A blank " " updated serial counts as missing, so
        ' presented 882292 is used. With both Nothing the result is 0.
        Dim exception As New FarmersMarketFoodInstrumentReconciliationException With {.PresentedSerialNumber = presented, .UpdatedSerialNumber = updated}
        Assert.Equal(newest, exception.NewestSerialNumber)
    End Sub

End Class
