''' <summary>Blood work that an earlier certification's sample leaves required, and the care plan export of a postpartum woman (IDs 924xx).</summary>
Public Class BloodworkAndCarePlanTests

    ' A toddler's 9-12-month sample that an earlier certification already used means new blood
    ' work is required, whichever of the certifications used it.
    <Fact>
    Public Sub AnInfantSampleUsedByAnyEarlierCertificationLeavesBloodworkRequired()
        SystemConfiguration.Current.RequireBiochemical = True
        Dim toddler As New Child With {.ID = 92401, .DateOfBirth = TormevoDate.Today.AddMonths(-15)}
        Dim sample As New BloodworkContact With {.IndividualID = 92401, .CollectedDate = toddler.DateOfBirth.AddMonths(10)}
        Keep(New Lookup.ApplicationStatus With {.ID = 1, .Name = "New"}, sample)
        Dim app As New Application With {.IndividualID = 92401, .WICCategory = New Lookup.WICCategory With {.ID = 92467, .CategoryCode = "C"}}
        Dim other As New Certification With {.BloodworkContactID = Nothing}
        Dim usedIt As New Certification With {.BloodworkContactID = sample.ID}

        Assert.Equal(Contact_Status.Required, Application.ProcessBiochemical(app, toddler, Nothing, Nothing, False, New List(Of Certification) From {other, usedIt}))
        Assert.Equal(Contact_Status.NotRequired, Application.ProcessBiochemical(app, toddler, Nothing, Nothing, False, New List(Of Certification) From {other}))
    End Sub

    ' A postpartum woman whose pregnancy has no delivery date yet gets no PostPartum element;
    ' the rest of the care plan is still exported (an empty date does not empty the whole export).
    <Fact>
    Public Sub ACarePlanIsExportedForAPostpartumWomanWithoutADeliveryDate()
        Dim today = TormevoDate.Today.Date
        Dim family As New Family With {.ID = 92450}
        Dim mother As New Woman With {.ID = 92451, .FamilyID = 92450, .WicCategory = WicCategory.B, .DateOfBirth = today.AddYears(-30)}
        Dim pregnancy As New Pregnancy With {.WomanID = 92451}
        Dim risk As New RiskContact
        Keep(New Lookup.ApplicationStatus With {.ID = 1, .Name = "New"})
        Keep(family, mother, New Application With {.IndividualID = 92451}, pregnancy, risk)
        Keep(New Certification With {.IndividualID = 92451, .StartDate = today.AddDays(-10), .EndDate = today.AddDays(100), .Pregnancy = pregnancy, .RiskContact = risk})

        Dim export = family.GetCarePlanExport(today, today.AddDays(1))
        Assert.Contains("<Participant ", export)
        Assert.Contains("Category=""B""", export)
        Assert.DoesNotContain("<PostPartum", export)
    End Sub

End Class
