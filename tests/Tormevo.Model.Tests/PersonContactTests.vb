Imports Tormevo.Framework

''' <summary>
''' A person's contacts kept through the data service: immunization
''' (src/ImmunizationContact.vb, src/ImmunizationMessage.vb), a child's anthropometric contacts and
''' outcome link (src/Child.vb), a woman's contacts (src/Woman.vb), family-assessment and dietary
''' contacts (src/FamilyAssessmentContact.vb, src/DietaryContact.vb). IDs 44xxx.
''' </summary>
Public Class PersonContactTests

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so this setup runs before every test
    ''' here.
    ''' </summary>
    Public Sub New()
        RiskSetup.Ensure() ' the lookups a new Application reads
    End Sub

    ''' <summary>
    ''' Stores objects straight into the in-memory data service, so a test can plant rows such as
    ''' history items, messages and applications that the code under test then reads back.
    ''' </summary>
    Private Shared Sub Keep(ParamArray items As Object())
        DataServices.InMemoryDataService.Keep(items)
    End Sub

    ' ---- Immunization ----

    <Fact>
    Public Sub ImmunizationContactIsSavedAndReadBackWithThePersonsMessages()
        Dim contact As New ImmunizationContact With {.IndividualID = 44101, .ctImmunizationStatusID = 2, .ContactDate = #2/3/2024#}
        ' The save returns the new ID and also writes it onto the contact itself, as the next two
        ' asserts check.
        Dim id = contact.AddOrUpdateImmunizationContact(44102)
        Assert.True(id > 0)
        Assert.Equal(id, contact.ID)
        ' A fresh probe carrying only the person and the ID reads the stored row, so getting
        ' status 2 back shows the save reached the service and not just this object.
        Dim probe As New ImmunizationContact With {.IndividualID = 44101, .ID = id}
        Assert.Equal(2, probe.GetImmunizationContact().ctImmunizationStatusID)
        ' Messages are read per person, or one by its ID.
        Dim mine As New ImmunizationMessage(44101, "C1", "Registry", "Up to date")
        ' Two messages for different people are kept, so Assert.Single fails if the lookup for
        ' 44101 also returns the one for 44103.
        Keep(mine, New ImmunizationMessage(44103, "C2", "Registry", "Due"))
        Assert.Equal("Up to date", Assert.Single(ImmunizationMessage.GetImmunizationMessages(44101)).Text)
        ' The single-message lookup goes by the ID that mine carries once kept, and returns its
        ' control ID "C1".
        Assert.Equal("C1", ImmunizationMessage.GetImmunizationMessage(mine.ID).ControlID)
    End Sub

    ' ---- A child's anthropometric contacts and outcome ----

    <Fact>
    Public Sub ChildAnthropometricHistoryPointsBackAtTheChild()
        Dim kid As New Child With {.ID = 44201, .DateOfBirth = #1/1/2024#}
        Keep(kid)
        ' The second weight is entered lower than the first, which is why the history row below
        ' reports a negative incremental gain.
        Dim first As New ChildAnthropometricContact With {.Weight = New Weight(MeasurementType.Metric, 8, 0)}
        Dim second As New ChildAnthropometricContact With {.Weight = New Weight(MeasurementType.Metric, 7, 500)}
        Dim firstID = kid.AddOrUpdateAnthropometricContact(first)
        Assert.True(firstID > 0)
        ' Each new contact gets its own ID, so the second save cannot reuse the first one's.
        Assert.NotEqual(firstID, kid.AddOrUpdateAnthropometricContact(second))
        ' The server's history row; the child hangs itself on each contact of it.
        Keep(New ChildAnthropometricContactHistoryItem(second, first))
        ' The row is matched by reference (Is), so it must hold the very contact object that was
        ' kept, not a copy.
        Dim row = kid.GetAnthropometricContactHistory().Single(Function(h) h.Contact Is second)
        ' Both the ID and the object reference are checked, because a contact could carry one
        ' without the other.
        Assert.Equal(44201, row.Contact.ChildID)
        Assert.Equal(44201, row.Contact.Child.ID)
        Assert.True(row.IsIncrementalWeightGainNegative)
    End Sub

    ''' <summary>
    ''' Linking and unlinking go through the outcome's ChildID; the child reads its outcome and
    ''' weeks of gestation from whatever outcome points at it.
    ''' </summary>
    <Fact>
    Public Sub ChildIsLinkedToAnOutcomeAndUnlinked()
        Dim kid As New Child With {.ID = 44211, .DateOfBirth = #1/1/2024#}
        Dim outcome As New PregnancyOutcome With {.WeeksGestation = 36}
        Keep(kid, outcome, New Application With {.IndividualID = 44211})
        ' Linking writes 44211 into the outcome, and the child then resolves its outcome and the
        ' 36 weeks through that link.
        kid.LinkPregnancyOutcome(outcome)
        Assert.Equal(44211, outcome.ChildID)
        Assert.Equal(outcome.ID, kid.PregnancyOutcome.ID)
        Assert.Equal(36, kid.WeeksOfGestation)
        kid.UnlinkPregnancyOutcome(outcome)
        ' Unlinked, the child asks the service for its outcome by its own ID again.
        outcome.ChildID = Nothing
        ' With no outcome pointing at the child, PregnancyOutcome is Nothing and WeeksOfGestation
        ' falls back to 0 instead of failing.
        Assert.Null(kid.PregnancyOutcome)
        Assert.Equal(0, kid.WeeksOfGestation)
    End Sub

    ' ---- A woman's contacts ----

    <Fact>
    Public Sub WomanContactsAreSavedListedAndDeleted()
        Dim woman As New Woman With {.ID = 44301}
        Dim anthro As New WomanAnthropometricContact With {.WomanID = 44301, .Weight = New Weight(MeasurementType.Metric, 70, 0)}
        ' An unsaved contact has no audit fields to ask for.
        Assert.Null(anthro.GetWomanAnthropometricAuditFields())
        ' Saving through the woman gives the contact a positive ID, after which the history row
        ' built from it can be kept and found by reference.
        woman.SaveWomanAnthropometricContact(anthro)
        Assert.True(anthro.ID > 0)
        Keep(New WomanAnthropometricContactHistoryItem(anthro))
        Assert.Contains(woman.GetAnthropometricContactHistoryForWoman(), Function(h) h.Contact Is anthro)

        ' The bloodwork and the lead test belong to the same person; each is saved by its own
        ' AddOrUpdate and deleted through the woman by the ID that save gave it.
        Dim blood As New BloodworkContact With {.IndividualID = 44301, .Hemoglobin = 12D, .CollectedDate = #3/1/2024#}
        Dim lead As New LeadTestContact With {.IndividualID = 44301, .LeadLevel = 2D, .CollectedDate = #3/1/2024#}
        blood.AddOrUpdateBloodworkContact()
        lead.AddOrUpdateLeadTestContact()
        woman.DeleteBloodworkContact(blood.ID)
        woman.DeleteLeadTestContact(lead.ID)
        ' Empty lists from the service show that deleting by ID removed the stored rows, not only
        ' local references.
        Assert.Empty(BloodworkContact.GetAllBloodworkContacts(44301))
        Assert.Empty(LeadTestContact.GetAllLeadTestContacts(44301))
    End Sub

    ' ---- Family-assessment and dietary contacts ----

    <Fact>
    Public Sub FamilyAssessmentAnswersTakeTheSavedIDAndAreCopiedWithoutIt()
        Dim question As New AssessmentQuestion With {.ID = 44401}
        Dim contact As New FamilyAssessmentContact With {.HasSmokerInHouse = True, .CommentThreadID = 5}
        Dim answer As New AssessmentAnswer With {.AssessmentQuestion = question, .FreeFormAnswerText = "well water"}
        contact.AddAssessmentAnswer(answer)
        ' Before the save the answer has no contact ID (0); saving hands the contact's new ID down
        ' to each answer already added.
        Assert.Equal(0, answer.FamilyAssessmentContactID)
        Dim id = contact.AddorUpdateFamilyAssessmentContact()
        Assert.True(id > 0)
        Assert.Equal(id, answer.FamilyAssessmentContactID)

        ' A locked contact keeps its comment thread out of the copy; answers are new rows.
        contact.IsLockedAfterCertification = True
        Dim copy As New FamilyAssessmentContact
        contact.CopyValuesTo(copy)
        Assert.Null(copy.CommentThreadID)
        Assert.True(copy.HasSmokerInHouse)
        Dim copied = Assert.Single(copy.AssessmentAnswers)
        ' Answers are copied into new objects with ID 0, so saving the copy writes new rows and
        ' leaves the original answers alone.
        Assert.NotSame(answer, copied)
        Assert.Equal(0, copied.ID)
        ' 44401 comes from the question object on the original answer, since no question ID was
        ' ever set directly.
        Assert.Equal(44401, copied.AssessmentQuestionID)
        Assert.Equal("well water", copied.FreeFormAnswerText)
    End Sub

    ''' <summary>
    ''' Saving with answers keeps only answers tied to a question; the rest are taken out of the
    ''' list before the write.
    ''' </summary>
    <Fact>
    Public Sub FamilyAssessmentSavedWithAnswersDropsThoseWithoutAQuestion()
        Dim contact As New FamilyAssessmentContact
        contact.AddAssessmentAnswer(New AssessmentAnswer With {.AssessmentQuestion = New AssessmentQuestion With {.ID = 44411}})
        ' An answer to no question is a harmless mistake: it is left out of the save.
        contact.AddAssessmentAnswer(New AssessmentAnswer With {.FreeFormAnswerText = "stray"})
        Assert.True(contact.AddorUpdateFamilyAssessmentContactWithAssessmentAnswers() > 0)
        ' The stray answer is gone from AssessmentAnswers itself, not only skipped in the write.
        Assert.Equal(44411, Assert.Single(contact.AssessmentAnswers).AssessmentQuestionID)
    End Sub

    ''' <summary>
    ''' A child and an Application for 44421 are kept first, since the dietary contact is saved for
    ''' the person's application.
    ''' </summary>
    <Fact>
    Public Sub DietaryContactIsSavedForThePersonsApplication()
        Dim kid As New Child With {.ID = 44421, .DateOfBirth = #1/1/2023#}
        Keep(kid, New Application With {.IndividualID = 44421})
        Dim contact As New DietaryContact With {.IndividualID = 44421}
        Dim answer As New AssessmentAnswer With {.AssessmentQuestion = New AssessmentQuestion With {.ID = 44422}}
        Dim practice As New DietaryContactInappropriateNutritionPractice
        contact.AddAssessmentAnswer(answer)
        contact.AddInappropriateNutritionPractice(practice)
        Assert.True(contact.AddorUpdateDietaryContact() > 0)
        ' As with family assessments, the save passes the contact's new ID down to its answers.
        Assert.Equal(contact.ID, answer.DietaryContactID)
        contact.RemoveInappropriateNutritionPractice(practice)
        ' Removing Nothing is accepted without error and leaves the list as it was.
        contact.RemoveInappropriateNutritionPractice(Nothing)
        Assert.Empty(contact.InappropriateNutritionPractices)
        ' A second save with answers returns the same ID, so an already saved contact is updated
        ' rather than added again.
        Assert.Equal(contact.ID, contact.AddorUpdateDietaryContactWithAssessmentAnswers())
    End Sub

End Class
