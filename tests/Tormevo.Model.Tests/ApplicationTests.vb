''' <summary>Applications, their contacts and statuses; a person's category, flags and records.</summary>
Public Class ApplicationTests

    Private Shared Function NewApplication() As Application
        ' Status ID 1, "New", is kept on every call so it exists whichever test runs first.
        Keep(New Lookup.ApplicationStatus With {.ID = 1, .Name = "New"})
        Return New Application
    End Function

    Private Shared Function Category(code As String) As Lookup.WICCategory
        ' The ID is 85000 plus the character code of the category letter, so each letter gets its
        ' own ID in this file's 85xxx range.
        Return New Lookup.WICCategory With {.ID = 85000 + Asc(code), .CategoryCode = code}
    End Function

    <Fact>
    Public Sub ANewFamilyNeedsVoterRegistrationFromAnAdultGuardian()
        ' Proof of residence is set and a migrant status is present, even though it is empty.
        Dim fam As New Family With {.lkResidenceProofID = 2, .MigrantStatus = New Lookup.MigrantStatus}
        ' A guardian aged 30 is an adult, so voter registration is asked for.
        fam.ParentGuardian1 = New ParentGuardianCareTaker With {.DateOfBirth = TormevoDate.Today.AddYears(-30)}
        Dim woman As New Woman
        woman.Family = fam
        Dim app = NewApplication()
        app.Individual = woman
        app.SocialContactID = 5

        ' The statuses are keyed by contact name and held as integers, hence the CInt casts in the
        ' checks.
        Dim statuses = app.NewFamilyContactStatus
        ' With an adult guardian and no voter registration, the Family contact is Required.
        Assert.Equal(CInt(Contact_Status.Required), statuses("Family"))
        Assert.Equal(CInt(Contact_Status.Valid), statuses("Eco-Social"))
        Assert.Equal(CInt(Contact_Status.NotRequired), statuses("Dietary"))
        Assert.Equal(CInt(Contact_Status.Required), statuses("BioChemical"))

        fam.lkVoterRegistrationID = 1
        Assert.Equal(CInt(Contact_Status.Valid), app.NewFamilyContactStatus("Family"))
        ' With a 17-year-old guardian the Family contact is Valid even after the registration is
        ' cleared.
        fam.ParentGuardian1.DateOfBirth = TormevoDate.Today.AddYears(-17)
        fam.lkVoterRegistrationID = Nothing
        Assert.Equal(CInt(Contact_Status.Valid), app.NewFamilyContactStatus("Family"))
    End Sub

    <Fact>
    Public Sub BloodworkRelinksTheNewestRecentSampleOfAToddler()
        ' This switch is in shared configuration and stays on for later tests.
        SystemConfiguration.Current.RequireBiochemical = True
        ' A child 15 months old falls in category C.
        Dim toddler As New Child With {.ID = 85001, .DateOfBirth = TormevoDate.Today.AddMonths(-15)}
        Dim older As New BloodworkContact With {.IndividualID = 85001, .CollectedDate = TormevoDate.Today.AddDays(-40)}
        Dim newest As New BloodworkContact With {.IndividualID = 85001, .CollectedDate = TormevoDate.Today.AddDays(-5)}
        ' Two samples are kept, taken 40 and 5 days ago.
        Keep(older, newest)
        Dim app = NewApplication()
        app.IndividualID = 85001
        app.WICCategory = Category("C")

        Dim status = Application.ProcessBiochemical(app, toddler, Nothing, Nothing, False, New List(Of Certification))
        Assert.Equal(Contact_Status.Valid, status)
        ' The 5-day-old sample is linked, not the 40-day-old one.
        Assert.Equal(newest.ID, app.BloodworkContactID)
        ' ProcessBiochemical also saves the application, giving it an ID.
        Assert.True(app.ID > 0)
    End Sub

    <Fact>
    Public Sub BloodworkIsNotNeededForAYoungInfantNorWhenTheStateWaivesIt()
        SystemConfiguration.Current.RequireBiochemical = True
        Dim infant As New Child With {.ID = 85002, .DateOfBirth = TormevoDate.Today.AddMonths(-3)}
        Dim app = NewApplication()
        app.IndividualID = 85002
        app.WICCategory = Category("I")
        ' A 3-month-old infant needs no bloodwork, even with the requirement on.
        Assert.Equal(Contact_Status.NotRequired, Application.ProcessBiochemical(app, infant, Nothing, Nothing, False, New List(Of Certification)))

        Dim woman As New Woman With {.ID = 85003}
        Dim womansApp = NewApplication()
        womansApp.WICCategory = Category("P")
        Assert.Equal(Contact_Status.Required, Application.ProcessBiochemical(womansApp, woman, Nothing, Nothing, False, New List(Of Certification)))
        ' Only the fifth argument changes between these two calls, and True turns Required into
        ' NotRequired.
        Assert.Equal(Contact_Status.NotRequired, Application.ProcessBiochemical(womansApp, woman, Nothing, Nothing, True, New List(Of Certification)))
    End Sub

    <Fact>
    Public Sub ContactsAreLinkedOnlyWhenTheyBelongToTheSamePerson()
        Dim app = NewApplication()
        app.IndividualID = 85004
        Dim mine As New BloodworkContact With {.ID = 85904, .IndividualID = 85004}
        ' The contact belongs to the same person, so it is linked and the call returns True.
        Assert.True(app.AddOrUpdateBloodworkContact(mine))
        Assert.Equal(85904, app.BloodworkContactID)
        ' A contact of another person throws ArgumentException, and the earlier link is kept.
        Assert.Throws(Of ArgumentException)(Function() app.AddOrUpdateBloodworkContact(New BloodworkContact With {.ID = 85905, .IndividualID = 85099}))
        Assert.Equal(85904, app.BloodworkContactID)
        ' A mismatched anthropometric contact returns False instead of throwing, and leaves the
        ' link as Nothing.
        Assert.False(app.AddOrUpdateAnthropometricContact(New WomanAnthropometricContact With {.ID = 85906, .WomanID = 85099}))
        Assert.Null(app.AnthropometricContactID)
    End Sub

    <Fact>
    Public Sub AnApplicationIsSavedAndIneligibilityNeedsAReasonAndAUser()
        Dim app = NewApplication()
        app.IndividualID = 85005
        ' SaveApplication returns the new ID and also sets it on app.
        Dim id = app.SaveApplication()
        Assert.True(id > 0)
        Assert.Equal(id, app.ID)
        ' Without a reason and a determining user, marking the application ineligible throws
        ' DataException.
        Assert.Throws(Of System.Data.DataException)(Function() app.UpdateApplicationAsInEligible())
        app.lkInEligibilityReasonID = 2
        app.InEligibilityDeterminedByAppUserID = 7
        Assert.True(app.UpdateApplicationAsInEligible())
    End Sub

    <Fact>
    Public Sub ACopiedApplicationKeepsItsKeyLinksAndCategory()
        Dim app = NewApplication()
        app.ID = 85006
        app.ApplicationDate = #4/4/2091#
        app.WICCategory = Category("B")
        app.RiskContactID = 85906
        app.lkInEligibilityReasonID = 3
        ' The copy keeps the ID, the date, the category's ID (taken from the WICCategory object)
        ' and the risk contact. The ineligibility reason is not carried over.
        Dim copy = Application.CopyValuesToNew(app)
        Assert.Equal(85006, copy.ID)
        Assert.Equal(#4/4/2091#, copy.ApplicationDate)
        Assert.Equal(app.WICCategory.ID, copy.WICCategoryID)
        Assert.Equal(85906, copy.RiskContactID)
        Assert.Null(copy.lkInEligibilityReasonID)
    End Sub

    <Fact>
    Public Sub AChildsCategoryAtADateIsInfantInItsFirstYear()
        ' The child was born two years and ten days ago, so today it is category C.
        Dim born = TormevoDate.Today.AddYears(-2).AddDays(-10)
        Dim c As New Child With {.DateOfBirth = born}
        Assert.Equal(WicCategory.C, c.GetWICCategory())
        ' 100 days after birth the child is an infant.
        Assert.Equal(WicCategory.I, c.GetWICCategory(born.AddDays(100)))
        Assert.Equal(WicCategory.C, c.GetWICCategory(born.AddDays(400)))
        ' At six years the child is in no category, and the zero value of WicCategory is returned.
        Assert.Equal(CType(0, WicCategory), c.GetWICCategory(born.AddYears(6)))
        Dim w As New Woman
        ' For a Woman, the category at any date equals her WicCategory property.
        Assert.Equal(w.WicCategory, w.GetWICCategory(born))
    End Sub

    <Fact>
    Public Sub FamilyStatusesFlagAPersonAsHomelessOrMigrant()
        ' A present migrant status, even an empty one, flags the person as migrant.
        Dim fam As New Family With {.MigrantStatus = New Lookup.MigrantStatus}
        Dim c As New Child With {.IsFosterChild = True}
        c.Family = fam
        Assert.True(c.IsIndividualMigrant)
        Assert.False(c.IsIndividualHomeLess)
        Assert.True(c.IsIndividualInFosterCare)
        Assert.False(c.IsHighRisk)
    End Sub

    <Fact>
    Public Sub APersonsApplicationsAreFoundAndADeathDateIsKept()
        Dim app = NewApplication()
        app.IndividualID = 85007
        app.SaveApplication()
        Dim person As New Woman With {.ID = 85007}
        ' GetApplications finds applications by the person's ID, so exactly the one saved above is
        ' found.
        Assert.Equal(app.ID, Assert.Single(person.GetApplications()).ID)
        person.UpdateIndividualDeceasedDate(#6/6/2091#, 3)
        Assert.Equal(#6/6/2091#, person.DeceasedDate.Value)
    End Sub

End Class
