''' <summary>Income re-creation, contact scans, participation timing, nutrition education, CNDS history.</summary>
Public Class ContactsTests

    <Fact>
    Public Sub AFamilyTransferSavesACopyWithoutTheMovedPeoplesAdjuncts()
        Dim c As New IncomeContact With {.FamilyID = 87001, .FamilyCount = 4, .ContactDate = #1/1/2090#}
        c.AddIncomeDetail(Detail(6, 1, 1200D, 1))
        c.AddAdjunctDetail(New AdjunctDetail With {.IndividualID = 87002, .AdjunctProgramID = 1, .AdjunctProgram = New AdjunctProgram})
        c.AddAdjunctDetail(New AdjunctDetail With {.IndividualID = 87003, .AdjunctProgramID = 1, .AdjunctProgram = New AdjunctProgram})
        ' Person 87002 moves out of the family. The method reports True and saves a new income
        ' contact for the family.
        Assert.True(c.ReCalculateIncomeOnFamilyTransfer(New List(Of Integer) From {87002}))

        Dim saved = DataServicesFactory.GetCertificationDataService().GetIncomeContactByFamily(87001)
        ' The saved contact is a separate object dated today. It keeps the 1200 income total but
        ' only the adjunct detail of the person who stays.
        Assert.NotSame(c, saved)
        Assert.Equal(TormevoDate.Today, saved.ContactDate)
        Assert.Equal(87003, Assert.Single(saved.AdjunctDetails).IndividualID)
        Assert.Equal(1200D, saved.TotalIncome)
        ' The original still holds both adjunct details, so the recalculation works on a copy.
        Assert.Equal(2, c.AdjunctDetails.Count)
    End Sub

    <Fact>
    Public Sub AScanAttachedToAContactPointsBackToIt()
        Dim contact As New BloodworkContact With {.ID = 87004}
        Dim scan As New ContactScannedDocument
        ' Adding a scan sets both its Contact reference and its ContactID.
        contact.AddScannedDocument(scan)
        Assert.Same(contact, scan.Contact)
        Assert.Equal(87004, scan.ContactID)
        ' Removing Nothing is ignored and leaves the scan in place.
        contact.RemoveScannedDocument(Nothing)
        Assert.Single(contact.ScannedDocuments)
        contact.RemoveScannedDocument(scan)
        Assert.Empty(contact.ScannedDocuments)

        Dim issue As New CustomerServiceIssue With {.ID = 87005}
        Dim issueScan As New CustomerServiceIssueToScannedDocument
        ' Customer service issues follow the same pattern and stamp their ID on the scan.
        issue.AddScannedDocument(issueScan)
        Assert.Equal(87005, issueScan.CustomerServiceIssueID)
    End Sub

    <Fact>
    Public Sub ParticipationPrecedesARecentCertificationOnlyWhenThePersonWasNotCertifiedInTheWindow()
        Dim march As New ParticipationMonth With {.Year = 2093, .Month = 3}
        Keep(march)
        ' the configuration may have read its months before this test kept one
        If Not Configuration.Current.ParticipationMonths.Any(Function(m) m.Year = 2093 AndAlso m.Month = 3) Then Configuration.Current.ParticipationMonths.Add(march)
        Dim person As New Woman With {.ID = 87006}
        Dim early As New Certification With {.StartDate = #2/20/2093#}
        ' With the month's last day as the end, a certification starting before the kept
        ' participation month gives False. One starting on that month's first day gives True.
        Assert.False(Participation.DetermineIfParticipationPreceedsCertification(person, early, #3/31/2093#))
        Dim recent As New Certification With {.StartDate = #3/1/2093#}
        Assert.True(Participation.DetermineIfParticipationPreceedsCertification(person, recent, #3/31/2093#))
    End Sub

    <Fact>
    Public Sub NutritionEducationContactsAreSavedAndFoundByID()
        Dim contact As New NutritionEducationContact With {.WasNutritionEducationOffered = True}
        ' The save takes a list of contacts and returns an ID that is also written to this
        ' contact.
        Dim id = contact.SaveNutrionEducationContact(New List(Of NutritionEducationContact) From {contact})
        Assert.True(id > 0)
        Assert.Equal(id, contact.ID)
        Assert.Same(contact, NutritionEducationContact.GetNutritionEducationContact(id))
    End Sub

    <Fact>
    Public Sub ACrossReferenceRecordsDemographicsBeforeAndAfter()
        Dim t = CndsTransactionHistory.SetCndsTransactionDefaultStatus(New CndsTransactionHistory, "XREF")
        ' The XREF type starts with SSNStatusID set to SuccessfulUpdate.
        Assert.Equal(CInt(CndsBatchJobStatus.SuccessfulUpdate), t.SSNStatusID)
        Dim boy As New Child With {.ID = 87007, .FirstName = "Al", .LastName = "Ng", .GenderValue = "M", .DateOfBirth = #7/7/2090#}
        ' The before values come from the individual, and the one-letter gender value is stored as
        ' a Char.
        CndsTransactionHistory.PopulateCurrentDemographicValues(t, boy)
        Assert.Equal("Al", t.FNameBefore)
        Assert.Equal("M"c, t.GenderBefore)
        Dim person As New CndsPerson With {.FirstName = "Alan", .LastName = "Ng", .SexCode = "Male", .DateOfBirthString = "20900708", .NewParticipantId = "N87007"}
        ' The after values come from the registry person. The spelled-out sex code also becomes
        ' the Char M, and the eight-digit birth string is read as year, month and day.
        ' NewParticipantId becomes the target ID.
        CndsTransactionHistory.PopulateCndsValues(t, person)
        Assert.Equal("Alan", t.FNameAfter)
        Assert.Equal("M"c, t.GenderAfter)
        Assert.Equal(#7/8/2090#, t.DOBAfter.Value)
        Assert.Equal("N87007", t.TargetCndsID)
    End Sub

    ' A person update from a registry record that gives no language
    <Fact>
    Public Sub APersonUpdateWithoutALanguagePreferenceLeavesOnlyTheLanguageEmpty()
        Dim creole As New Lookup.LanguageRead With {.ID = 87908, .Name = "French Creole"}
        Keep(creole)
        If Not Configuration.Current.LanguagesRead.Any(Function(l) l.ID = 87908) Then Configuration.Current.LanguagesRead.Add(creole)
        Dim t = CndsTransactionHistory.SetCndsTransactionDefaultStatus(New CndsTransactionHistory, "PERS")
        Dim person As New CndsPerson With {.Identifier = "87009", .CheckDigit = "1", .FirstName = "Bea", .LastName = "Ng", .SexCode = "F", .RaceCodes = "", .LanguagePreference = ""}
        CndsTransactionHistory.PopulateCndsValues(t, person)
        Assert.Equal("Bea", t.FNameAfter)
        Assert.Equal(person.ParticipantId, t.TargetCndsID)
        ' With an empty language preference the names and target ID are still copied; only the
        ' language ID after stays Nothing.
        Assert.Null(t.lkLanguageReadIDAfter)
    End Sub

    <Fact>
    Public Sub ARegistryRefreshKeepsNamesThatDifferOnlyInPunctuationAndTakesTheBirthDate()
        Dim creole As New Lookup.LanguageRead With {.ID = 87908, .Name = "French Creole"}
        Keep(creole)
        If Not Configuration.Current.LanguagesRead.Any(Function(l) l.ID = 87908) Then Configuration.Current.LanguagesRead.Add(creole)
        Dim kid As New Child With {.FirstName = "Ann", .LastName = "O'Brien", .DateOfBirth = #1/1/2090#, .GenderValue = "F"}
        kid.Family = New Family
        Dim person As New CndsPerson With {.Identifier = "87008", .CheckDigit = "4", .FirstName = "ANNA", .LastName = "OBRIEN", .MiddleInitial = "",
            .DateOfBirthString = "20900202", .SexCode = "M", .LanguagePreference = "FR"}
        ' The refresh returns the child it updates.
        Assert.Same(kid, kid.RefreshIndividualFromCnds(person))
        ' ParticipantID is Identifier followed by CheckDigit: "87008" and "4" give "870084".
        Assert.Equal("870084", kid.ParticipantID)
        Assert.Equal("ANNA", kid.FirstName)
        ' The first name takes the registry's spelling because its letters differ. "OBRIEN"
        ' matches the local last name apart from punctuation and case, so the local last name
        ' stays.
        Assert.Equal("O'Brien", kid.LastName)
        Assert.Equal(#2/2/2090#, kid.DateOfBirth)
        Assert.Equal("M", kid.GenderValue)
        ' The FR preference resolves to the kept language and is set on the family, which is why
        ' the child gets a family first.
        Assert.Equal(87908, kid.Family.LanguageRead.ID)
    End Sub

    <Fact>
    Public Sub TheWaitListTreeSplitsOnTheGivenRiskScoreAndSkipsInactiveLevels()
        Dim criteria As New WaitOrCallListCriteria With {.RiskScore = 5, .ClinicID = 87009}
        Dim riskOnly As New WaitListCriteriaSetting With {.RiskScoreActive = True, .RiskScorePriority = 1}
        Dim top = WaitListCriteriaNode.CreateWaitListTree(criteria, riskOnly)
        ' One active level splits the list into two nodes around the criteria's risk score of 5:
        ' below it, and at or above it.
        Assert.Equal({"Risk Score < 5", "Risk Score >= 5"}, top.Select(Function(n) n.PriorityLevel).ToArray())
        Assert.All(top, Sub(n) Assert.Empty(n.Children))

        Dim highRiskOff As New WaitListCriteriaSetting With {.HighRiskActive = False, .HighRiskPriority = 1, .RiskScoreActive = True, .RiskScorePriority = 2}
        top = WaitListCriteriaNode.CreateWaitListTree(criteria, highRiskOff)
        ' The high-risk level is skipped while inactive even at priority 1, so the risk score
        ' level again forms the top split.
        Assert.Equal({"Risk Score < 5", "Risk Score >= 5"}, top.Select(Function(n) n.PriorityLevel).ToArray())
    End Sub

End Class
