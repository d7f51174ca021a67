Imports Tormevo.Framework

''' <summary>
''' Records kept through the data service: EDD history (src/EDDHistory.vb), breastfeeding
''' contacts (src/BreastFeedingContact.vb), social contacts (src/ChildSocialContact.vb,
''' src/WomanSocialContact.vb) and pregnancy outcomes (src/PregnancyOutcome.vb). IDs 95xxx.
''' </summary>
Public Class MotherAndChildRecordTests

    ' ---- EDD history ----

    <Fact>
    Public Sub EDDHistoryIsRecordedAndRead()
        ' Both entries use the same owner ID with a repeated second date, yet both come back, so
        ' entries are not merged on that argument.
        EDDHistory.AddEDDhistory(95001, #10/8/2024#, #10/15/2024#)
        EDDHistory.AddEDDhistory(95001, #10/15/2024#, #10/15/2024#)
        ' The test does not rely on the service's read order, so it sorts by EDD before comparing.
        Dim history = EDDHistory.GetEDDHistory(95001).OrderBy(Function(h) h.EDD).ToList()
        Assert.Equal({#10/8/2024#, #10/15/2024#}, history.Select(Function(h) h.EDD).ToArray())
        ' Each kept entry is given a positive ID by the data service.
        Assert.All(history, Sub(h) Assert.True(h.ID > 0))
        ' An ID with no history yields an empty collection rather than Nothing, since Assert.Empty
        ' needs a collection.
        Assert.Empty(EDDHistory.GetEDDHistory(95002))
    End Sub

    ' ---- Breastfeeding contacts ----

    <Fact>
    Public Sub BreastfeedingContactIsSavedLoadedAndGetsComplications()
        Dim contact As New BreastFeedingContact With {.ChildID = 95011, .IsBreastfeeding = True, .FormulaAmountInOunces = 4D}
        ' An unsaved contact records no complication.
        contact.AddBreastFeedingContactComplication(7)
        ' Saving assigns the ID that the complication, child and load lookups below all key on.
        contact.Save(contact)
        Assert.True(contact.ID > 0)
        ' The complication added before the save is absent, so nothing was recorded while the ID
        ' was unset.
        Assert.Empty(BreastFeedingContact.GetBreastFeedingContactComplications(contact.ID))
        Assert.Equal(contact.ID, BreastFeedingContact.GetBreastFeedingContactForChild(95011).ID)
        Assert.Equal(4D, BreastFeedingContact.Load(contact.ID).FormulaAmountInOunces)
        ' After the save, the same call records one complication under the new ID.
        contact.AddBreastFeedingContactComplication(7)
        Dim complication = Assert.Single(BreastFeedingContact.GetBreastFeedingContactComplications(contact.ID))
        Assert.Equal(7, complication.BreastFeedingComplicationID)
    End Sub

    ' ---- Social contacts ----

    <Fact>
    Public Sub ChildSocialFlagsComeFromTheFamilyAndTheChild()
        RiskSetup.Ensure() ' the lookups a new Application reads
        Dim homeless As New Lookup.HomelessStatus With {.ID = 95021}
        Dim kid As New Child With {.DateOfBirth = #1/1/2023#, .Family = New Family With {.HomelessStatus = homeless}, .Application = New Application}
        Dim social As New ChildSocialContact With {.Child = kid}
        ' Homelessness is read from the child's Family, so setting HomelessStatus on the family
        ' alone makes the flag true.
        Assert.True(social.IsChildHomeLess)
        Assert.False(social.IsChildMigrant)
        Assert.False(social.IsChildInFosterCare)
        ' Foster care is read from the child when asked, so changing the flag after the contact
        ' was built changes the answer.
        kid.IsFosterChild = True
        Assert.True(social.IsChildInFosterCare)
        ' Without a linked outcome no mother-child dyad is established.
        Assert.False(social.IsDyadEstablished)
    End Sub

    ' A family holding the mother and the grandmother still answers whether the dyad is established
    <Fact>
    Public Sub TheDyadIsLookedUpWhenTheFamilyHoldsTwoWomen()
        RiskSetup.Ensure()
        Dim mother As New Woman With {.ID = 95025}
        Dim pregnancy As New Pregnancy With {.WomanID = mother.ID}
        ' The outcome is built only after the pregnancy is kept, so it carries the ID the store
        ' gave the pregnancy.
        DataServices.InMemoryDataService.Keep(pregnancy)
        Dim outcome As New PregnancyOutcome With {.PregnancyID = pregnancy.ID}
        DataServices.InMemoryDataService.Keep(outcome)
        Dim family As New Family
        ' Another woman sits ahead of the mother in AllIndividuals; the dyad check must still
        ' answer rather than fail, and this setup expects False.
        family.AllIndividuals.AddRange({New Woman With {.ID = 95026}, mother})
        Dim kid As New Child With {.DateOfBirth = #1/1/2024#, .Family = family, .Application = New Application, .PregnancyOutcome = outcome}
        Assert.False(New ChildSocialContact With {.Child = kid}.IsDyadEstablished)
    End Sub

    <Fact>
    Public Sub WomanSocialContactStartsTodayAndIsSaved()
        Dim social As New WomanSocialContact With {.WomanID = 95031, .IsDietarySupplementTakenDuringPregnancy = True}
        ' A new contact's ContactDate defaults to TormevoDate's today and is compared by date
        ' only.
        Assert.Equal(TormevoDate.Today.Date, social.ContactDate.Date)
        social.SaveWomanSocialContact()
        Assert.True(social.ID > 0)
        ' The woman's history may hold several contacts, so the saved one is picked by its ID;
        ' Single also fails if that ID appears twice.
        Dim kept = DataServicesFactory.GetCertificationDataService().GetWomanSocialContactHistory(95031).Single(Function(c) c.ID = social.ID)
        Assert.True(kept.IsDietarySupplementTakenDuringPregnancy)
        Assert.Equal(95031, kept.WomanID)
    End Sub

    ' ---- Outcomes of a pregnancy ----

    <Fact>
    Public Sub OutcomesAreFoundByTheirPregnancy()
        Dim first As New PregnancyOutcome With {.ChildID = 95041, .PregnancyID = 95041, .WeeksGestation = 39}
        Dim other As New PregnancyOutcome With {.ChildID = 95042, .PregnancyID = 95042, .WeeksGestation = 30}
        ' The two outcomes differ in PregnancyID, so the query must return only the first, with 39
        ' weeks.
        DataServices.InMemoryDataService.Keep(first, other)
        Assert.Equal(39, Assert.Single(PregnancyOutcome.GetPregnancyOutcomesByPregnancyID(95041)).WeeksGestation)
    End Sub

    ' ---- Certification tied to a pregnancy ----

    <Fact>
    Public Sub ActiveCertificationTiedToThisPregnancy()
        Dim mine As New Pregnancy With {.WomanID = 95051}
        Dim earlier As New Pregnancy With {.WomanID = 95051}
        DataServices.InMemoryDataService.Keep(mine, earlier)
        ' One certification, tied to mine through PregnancyID; a temporary end of today still
        ' counts for both flags asserted below.
        DataServices.InMemoryDataService.Keep(New Certification With {.IndividualID = 95051, .PregnancyID = mine.ID, .TemporaryEndDate = TormevoDate.Today.Date})
        ' Each flag is computed by its Set method and only read from the property afterwards, so
        ' the Set call must come first.
        mine.SetIsWomanCertifiedWithMyID()
        mine.SetIsWomanTemporarilyCertifiedWithMyID()
        Assert.True(mine.IsWomanCertifiedWithMyID)
        Assert.True(mine.IsWomanTemporarilyCertifiedWithMyID)
        ' The same woman's other pregnancy is not certified with its ID, because the certification
        ' names mine.
        earlier.SetIsWomanCertifiedWithMyID()
        Assert.False(earlier.IsWomanCertifiedWithMyID)
        ' An unsaved pregnancy is never the certified one.
        Dim unsaved As New Pregnancy With {.WomanID = 95051}
        unsaved.SetIsWomanCertifiedWithMyID()
        Assert.False(unsaved.IsWomanCertifiedWithMyID)
    End Sub

    ' ---- Answer and question filters ----

    <Fact>
    Public Sub AssessmentAnswersAndQuestionsAreFiltered()
        Dim a1 As New AssessmentAnswer With {.ID = 95061, .DietaryContactID = 1, .AssessmentQuestionID = 10}
        Dim a2 As New AssessmentAnswer With {.ID = 95062, .DietaryContactID = 1, .AssessmentQuestionID = 11}
        Dim a3 As New AssessmentAnswer With {.ID = 95063, .DietaryContactID = 2, .AssessmentQuestionID = 10}
        ' Criteria combine: only a1 has contact 1 and question 10, while a2 fails on question and
        ' a3 on contact.
        Dim byContactAndQuestion As New AssessmentAnswerFilter With {.DietaryContactIDs = {1}, .AssessmentQuestionIDs = {10}}
        Assert.Equal({95061}, byContactAndQuestion.Search(a1, a2, a3).Select(Function(a) a.ID).ToArray())
        ' No criteria: everything; no answers to search: nothing.
        Assert.Equal(3, New AssessmentAnswerFilter().Search(a1, a2, a3).Count())
        ' A Nothing source yields Nothing rather than an empty result; the CType selects the
        ' IQueryable overload.
        Assert.Null(New AssessmentAnswerFilter().Search(CType(Nothing, IQueryable(Of AssessmentAnswer))))
        Dim root As New AssessmentQuestion With {.ID = 95064}
        Dim child As New AssessmentQuestion With {.ID = 95065, .DietaryQuestionParentID = 95064}
        ' The parent filter matches DietaryQuestionParentID, so the root, which has no parent set,
        ' is left out.
        Assert.Equal({95065}, New AssessmentQuestionFilter With {.ParentAssessmentQuestionIDs = {95064}}.Search(root, child).Select(Function(q) q.ID).ToArray())
    End Sub

End Class
