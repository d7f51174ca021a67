Imports Tormevo.Framework

''' <summary>
''' The nutrition-risk engine (src/RiskFactorAssignmentEngine*.vb) and risk codes
''' (src/RiskCode.vb, src/RiskContact.vb). RiskSetup keeps a small catalogue of risk codes,
''' thresholds and factors (IDs 93xx) and hands them to the engine; the people are made by each
''' test (ID 0, so their application is the one the test gives).
''' </summary>
Public Class RiskTests

    Public Sub New()
        ' A new Application reads its starting status from the lookups kept here.
        RiskSetup.Ensure()
    End Sub

    Private Shared Function Today() As Date
        Return TormevoDate.Today.Date
    End Function

    Private Shared Function Engine() As RiskFactorAssignmentEngine
        RiskSetup.Ensure()
        Return New RiskFactorAssignmentEngine()
    End Function

    Private Shared Function Codes(factors As IEnumerable(Of RiskFactor)) As List(Of String)
        Return factors.Select(Function(f) f.RiskCode.Code).OrderBy(Function(c) c).ToList()
    End Function

    ' ---- Finding factors ----

    <Fact>
    Public Sub RiskFactorsAreFoundByCodeCategoryAgeAndAssignment()
        RiskSetup.Ensure()
        ' The child factor starts at 12 months; a child category lookup under 12 months is
        ' taken as 12 months old.
        Assert.Equal(9341, RiskFactorAssignmentEngine.GetRiskFactor("T47", "1", 6, 5, True).ID)
        ' The infant factor is manual: only found when not restricted to system-assigned ones.
        Assert.Null(RiskFactorAssignmentEngine.GetRiskFactor("T47", "1", 6, 4, True))
        Assert.Equal(9342, RiskFactorAssignmentEngine.GetRiskFactor("T47", "1", 6, 4, False).ID)
        ' No factor of another sub-code.
        Assert.Empty(RiskFactorAssignmentEngine.GetRiskFactors("T47", "2", 30, 5, False))
    End Sub

    ' ---- Biochemical ----

    <Theory>
    <InlineData(5.0, -2, True)>
    <InlineData(4.9, -2, False)>
    <InlineData(8.0, -13, False)>
    Public Sub ElevatedBloodLeadOfAChild(level As Double, monthsAgo As Integer, expected As Boolean)
        ' 211 for children: lead of 5 or more, counted for 12 months.
        Dim kid As New Child With {.DateOfBirth = Today().AddYears(-3)}
        kid.Application = New Application With {.LeadTestContact = New LeadTestContact With {.LeadLevel = CDec(level), .CollectedDate = Today().AddMonths(monthsAgo)}}
        Dim found = Engine().AssignBioChemicalRiskFactors(kid, False)
        Assert.Equal(expected, Codes(found).Contains("211"))
    End Sub

    <Fact>
    Public Sub BiochemicalFactorsNeedAnIndividual()
        Assert.Throws(Of ArgumentException)(Function() Engine().AssignBioChemicalRiskFactors(Nothing, False))
    End Sub

    ' ---- Low Hct or Hb of a pregnant woman within the cutoff days ----

    <Fact>
    Public Sub LowHematocritOfAPregnantWomanCountsOnlyWithinTheCutoffDays()
        ' Cut-off row for P at 1-14 weeks: Hct 33 + altitude 1 = 34. A Hct of 33.5 is low.
        Dim woman = RiskSetup.PregnantWomanAtTheAltitudeClinic()
        woman.Application.BloodworkContact = New BloodworkContact With {.Hematocrit = 33.5D, .CollectedDate = Today()}
        Assert.Equal({"201"}, Codes(Engine().AssignBioChemicalRiskFactors(woman, False)))
        ' Blood work older than the cutoff days no longer counts.
        woman.Application.BloodworkContact = New BloodworkContact With {.Hematocrit = 33.5D, .CollectedDate = Today().AddDays(-(RiskCatalogue.BioChemicalCutOffDays + 1))}
        Assert.Empty(Engine().AssignBioChemicalRiskFactors(woman, False))
        ' A normal Hct gives nothing.
        woman.Application.BloodworkContact = New BloodworkContact With {.Hematocrit = 34D, .CollectedDate = Today()}
        Assert.Empty(Engine().AssignBioChemicalRiskFactors(woman, False))
    End Sub

    ' ---- Stillbirth by birth weight (pounds and ounces) ----

    <Theory>
    <InlineData(5, 0, True)>
    <InlineData(5, 8, False)>
    Public Sub StillbirthFactorFromAPoundThreshold(pounds As Integer, ounces As Integer, expected As Boolean)
        ' 321.2 for category N: a past outcome under 5.5 lb (88 oz), weighed in lb/oz.
        Dim id = 93900 + pounds * 16 + ounces
        Dim woman As New Woman With {.ID = id, .WicCategory = WicCategory.N, .DateOfBirth = Today().AddYears(-28), .Family = New Family}
        Dim past As New Pregnancy With {.WomanID = id, .DeliveryDate = Today().AddYears(-2)}
        past.PregnancyOutcomes.Add(New PregnancyOutcome With {.IsMeasurementStandard = True, .BirthWeight = New Weight(MeasurementType.Standard, pounds, ounces)})
        ' A saved woman's application is found by her ID.
        DataServices.InMemoryDataService.Keep(past, New Application With {.IndividualID = id})
        Assert.Equal(expected, Codes(Engine().AssignClinicalOrMedicalRiskFactors(woman, False)).Contains("321"))
    End Sub

    ' ---- Clinical and obstetric history ----

    <Fact>
    Public Sub YoungAgeAtConceptionOfAPregnantWoman()
        ' 331 for pregnant women: conceived before 18. Born 16 years ago, LMP 10 weeks ago.
        Dim young As New Woman With {.WicCategory = WicCategory.P, .DateOfBirth = Today().AddYears(-16), .Family = New Family}
        young.Application = New Application With {.Pregnancy = New Pregnancy With {.LMP = Today().AddDays(-70), .Woman = young}}
        Assert.Equal({"331"}, Codes(Engine().AssignClinicalOrMedicalRiskFactors(young, False)))
        ' At 25 there is no factor; without the LMP the pregnancy checks are skipped.
        Dim older As New Woman With {.WicCategory = WicCategory.P, .DateOfBirth = Today().AddYears(-25), .Family = New Family}
        older.Application = New Application With {.Pregnancy = New Pregnancy With {.LMP = Today().AddDays(-70), .Woman = older}}
        Assert.Empty(Engine().AssignClinicalOrMedicalRiskFactors(older, False))
        young.Application.Pregnancy.LMP = Nothing
        Assert.Empty(Engine().AssignClinicalOrMedicalRiskFactors(young, False))
    End Sub

    <Fact>
    Public Sub PretermBirthOfABreastfeedingWomanBesideAStillbirthWithoutWeeks()
        ' 311 for category B: a live term birth under 37 weeks; a stillbirth with no weeks is passed over.
        Dim woman As New Woman With {.WicCategory = WicCategory.B, .DateOfBirth = Today().AddYears(-28), .Family = New Family}
        Dim current As New Pregnancy With {.DeliveryDate = Today().AddMonths(-1), .Woman = woman}
        current.PregnancyOutcomes.Add(New PregnancyOutcome With {.WeeksGestation = 35, .PregnancyBirthResult = New Lookup.PregnancyBirthResult With {.ID = PregnancyBirthResultEnum.LiveTermBirth}})
        current.PregnancyOutcomes.Add(New PregnancyOutcome With {.PregnancyBirthResult = New Lookup.PregnancyBirthResult With {.ID = PregnancyBirthResultEnum.FetalDeath, .IsResultDeath = True}})
        woman.Application = New Application With {.Pregnancy = current}
        Assert.Equal({"311"}, Codes(Engine().AssignClinicalOrMedicalRiskFactors(woman, False)))
    End Sub

    ' ---- Household and social ----

    <Fact>
    Public Sub FosterCareAndAbuseOfAChild()
        ' 903 foster care entered within 6 months; 901 abuse from the child's social contact.
        Dim kid As New Child With {.DateOfBirth = Today().AddYears(-3), .FosterCareEntryDate = Today().AddMonths(-2)}
        kid.Application = New Application With {.SocialContact = New ChildSocialContact With {.IsParticipantAbused = True}}
        Assert.Equal({"901", "903"}, Codes(Engine().AssignOtherRiskFactors(kid, False)))
        kid.FosterCareEntryDate = Today().AddMonths(-7)
        DirectCast(kid.Application.SocialContact, ChildSocialContact).IsParticipantAbused = False
        Assert.Empty(Engine().AssignOtherRiskFactors(kid, False))
    End Sub

    <Fact>
    Public Sub SmokerInTheHouseholdOfAPostpartumWoman()
        ' 904: another living member of the household smokes.
        Dim woman As New Woman With {.WicCategory = WicCategory.N, .DateOfBirth = Today().AddYears(-28), .Application = New Application,
                                     .Family = New Family With {.FamilyAssessmentContact = New FamilyAssessmentContact}}
        Dim partner As New Woman With {.DateOfBirth = Today().AddYears(-30), .SmokeCategoryID = 9, .SmokeCategory = New Lookup.SmokeCategory With {.IsUser = True}}
        woman.Family.AllIndividuals.Add(woman)
        woman.Family.AllIndividuals.Add(partner)
        Assert.Equal({"904"}, Codes(Engine().AssignOtherRiskFactors(woman, False)))
        partner.SmokeCategory.IsUser = False
        Assert.Empty(Engine().AssignOtherRiskFactors(woman, False))
    End Sub

    ' ---- High risk ----

    <Fact>
    Public Sub HighRiskFactorsAmongTheAssignedOnes()
        Dim woman As New Woman With {.WicCategory = WicCategory.P, .DateOfBirth = Today().AddYears(-30)}
        woman.Application = New Application
        Dim f101 = RiskSetup.Factor(9351), f371 = RiskSetup.Factor(9352), fHigh = RiskSetup.Factor(9353), fLow = RiskSetup.Factor(9354)
        ' 101 and 371 count only together; a high-risk code counts by itself; others never.
        Assert.Equal({"101", "371", "T45"}, Codes(Engine().FindHighRiskFactors(woman, False, New List(Of RiskFactor) From {f101, f371, fHigh, fLow})))
        Assert.Equal({"T45"}, Codes(Engine().FindHighRiskFactors(woman, False, New List(Of RiskFactor) From {f101, fHigh, fLow})))
        Assert.Throws(Of ArgumentException)(Function() Engine().FindHighRiskFactors(Nothing, False, New List(Of RiskFactor)))
    End Sub

    ' ---- Anthropometric ----

    <Fact>
    Public Sub LowBirthWeightOfAChild()
        ' 141 for children: birth weight under 2500 g, from the category's risk codes.
        Dim kid As New Child With {.DateOfBirth = Today().AddYears(-2)}
        kid.Application = New Application With {.PregnancyOutcome = New PregnancyOutcome With {.BirthWeightInGrams = 2000D}}
        Assert.Equal({"141"}, Codes(Engine().AssignAnthropometricRiskFactors(kid, False)))
        kid.Application.PregnancyOutcome = New PregnancyOutcome With {.BirthWeightInGrams = 2500D}
        Assert.Empty(Engine().AssignAnthropometricRiskFactors(kid, False))
    End Sub

    ' ---- Dietary and health conditions ----

    <Fact>
    Public Sub DietaryAndHealthConditionFactorsOfAChild()
        Dim kid As New Child With {.DateOfBirth = Today().AddYears(-3)}
        Dim outcome As New PregnancyOutcome
        outcome.ChildMedicalHealthConditions.Add(New ChildMedicalHealthCondition With {.HealthConditionID = 9361})
        kid.Application = New Application With {.PregnancyOutcome = outcome}
        ' The condition names risk code T43; the child category's 428 is the dietary factor.
        Assert.Equal({"T43"}, Codes(Engine().AssignMedicalHealthCondRiskFactors(kid, False)))
        Assert.Equal({"428"}, Codes(Engine().AssignDietaryRiskFactors(kid, False)))
        ' No 428 for pregnant women here.
        Dim woman As New Woman With {.WicCategory = WicCategory.P, .DateOfBirth = Today().AddYears(-30), .Application = New Application}
        Assert.Empty(Engine().AssignDietaryRiskFactors(woman, False))
    End Sub

    ' ---- Category change ----

    <Fact>
    Public Sub RiskContactFollowsABreastfeedingWomanWhoStops()
        Dim woman As New Woman With {.WicCategory = WicCategory.N, .DateOfBirth = Today().AddYears(-28)}
        Dim current As New RiskContact With {.Individual = woman}
        current.AddRiskContactDetail(New RiskContactDetail With {.RiskFactorID = 9381})
        Dim priority As Integer
        ' 335 of category B becomes 335 of category N, with N's priority.
        Dim translated = Engine().GetTranslatedRiskContactIDForNewWICCategory(WicCategory.B, WicCategory.N, current, False, priority)
        Assert.Equal(9382, Assert.Single(translated.RiskContactDetails).RiskFactorID)
        Assert.True(translated.ID > 0)
        Assert.Equal(2, priority)
        ' Becoming pregnant carries nothing over.
        Assert.Null(Engine().GetTranslatedRiskContactIDForNewWICCategory(WicCategory.N, WicCategory.P, current, False, priority))
    End Sub

    ' ---- Factors staff may pick; presumptive factor ----

    <Fact>
    Public Sub ManualFactorsOfACategoryAndThePresumptiveOne()
        RiskSetup.Ensure()
        Dim available = RiskContact.GetAvailableRiskCode(4, 0, Today().AddMonths(-6)).Select(Function(f) f.ID).ToList()
        Assert.Contains(9342, available)
        Assert.DoesNotContain(9341, available)
        Assert.Equal("503", RiskContact.GetPresumptiveRiskFactor().RiskCode.Code)
    End Sub

    ' ---- Risk code text ----

    <Fact>
    Public Sub RiskCodeDisplayAndCarePlanText()
        Assert.Equal("211.2", New RiskCode With {.Code = "211", .SubCode = "2"}.DisplayRiskCode)
        Assert.Equal("211", New RiskCode With {.Code = "211", .SubCode = "0"}.DisplayRiskCode)
        Assert.Equal("211", RiskCode.GetCodeInfoForCarePlan(New RiskCode With {.Code = "211", .ShortDescription = "Lead"}))
        ' 135 shows its short description.
        Assert.Equal("Slowed growth", RiskCode.GetCodeInfoForCarePlan(New RiskCode With {.Code = "135", .ShortDescription = "Slowed growth"}))
    End Sub

