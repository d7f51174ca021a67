Imports Tormevo.Framework

''' <summary>
''' A woman's pregnancies (src/Woman.vb), their outcomes, conditions and medications
''' (src/Pregnancy.vb, src/PregnancyOutcome.vb) and the automatic mother-infant link of a saved
''' family (PregnancyOutcome.ConnectChild/ConnectWoman). IDs 445xx-446xx.
''' </summary>
Public Class PregnancyTests

    ''' <summary>
    ''' xUnit builds a new instance per test, so these lookups are ensured before each test.
    ''' </summary>
    Public Sub New()
        RiskSetup.Ensure() ' the lookups a new Application reads
    End Sub

    ''' <summary>
    ''' Plants objects directly in the in-memory data service for the code under test to read.
    ''' </summary>
    Private Shared Sub Keep(ParamArray items As Object())
        DataServices.InMemoryDataService.Keep(items)
    End Sub

    ''' <summary>
    ''' Sorted ascending so two sets of outcomes compare equal whatever order they were added or
    ''' stored in.
    ''' </summary>
    Private Shared Function IDs(outcomes As IEnumerable(Of PregnancyOutcome)) As Integer()
        Return outcomes.Select(Function(o) o.ID).OrderBy(Function(i) i).ToArray()
    End Function

    ' ---- A woman's pregnancies ----

    <Fact>
    Public Sub PregnanciesAreAddedWithTheirPartsAndOnlyDeliveredOnesMakeTheHistory()
        Dim woman As New Woman With {.ID = 44501}
        ' Only this pregnancy has a delivery date; the current one has just an LMP, which decides
        ' which of the two makes the history.
        Dim delivered As New Pregnancy With {.DeliveryDate = #5/1/2023#}
        Dim current As New Pregnancy With {.LMP = #2/1/2025#}
        Dim medication As New PregnancyLaborMedication With {.LaborMedicationID = 7}
        Dim outcome As New PregnancyOutcome With {.WeeksGestation = 38}
        ' With False on a pregnancy not yet saved, the medication and outcome are only held in its
        ' lists until the pregnancy itself is saved.
        current.AddPregnancyLaborMedication(medication, False)
        current.AddPregnancyOutcome(outcome, False)
        Dim scans = {New PregnancyScannedDocument, New PregnancyScannedDocument}
        current.AddScannedDocument(scans(0))
        current.AddScannedDocument(scans(1))
        Assert.Equal(0, outcome.ID) ' an unsaved pregnancy writes nothing yet
        ' AddPregnancy saves the pregnancy and then the parts it holds: the scans, the medication
        ' and the outcome all get IDs, and the outcome takes the pregnancy's ID.
        woman.AddPregnancy(delivered)
        woman.AddPregnancy(current)
        Assert.True(current.ID > 0)
        Assert.True(scans(0).ID > 0 AndAlso scans(1).ID > scans(0).ID) ' each scan gets its own ID
        Assert.Equal(44501, current.WomanID)
        Assert.True(medication.ID > 0)
        Assert.True(outcome.ID > 0)
        Assert.Equal(current.ID, outcome.PregnancyID)
        Assert.Equal(2, woman.Pregnancies.Count)
        ' GetPregnancyHistory returns only the delivered pregnancy.
        Assert.Equal(delivered.ID, Assert.Single(woman.GetPregnancyHistory()).ID)
        ' Counting again after the history call shows that building the history leaves the
        ' undelivered pregnancy in Pregnancies.
        Assert.Equal(2, woman.Pregnancies.Count)
    End Sub

    <Fact>
    Public Sub UpdatingAPregnancySavesItsNewOutcomes()
        Dim woman As New Woman With {.ID = 44511}
        Dim pregnancy As New Pregnancy
        woman.AddPregnancy(pregnancy)
        Dim first As New PregnancyOutcome With {.WeeksGestation = 30}
        pregnancy.AddPregnancyOutcome(first, False) ' a saved pregnancy writes it at once
        Assert.True(first.ID > 0)
        Dim added As New PregnancyOutcome With {.WeeksGestation = 30}
        ' Added straight to the list, bypassing AddPregnancyOutcome, so this outcome is still
        ' unsaved until UpdatePregnancy writes it.
        pregnancy.PregnancyOutcomes.Add(added)
        Dim scans = {New PregnancyScannedDocument With {.ID = 44512}, New PregnancyScannedDocument}
        pregnancy.AddScannedDocument(scans(0))
        pregnancy.AddScannedDocument(scans(1))
        ' The woman's ID is cleared here to show that UpdatePregnancy writes it back.
        pregnancy.WomanID = 0
        woman.UpdatePregnancy(pregnancy)
        Assert.Equal(44511, pregnancy.WomanID)
        Assert.Equal(44512, scans(0).ID) ' a scan with an ID keeps it, a new one gets a new one
        Assert.True(scans(1).ID > 44512)
        Assert.True(added.ID > 0)
        ' The stored outcomes are exactly first and added, so the update saved the new one without
        ' writing first a second time.
        Assert.Equal(IDs({first, added}), IDs(PregnancyOutcome.GetPregnancyOutcomesByPregnancyID(pregnancy.ID)))
    End Sub

    ' ---- Outcomes, conditions, medications ----

    <Fact>
    Public Sub OutcomesAreLinkedUnlinkedAndClearedFromASavedPregnancy()
        Dim pregnancy As New Pregnancy With {.WomanID = 44521}
        ' The flag starts False so the asserts show linking sets it to True and unlinking sets it
        ' back to False.
        Dim loose As New PregnancyOutcome With {.CanBeAutoDYADLinked = False}
        Keep(pregnancy, loose)
        pregnancy.LinkPregnancyOutcome(loose)
        Assert.Equal(pregnancy.ID, loose.PregnancyID)
        Assert.True(loose.CanBeAutoDYADLinked)
        ' Unlinking clears PregnancyID, resets the flag and removes the outcome from the
        ' pregnancy's list.
        pregnancy.UnlinkPregnancyOutcome(loose, False)
        Assert.Null(loose.PregnancyID)
        Assert.False(loose.CanBeAutoDYADLinked)
        Assert.Empty(pregnancy.PregnancyOutcomes)

        Dim noChild As New PregnancyOutcome
        Dim withChild As New PregnancyOutcome With {.ChildID = 44522}
        ' The pregnancy was kept, so each outcome added here is written at once and has an ID.
        pregnancy.AddPregnancyOutcome(noChild, False)
        pregnancy.AddPregnancyOutcome(withChild, False)
        ' GetUnlinkedOutcomes returns only outcomes with no ChildID: noChild, not withChild's
        ' 44522.
        Assert.Equal(noChild.ID, Assert.Single(pregnancy.GetUnlinkedOutcomes()).ID)
        ' Both outcomes are in the service, so the emptiness checked after clearing comes from
        ' deletion.
        Assert.Equal(2, PregnancyOutcome.GetPregnancyOutcomesByPregnancyID(pregnancy.ID).Count)
        ' Clearing a saved pregnancy's outcomes deletes them too.
        pregnancy.ClearPregnancyOutcomes()
        Assert.Empty(pregnancy.PregnancyOutcomes)
        Assert.Empty(PregnancyOutcome.GetPregnancyOutcomesByPregnancyID(pregnancy.ID))
    End Sub

    <Fact>
    Public Sub ConditionsAndMedicationsOfAnUnsavedPregnancyAreHeldAndCleared()
        Dim pregnancy As New Pregnancy
        ' On a pregnancy never saved, each part added with False is simply held in its list.
        pregnancy.AddWomanMedicalHealthCondition(New WomanMedicalHealthCondition With {.HealthConditionID = 1}, False)
        pregnancy.AddWomanPregnancyInducedHealthCondition(New WomanPregnancyInducedHealthCondition With {.HealthConditionID = 2}, False)
        pregnancy.AddPregnancyLaborMedication(New PregnancyLaborMedication With {.LaborMedicationID = 3}, False)
        ' Only the store is asked for, and an unsaved pregnancy has none: nothing happens.
        pregnancy.AddPregnancyLaborMedication(New PregnancyLaborMedication With {.LaborMedicationID = 4}, True)
        ' Each list holds one item, so the call with True added nothing.
        Assert.Equal(1, Assert.Single(pregnancy.WomanMedicalHealthConditions).HealthConditionID)
        Assert.Equal(2, Assert.Single(pregnancy.WomanPregnancyInducedHealthConditions).HealthConditionID)
        Assert.Equal(3, Assert.Single(pregnancy.PregnancyLaborMedications).LaborMedicationID)
        ' Clearing a pregnancy never saved only empties its lists; there are no stored rows to
        ' delete.
        pregnancy.ClearWomanMedicalHealthConditions()
        pregnancy.ClearWomanPregnancyInducedHealthConditions()
        pregnancy.ClearPregnancyLaborMedications()
        Assert.Empty(pregnancy.WomanMedicalHealthConditions)
        Assert.Empty(pregnancy.WomanPregnancyInducedHealthConditions)
        Assert.Empty(pregnancy.PregnancyLaborMedications)
    End Sub

    <Fact>
    Public Sub AnOutcomeWritesItsEarlierConditionsWhenUpdated()
        Dim healthCondition As New Lookup.HealthCondition With {.ID = 44531}
        Keep(healthCondition)
        ' Configuration.Current is shared by every test in the process, so the guard adds the
        ' lookup only once however often this test runs.
        If Not Configuration.Current.HealthConditions.Any(Function(h) h.ID = 44531) Then Configuration.Current.HealthConditions.Add(healthCondition)
        Dim outcome As New PregnancyOutcome With {.ChildID = 44532}
        Dim condition As New ChildMedicalHealthCondition With {.HealthConditionID = 44531}
        ' Added with False to an unsaved outcome, the condition is only held and keeps ID 0.
        outcome.AddChildMedicalHealthCondition(condition, False)
        Assert.Equal(0, condition.ID)
        outcome.Save()
        Assert.True(outcome.ID > 0)
        ' The condition's ID is checked only after Update, which writes the conditions held on the
        ' outcome.
        outcome.Update()
        Assert.True(condition.ID > 0)
        ' The same object is still the only condition, so the update neither duplicated nor
        ' replaced it.
        Assert.Same(condition, Assert.Single(outcome.ChildMedicalHealthConditions))
        outcome.ClearChildMedicalHealthConditions()
        Assert.Empty(outcome.ChildMedicalHealthConditions)
    End Sub

    <Fact>
    Public Sub APregnancyCopyGetsNewOutcomesAndSharesItsLists()
        Dim source As New Pregnancy With {.ID = 44541, .WomanID = 44542, .Gravida = 2, .DeliveryDate = #4/4/2024#}
        Dim outcome As New PregnancyOutcome With {.ID = 44543, .ChildID = 44544, .WeeksGestation = 37, .CanBeAutoDYADLinked = False}
        source.PregnancyOutcomes.Add(outcome)
        source.PregnancyLaborMedications.Add(New PregnancyLaborMedication With {.LaborMedicationID = 5})
        Dim copy As New Pregnancy
        ' CopyValues carries the scalar values, including ID and WomanID, into copy.
        source.CopyValues(copy)
        Assert.Equal(44541, copy.ID)
        Assert.Equal(44542, copy.WomanID)
        Assert.Equal(2, copy.Gravida)
        Assert.Equal(#4/4/2024#, copy.DeliveryDate.Value)
        Dim copied = Assert.Single(copy.PregnancyOutcomes)
        ' Outcomes are rebuilt as new objects with the same ID, ChildID and weeks, while
        ' CanBeAutoDYADLinked takes its default of True instead of the source's False.
        Assert.NotSame(outcome, copied)
        Assert.Equal(44543, copied.ID)
        Assert.Equal(44544, copied.ChildID)
        Assert.Equal(37, copied.WeeksGestation)
        Assert.True(copied.CanBeAutoDYADLinked) ' not carried over
        ' The medications list is shared by reference, so adding or clearing through either
        ' pregnancy changes both.
        Assert.Same(source.PregnancyLaborMedications, copy.PregnancyLaborMedications)
    End Sub

    <Fact>
    Public Sub ACopyWithoutADeliveryWeightHasNoneAndACorrectedWeightIsNoLoss()
        Dim source As New Pregnancy With {.PrePregnancyWeightInGrams = 60000D}
        Dim copy As New Pregnancy
        source.CopyValues(copy)
        ' With no delivery weight in the source, the copy has none, and a missing weight never
        ' counts as a negative gain.
        Assert.Null(copy.WeightAtDeliveryInGrams)
        Assert.False(copy.IsTotalWeightGainNegative)
        source.WeightAtDeliveryInGrams = 58000D
        ' 58000 minus the 60000 pre-pregnancy weight is -2000 g, which is negative.
        Assert.True(source.IsTotalWeightGainNegative)
        source.WeightAtDeliveryInGrams = 70000D ' the entry is corrected
        ' 70000 minus 60000 is +10000 g, so the flag follows the current entry and is not kept
        ' from before.
        Assert.False(source.IsTotalWeightGainNegative)
    End Sub

    ' ---- Auto-link of mother and infants in a saved family ----

    <Fact>
    Public Sub InfantsBornTogetherAreLinkedToTheMothersPregnancy()
        ' Birth dates are set relative to today so the ages, and the 4-day window, hold whatever
        ' day the test runs.
        Dim today = TormevoDate.Today.Date
        Dim family As New Family With {.ID = 44600}
        ' The mother is in category B, not P; the next test shows that P stops the link.
        Dim mother As New Woman With {.ID = 44601, .FamilyID = 44600, .WicCategory = WicCategory.B, .DateOfBirth = today.AddYears(-30)}
        Dim twinA As New Child With {.ID = 44602, .FamilyID = 44600, .DateOfBirth = today.AddDays(-30)}
        ' twinB was born 4 days before twinA, inside the window, while older, born 200 days ago,
        ' is outside it.
        Dim twinB As New Child With {.ID = 44603, .FamilyID = 44600, .DateOfBirth = today.AddDays(-34)}
        Dim older As New Child With {.ID = 44604, .FamilyID = 44600, .DateOfBirth = today.AddDays(-200)}
        Dim outcomeA As New PregnancyOutcome With {.ChildID = 44602}
        Dim outcomeB As New PregnancyOutcome With {.ChildID = 44603}
        ' Applications are kept for both twins, and each outcome already points at its twin by
        ' ChildID.
        Keep(mother, twinA, twinB, older, outcomeA, outcomeB,
             New Application With {.IndividualID = 44602}, New Application With {.IndividualID = 44603})
        Dim pregnancy As New Pregnancy With {.WomanID = 44601}
        Keep(pregnancy)
        ' ConnectWoman sets the delivery date from the newest birth (today-30), counts both twins
        ' and puts both outcomes on the kept pregnancy.
        PregnancyOutcome.ConnectWoman(pregnancy, family, mother)
        ' The newest birth is the delivery; births within 4 days of it are one delivery.
        Assert.Equal(today.AddDays(-30), pregnancy.DeliveryDate.Value)
        Assert.Equal(2, pregnancy.InfantFetusCount)
        Assert.Equal(IDs({outcomeA, outcomeB}), IDs(pregnancy.PregnancyOutcomes))
        Assert.Equal(pregnancy.ID, outcomeA.PregnancyID)
        ' A pregnancy that already has outcomes is left alone.
        PregnancyOutcome.ConnectWoman(pregnancy, family, mother)
        ' Still 2 outcomes, not 4, after the second call.
        Assert.Equal(2, pregnancy.PregnancyOutcomes.Count)
    End Sub

    <Fact>
    Public Sub APregnantMotherIsNotAutoLinked()
        Dim today = TormevoDate.Today.Date
        Dim family As New Family With {.ID = 44620}
        ' Category P with a 10-day-old child in the family; the pregnancy is left without a
        ' delivery date.
        Dim mother As New Woman With {.ID = 44621, .FamilyID = 44620, .WicCategory = WicCategory.P, .DateOfBirth = today.AddYears(-30)}
        Keep(mother, New Child With {.ID = 44622, .FamilyID = 44620, .DateOfBirth = today.AddDays(-10)})
        Dim pregnancy As New Pregnancy
        PregnancyOutcome.ConnectWoman(pregnancy, family, mother)
        Assert.Null(pregnancy.DeliveryDate)
    End Sub

    <Fact>
    Public Sub AChildIsLinkedToTheMothersOnlyUnlinkedOutcome()
        Dim family As New Family With {.ID = 44610}
        Dim mother As New Woman With {.ID = 44611, .FamilyID = 44610, .DateOfBirth = #1/1/1995#}
        Dim baby As New Child With {.ID = 44612, .FamilyID = 44610, .DateOfBirth = #1/1/2025#}
        Dim pregnancy As New Pregnancy With {.WomanID = 44611}
        Keep(mother, baby, pregnancy)
        Dim outcome As New PregnancyOutcome With {.WeeksGestation = 39}
        Keep(outcome)
        ' The outcome sits in the pregnancy's list with no ChildID, and the mother's Application
        ' carries that pregnancy, making it her only unlinked outcome.
        pregnancy.PregnancyOutcomes.Add(outcome)
        Keep(New Application With {.IndividualID = 44611, .Pregnancy = pregnancy})
        ' ConnectChild writes the baby's ID into the outcome and returns True.
        Dim linked = PregnancyOutcome.ConnectChild(baby, family)
        Assert.Equal(44612, outcome.ChildID)
        Assert.True(linked)
        ' No unlinked outcome is left for a second child; a foster child is never linked.
        Dim second As New Child With {.ID = 44613, .FamilyID = 44610, .DateOfBirth = #1/1/2025#}
        Assert.False(PregnancyOutcome.ConnectChild(second, family))
        ' ChildID is cleared so an unlinked outcome is again available; the False for the foster
        ' child then comes from IsFosterChild, and the outcome stays unlinked.
        outcome.ChildID = Nothing
        Dim foster As New Child With {.ID = 44614, .IsFosterChild = True}
        Assert.False(PregnancyOutcome.ConnectChild(foster, family))
        Assert.Null(outcome.ChildID)
    End Sub

    <Fact>
    Public Sub NoChildIsLinkedInAFamilyWithAMotherAndAGrandmother()
        Dim family As New Family With {.ID = 44630}
        Dim baby As New Child With {.ID = 44633, .FamilyID = 44630, .DateOfBirth = #1/1/2025#}
        Keep(New Woman With {.ID = 44631, .FamilyID = 44630, .DateOfBirth = #1/1/1995#},
             New Woman With {.ID = 44632, .FamilyID = 44630, .DateOfBirth = #1/1/1970#}, baby)
        ' The family holds two women, born 1995 and 1970, and ConnectChild returns False for the
        ' baby.
        Assert.False(PregnancyOutcome.ConnectChild(baby, family))
    End Sub

End Class
