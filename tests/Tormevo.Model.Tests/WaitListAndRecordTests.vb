''' <summary>Records kept through the data services (wait and call lists, income, case files, participations).</summary>
Public Class WaitListAndRecordTests

    ''' <summary>
    ''' Save returns the new key and also writes it back into the entry's ID. Reading by that key
    ''' returns the stored name, so the test checks both the returned value and the round trip.
    ''' </summary>
    <Fact>
    Public Sub AWaitListEntryIsSavedAndFoundAgain()
        Dim w As New WaitList With {.IndividualID = 82001, .ClinicID = 8201, .IndividualName = "AreaB Wait"}
        Dim id = w.Save()
        Assert.True(id > 0)
        Assert.Equal(id, w.ID)
        Assert.Equal("AreaB Wait", WaitList.GetByID(id).IndividualName)
    End Sub

    <Fact>
    Public Sub WaitListAgeCountsBirthdaysNotCalendarYears()
        Dim today = TormevoDate.Today
        ' The third birthday falls tomorrow, so the person is still 2. Moving the date back one
        ' day makes today the birthday and gives 3. Age therefore depends on whether the birthday
        ' has passed, not on the difference between the years.
        Dim w As New WaitList With {.DateOfBirth = today.AddYears(-3).AddDays(1)}
        Assert.Equal(2, w.Age)
        w.DateOfBirth = today.AddYears(-3)
        Assert.Equal(3, w.Age)
        ' With no birth date, Age is Nothing rather than 0, so callers must handle a missing age.
        w.DateOfBirth = Nothing
        Assert.Null(w.Age)
    End Sub

    <Fact>
    Public Sub CallListEntriesAreFoundByClinic()
        ' Clinic 8202 appears in no other test in this class, so Assert.Single expects exactly
        ' this one entry back.
        Keep(New CallList With {.IndividualID = 82002, .ClinicID = 8202, .IndividualName = "AreaB Call"})
        Dim found = CallList.GetAllWithExtendedProperties(8202, Nothing, Nothing, Nothing)
        Assert.Equal("AreaB Call", Assert.Single(found).IndividualName)
    End Sub

    <Fact>
    Public Sub TheCallListIsActiveOnlyWhenTheServiceSaysSo()
        ' nothing in the store makes clinic 8209's call list active
        Assert.False(CallListCriteria.IsCallListActive(8209))
    End Sub

    <Fact>
    Public Sub WaitListCriteriaAreSavedAndFoundByID()
        ' Reading the criteria back by the returned ID and comparing RiskScore 17 shows the field
        ' is stored and read back.
        Dim c As New WaitListCriteria With {.ClinicID = 8201, .RiskScore = 17, .EffectiveDate = #1/1/2091#}
        Dim id = c.Save()
        Assert.True(id > 0)
        Assert.Equal(17, WaitListCriteria.GetWaitListCriteriaByID(id).RiskScore)
    End Sub

    <Fact>
    Public Sub AForecastOnThreeLevelsCountsAllOfAPriorityRankedAhead()
        ' Priority, risk score and high risk: priority 2 ranks ahead of the asked-for 1, so all 7
        ' under it count; under priority 1 only the 4 who are not high risk.
        Dim setting As New WaitListCriteriaSetting With {.PriorityLevelActive = True, .PriorityLevelPriority = 1, .RiskScoreActive = True, .RiskScorePriority = 2, .HighRiskActive = True, .HighRiskPriority = 3}
        ' Each branch is a priority node of 7 over one risk score node of 7. That node splits into
        ' two high-risk children of 4 and 3, which differ only by CompareType, so the two children
        ' together hold all 7.
        Dim branch = Function(priorityID As Integer) As WaitListCriteriaNode
                         Dim scores As New WaitListCriteriaNode With {.NodeType = WaitListCriteria.NodeType.RiskScore, .NodeTypeValue = 0, .CompareType = 3, .ParticipationCount = 7}
                         scores.Children.Add(New WaitListCriteriaNode With {.NodeType = WaitListCriteria.NodeType.HighRisk, .CompareType = 5, .ParticipationCount = 4})
                         scores.Children.Add(New WaitListCriteriaNode With {.NodeType = WaitListCriteria.NodeType.HighRisk, .CompareType = 4, .ParticipationCount = 3})
                         Dim top As New WaitListCriteriaNode With {.NodeType = WaitListCriteria.NodeType.Priority, .NodeTypeValue = priorityID, .ParticipationCount = 7}
                         top.Children.Add(scores)
                         Return top
                     End Function
        Dim criteria As New WaitOrCallListCriteria With {.PriorityLevelID = 1}
        ' Branch 2 adds its full 7 and branch 1 adds only its 4, which gives 7 + 4 = 11.
        Assert.Equal(11, WaitListCriteriaNode.CalculateParticipationCount(New List(Of WaitListCriteriaNode) From {branch(2), branch(1)}, criteria, setting))
    End Sub

    <Fact>
    Public Sub AnInactiveCriterionBetweenActiveOnesKeepsTheLastLevelInTheTree()
        ' Risk score, then category (inactive), then high risk and age: the age level is still built.
        Dim setting As New WaitListCriteriaSetting With {.RiskScoreActive = True, .RiskScorePriority = 1, .WICCategoryActive = False, .WICCategoryPriority = 2,
                                                         .HighRiskActive = True, .HighRiskPriority = 3, .AgeActive = True, .AgePriority = 4}
        ' Risk score is the only top level, so the tree has one root. Its two high-risk children
        ' come in the order Not High Risk, then High Risk. Each child has exactly one age child
        ' labelled All Ages.
        Dim scores = Assert.Single(WaitListCriteriaNode.CreateWaitListTree(New WaitOrCallListCriteria With {.ClinicID = 8201}, setting))
        Assert.Equal({"Not High Risk", "High Risk"}, scores.Children.Select(Function(n) n.PriorityLevel).ToArray())
        Assert.All(scores.Children, Sub(n) Assert.Equal("All Ages", Assert.Single(n.Children).PriorityLevel))
    End Sub

    <Fact>
    Public Sub AnIncomeContactIsSavedAndLoadedWithItsLines()
        Dim c As New IncomeContact With {.FamilyID = 82003, .FamilyCount = 3}
        c.AddIncomeDetail(Detail(3, 4, 400D, 4))
        c.SaveIncomeContact()
        Assert.True(c.ID > 0)
        Dim loaded = c.GetIncomeContact()
        Assert.Equal(82003, loaded.FamilyID)
        ' The expected total of 400 equals the single detail's amount, which shows the line was
        ' saved and loaded with its contact.
        Assert.Equal(400D, loaded.TotalIncome)
    End Sub

    <Fact>
    Public Sub ACertificationSignatureIsSavedAndFoundByID()
        Dim s As New CertificationSignature With {.FamilyID = 82004}
        ' Save has no return value here, so the check relies on the ID being set on the object
        ' itself.
        s.Save()
        Assert.True(s.ID > 0)
        Assert.Equal(82004, CertificationSignature.GetCertificationSignaturebyId(s.ID).FamilyID)
    End Sub

    <Fact>
    Public Sub InsertedParticipationsGetIDsAndAreFoundByPerson()
        Dim list As New List(Of Participation) From {New Participation With {.IndividualID = 82005, .ParticipationMonthID = 1}, New Participation With {.IndividualID = 82005, .ParticipationMonthID = 2}}
        ' InsertParticipations fills in each object's ID in place. Looking up person 82005 then
        ' expects exactly these two months, so the count assumes the store holds no other rows for
        ' that person.
        Participation.InsertParticipations(list)
        Assert.All(list, Sub(p) Assert.True(p.ID > 0))
        Assert.Equal(2, Participation.GetParticipationsbyIndividualID(82005).Count)
    End Sub

End Class