End Class

''' <summary>
''' The risk catalogue of these tests. The engine reads its factors once, when its type is first
''' used, so the factors are also handed to that copy (RiskCatalogue).
''' </summary>
Friend Module RiskSetup

    Private ReadOnly m_Lock As New Object
    Private m_Done As Boolean
    Private ReadOnly m_Factors As New List(Of RiskFactor)

    Public Function Factor(id As Integer) As RiskFactor
        Ensure()
        Return m_Factors.Single(Function(f) f.ID = id)
    End Function

    ''' <summary>
    ''' A pregnant woman (LMP 10 weeks ago) of a family whose clinic has altitude adjustment 9401
    ''' (Hct +1, Hb +0.5); anemia cut-off 9402 for P at 1-14 weeks: Hct 33, Hb 11, high risk 30, 10.
    ''' </summary>
    Public Function PregnantWomanAtTheAltitudeClinic() As Woman
        Ensure()
        SyncLock m_Lock
            If Not Lookup.AnemiaCutOff.AnemiaCutOffs.Any(Function(c) c.ID = 9402) Then
                Dim adjustment As New Lookup.AltitudeBloodWorkAdjustment With {.ID = 9401, .HematocritThreshold = 1D, .HemoglobinThreshold = 0.5D}
                DataServices.InMemoryDataService.Keep(adjustment,
                    New Lookup.AnemiaCutOff With {.ID = 9402, .WICCategoryID = 1, .RiskAgeCategoryID = 9301, .WeeksInGestationLowValue = 1, .WeeksInGestationHighValue = 14,
                                                  .HematocritThreshold = 33D, .HemoglobinThreshold = 11D, .HighRiskHematocritThreshold = 30D, .HighRiskHemoglobinThreshold = 10D})
                Dim adjustments = Lookup.AltitudeBloodWorkAdjustment.AltitudeBloodWorkAdjustments
                If Not adjustments.Any(Function(a) a.ID = 9401) Then adjustments.Add(adjustment)
                Cache.RemoveList(GetType(Lookup.AnemiaCutOff), 0)
            End If
        End SyncLock
        Dim woman As New Woman With {.WicCategory = WicCategory.P, .DateOfBirth = TormevoDate.Today.Date.AddYears(-30),
                                     .Family = New Family With {.Clinic = New Clinic With {.AltitudeBloodWorkAdjustmentID = 9401}}}
        woman.Application = New Application With {.Pregnancy = New Pregnancy With {.LMP = TormevoDate.Today.Date.AddDays(-70), .Woman = woman}}
        Return woman
    End Function

    Public Sub Ensure()
        SyncLock m_Lock
            If m_Done Then Return
            Dim codes As New List(Of RiskCode)
            Dim thresholds As New List(Of RiskThreshold)
            Dim Code = Function(id As Integer, c As String, sub1 As String, high As Boolean) As RiskCode
                           Dim rc As New RiskCode With {.ID = id, .Code = c, .SubCode = sub1, .InternalSubCode = sub1, .IsHighRisk = high, .IsActive = True}
                           codes.Add(rc)
                           Return rc
                       End Function
            Dim Threshold = Function(id As Integer, opName As String, value As Decimal, unit As Integer) As RiskThreshold
                                Dim t As New RiskThreshold With {.ID = id, .Value = value, .UnitOfMeasureID = unit, .UnitTotalMonths = 12}
                                t.Operator = New Lookup.Operator With {.ID = id, .Name = opName}
                                thresholds.Add(t)
                                Return t
                            End Function
            Dim Add = Sub(id As Integer, rc As RiskCode, category As Integer, ageCategory As Integer, limit As RiskThreshold, systemAssigned As Boolean, priority As Integer)
                          m_Factors.Add(New RiskFactor With {.ID = id, .RiskCodeID = rc.ID, .WICCategoryID = category, .RiskAgeCategoryID = ageCategory,
                                        .AssignmentThresholdID = If(limit Is Nothing, CType(Nothing, Integer?), limit.ID),
                                        .RiskFactorAssignmentTypeID = If(systemAssigned, 1, 2), .PriorityLevelID = priority, .EffectiveDate = #1/1/2000#})
                      End Sub

            ' Age categories: from birth, from 12 months.
            Dim fromBirth As New Lookup.RiskAgeCategory With {.ID = 9301, .LowValue = 0, .HighValue = 999}
            Dim fromOne As New Lookup.RiskAgeCategory With {.ID = 9302, .LowValue = 12, .HighValue = 999}
            Dim ages = Configuration.Current.RiskAgeCategories
            If Not ages.Any(Function(a) a.ID = 9301) Then ages.Add(fromBirth) : ages.Add(fromOne)

            Dim t47 = Code(9311, "T47", "1", False)
            Add(9341, t47, 5, 9302, Nothing, True, 3)
            Add(9342, t47, 4, 9301, Nothing, False, 3)
            ' 211 elevated blood lead (children): >= 5.
            Add(9343, Code(9312, "211", "1", False), 5, 9301, Threshold(9321, "Greater Than or Equal", 5D, 0), True, 2)
            ' 331 age at conception (pregnant women): < 18.
            Add(9344, Code(9313, "331", "1", True), 1, 9301, Threshold(9322, "Less Than", 18D, 0), True, 1)
            ' 901 abuse, 903 foster care (children).
            Add(9345, Code(9314, "901", "1", False), 5, 9301, Nothing, True, 4)
            Add(9346, Code(9315, "903", "1", False), 5, 9301, Nothing, True, 4)
            ' 904 smoker in the household (category N).
            Add(9385, Code(9333, "904", "1", False), 3, 9301, Nothing, True, 4)
            ' High risk: 101 and 371 (a pair), T45 flagged, T44 not.
            Add(9351, Code(9316, "101", "1", True), 1, 9301, Nothing, True, 1)
            Add(9352, Code(9317, "371", "1", True), 1, 9301, Nothing, True, 1)
            Add(9353, Code(9318, "T45", "1", True), 1, 9301, Nothing, True, 1)
            Add(9354, Code(9319, "T44", "1", False), 1, 9301, Nothing, True, 1)

            ' 141 low birth weight (children): < 2500 g, in the child category's risk codes.
            Dim c141 = Code(9320, "141", "1", True)
            Add(9347, c141, 5, 9301, Threshold(9323, "Less Than", 2500D, 3), True, 1)
            ' T43 from a health condition, 428 dietary (children), 503 presumptive.
            Add(9348, Code(9324, "T43", "1", False), 5, 9301, Nothing, True, 3)
            Add(9349, Code(9325, "428", "1", False), 5, 9301, Nothing, True, 4)
            Add(9350, Code(9326, "503", "1", False), 1, 9301, Nothing, False, 4)
            ' 335 of B and of N, both with a threshold (a translation needs one).
            Dim c335 = Code(9327, "335", "1", False)
            Add(9381, c335, 2, 9301, Threshold(9328, "Greater Than", 2D, 0), True, 1)
            Add(9382, c335, 3, 9301, Threshold(9329, "Greater Than", 2D, 0), True, 2)
            ' 201 low Hct/Hb (pregnant women); 321.2 stillbirth weight (category N): < 5.5 lb.
            Add(9383, Code(9330, "201", "1", True), 1, 9301, Nothing, True, 1)
            Add(9384, Code(9331, "321", "2", False), 3, 9301, Threshold(9332, "Less Than", 5.5D, UnitOfMeasureTypeEnum.Pounds), True, 1)
            ' 311 preterm delivery (category B): < 37 weeks.
            Add(9386, Code(9334, "311", "1", False), 2, 9301, Threshold(9335, "Less Than", 37D, 0), True, 1)
            Dim condition As New Lookup.HealthCondition With {.ID = 9361, .RiskCodeID = 9324}
            DataServices.InMemoryDataService.Keep(condition)
            If Not Configuration.Current.HealthConditions.Any(Function(h) h.ID = 9361) Then Configuration.Current.HealthConditions.Add(condition)
            ' A new Application starts in status 1.
            Dim status As New Lookup.ApplicationStatus With {.ID = 1, .Name = "New"}
            DataServices.InMemoryDataService.Keep(status)
            If Not Configuration.Current.ApplicationStatuses.Any(Function(a) a.ID = 1) Then Configuration.Current.ApplicationStatuses.Add(status)
            Dim kept = Configuration.Current.WICCategories
            If kept.Count = 0 Then
                Dim letters = {"P", "B", "N", "I", "C"}
                For i = 1 To 5
                    kept.Add(New Lookup.WICCategory With {.ID = i, .CategoryCode = letters(i - 1)})
                Next
            End If

            kept(4).WICCategoryRiskCodes.Add(New WICCategoryRiskCode With {.ID = 9371, .WICCategoryID = 5, .RiskCodeID = c141.ID, .EffectiveDate = #1/1/2000#})
            DataServices.InMemoryDataService.Keep(codes.Cast(Of Object)().Concat(thresholds).Concat(m_Factors).ToArray())
            Cache.RemoveList(GetType(RiskCode), 0)
            Cache.RemoveList(GetType(RiskFactor), 0)
            Dim allThresholds = RiskThreshold.RiskThresholds
            For Each t In thresholds
                If Not allThresholds.Any(Function(x) x.ID = t.ID) Then allThresholds.Add(t)
            Next
            RiskCatalogue.Take(m_Factors)
            m_Done = True
        End SyncLock
    End Sub

End Module

''' <summary>Hands the test factors to the list the engine read when its type was first used.</summary>
Friend Class RiskCatalogue
    Inherits RiskFactorAssignmentEngine

    Public Shared Sub Take(factors As IEnumerable(Of RiskFactor))
        Dim engineList = DirectCast(m_RiskFactors, IList(Of RiskFactor))
        For Each f In factors
            If Not engineList.Any(Function(x) x.ID = f.ID) Then engineList.Add(f)
        Next
    End Sub

    Public Shared ReadOnly Property BioChemicalCutOffDays As Integer
        Get
            Return m_BioChemicalCutOffDays
        End Get
    End Property

End Class
