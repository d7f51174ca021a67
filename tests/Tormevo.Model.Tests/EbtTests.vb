Imports Tormevo.Model.Lookup
Imports CardStatusType = Tormevo.Net.Services.EBT.BalanceInquiry.CardStatusType
Imports DiscrepancyType = Tormevo.Utility.Enumerations.EBTRedemptionDiscrepancyType

''' <summary>
''' EBT messages and the rules the EBT workflows rest on (responses, adjust-benefits
''' requests, error codes, card-issuance matching, processor rules, void reasons, redemption
''' discrepancies).
''' </summary>
Public Class EbtTests

    ''' <summary>Adds a lookup item to the loaded configuration list (and the store) once.</summary>
    Friend Shared Sub EnsureLookup(Of T As ModelBase)(list As IList(Of T), item As T)
        ' Adds to the loaded list only when no entry shares the item's ID, so repeated calls from
        ' several tests add no duplicates.
        DataServices.InMemoryDataService.Keep(item)
        If Not list.Any(Function(o) o.ID = item.ID) Then list.Add(item)
    End Sub

    <Fact>
    Public Sub ResponseIsSuccessOnlyForCode0000AndMissingCodesGetTheirOwnMessage()
        ' Only the exact code "0000" is success. A leading space makes it a failure because the
        ' code is not trimmed, and a Nothing response is a failure too.
        Assert.True(EBTResponseMessage.IsSuccess(New EBTResponseMessage("AdjustBenefits", "0000")))
        Assert.True(EBTResponseMessage.IsFailure(New EBTResponseMessage("AdjustBenefits", " 0000")))
        Assert.True(EBTResponseMessage.IsFailure(Nothing))
        Assert.False(EBTResponseMessage.IsException(New EBTResponseMessage("AdjustBenefits", "0000")))

        Dim timedOut As New EBTResponseMessage("AdjustBenefits", Nothing, New TimeoutException("no answer"))
        ' A response carrying an exception counts both as an exception and as a failure.
        Assert.True(EBTResponseMessage.IsException(timedOut))
        Assert.True(EBTResponseMessage.IsFailure(timedOut))
        ' A Nothing code gets the null message and a whitespace code the blank message, not a
        ' lookup result.
        Assert.Equal("The Error Code returned was null.", timedOut.ErrorMessage)
        Assert.Equal("The Error Code returned was blank.", EBTResponseMessage.GetErrorMessage("  "))
    End Sub

    <Theory>
    <InlineData(1, 5, True, True, False, True)>
    <InlineData(2, 5, False, False, True, True)>
    <InlineData(Nothing, 0, True, False, False, False)>
    Public Sub AdjustBenefitsRequestIsIssuanceVoidOrNeedsParticipation(reasonID As Integer?, failureLogID As Integer, delayed As Boolean,
                                                                     issuance As Boolean, void As Boolean, participation As Boolean)
        ' In the rows, reason 1 is issuance, reason 2 is void and Nothing is neither.
        ' Participation is expected in the rows with FailureLogID 5, not in the row with no reason
        ' and FailureLogID 0.
        Dim request As New EBTAdjustBenefitsRequest With {.BenefitReasonID = reasonID, .FailureLogID = failureLogID, .IsDelayedParticipation = delayed}
        Assert.Equal(issuance, request.IsIssuance())
        Assert.Equal(void, request.IsVoid())
        Assert.Equal(participation, request.IsParticipationNeeded())
    End Sub

    <Fact>
    Public Sub AdjustBenefitsRequestIsDescribedInPlainWords()
        Dim request As New EBTAdjustBenefitsRequest With {.BenefitReasonID = 2, .HouseholdID = "HH-D3", .UniqueBenefitID = 12345.6D,
            .BenefitStartDate = #5/1/2024#, .BenefitEndDate = #5/31/2024#}
        ' Reason 2 reads as Void, and the benefit ID 12345.6 prints rounded to 12346. Dates print
        ' as two-digit month and day with a four-digit year. With no benefit lines the text ends
        ' with the not-found line.
        Assert.Equal("Void the following benefits for account number HH-D3 identified by the serial number 12346 for the benefit period 05/01/2024 thru 05/31/2024." & Environment.NewLine &
                     "*** No benefits were found ***" & Environment.NewLine, request.GetRequestString())

        Dim unknown As New EBTAdjustBenefitsRequest With {.HouseholdID = "HH-D3"}
        ' Missing reason, benefit ID and dates are each filled with their own unknown wording.
        Assert.StartsWith("Unknown the following benefits for account number HH-D3 identified by the serial number an unknown benefit number for the benefit period an unknown date thru an unknown date.", unknown.GetRequestString())
    End Sub

    <Fact>
    Public Sub UnrecoverableAdjustBenefitsCodesAreMappedToTheirKnownIDs()
        ' EnsureLookup puts the code into the configuration's list even if that list was loaded
        ' earlier.
        EnsureLookup(Configuration.Current.EBTErrorCodes, New Lookup.EBTErrorCode With {.ID = 9406, .ErrorCode = "2050", .Name = "Timeframe overlap", .IsActive = True})
        Assert.Contains("2050", EBTConfiguration.GetUnrecoverableEBTAdjustBenefitsErrorCodes())
        Assert.Contains(9406, EBTConfiguration.GetUnrecoverableEBTAdjustBenefitsErrorCodeIDs())
        ' The code's ID joins the adjunct-benefits list of unrecoverable IDs but not the Update
        ' EBA one.
        Assert.DoesNotContain(9406, EBTConfiguration.GetUnrecoverableEBTUpdateEBAErrorCodeIDs())
        Assert.Empty(EBTConfiguration.GetEBTErrorCodeIDs())
        ' Under the test configuration no general error code IDs exist and the expiration period
        ' is 32 days.
        Assert.Equal(32, EBTConfiguration.GetNumberOfEBAExpirationDays())
    End Sub

    <Fact>
    Public Sub EBTErrorCodeIDFallsBackTo239AndMessageTypesArePadded()
        EnsureLookup(Configuration.Current.EBTErrorCodes, New Lookup.EBTErrorCode With {.ID = 9401, .ErrorCode = "D7X1", .Name = "Area D card is closed", .IsActive = True})

        Assert.Equal(9401, Lookup.EBTErrorCode.GetEBTErrorCodeID("D7X1"))
        ' An unknown code falls back to 239 instead of throwing or returning 0.
        Assert.Equal(239, Lookup.EBTErrorCode.GetEBTErrorCodeID("D7??"))
        ' The message for a known code is the lookup item's Name.
        Assert.Equal("Area D card is closed", EBTResponseMessage.GetErrorMessage("D7X1"))
        ' Message type codes print left-padded to four digits, so 210 becomes "0210", and parse
        ' back to the same value.
        Assert.Equal("0210", Lookup.EbtMessageType.GetStringValue(CType(210, Lookup.EbtMessageType.MessageTypeCode)))
        Assert.Equal(210, CInt(Lookup.EbtMessageType.GetMessageTypeCode("0210")))
    End Sub

    <Fact>
    Public Sub CardIssuanceSearchKeepsTheIssuanceNearestTheStatusDateWithin20Hours()
        Dim statusDate = #3/10/2024 12:00:00 PM#
        Dim near As New CardIssuance With {.ID = 8801, .CreatedDate = statusDate.AddHours(-2)}
        Dim nearer As New CardIssuance With {.ID = 8802, .CreatedDate = statusDate.AddHours(1)}
        Dim tooOld As New CardIssuance With {.ID = 8803, .CreatedDate = statusDate.AddHours(-21)}
        Dim otherCard As New CardIssuance With {.ID = 8804, .CreatedDate = statusDate}
        Dim search As New EBTCardIssuanceSearchResponse With {
            .CardIssuances = New List(Of Tuple(Of String, CardIssuance)) From {
                Tuple.Create("6100880000000001", near), Tuple.Create("6100880000000001", nearer),
                Tuple.Create("6100880000000001", tooOld), Tuple.Create("6100880000000002", otherCard)}}

        ' Only card ending 0001 counts, so 8804 drops out. 8803, 21 hours before the status date,
        ' lies outside 20 hours. Of the rest, 8802 is one hour away and 8801 is two, so only 8802
        ' remains.
        Dim issued = search.FilterBy(New EBTCardStatusChangeRequest With {.EBTCardNumber = "6100880000000001", .CardStatusDate = statusDate, .CardStatusTypeID = CardStatusType.Active})
        Assert.Equal({8802}, issued.CardIssuances.Select(Function(ci) ci.Item2.ID).ToArray())
        Assert.True(issued.CardDeactivations Is Nothing OrElse issued.CardDeactivations.Count = 0)

        ' a deactivation with no deactivation records matches nothing
        Dim deactivated = search.FilterBy(New EBTCardStatusChangeRequest With {.EBTCardNumber = "6100880000000001", .CardStatusDate = statusDate, .CardStatusTypeID = CardStatusType.Inactive})
        ' The search holds no deactivation records, so an inactive status leaves it empty.
        Assert.True(deactivated.IsEmpty())
    End Sub

    <Fact>
    Public Sub ProcessorRulesFollowTheConfiguredEBTSystem()
        Dim solutran As New SystemConfiguration With {.IsEBTEnabled = True, .WICEBTSystemID = CShort(WICEBTSystemEnum.Solutran), .StateFipsCode = 53, .EBTStateFIPSCode = 53}
        ' For Solutran, sign-off is suppressed and the address and city limits are 30 and 25. FIPS
        ' 53 is padded to three digits, and batch file names carry the full year.
        Assert.True(solutran.SuppressEBTSignOff())
        Assert.Equal(30, solutran.EBTSystemStreetAddress1MaxLength())
        Assert.Equal(25, solutran.EBTSystemCityMaxLength())
        Assert.Equal("053", solutran.EBTStateAgencyID())
        Assert.True(solutran.TransmitFullYearInEBTBatchFileNames())

        Dim cdp As New SystemConfiguration With {.IsEBTEnabled = True, .WICEBTSystemID = CShort(WICEBTSystemEnum.CDPFIS), .StateFipsCode = 85, .EBTStateFIPSCode = 85}
        ' CDPFIS with FIPS 85 suppresses category 99, allows 255-character addresses and pads the
        ' agency ID the same way.
        Assert.True(cdp.EBTSystemIsWashingtonCDP())
        Assert.True(cdp.SuppressEBTTransmissionOfFoodCategoryCode99())
        Assert.Equal(255, cdp.EBTSystemStreetAddress1MaxLength())
        Assert.Equal("085", cdp.EBTStateAgencyID())

        ' EBT switched off: no rule applies, and the agency ID stays unpadded
        Dim off As New SystemConfiguration With {.IsEBTEnabled = False, .WICEBTSystemID = CShort(WICEBTSystemEnum.Solutran), .StateFipsCode = 13, .EBTStateFIPSCode = 13}
        ' With EBT off the processor no longer matters: the rules return False and the agency ID
        ' keeps the bare digits.
        Assert.False(off.SuppressEBTSignOff())
        Assert.False(off.TransmitEBTStateAgencyIDInBatchFileHeaders())
        Assert.Equal("13", off.EBTStateAgencyID())
    End Sub

    <Fact>
    Public Sub DefaultVoidReasonIsTheReturnOneAndInHandReasonsGiveStatus4()
        Dim saved = Configuration.Current.VoidReasons
        ' VoidReasons is shared configuration, so Finally restores the original list whatever the
        ' assertions do.
        Try
            Configuration.Current.VoidReasons = New List(Of FIVoidReason) From {
                New FIVoidReason With {.ID = 1501, .Name = "Lost", .DisplayOrder = 1, .IsActive = True},
                New FIVoidReason With {.ID = 1502, .Name = "Returned to clinic", .DisplayOrder = 2, .IsActive = True, .IsFoodInstrumentInHand = True},
                New FIVoidReason With {.ID = 1503, .Name = "Return (old)", .DisplayOrder = 0, .IsActive = False}}
            Dim workflow As New EBTAdjustBenefitsWorkflow(Nothing, Nothing)

            ' 1502 is expected over 1501, which comes first by display order, and over 1503, which
            ' is inactive despite the lowest display order.
            Assert.Equal(1502, workflow.DetermineDefaultVoidReasonID())
            ' A reason with the food instrument in hand gives status 4. Any other reason,
            ' including an ID not in the list, gives 5.
            Assert.Equal(4, workflow.DetermineVoidStatusIDGivenVoidReasonID(1502))
            Assert.Equal(5, workflow.DetermineVoidStatusIDGivenVoidReasonID(1501))
            Assert.Equal(5, workflow.DetermineVoidStatusIDGivenVoidReasonID(99999))

            ' no active reason at all: reason 1
            Configuration.Current.VoidReasons = New List(Of FIVoidReason)
            ' With no active reason the default falls back to 1.
            Assert.Equal(1, workflow.DetermineDefaultVoidReasonID())
        Finally
            Configuration.Current.VoidReasons = saved
        End Try
    End Sub

    <Fact>
    Public Sub RedemptionDetailGivenANewUpcIDReadsThatUpc()
        ' Kept UPCs are read by every job that lists all UPCs, so these carry a subcategory too.
        Dim subcategory As New FoodSubcategory With {.SubcategoryCode = "001", .Description = "Dairy",
            .FoodCategory = New FoodCategory With {.CategoryCode = "01", .Description = "Dairy"}}
        DataServices.InMemoryDataService.Keep(New UPC With {.ID = 8811, .Code = "0881100000", .Description = "Whole milk 1 gal", .FoodSubcategory = subcategory},
                                              New UPC With {.ID = 8812, .Code = "0881200000", .Description = "Eggs 1 dozen", .FoodSubcategory = subcategory})
        Dim detail As New EBTRedemptionTransactionDetail With {.UPCID = 8811}
        Assert.Equal("Whole milk 1 gal", detail.UPCDescription)
        ' Changing UPCID makes every UPC property follow the new record rather than keep the first
        ' one read.
        detail.UPCID = 8812
        Assert.Equal("Eggs 1 dozen", detail.UPC)
        Assert.Equal("0881200000", detail.UPCCode)
        Assert.Equal("Eggs 1 dozen", detail.UPCDescription)
        ' The farmers market detail resolves its UPC the same way.
        Dim marketDetail As New FarmersMarketEBTRedemptionTransactionDetail With {.UPCID = 8811}
        Assert.Equal("Whole milk 1 gal", marketDetail.UPCDescription)
        marketDetail.UPCID = 8812
        Assert.Equal("Eggs 1 dozen", marketDetail.UPCDescription)
    End Sub

    <Fact>
    Public Sub RedemptionDiscrepancyIsDescribedByItsType()
        Dim purchase = #5/4/2024 9:30:00 PM#
        Dim transaction As New EBTRedemptionTransaction With {.VendorTransactionDateTime = purchase, .EBTUniqueTransactionID = "D28-77"}
        Dim discrepancy As New EBTRedemptionDiscrepancySearchObject With {
            .RedemptionTransaction = transaction, .RedemptionDiscrepancyId = DiscrepancyType.ExceededIssuance, .FoodSubcategoryDescription = "Whole milk"}
        ' The text names the unique transaction ID and the subcategory description.
        Assert.Equal("The redemption associated to the Unique Transaction ID D28-77 for Food Subcategory Whole milk exceeded the known Issuance Quantity for the Month.", discrepancy.Description)

        discrepancy.RedemptionDiscrepancyId = DiscrepancyType.VendorOutSideOfOperatingHours
        discrepancy.VendorName = "Corner Grocer"
        ' The vendor name follows "#", and the purchase time prints through DateTime.ToString, so
        ' it follows the current culture.
        Assert.Equal("The Purchase occurred to Vendor #Corner Grocer, outside of their authorized timeframes. Purchase date and time was " & purchase.ToString() & ".", discrepancy.Description)

        ' without the vendor's transaction time there is nothing to say
        transaction.VendorTransactionDateTime = Nothing
        ' Without the vendor's transaction time the description is empty, yet
        ' GetRedemptionDiscrepancy still carries the type.
        Assert.Equal(String.Empty, discrepancy.Description)
        Assert.Equal(CInt(DiscrepancyType.VendorOutSideOfOperatingHours), CInt(discrepancy.GetRedemptionDiscrepancy().RedemptionDiscrepancyId))
    End Sub

End Class
