''' <summary>Families kept through the data services, their members, searches and duplicates.</summary>
Public Class FamilyTests

    ''' <summary>
    ''' Keep is given the three members out of order. The expected list still starts with the woman,
    ''' then puts the child born in 2090 ahead of the one born in 2088. SetSelectedIndividual(False)
    ''' picks that same woman, so the member order does not follow the order of keeping.
    ''' </summary>
    <Fact>
    Public Sub TheOldestWomanLeadsTheFamilyAndTheProxyActivationIsFoundByRole()
        Dim fam As New Family With {.ID = 86001}
        Dim mother As New Woman With {.FamilyID = 86001, .DateOfBirth = #1/1/2060#, .FirstName = "Mother86001"}
        Dim older As New Child With {.FamilyID = 86001, .DateOfBirth = #1/1/2088#}
        Dim younger As New Child With {.FamilyID = 86001, .DateOfBirth = #1/1/2090#}
        Keep(younger, mother, older)
        Dim members = fam.AllIndividuals
        Assert.Equal(3, members.Count)
        Assert.Same(mother, members(0))
        Assert.Same(younger, members(1))
        Assert.Same(mother, fam.SetSelectedIndividual(False))

        ' The activation is kept with IsProxy1 False, so it is expected only as the second proxy.
        ' FamilyProxy2 stays empty until IsProxyRefused is assigned, and the first proxy slot
        ' stays empty throughout.
        Keep(New FamilyProxyActivation With {.FamilyID = 86001, .IsProxy1 = False, .ProxyID = 86902})
        Assert.Null(fam.FamilyProxy2)
        fam.IsProxyRefused = False
        Assert.Equal(86902, fam.FamilyProxy2.ProxyID)
        Assert.Null(fam.FamilyProxy1)
    End Sub

    <Fact>
    Public Sub AFamilyWithNoMembersHasNoSelectedIndividual()
        ' No member is kept for 86012, and calling SetSelectedIndividual without its argument then
        ' gives Nothing.
        Dim fam As New Family With {.ID = 86012}
        Assert.Null(fam.SetSelectedIndividual())
    End Sub

    <Fact>
    Public Sub ANewFamilyGetsItsIDAndItsAddressesTheirs()
        ' The family starts without an ID. SaveNew must give IDs to the family and its physical
        ' address while leaving the same Address object in place. A mailing address added later
        ' also gets an ID and marks the mailing address as different.
        Dim fam As New Family With {.ParentGuardian1 = New ParentGuardianCareTaker With {.ID = 86903, .FirstName = "Gail"}}
        Dim home As New Address With {.StreetAddress1 = "5 Oak St", .City = "Salem", .ZipCode = "01970"}
        fam.PhysicalAddress = home
        Assert.True(fam.SaveNew())
        Assert.True(fam.ID > 0)
        Assert.True(home.ID > 0)
        Assert.Same(home, fam.PhysicalAddress)
        Dim mail As New Address With {.StreetAddress1 = "PO Box 86003", .City = "Salem", .ZipCode = "01970"}
        Assert.True(fam.AddMailingAddress(mail))
        Assert.True(mail.ID > 0)
        Assert.True(fam.IsMailingAddressDifferent)
    End Sub

    <Fact>
    Public Sub AnAddedChildGetsAnIDAndJoinsTheMemberList()
        ' AddChild returns the new ID, writes it into the child and stamps the family's ID on it.
        ' The member list, empty before, then holds just that child.
        Dim fam As New Family With {.ID = 86004}
        Assert.Empty(fam.AllIndividuals)
        Dim c As New Child With {.FirstName = "Kid86004", .DateOfBirth = #3/3/2090#}
        Dim id = fam.AddChild(c)
        Assert.True(id > 0)
        Assert.Equal(id, c.ID)
        Assert.Equal(86004, c.FamilyID)
        Assert.Equal("Kid86004", Assert.Single(fam.AllIndividuals).FirstName)
    End Sub

    <Theory>
    <InlineData(5, 12, True)>
    <InlineData(5, 5, False)>
    <InlineData(5, 32, False)>
    <InlineData(5, 0, False)>
    Public Sub OnlyANewIssuanceDayFromOneToThirtyOneIsSaved(current As Integer, wanted As Integer, saved As Boolean)
        ' The current day is 5 in every row. The value 12 is saved. The value 5 equals the current
        ' day, and 32 and 0 fall outside 1 to 31, so each of these returns False and IssuanceDay
        ' keeps 5.
        Dim fam As New Family With {.ID = 86005, .IssuanceDay = current}
        Assert.Equal(saved, fam.UpdateFamilyIssuanceDay(wanted, False))
        Assert.Equal(If(saved, wanted, current), fam.IssuanceDay.Value)
    End Sub

    <Fact>
    Public Sub ThePrimaryPhoneIsSetOnlyToAPhoneOfTheFamily()
        Dim fam As New Family With {.ID = 86006}
        Dim first = fam.AddTelephoneObject("6175550161", Nothing, False, False, True)
        Dim second = fam.AddTelephoneObject("6175550162", Nothing, False, False, False)
        ' The phones are never saved, so their IDs are set by hand. UpdatePrimaryTelephone must
        ' match the given ID among the family's phones: 86999 matches none, returns False and
        ' leaves the second phone primary.
        first.ID = 86961
        second.ID = 86962
        Assert.True(fam.UpdatePrimaryTelephone(86962))
        Assert.Same(second, fam.PrimaryTelephone)
        Assert.False(fam.UpdatePrimaryTelephone(86999))
        Assert.Same(second, fam.PrimaryTelephone)
    End Sub

    <Fact>
    Public Sub FamiliesAreFoundByIDAndWicID()
        ' Keep gives the family its ID, and GetFamily then finds it both by that Integer ID and by
        ' the WicId string.
        Dim fam As New Family With {.WicId = "W86007"}
        Keep(fam)
        Assert.Equal("W86007", Family.GetFamily(fam.ID).WicId)
        Assert.Equal(fam.ID, Family.GetFamily("W86007").ID)
    End Sub

    <Fact>
    Public Sub SearchResultsSortByPaddedWicIDThenParticipantID()
        ' SortOrder is set on the type, not on one result, so it governs every comparison that
        ' follows. Participant IDs are padded to ten digits, so "7" becomes "0000000007". WIC IDs
        ' order the same way: "99" sorts before "100", which plain string order would reverse.
        FamilySearch_Result.SortOrder = SortMethod.WicID
        Dim a As New FamilySearch_Result With {.WicId = "99", .ParticipantID = "7"}
        Dim b As New FamilySearch_Result With {.WicId = "100", .ParticipantID = "1"}
        Assert.Equal("0000000007", a.SortParticipantID)
        Assert.True(a.CompareTo(b) < 0)
        ' Both WIC IDs are "5", so the participant ID breaks the tie: "2" against "1" gives a
        ' positive result.
        Assert.True(New SortableWicID("5", "2").CompareTo(New SortableWicID("5", "1")) > 0)
    End Sub

    <Fact>
    Public Sub DuplicateLinksAndSeparationsGetTheirIDs()
        ' Add writes the new ID into the link, and AddOrUpdate does the same for the separation.
        ' Each is then found exactly once through individual 86008.
        Dim link As New DuplicateIndividualLink With {.IndividualID = 86008, .DuplicateIndividualID = 86009}
        link.Add()
        Assert.True(link.ID > 0)
        Assert.Single(DuplicateIndividualLink.GetDuplicateIndividualLinksByIndividualID(86008, True))
        Dim apart As New DisassociateParticipant With {.IndividualID = 86008, .DisassociateIndividualID = 86009}
        apart.AddOrUpdate()
        Assert.True(apart.ID > 0)
        Assert.Single(DisassociateParticipant.GetAllDisassociateParticipantsByIndividualIDs(New List(Of Integer) From {86008}))
    End Sub

    <Fact>
    Public Sub ADualRowSplitsIntoTwoDetailsAndNoRowsGiveNothing()
        ' One row carries two participants in fields ending in 1 and 2. Asking for the first
        ' details twice gives the same object. A search matching no participant gives Nothing
        ' rather than an empty list.
        Dim row As New DualParticipationSearchResult With {.IndividualID1 = 86010, .ClinicName1 = "North", .IndividualID2 = 86011, .ClinicName2 = "South"}
        Dim one = row.GetDualParticipation1Details()
        Assert.Equal(86010, one.IndividualID)
        Assert.Equal("North", one.ClinicName)
        Assert.Same(one, row.GetDualParticipation1Details())
        Assert.Equal("South", row.GetDualParticipation2Details().ClinicName)
        Assert.Null(DualParticipationSearchResult.SearchArbitraryParticipants(New ArbitraryParticipationSearchFilter With {.ParticipantID1 = "none", .ParticipantID2 = "none"}))
    End Sub

End Class
