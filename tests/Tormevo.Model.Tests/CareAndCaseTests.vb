''' <summary>Case files, transfers, persons, scans and signatures, care plans, referrals.</summary>
Public Class CareAndCaseTests

    <Fact>
    Public Sub ATerminationIsSavedAndGetsItsID()
        ' Add-or-update returns the new ID and also stores it on the object.
        Dim t As New CertificationTermination With {.CertificationID = 84001, .TerminationReasonID = 3, .TerminationDate = #5/1/2091#}
        Dim id = t.AddOrUpdateCertificationTermination()
        Assert.True(id > 0)
        Assert.Equal(id, t.ID)
    End Sub

    <Fact>
    Public Sub AnOtherStateParticipantTakesTheKeyTheServiceGivesAndIsDeletedByState()
        ' After every participant of state Q8 is deleted, saving again still yields a positive ID.
        ' So the save works whether or not the earlier row still exists.
        Dim p As New OtherStateParticipant With {.StateAbbreviation = "Q8", .ParticipantId = "OS-84002", .FirstName = "Ola"}
        p.Save()
        Assert.True(p.ID > 0)
        OtherStateParticipant.DeleteOtherStateparticipations("Q8")
        p.Save()
        Assert.True(p.ID > 0)
    End Sub

    <Fact>
    Public Sub AVocTransferLogIsFoundByPersonAndAClinicTransferByFamily()
        ' The VOC log is found by individual 84003 and carries its certification.
        ' CheckCertification returns False for this individual.
        Dim voc As New TransferLogVOC With {.IndividualID = 84003, .CertificationID = 84903, .IsTransferOutOfState = True}
        voc.Save()
        Assert.True(voc.ID > 0)
        Assert.Equal(84903, TransferLogVOC.GetTransferLogVOC(84003).CertificationID)
        Assert.False(TransferLogVOC.CheckCertification(84003))

        ' Clinic transfers are looked up by family ID, and an unknown family returns Nothing
        ' instead of throwing.
        Keep(New TransferLogClinic With {.FamilyID = 84004, .OldClinicID = 1, .NewClinicID = 2})
        Assert.Equal(2, New TransferLogClinic().GetFamilyTransferClinic(84004).NewClinicID)
        Assert.Null(New TransferLogClinic().GetFamilyTransferClinic(84999))
    End Sub

    <Fact>
    Public Sub APersonIsSavedAndFoundByID()
        ' Save returns the ID. The last name carries this test's number, so the lookup must hit
        ' this row.
        Dim p As New Person With {.FirstName = "Pia", .LastName = "Area84005"}
        Dim id = p.Save()
        Assert.True(id > 0)
        Assert.Equal("Area84005", Person.GetPersonByID(id).LastName)
    End Sub

    <Fact>
    Public Sub ASignatureSplitsItsUncPathAndSavesItsID()
        ' The UNC path splits into the server (keeping its leading backslashes), the share and the
        ' file name. A path with no share folder leaves PathName as Nothing.
        Dim s As New Signature With {.ServerFilePath = "\\srv\share\sig84006.png", .StaffID = 84006}
        Assert.Equal("\\srv", s.ServerName)
        Assert.Equal("share", s.PathName)
        Assert.Equal("sig84006.png", s.FileName)
        s.Save()
        Assert.True(s.ID > 0)
        Assert.Equal(84006, Signature.GetSignaturebyId(s.ID).StaffID)

        Dim flat As New Signature With {.ServerFilePath = "\\srv\f.png"}
        Assert.Null(flat.PathName)
    End Sub

    <Fact>
    Public Sub AScannedDocumentIsSavedWithItsID()
        Dim d As New IndividualScannedDocument With {.Title = "Area84007", .ServerFilePath = "\\srv\docs\a.pdf"}
        ' SaveScannedDocument returns the ID and also sets it on the document passed in.
        Dim id = ScannedDocument.SaveScannedDocument(d)
        Assert.True(id > 0)
        Assert.Equal(id, d.ID)
    End Sub

    <Fact>
    Public Sub CaseFilesAreSearchedByNumberAndScansPointAtTheirFile()
        ' Searching by case file number with every other criterion Nothing returns just this file.
        ' AddScannedDocument overwrites the scan's CaseFileID of 1 with the file's own ID, and
        ' removing a scan that was never added changes nothing.
        Keep(New CaseFile With {.CaseFileNumber = "CF-84008", .WICID = "W84008"})
        Dim found = Assert.Single(CaseFile.GetCaseFiles("CF-84008", Nothing, Nothing, Nothing, Nothing))
        Assert.Equal("W84008", found.WICID)
        Dim scan As New CaseFileToScannedDocument With {.CaseFileID = 1}
        found.AddScannedDocument(scan)
        Assert.Equal(found.ID, scan.CaseFileID)
        found.RemoveScannedDocument(New CaseFileToScannedDocument)
        Assert.Single(found.ScannedDocuments)
        found.RemoveScannedDocument(scan)
        Assert.Empty(found.ScannedDocuments)
    End Sub

    <Fact>
    Public Sub CaseInvestigationsAndSanctionsAreSavedWithIDs()
        ' Save returns the new ID, and an investigator kept under that ID is then listed for it. A
        ' sanction's Save likewise returns its ID and sets it on the object.
        Dim inv As New CaseInvestigation With {.CaseFileID = 84009}
        Assert.True(CaseInvestigation.Save(inv) > 0)
        Keep(New CaseInvestigator With {.CaseInvestigationID = inv.ID})
        Assert.Single(CaseInvestigation.GetInvestigators(inv.ID))
        Dim sanction As New CaseSanction With {.CaseFileID = 84009, .TotalClaimAmount = 40D}
        Dim id = CaseSanction.Save(sanction)
        Assert.True(id > 0)
        Assert.Equal(id, sanction.ID)
    End Sub

    <Fact>
    Public Sub CarePlanGoalsAndAssignmentsAreSavedAndListed()
        ' The goal's Save returns its ID, and that ID then ties the assignment below to this goal.
        Dim goal As New CarePlanGoal With {.Name = "Area84010 goal", .FamilyID = 84010}
        Dim goalID = goal.Save()
        Assert.True(goalID > 0)
        Assert.Equal("Area84010 goal", CarePlanGoal.GetCarePlanGoal(goalID).Name)

        ' The lookup takes the person object itself and hands back assignments whose Individual is
        ' that same instance, not a reloaded copy.
        Dim person As New Child With {.ID = 84011}
        Dim assigned As New CarePlanGoalAssigned With {.IndividualID = 84011, .CarePlanGoalID = goalID}
        Assert.True(assigned.Save() > 0)
        Dim mine = CarePlanGoalAssigned.GetCarePlanGoalAssignedForIndividual(person)
        Assert.Same(person, Assert.Single(mine).Individual)

        ' Submitting through one instance and reading through another shows the statements
        ' round-trip through the service rather than instance state.
        Call New CarePlanStatement().SubmitSummaryStatement(New CarePlanStatement With {.IndividualID = 84011, .SummaryStatement = "doing well"})
        Assert.Equal("doing well", Assert.Single(New CarePlanStatement().GetIndCarePlanStatements(84011)).SummaryStatement)

    End Sub

    <Fact>
    Public Sub AGoalWithoutAnOutcomeIsCopied()
        ' CopyValuesTo takes a Nothing target and fills it in, so the target is passed by
        ' reference. A goal with no outcome copies with outcome ID 0.
        Dim assigned As New CarePlanGoalAssigned With {.ID = 84015, .IndividualID = 84016, .Description = "Area84015 in progress"}
        Dim copy As CarePlanGoalAssigned = Nothing
        assigned.CopyValuesTo(copy)
        Assert.Equal("Area84015 in progress", copy.Description)
        Assert.Equal(84016, copy.IndividualID)
        Assert.Equal(0, copy.CarePlanGoalOutcomeID)
    End Sub

    <Fact>
    Public Sub PeerCounselingContactsAreSavedAndListedByPerson()
        Dim c As New BreastFeedingPeerCounseling With {.IndividualID = 84012, .ContactDate = #2/2/2091#}
        ' Save-or-update takes the individual ID as a separate argument and returns the new ID.
        ' Listing by that person then returns this one contact.
        Dim id = BreastFeedingPeerCounseling.SaveOrUpdateBreastFeedingPeerCounseling(c, 84012)
        Assert.True(id > 0)
        Assert.Equal(#2/2/2091#, Assert.Single(BreastFeedingPeerCounseling.GetBreastFeedingPeerCounselingContacts(84012)).ContactDate.Value)
    End Sub

    <Fact>
    Public Sub NutritionTopicsComeFromTheCachedListAndAnUnknownIDThrows()
        ' A topic kept in the cache is found by ID, while an unknown ID throws
        ' InvalidOperationException instead of returning Nothing.
        Keep(New NutritionEducationTopic With {.ID = 84013})
        Assert.Equal(84013, NutritionEducationTopic.GetNutritionEducationTopicByID(84013).ID)
        Assert.Throws(Of InvalidOperationException)(Function() NutritionEducationTopic.GetNutritionEducationTopicByID(-84013))
    End Sub

    <Fact>
    Public Sub AReferralDetailPointsBackToItsContactAndHistoryIsByPerson()
        ' Adding a detail sets its back reference to the contact. SaveReferralContact saves a
        ' whole list and reports success, after which the family history for the person's ID holds
        ' the contact.
        Dim rc As New ReferralContact With {.IndividualID = 84014}
        Dim detail As New ReferralContactDetail
        rc.AddReferralContactDetail(detail)
        Assert.Same(rc, detail.ReferralContact)
        Assert.Single(rc.ReferralContactDetails)
        Assert.True(ReferralContact.SaveReferralContact(New List(Of ReferralContact) From {rc}))
        Assert.True(rc.ID > 0)
        Assert.Single(ReferralContact.GetFamilyReferralHistory(New List(Of Integer) From {84014}))
    End Sub

    <Fact>
    Public Sub AReferralOrganizationIsSavedAndFoundAgain()
        ' The save method takes the organization as its argument, reports success and sets the ID
        ' on the same object.
        Dim org As New Organization With {.Name = "Area84015 Pantry", .PhysicalAddressID = 0}
        Assert.True(org.SaveOrUpdateReferralOrganization(org))
        Assert.True(org.ID > 0)
        Assert.Equal("Area84015 Pantry", Organization.GetOrganization(org.ID).Name)
    End Sub

    <Fact>
    Public Sub TheJournalListsAPersonsActivitiesAndFetchesTheirDetailByID()
        ' Over a wide date range with all three flags off, the history for person 84016 returns
        ' the kept activity. The same journal object also fetches a clinic transfer by its ID.
        Keep(New JournalTransactionHistory With {.IndividualID = 84016, .ActivityDescription = "Area84016 referral"})
        Dim journal As New JournalTransactionHistory
        Dim rows = journal.GetAllActivityJournalHistory(New List(Of Integer) From {84016}, 0, #1/1/2090#, #1/1/2095#, False, False, False)
        Assert.Equal("Area84016 referral", Assert.Single(rows).ActivityDescription)
        Dim move As New TransferLogClinic With {.FamilyID = 84017, .NewClinicID = 5}
        Keep(move)
        Assert.Equal(84017, journal.GetTransferLogClinicInformation(move.ID).FamilyID)
    End Sub

    <Fact>
    Public Sub FormulaIssuancesAreListedForTheGivenClinics()
        ' With the same two leading arguments, a clinic list holding the participation's clinic
        ' finds the individual, while any other clinic finds none.
        Keep(New Participation With {.IndividualID = 84018, .ClinicID = 84918})
        Dim found = Individual.GetFormulaIssuancesByClinicIDList(3, 2091, New List(Of Integer) From {84918})
        Assert.Equal(84018, Assert.Single(found).IndividualID)
        Assert.Empty(Individual.GetFormulaIssuancesByClinicIDList(3, 2091, New List(Of Integer) From {84919}))
    End Sub

    ' a woman certified without a pregnancy record is still in the care plan export
    <Fact>
    Public Sub ACarePlanIsExportedForAWomanCertifiedWithoutAPregnancy()
        ' The certification has no Pregnancy set, yet the export must still write a Participant
        ' element for the woman.
        Dim today = TormevoDate.Today.Date
        Dim family As New Family With {.ID = 84019}
        Dim risk As New RiskContact
        Keep(New Lookup.ApplicationStatus With {.ID = 1, .Name = "New"})
        Keep(family, New Woman With {.ID = 84020, .FamilyID = 84019, .WicCategory = WicCategory.B, .DateOfBirth = today.AddYears(-30)}, New Application With {.IndividualID = 84020}, risk)
        Keep(New Certification With {.IndividualID = 84020, .StartDate = today.AddDays(-10), .EndDate = today.AddDays(100), .RiskContact = risk})
        Assert.Contains("<Participant ", family.GetCarePlanExport(today, today.AddDays(1)))
    End Sub

End Class
