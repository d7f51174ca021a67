''' <summary>Income, adjunct and Medicaid eligibility, contact validity, participation rules.</summary>
Public Class EligibilityTests

    ''' <summary>
    ''' Builds a Medicaid adjunct record for one person; the verified flag is left to the caller so
    ''' tests can show that only verified records count.
    ''' </summary>
    Private Shared Function Medicaid(individualID As Integer, verified As Boolean) As AdjunctDetail
        Return New AdjunctDetail With {.IndividualID = individualID, .AdjunctProgram = New AdjunctProgram With {.IsMedicaid = True}, .IsVerified = verified}
    End Function

    <Fact>
    Public Sub OneFrequencyIsDividedByItsFactorAndAMixIsAnnual()
        ' When every income line shares a frequency, the total stays in that frequency and is
        ' their plain sum: 500 + 250 = 750 at frequency 4.
        Dim weekly As New IncomeContact
        weekly.AddIncomeDetail(Detail(3, 4, 500D, 4))
        weekly.AddIncomeDetail(Detail(3, 4, 250D, 4))
        Assert.Equal(4, weekly.ctTotalIncomeFrequencyID)
        Assert.Equal(750D, weekly.TotalIncome)

        ' Once lines of different frequencies are mixed, the frequency switches to ID 1 and the
        ' total is restated as 2200.
        Dim mixed As New IncomeContact
        mixed.AddIncomeDetail(Detail(3, 4, 500D, 4))
        mixed.AddIncomeDetail(Detail(5, 2, 100D, 2))
        Assert.Equal(1, mixed.ctTotalIncomeFrequencyID)
        Assert.Equal(2200D, mixed.TotalIncome)
    End Sub

    <Fact>
    Public Sub NoIncomeLinesMeanAnnualFrequencyAndZeroTotal()
        ' A contact with no income lines defaults to frequency 1 and a zero total.
        Dim c As New IncomeContact
        Assert.Equal(1, c.ctTotalIncomeFrequencyID)
        Assert.Equal(0D, c.TotalIncome)
    End Sub

    <Fact>
    Public Sub IncomeLimitCountsExpectedInfantsAndDecidesEligibility()
        ' The limit row is for a family size of 37. That size is reached only by adding the 2
        ' expected infants to the 35 members, so the lookup counts both.
        Keep(New IncomeEligibilityAmount With {.FamilySize = 37, .AnnualAmount = 90000D, .MonthlyAmount = 7500D})
        Dim c As New IncomeContact With {.FamilyCount = 35, .ExpectedInfantCount = 2}
        c.AddIncomeDetail(Detail(6, 1, 8000D, 1))
        Assert.Equal(90000D, c.IncomeEligibleAmount)
        Assert.True(c.IsIncomeEligible)
        ' Both lines share frequency 1, so the total becomes 8000 + 90000 = 98000, which exceeds
        ' the 90000 limit.
        c.AddIncomeDetail(Detail(6, 1, 90000D, 1))
        Assert.False(c.IsIncomeEligible)
    End Sub

    <Fact>
    Public Sub ZeroIncomeNeedsAReasonAndAnEmptyHouseholdHasNoLimit()
        ' With no members no limit row matches, so the eligible amount is 0. Zero income then
        ' fails until a zero-income reason is set.
        Dim c As New IncomeContact With {.FamilyCount = 0}
        Assert.Equal(0D, c.IncomeEligibleAmount)
        Assert.False(c.IsIncomeEligible)
        c.lkZeroIncomeReasonID = 2
        Assert.True(c.IsIncomeEligible)
    End Sub

    <Fact>
    Public Sub AdjunctDetailsAreKeptOncePerPersonAndProgram()
        Dim c As New IncomeContact
        ' A second detail for the same person and program is not added. RemoveAdjunctDetail then
        ' matches on the individual alone, since the record passed to it carries no program.
        c.AddAdjunctDetail(New AdjunctDetail With {.IndividualID = 8101, .AdjunctProgramID = 0, .AdjunctProgram = New AdjunctProgram, .IsVerified = True})
        c.AddAdjunctDetail(New AdjunctDetail With {.IndividualID = 8101, .AdjunctProgramID = 0, .AdjunctProgram = New AdjunctProgram})
        Assert.Equal(1, c.AdjunctDetails.Count)
        c.RemoveAdjunctDetail(New AdjunctDetail With {.IndividualID = 8101})
        Assert.Empty(c.AdjunctDetails)
    End Sub

    <Fact>
    Public Sub AVerifiedFamilyDriverProgramMakesTheFamilyEligible()
        ' FamilyCount is 0, so no income limit applies. Eligibility here comes only from the
        ' verified program flagged IsFamilyEligible.
        Dim c As New IncomeContact With {.FamilyCount = 0}
        c.AddAdjunctDetail(New AdjunctDetail With {.IndividualID = 8102, .AdjunctProgram = New AdjunctProgram With {.IsFamilyEligible = True}, .IsVerified = True})
        Assert.True(c.IsAdjunctEligible)
        Assert.True(c.IsFamilyEligible)
        Dim none As New IncomeContact With {.FamilyCount = 0}
        Assert.False(none.IsAdjunctEligible)
        Assert.False(none.IsFamilyEligible)
    End Sub

    <Fact>
    Public Sub IncomeProofsMustBeGivenForEveryLine()
        Dim c As New IncomeContact
        ' With no income lines there is nothing proven, so verification reads False.
        Assert.False(c.FamilyIncomeProofVerified)
        Dim withProof = Detail(6, 1, 100D, 1)
        withProof.IncomeProof = New Lookup.IncomeProof With {.ID = 3, .IsNoProof = False}
        c.AddIncomeDetail(withProof)
        Assert.True(c.FamilyIncomeProofVerified)
        ' This added line has no proof, which turns the family result back to False; every line
        ' needs a real proof.
        c.AddIncomeDetail(Detail(6, 1, 50D, 1))
        Assert.False(c.FamilyIncomeProofVerified)
    End Sub

    <Fact>
    Public Sub MigrantIncomeStaysValidForTwelveMonths()
        ' A migrant status on the family gives income a twelve-month window: 10 months ago passes
        ' and 13 months ago fails.
        Dim migrant As New IncomeContact With {.Family = New Family With {.MigrantStatus = New Lookup.MigrantStatus}}
        migrant.ContactDate = TormevoDate.Today.AddMonths(-10)
        Assert.True(migrant.CheckIsIncomeWithinValidPeriod())
        migrant.ContactDate = TormevoDate.Today.AddMonths(-13)
        Assert.False(migrant.CheckIsIncomeWithinValidPeriod())
    End Sub

    <Fact>
    Public Sub SelfDeclaredIncomeIsFlagged()
        Dim c As New IncomeContact
        Assert.False(c.IsSelfDeclared)
        ' Setting any self-declared amount raises the flag.
        c.SelfDeclaredIncome = 1200D
        Assert.True(c.IsSelfDeclared)
    End Sub

    <Fact>
    Public Sub MedicaidComesFromAVerifiedAdjunctOfThePerson()
        Dim woman As New Woman With {.ID = 8111}
        Dim cert As New Certification With {.IncomeContact = New IncomeContact}
        cert.IncomeContact.AddAdjunctDetail(Medicaid(8111, False))
        Dim fam As New Family With {.IncomeContact = New IncomeContact}
        ' The only Medicaid record so far is unverified and sits on the certification's contact,
        ' so it does not count.
        Assert.False(Participation.DetermineMedicaid(woman, cert, fam))
        ' A verified Medicaid record for the same person on the family's contact is enough on its
        ' own.
        fam.IncomeContact.AddAdjunctDetail(Medicaid(8111, True))
        Assert.True(Participation.DetermineMedicaid(woman, cert, fam))
    End Sub

    <Fact>
    Public Sub ASecondDelayedParticipationInAMonthIsDisregarded()
        Dim existing As New List(Of Participation) From {New Participation With {.IndividualID = 5, .ParticipationMonthID = 40, .OperationalParticipationMonthID = 40}}
        ' This record has the same participation month as an existing one but a later operational
        ' month, and it is disregarded.
        Dim later As New DelayedSignatureParticipation With {.IndividualID = 5, .ParticipationMonthID = 40, .OperationalParticipationMonthID = 41}
        Participation.DisregardSecondParticipationInMonth(later, existing)
        Assert.True(later.IsDisregarded)

        ' This case changes both the month and the existing record's deleted flag, so it does not
        ' show which of the two keeps it from being disregarded.
        Dim other As New DelayedSignatureParticipation With {.IndividualID = 5, .ParticipationMonthID = 41, .OperationalParticipationMonthID = 41}
        existing(0).IsDeleted = True
        Participation.DisregardSecondParticipationInMonth(other, existing)
        Assert.False(other.IsDisregarded)
    End Sub

    <Fact>
    Public Sub CountyComesFromThePhysicalAddressBeforeTheMailingOne()
        ' The mailing address county is used only while no physical address exists.
        Dim f As New Family With {.MailingAddress = New Address With {.CountyID = 12}}
        Assert.Equal(12, Participation.DetermineCountyID(f))
        f.PhysicalAddress = New Address With {.CountyID = 7}
        Assert.Equal(7, Participation.DetermineCountyID(f))
    End Sub

    <Fact>
    Public Sub ParticipationsAreDeduplicatedPerPersonAndMonth()
        Dim a As New Participation With {.IndividualID = 7, .OperationalParticipationMonthID = 12}
        Dim list As New List(Of Participation) From {a, New Participation With {.IndividualID = 7, .OperationalParticipationMonthID = 12}, New Participation With {.IndividualID = 7, .OperationalParticipationMonthID = 13}}
        ' Duplicates by individual and operational month collapse, and the first occurrence is the
        ' one kept.
        Dim distinct = Participation.GetDistinctByIndividualAndParticipationMonth(list)
        Assert.Equal(2, distinct.Count)
        Assert.Same(a, distinct(0))
    End Sub

    <Fact>
    Public Sub ALastUseDateCountsForThePreviousMonthUnlessItIsAMonthEnd()
        Dim months As New List(Of ParticipationMonth) From {New ParticipationMonth With {.ID = 1, .Year = 2091, .Month = 2}, New ParticipationMonth With {.ID = 2, .Year = 2091, .Month = 3}}
        ' Mid-March maps to February, the month before; 31 March is a month end and maps to March
        ' itself.
        Assert.Equal(2, ParticipationMonth.FindParticipationMonth(months, #3/15/2091#).Month)
        Assert.Equal(3, ParticipationMonth.FindParticipationMonth(months, #3/31/2091#).Month)
        ' 10 February would map to January, which is not in the list, so the result is null.
        Assert.Null(ParticipationMonth.FindParticipationMonth(months, #2/10/2091#))
    End Sub

    <Fact>
    Public Sub ParticipationMonthsCompareByDate()
        Dim march As New ParticipationMonth With {.Year = 2091, .Month = 3}
        ' Comparison goes by year, then month, so equal dates give 0.
        Assert.Equal(0, march.CompareTo(New ParticipationMonth With {.Year = 2091, .Month = 3}))
        Assert.True(march.CompareTo(New ParticipationMonth With {.Year = 2091, .Month = 4}) < 0)
        Assert.True(march.CompareTo(New ParticipationMonth With {.Year = 2091, .Month = 2}) > 0)
    End Sub

    <Fact>
    Public Sub AnthropometricsStaySixtyDaysAndABloodworkDeferralNeverExpires()
        Keep(New Lookup.ApplicationStatus With {.ID = 1, .Name = "New"})
        Dim app As New Application With {.AnthropometricContact = New WomanAnthropometricContact With {.MeasurementDate = TormevoDate.Today.AddDays(-60)}}
        ' Measurements stay valid for 60 days inclusive; day 61 fails.
        Assert.True(app.IsAnthroContactWithinValidPeriod())
        app.AnthropometricContact.MeasurementDate = TormevoDate.Today.AddDays(-61)
        Assert.False(app.IsAnthroContactWithinValidPeriod())

        app.BloodworkContact = New BloodworkContact With {.CollectedDate = TormevoDate.Today.AddDays(-200), .ContactDate = TormevoDate.Today.AddDays(-200)}
        ' Bloodwork without a deferral gives null here rather than True or False, so callers must
        ' handle three outcomes.
        Assert.Null(app.IsBloodworkContactWithinValidPeriod())
        app.BloodworkContact.lkDeferredReasonID = 1
        ' A deferral reason makes bloodwork valid regardless of its age.
        Assert.True(app.IsBloodworkContactWithinValidPeriod())
        ' With no anthropometric contact at all the check gives null.
        Assert.Null(New Application().IsAnthroContactWithinValidPeriod())
    End Sub

End Class
