Imports Tormevo.Framework

''' <summary>
''' Measurements checked against references: preterm age correction
''' (src/ChildAnthropometricContact.vb), growth tables (src/WeightToGestation.vb, src/CalculatorBuilder.vb),
''' a pregnant woman's weight-for-gestation and gain lines (src/WomanAnthropometricContact.vb),
''' range validation of measured values (src/WICElementRangeValidation.vb and its result helpers) and
''' the anemia cut-off of blood work (src/BloodworkContact.vb, src/Lookup/AnemiaCutOff.vb). Rows and IDs 94xx.
''' </summary>
Public Class MeasureTests

    Private Shared Function Today() As Date
        Return TormevoDate.Today.Date
    End Function

    ' ---- Preterm age correction ----

    <Fact>
    Public Sub PretermAgeIsCorrectedUnderTwoYearsUpToTheCutoff()
        Dim settings = SystemConfiguration.Current
        Dim savedCutoff = settings.WeeksGestationPreTermCutoff, savedTerm = settings.WeeksGestationFullTerm
        settings.WeeksGestationPreTermCutoff = 37
        settings.WeeksGestationFullTerm = 40
        Try
            Dim outcome As New PregnancyOutcome With {.ChildID = 94001, .WeeksGestation = 32}
            DataServices.InMemoryDataService.Keep(outcome)
            Dim kid As New Child With {.DateOfBirth = #1/1/2024#, .Application = New Application}
            kid.PregnancyOutcome = outcome
            ' Born at 32 weeks: the correction is 40 - 32 = 8 weeks. At 6 weeks the age is not
            ' yet valid, at 9 weeks it is.
            Dim at6 As New ChildAnthropometricContact With {.Child = kid, .MeasurementDate = #1/1/2024#.AddDays(42)}
            Assert.True(at6.IsPreTermAgeAdjusted)
            Assert.False(at6.IsValidAfterPreTermAgeAdjusted)
            Dim at9 As New ChildAnthropometricContact With {.Child = kid, .MeasurementDate = #1/1/2024#.AddDays(63)}
            Assert.True(at9.IsValidAfterPreTermAgeAdjusted)
            ' From 24 months on, no correction.
            Dim atTwo As New ChildAnthropometricContact With {.Child = kid, .MeasurementDate = #1/1/2026#}
            Assert.False(atTwo.IsPreTermAgeAdjusted)
            ' Born at 38 weeks: past the cutoff, no correction.
            outcome.WeeksGestation = 38
            Assert.False(at6.IsPreTermAgeAdjusted)
            Assert.True(at6.IsValidAfterPreTermAgeAdjusted)
        Finally
            settings.WeeksGestationPreTermCutoff = savedCutoff
            settings.WeeksGestationFullTerm = savedTerm
        End Try
    End Sub

    ' ---- Weight-for-gestation table and percentile ----

    <Fact>
    Public Sub WeightForGestationPercentileOfAPregnantWoman()
        ' Normal-weight group (2): rows at 20 and 21 weeks with L = 1, M = 70 kg, S = 0.1.
        Dim low As New WeightToGestation With {.Type = 2, .GestationInWeeks = 20D, .L = 1D, .M = 70D, .S = 0.1D}
        Dim high As New WeightToGestation With {.Type = 2, .GestationInWeeks = 21D, .L = 1D, .M = 70D, .S = 0.1D}
        DataServices.InMemoryDataService.Keep(low, high)
        Cache.RemoveList(GetType(WeightToGestation), 0)
        ' The tables come from the certification data service.
        Dim loaded = WeightToGestation.GetWeightToGestationStatistics()
        Assert.Contains(low, loaded)
        Assert.Contains(high, New GrowthStatistics().WeightToGestationStatistics)
        ' 20 weeks before the EDD is week 20; 77 kg gives z = (77 / 70 - 1) / 0.1 = 1, the 84th percentile.
        Dim contact = PregnantContact(22D, 77000D, 20)
        Assert.Equal(20, contact.CurrentWeeksGestation)
        Assert.Equal(84D, contact.WeightToGestationPercentile)
        ' 70 kg is the median.
        Assert.Equal(50D, PregnantContact(22D, 70000D, 20).WeightToGestationPercentile)
    End Sub

    ''' <summary>A contact of a pregnancy (kept, so the contact finds it) at a week of gestation.</summary>
    Private Shared Function PregnantContact(bmi As Decimal, grams As Decimal, week As Integer, Optional before As Decimal = 60000D) As WomanAnthropometricContact
        Dim edd = Today().AddDays(7 * (40 - week))
        Dim p As New Pregnancy With {.PrePregnancyBMI = bmi, .LatestEDD = edd, .LMP = edd.AddDays(-280), .InfantFetusCount = 1, .PrePregnancyWeightInGrams = before}
        DataServices.InMemoryDataService.Keep(p)
        Return New WomanAnthropometricContact With {.Pregnancy = p, .MeasurementDate = Today(), .Weight = New Weight(MeasurementType.Metric, grams)}
    End Function

    ' ---- Prenatal weight-gain lines ----

    <Theory>
    <InlineData(40, 22.0, 400.0)>
    <InlineData(13, 22.0, 35.2)>
    <InlineData(13, 35.0, 17.6)>
    <InlineData(2, 22.0, 0.0)>
    Public Sub LowReferenceGainByWeekAndWeightGroup(week As Integer, bmi As Double, ounces As Double)
        ' Group 2 reaches 25 lb at week 40 and 2.2 lb at week 13; group 4 (BMI 30+) 1.1 lb.
        Dim contact = PregnantContact(CDec(bmi), 70000D, 20)
        Assert.Equal(CDec(ounces), Math.Round(contact.GetRefrenceLowWeightGain(week).TotalWeightInOunces, 1))
    End Sub

    <Fact>
    Public Sub GainPerWeekAndBelowTheLowLine()
        ' 2000 oz before, 2160 oz at week 20: 160 oz in 20 weeks = 8 oz a week.
        Dim ounce = 28.349523125D
        Dim contact = PregnantContact(22D, 2160D * ounce, 20, 2000D * ounce)
        Assert.Equal(8D, Math.Round(contact.PerWeekWeightGain.TotalWeightInOunces, 3))
        ' Week 20 low line, group 2: (25 - 2.2) / 27 * 20 + 25 - (25 - 2.2) / 27 * 40 = 8.11 lb = 129.8 oz;
        ' 160 oz is above it, 100 oz below.
        Assert.False(contact.IsExpectedWeightGainBelowLowSlope)
        Assert.True(PregnantContact(22D, 2100D * ounce, 20, 2000D * ounce).IsExpectedWeightGainBelowLowSlope)
        ' A loss is never "below the line".
        Assert.False(PregnantContact(22D, 1900D * ounce, 20, 2000D * ounce).IsExpectedWeightGainBelowLowSlope)
    End Sub

    <Fact>
    Public Sub GainPerWeekIsTakenFromTheEarliestContactAfterWeek13()
        Dim ounce = 28.349523125D
        Dim lmp = #1/2/2023#
        Dim p As New Pregnancy With {.LMP = lmp, .LatestEDD = lmp.AddDays(280), .PrePregnancyWeightInGrams = 1900D * ounce}
        DataServices.InMemoryDataService.Keep(p, New Woman With {.ID = 9431})
        Dim at14 As New WomanAnthropometricContact With {.WomanID = 9431, .Pregnancy = p, .MeasurementDate = lmp.AddDays(98), .Weight = New Weight(MeasurementType.Metric, 2000D * ounce)}
        Dim at20 As New WomanAnthropometricContact With {.WomanID = 9431, .Pregnancy = p, .MeasurementDate = lmp.AddDays(140), .Weight = New Weight(MeasurementType.Metric, 2120D * ounce)}
        DataServices.InMemoryDataService.Keep(New WomanAnthropometricContactHistoryItem(at20), New WomanAnthropometricContactHistoryItem(at14))
        ' Week 30: 240 oz over the 16 weeks since week 14 = 15 oz a week (from week 20: 120 / 10 = 12).
        Dim at30 As New WomanAnthropometricContact With {.WomanID = 9431, .Pregnancy = p, .MeasurementDate = lmp.AddDays(210), .Weight = New Weight(MeasurementType.Metric, 2240D * ounce)}
        Assert.Equal(15D, Math.Round(at30.PerWeekWeightGain1.TotalWeightInOunces, 3))
    End Sub

    ' ---- Range validation ----

    <Theory>
    <InlineData(5, WICElementValidationResult.Valid, 0)>
    <InlineData(15, WICElementValidationResult.Failed_Implausable_Max, 10)>
    <InlineData(25, WICElementValidationResult.Failed_Impossible_Max, 20)>
    Public Sub ParaIsCheckedAgainstImplausibleAndImpossibleLimits(value As Integer, expected As WICElementValidationResult, bound As Integer)
        KeepParaLimits()
        Dim item = WICElementRangeValidation.Validate(WICElement.Para, value)
        Assert.Equal(expected, item.Result)
        Dim shown As New WICElementValidationResultIntegerHelper(item)
        Assert.Equal(bound, shown.MaxValue)
    End Sub

    <Fact>
    Public Sub AThresholdSetAfterAReadIsTheOneReadBack()
        KeepParaLimits()
        Dim rv As New WICElementRangeValidation With {.ImplausableMaxThresholdID = 9412}
        Assert.Equal(10D, rv.ImplausableMaxThreshold.Value)
        ' a new limit, not saved yet
        Dim raised As New WICElementThreshold With {.OperatorID = 9411, .Value = 12D}
        rv.ImplausableMaxThreshold = raised
        Assert.Same(raised, rv.ImplausableMaxThreshold)
    End Sub

    <Fact>
    Public Sub AnElementWithoutLimitsIsValid()
        KeepParaLimits()
        Assert.Equal(WICElementValidationResult.Valid, WICElementRangeValidation.Validate(WICElement.Gravida, 999D).Result)
    End Sub

    <Fact>
    Public Sub ValidationBoundsShownAsWeightAgeAndDecimal()
        Dim item As New WICElementValidationResultItem With {.Result = WICElementValidationResult.Failed_Implausable_Max_Min, .MinValue = 2.25D, .MaxValue = 24D}
        ' Metric weights are kept in kilograms.
        Assert.Equal(2250D, New WICElementValidationResultWeightHelper(item).MetricMinValue.TotalWeightInGrams)
        ' Ages are kept in months before today.
        Assert.Equal(24, New WICElementValidationResultAgeHelper(item).MaxValue.AgeInMonths)
        ' Decimals show the places asked for, 3 by default, rounded to even.
        Assert.Equal(2.25D, New WICElementValidationResultDecimalHelper(item).MinValue)
        Assert.Equal(2.2D, New WICElementValidationResultDecimalHelper(item, 1).MinValue)
        Assert.Equal(24D, New WICElementValidationResultHeightHelper(item).MetricMaxValue.TotalCentimeters)
    End Sub

    ''' <summary>Para (8): implausible above 10, impossible above 20 (operators 9411).</summary>
    Private Shared Sub KeepParaLimits()
        SyncLock GetType(MeasureTests)
            If WICElementRangeValidation.WICElementRangeValidations.Any(Function(v) v.ID = WICElement.Para AndAlso v.Description = "A15") Then Return
            Dim greater As New Lookup.Operator With {.ID = 9411, .Name = "Greater Than"}
            Dim operators = Lookup.Operator.Operators
            If operators Is Nothing Then
                DataServices.InMemoryDataService.Keep(greater)
                operators = Lookup.Operator.Operators
            ElseIf Not operators.Any(Function(o) o.ID = 9411) Then
                operators.Add(greater)
            End If
            Dim implausible As New WICElementThreshold With {.ID = 9412, .OperatorID = 9411, .Value = 10D}
            Dim impossible As New WICElementThreshold With {.ID = 9413, .OperatorID = 9411, .Value = 20D}
            DataServices.InMemoryDataService.Keep(implausible, impossible,
                New WICElementRangeValidation With {.ID = WICElement.Para, .Description = "A15", .ImplausableMaxThresholdID = 9412, .ImpossibleMaxThresholdID = 9413})
            Cache.RemoveList(GetType(WICElementThreshold), 0)
            Cache.RemoveList(GetType(WICElementRangeValidation), 0)
        End SyncLock
    End Sub

    ' ---- Anemia cut-off with the altitude adjustment ----

    <Fact>
    Public Sub AnemiaCutOffOfAPregnantWomanWithTheAltitudeAdjustment()
        Dim woman = RiskSetup.PregnantWomanAtTheAltitudeClinic()
        Assert.Contains(9402, Lookup.AnemiaCutOff.AnemiaCutOffs.Select(Function(c) c.ID))
        Dim blood As New BloodworkContact With {.Individual = woman, .Hemoglobin = 10.5D, .Hematocrit = 34D}
        ' Row Hct 33, Hb 11, high risk 30 and 10, each raised by the clinic's 1 and 0.5.
        Assert.Equal(34D, blood.CutOff.HematocritThreshold)
        Assert.Equal(11.5D, blood.CutOff.HemoglobinThreshold)
        Assert.Equal(31D, blood.CutOff.HighRiskHematocritThreshold)
        Assert.Equal(10.5D, blood.CutOff.HighRiskHemoglobinThreshold)
        ' Hb 10.5 is low and, equal to the high-risk line, high risk; Hct 34 equals the normal line.
        Assert.False(blood.IsHemoglobinAboveThreshold)
        Assert.False(blood.IsHemoglobinAboveHighRiskThreshold)
        Assert.True(blood.IsHematocritAboveThreshold)
        Assert.True(blood.IsHematocritAboveHighRiskThreshold)
        ' The table row itself keeps its values.
        Assert.Equal(33D, Lookup.AnemiaCutOff.AnemiaCutOffs.Single(Function(c) c.ID = 9402).HematocritThreshold)
        blood.Hemoglobin = 11.5D
        Assert.True(blood.GetHemoglobinAboveThreshold(woman, woman.Family))
    End Sub

    <Fact>
    Public Sub AnemiaCutOffOfAPregnantWomanTakesTheGestationAtCollection()
        ' LMP 20 weeks ago, blood collected 10 weeks ago: week 10 of gestation, row 9402 (1-14 weeks).
        Dim woman = RiskSetup.PregnantWomanAtTheAltitudeClinic()
        woman.Application.Pregnancy.LMP = Today().AddDays(-140)
        Dim blood As New BloodworkContact With {.Individual = woman, .CollectedDate = Today().AddDays(-70)}
        Assert.Equal(34D, blood.CutOff.HematocritThreshold)
        Assert.Equal(10.5D, blood.CutOff.HighRiskHemoglobinThreshold)
    End Sub

    <Fact>
    Public Sub AnemiaCutOffOfAPregnantWomanWithoutLMPIsFixed()
        ' No row for a pregnant woman without an LMP: fixed 33/11 and 30/10, plus the adjustment.
        Dim woman = RiskSetup.PregnantWomanAtTheAltitudeClinic()
        woman.Application.Pregnancy.LMP = Nothing
        Dim blood As New BloodworkContact With {.Individual = woman, .Hemoglobin = 11.4D}
        Assert.Equal(34D, blood.CutOff.HematocritThreshold)
        Assert.Equal(10.5D, blood.CutOff.HighRiskHemoglobinThreshold)
        Assert.False(blood.IsHemoglobinAboveThreshold)
    End Sub

End Class
