' Decides which clinical or medical pregnancy risk factors apply to a woman and returns the
' configured RiskFactor objects that match. It first loads every candidate factor for her WIC
' category in one StartAsynchronousTasksAndWait call. It then fetches her pregnancy history from
' the family data service and tests it against each factor's AssignmentThreshold, using the
' comparison that GetOperator returns. A factor the lookup leaves as Nothing is skipped, so
' configuration decides which checks run. Checks that need a current pregnancy run only when
' CheckDummyPregnancy agrees; the category then picks whole-history rules for P and
' current-pregnancy rules for B and N.
Partial Public Class RiskFactorAssignmentEngine
    Inherits ModelBase

    ''' <summary>
    ''' Returns a new list on every call, and the order of its items follows the order of the checks
    ''' below. An individual who is not a woman gets an empty list, and a Nothing individual raises
    ''' ArgumentException. ComputeOnlySystemAssigned is only passed through to the factor lookups,
    ''' so its effect lies there.
    ''' </summary>
    Public Function AssignClinicalOrMedicalRiskFactors(ByVal _Individual As Individual, ByVal ComputeOnlySystemAssigned As Boolean) As IList(Of RiskFactor)
        Dim _RiskFactorsAssigned As IList(Of RiskFactor) = New List(Of RiskFactor)
        If (_Individual IsNot Nothing) Then
            ' Every assignment rule sits inside this branch, so for anyone else the empty list
            ' built above is returned as is.
            If (_Individual.IsWoman) Then
                ' Here's a good place to add some business rules in the future.
                Dim _Application As Application = _Individual.Application
                Dim _WicCategory = _Individual.GetWICCategory
                ' The cast relies on IsWoman being true only for Woman instances; any other type
                ' here would raise InvalidCastException.
                Dim _Woman As Woman = DirectCast(_Individual, Woman)

                ' This is the current pregnancy, taken from the woman's application. The historic
                ' pregnancies loaded later are a separate list.
                Dim _Pregnancy = _Woman.Application.Pregnancy
                Dim _Age = New Age(_Individual.DateOfBirth, TormevoDate.Today.Date)
                ' The category value is used as a one-based index into the zero-based
                ' configuration list, so a category whose value is 1 reads element 0. A value
                ' outside the list's range throws before any factor is looked up.
                Dim _WICCategoryConfiguration = Configuration.Current.WICCategories(_WicCategory - 1)

                ' Each of these locals ends up holding either the configured factor or Nothing.
                ' Nothing means the factor does not apply to this category, and every check below
                ' tests for it before use.
                Dim _PreTermNoAssistedBirth As RiskFactor = Nothing
                Dim _LowBirthWeightBabyNot1stOrPrevAssistedBirth As RiskFactor = Nothing
                Dim _MedExpHighBloodPressure As RiskFactor = Nothing
                Dim _MedExpSeizureDisorder As RiskFactor = Nothing
                Dim _MedExpRetainedPlacenta As RiskFactor = Nothing
                Dim _AgeAtConception As RiskFactor = Nothing
                Dim _LessThan18MonthsBWPregnancy As RiskFactor = Nothing
                Dim _HighParityAndYoungAge As RiskFactor = Nothing
                Dim _PrenatalCareAfter13Weeks As RiskFactor = Nothing
                Dim _MoreThan2FetusInPregnancy As RiskFactor = Nothing
                ' This is a list because several stillbirth factors can be configured side by
                ' side, each with a different unit of measure. The weight check picks one of them
                ' per outcome.
                Dim _StillBirth As List(Of RiskFactor) = Nothing
                Dim _Pregnancy1 As RiskFactor = Nothing
                Dim _IsStillBreastFeeding As RiskFactor = Nothing
                Dim _IsSmoker As RiskFactor = Nothing

                ' These counts start at zero. They are set only when the matching factor exists in
                ' the P branch, and they are read only in that branch.
                Dim _HighBloodPressureCount As Integer
                Dim _SeizureDisorderCount As Integer
                Dim _StillBirthCount As Integer

                ' Each lambda writes a different local. The code after this call reads those
                ' locals, so it depends on the call having run every lambda before it returns.
                StartAsynchronousTasksAndWait(
                    Sub() _PreTermNoAssistedBirth = GetRiskFactor(_WICCategoryConfiguration, RiskFactorTypeEnum.PREGNANCY_MSNFOD_MEDICALHISTORY, RiskFactorSubTypeEnum.PRETERMBELOW38WEEKS_MEDASSISTED, ComputeOnlySystemAssigned),
                    Sub() _LowBirthWeightBabyNot1stOrPrevAssistedBirth = GetRiskFactor(_WICCategoryConfiguration, RiskFactorTypeEnum.PREGNANCY_MSNFOD_MEDICALHISTORY, RiskFactorSubTypeEnum.LOWBIRTHWEIGHTBABY_NOT1STORPREVASSIST, ComputeOnlySystemAssigned),
                    Sub() _MedExpHighBloodPressure = GetRiskFactor(_WICCategoryConfiguration, RiskFactorTypeEnum.PREGNANCY_MSNFOD_MEDICALHISTORY, RiskFactorSubTypeEnum.MEDICAL_EXPLANATION, ComputeOnlySystemAssigned),
                    Sub() _MedExpSeizureDisorder = GetRiskFactor(_WICCategoryConfiguration, RiskFactorTypeEnum.PREGNANCY_MSNFOD_MEDICALHISTORY, RiskFactorSubTypeEnum.SEIZURE_DISORDER, ComputeOnlySystemAssigned),
                    Sub() _MedExpRetainedPlacenta = GetRiskFactor(_WICCategoryConfiguration, RiskFactorTypeEnum.PREGNANCY_MSNFOD_MEDICALHISTORY, RiskFactorSubTypeEnum.RETAINED_PLACENTA, ComputeOnlySystemAssigned),
                    Sub() _AgeAtConception = GetRiskFactor(_WICCategoryConfiguration, RiskFactorTypeEnum.PREGNANCY_PRENATAL_AGEATCONCEPTION, RiskFactorSubTypeEnum.LESS18YEARSOLD, ComputeOnlySystemAssigned),
                    Sub() _LessThan18MonthsBWPregnancy = GetRiskFactor(_WICCategoryConfiguration, RiskFactorTypeEnum.PREGNANCY_PRENATAL_LESS18MONTHSBWPREGNANCY, RiskFactorSubTypeEnum.LESS18MONTHSFROMDELNEXTCONCEPTION, ComputeOnlySystemAssigned),
                    Sub() _HighParityAndYoungAge = GetRiskFactor(_WICCategoryConfiguration, RiskFactorTypeEnum.PREGNANCY_PRENATAL_HIGHPARITY_YOUNGAGE, RiskFactorSubTypeEnum.NONE, ComputeOnlySystemAssigned),
                    Sub() _PrenatalCareAfter13Weeks = GetRiskFactor(_WICCategoryConfiguration, RiskFactorTypeEnum.PREGNANCY_MSNFOD_PRENATALCARE_START, RiskFactorSubTypeEnum.AFTER13WEEKS, ComputeOnlySystemAssigned),
                    Sub() _MoreThan2FetusInPregnancy = GetRiskFactor(_WICCategoryConfiguration, RiskFactorTypeEnum.PREGNANCY_PRENATAL_MORETHAN2FETUS, RiskFactorSubTypeEnum.NONE, ComputeOnlySystemAssigned),
                    Sub() _StillBirth = GetRiskFactors(_WICCategoryConfiguration, RiskFactorTypeEnum.PREGNANCY_MSNFOD_MEDICALHISTORY, RiskFactorSubTypeEnum.STILLBIRHT, ComputeOnlySystemAssigned),
                    Sub() _IsStillBreastFeeding = GetRiskFactor(_WICCategoryConfiguration, RiskFactorTypeEnum.PREGNANCY_POSTPARTUM_STILLBREASTFEEDING_CURRENTLY, RiskFactorSubTypeEnum.NONE, ComputeOnlySystemAssigned),
                    Sub() _IsSmoker = GetRiskFactor(_WICCategoryConfiguration, RiskFactorTypeEnum.PREGNANCY_POSTPARTUM_SMOKERINHOUSEHOLD, RiskFactorSubTypeEnum.YES_SPINDICATED, ComputeOnlySystemAssigned)
                )


                ' Fetches the woman's recorded pregnancies by ID. Several checks below read this
                ' list even when the current pregnancy is Nothing.
                Dim _Pregnancies As List(Of Pregnancy) = DataServicesFactory.GetFamilyDataservice().GetAllPregnancies(_Woman.ID)
                ' The stillbirth weight check needs at least one configured stillbirth factor and
                ' at least one recorded pregnancy. If either list is empty or Nothing, the whole
                ' step is skipped.
                If (_StillBirth IsNot Nothing AndAlso _StillBirth.Count > 0 AndAlso _Pregnancies IsNot Nothing AndAlso _Pregnancies.Count > 0) Then

                    ' Flattens the outcomes of every pregnancy into one list and keeps only the
                    ' outcomes that have a birth weight, so the loop below can read BirthWeight
                    ' without a null check.
                    Dim _WeighedOutcomes = _Pregnancies.SelectMany(Function(_Item) _Item.PregnancyOutcomes, Function(_Item, _Item2) New With {_Item, _Item2}).Where(Function(a) a._Item2.BirthWeight IsNot Nothing).Select(Function(a) a._Item2).ToList
                    ' This loop has no Contains guard, unlike the later loops. The matching
                    ' stillbirth factor is added once for each qualifying outcome, so the result
                    ' may hold it more than once.
                    For Each item As PregnancyOutcome In _WeighedOutcomes
                        ' The outcome's measurement flag decides which threshold unit to look for.
                        ' Standard measurements are checked against a pound or ounce threshold,
                        ' and the others against a gram threshold.
                        If item.IsMeasurementStandard Then
                            ' SingleOrDefault gives Nothing when no pound or ounce factor is
                            ' configured, and the outcome is then skipped. It throws
                            ' InvalidOperationException when more than one such factor is
                            ' configured.
                            _Pregnancy1 = _StillBirth.Where(Function(_R) _R.AssignmentThreshold IsNot Nothing AndAlso (_R.AssignmentThreshold.UnitOfMeasureID = UnitOfMeasureTypeEnum.Pounds Or _R.AssignmentThreshold.UnitOfMeasureID = UnitOfMeasureTypeEnum.Ounces)).SingleOrDefault
                            If _Pregnancy1 IsNot Nothing Then
                                ' GetOperator turns the threshold's configured operator into a
                                ' comparison that is called as (actual value, threshold value).
                                Dim BirthWeightCHK As Func(Of Decimal, Decimal, Boolean) = GetOperator(_Pregnancy1.AssignmentThreshold.Operator.OperatorNameEnum)
                                ' The weight is always compared in ounces, so a pound threshold is
                                ' scaled by 16 first. For example, a 5 pound threshold becomes 80
                                ' ounces, and with a less-than operator a 78-ounce baby matches
                                ' while an 82-ounce baby does not.
                                If ((_Pregnancy1.AssignmentThreshold.UnitOfMeasureID = UnitOfMeasureTypeEnum.Ounces) AndAlso (BirthWeightCHK.Invoke(item.BirthWeight.TotalWeightInOunces, _Pregnancy1.AssignmentThreshold.Value))) OrElse ((_Pregnancy1.AssignmentThreshold.UnitOfMeasureID = UnitOfMeasureTypeEnum.Pounds) AndAlso BirthWeightCHK.Invoke(item.BirthWeight.TotalWeightInOunces, _Pregnancy1.AssignmentThreshold.Value * 16)) Then
                                    _RiskFactorsAssigned.Add(_Pregnancy1)
                                End If
                            End If
                        Else
                            ' Non-standard measurements use the single gram-based stillbirth
                            ' factor. As above, a missing factor skips the outcome and a duplicate
                            ' throws.
                            _Pregnancy1 = _StillBirth.Where(Function(_R) _R.AssignmentThreshold IsNot Nothing AndAlso _R.AssignmentThreshold.UnitOfMeasureID = UnitOfMeasureTypeEnum.Grams).SingleOrDefault
                            If _Pregnancy1 IsNot Nothing Then
                                Dim BirthWeightCHK As Func(Of Decimal, Decimal, Boolean) = GetOperator(_Pregnancy1.AssignmentThreshold.Operator.OperatorNameEnum)
                                If (BirthWeightCHK.Invoke(item.BirthWeight.TotalWeightInGrams, _Pregnancy1.AssignmentThreshold.Value)) Then
                                    _RiskFactorsAssigned.Add(_Pregnancy1)
                                End If
                            End If
                        End If

                    Next
                End If
                ' Every check from here on needs a current pregnancy, and CheckDummyPregnancy must
                ' also return True for this individual. Otherwise only the stillbirth weight
                ' results above are returned.
                If _Pregnancy IsNot Nothing AndAlso CheckDummyPregnancy(_Individual) Then

                    ' This only runs when the pregnancy records an age at conception. The age in
                    ' whole years is compared against the configured threshold.
                    If (_AgeAtConception IsNot Nothing AndAlso (_Pregnancy.AgeAtConception IsNot Nothing)) Then
                        Dim chk As Func(Of Decimal, Decimal, Boolean) = GetOperator(_AgeAtConception.AssignmentThreshold.Operator.OperatorNameEnum)
                        If chk.Invoke((_Pregnancy.AgeAtConception.AgeInYears), _AgeAtConception.AssignmentThreshold.Value) Then
                            _RiskFactorsAssigned.Add((_AgeAtConception))
                        End If
                    End If

                    ' The birth-interval check needs both the configured factor and a pregnancy
                    ' history. Category P measures up to the current conception, and the other
                    ' categories measure between the two most recent deliveries.
                    If _LessThan18MonthsBWPregnancy IsNot Nothing AndAlso _Pregnancies IsNot Nothing Then
                        If (_WicCategory = WicCategory.P AndAlso _Pregnancy IsNot Nothing) Then
                            ' Keeps the pregnancies that have a delivery date and sorts them
                            ' newest first, so element 0 is the most recent delivery.
                            Dim _DeliveredPregnancy As List(Of Pregnancy) = _Pregnancies.Where(Function(_Item) _Item.DeliveryDate.HasValue).Select(Function(_Item) _Item).OrderByDescending(Function(_Item) _Item.DeliveryDate).ToList
                            ' IsPregnancyLiveBirth is evaluated before the count check. The
                            ' interval is computed only if it returns True and at least one
                            ' delivery exists.
                            If (IsPregnancyLiveBirth(_DeliveredPregnancy) AndAlso _DeliveredPregnancy.Count >= 1 AndAlso (_DeliveredPregnancy(0).DeliveryDate.HasValue)) Then
                                Dim ConceptionDate As Date = _Pregnancy.DateOfConception.Value
                                ' Months run from the most recent delivery to the current
                                ' pregnancy's conception date. Both are passed as dates with no
                                ' time part.
                                Dim _MonthsSinceLastPregnancy As Integer = CalculateIntervalInMonths(_DeliveredPregnancy(0).DeliveryDate.Value, ConceptionDate.Date)
                                Dim chk As Func(Of Decimal, Decimal, Boolean) = GetOperator(_LessThan18MonthsBWPregnancy.AssignmentThreshold.Operator.OperatorNameEnum)
                                ' The check uses the configured operator and value. For example,
                                ' if it is set to less than 18, a 12-month interval adds the
                                ' factor and a 20-month interval does not.
                                If chk.Invoke(_MonthsSinceLastPregnancy, _LessThan18MonthsBWPregnancy.AssignmentThreshold.Value) Then
                                    _RiskFactorsAssigned.Add((_LessThan18MonthsBWPregnancy))
                                End If
                            End If
                        Else
                            Dim _DeliveredPregnancies As List(Of Pregnancy) = _Pregnancies.Where(Function(_Item) _Item.DeliveryDate.HasValue).Select(Function(_Item) _Item).OrderByDescending(Function(_Item) _Item.DeliveryDate).ToList
                            ' Outside category P the interval is measured between the two most
                            ' recent deliveries, so at least two delivered pregnancies are needed.
                            ' Element 1 is the earlier of the two.
                            If (IsPregnancyLiveBirth(_DeliveredPregnancies) AndAlso _DeliveredPregnancies.Count >= 2 AndAlso (_DeliveredPregnancies(1).DeliveryDate.HasValue)) Then
                                Dim _WeeksGestation As Nullable(Of Integer)
                                If _DeliveredPregnancies(0).PregnancyOutcomes IsNot Nothing Then
                                    ' Takes the longest gestation among the latest delivery's
                                    ' outcomes. LINQ Max over nullable integers ignores Nothing
                                    ' and gives Nothing when no value is present.
                                    _WeeksGestation = _DeliveredPregnancies(0).PregnancyOutcomes.Select(Function(_Item) _Item.WeeksGestation).Max
                                End If
                                ' When no gestation is known, either because there are no outcomes
                                ' or all values are Nothing, a 40-week gestation is assumed.
                                If Not _WeeksGestation.HasValue Then _WeeksGestation = 40
                                ' Estimates when the latest delivered pregnancy began. It goes
                                ' back the gestation weeks from its delivery date and then forward
                                ' 14 days. For 38 weeks the result is 36 weeks before delivery;
                                ' with the 40-week default it is 38 weeks before.
                                Dim _DeliveryDate As Date = DateAdd(DateInterval.WeekOfYear, -_WeeksGestation.Value, _DeliveredPregnancies(0).DeliveryDate.Value).AddDays(14)
                                ' Months run from the earlier delivery to that estimated start
                                ' date, giving the gap between the two pregnancies.
                                Dim _MonthsSinceLastPregnancy As Integer = CalculateIntervalInMonths(_DeliveredPregnancies(1).DeliveryDate.Value, _DeliveryDate.Date)

                                Dim chk As Func(Of Decimal, Decimal, Boolean) = GetOperator(_LessThan18MonthsBWPregnancy.AssignmentThreshold.Operator.OperatorNameEnum)

                                If chk.Invoke(_MonthsSinceLastPregnancy, _LessThan18MonthsBWPregnancy.AssignmentThreshold.Value) Then
                                    _RiskFactorsAssigned.Add(_LessThan18MonthsBWPregnancy)
                                End If
                            End If
                        End If
                    End If

                    ' The parity rule also needs a recorded age at conception for the current
                    ' pregnancy.
                    If _HighParityAndYoungAge IsNot Nothing AndAlso (_Pregnancy.AgeAtConception IsNot Nothing) Then

                        ' Counts outcomes rather than pregnancies, across the whole history. A
                        ' twin delivery therefore adds two. An outcome with no gestation does not
                        ' pass the 20-week test.
                        Dim _PregnancyOutComes = _Pregnancies.SelectMany(Function(_Item) _Item.PregnancyOutcomes, Function(_Item, _Item2) New With {_Item, _Item2}).Where(Function(a) a._Item2.WeeksGestation >= 20).ToList
                        ' The limits are fixed in code rather than taken from the threshold. At
                        ' least three outcomes of 20 weeks or more, plus an age at conception
                        ' under 20, are required. For example, three such outcomes at age 19 add
                        ' the factor, while the same history at age 20 does not.
                        If _PregnancyOutComes.Count >= 3 Then
                            If (_Pregnancy.AgeAtConception.AgeInYears < 20) Then
                                _RiskFactorsAssigned.Add(_HighParityAndYoungAge)
                            End If
                        End If
                    End If
                    If _MoreThan2FetusInPregnancy IsNot Nothing AndAlso _Pregnancy IsNot Nothing Then
                        ' The fixed test is two or more fetuses in the current pregnancy; the
                        ' factor's threshold is not consulted.
                        If ((_Pregnancy.InfantFetusCount >= 2)) Then
                            _RiskFactorsAssigned.Add(_MoreThan2FetusInPregnancy)
                        End If
                    End If


                    ' Only categories P, B and N get the rules below. Any other category returns
                    ' with just the results gathered so far.
                    Select Case _WicCategory
                        Case Is = WicCategory.P
                            ' The household smoking test is delegated wholly to
                            ' IsSmokerInHousehold.
                            If _IsSmoker IsNot Nothing AndAlso IsSmokerInHousehold(_Individual, True) Then
                                _RiskFactorsAssigned.Add(_IsSmoker)
                            End If
                            If (_PrenatalCareAfter13Weeks IsNot Nothing) Then
                                ' Two cases add the factor. First, visits are recorded, are not
                                ' zero, and are no more than GetPrenatalVisitCount allows for the
                                ' current gestation week. Second, no visits are recorded (Nothing
                                ' or 0) and gestation is past 13 weeks. For example, zero visits
                                ' at 14 weeks adds it, and zero visits at 13 weeks does not.
                                If ((_Pregnancy.NumberOfHealthcareVisits IsNot Nothing AndAlso _Pregnancy.NumberOfHealthcareVisits <> 0) AndAlso (_Pregnancy.NumberOfHealthcareVisits <= GetPrenatalVisitCount(_Pregnancy.CurrentWeeksInGestation))) OrElse ((_Pregnancy.NumberOfHealthcareVisits Is Nothing OrElse _Pregnancy.NumberOfHealthcareVisits = 0) AndAlso (_Pregnancy.CurrentWeeksInGestation > 13)) Then
                                    _RiskFactorsAssigned.Add(_PrenatalCareAfter13Weeks)
                                End If
                            End If

                            If _IsStillBreastFeeding IsNot Nothing AndAlso _Pregnancy IsNot Nothing Then
                                ' Reads the breastfeeding flag straight from the current
                                ' pregnancy.
                                If (_Pregnancy.IsCurrentlyBreastFeeding) Then
                                    _RiskFactorsAssigned.Add(_IsStillBreastFeeding)
                                End If
                            End If

                            'All Outcomes, past and present - repeats gestation check for each pregnancy and assigns risk factor if any meets the threshold
                            Dim _PregnancyOutComes = _Pregnancies.Where(Function(_Item) _Item.DeliveryDate.HasValue).SelectMany(Function(_Item) _Item.PregnancyOutcomes, Function(_Item, _Item2) New With {_Item, _Item2}).Where(Function(a) ((a._Item2.WeeksGestation.HasValue) AndAlso ((a._Item2.PregnancyBirthResultID = PregnancyBirthResultEnum.LiveTermBirth) OrElse (a._Item2.PregnancyBirthResultID = PregnancyBirthResultEnum.FetalDeath)))).Select(Function(a) a._Item2.WeeksGestation).ToList
                            ' Each gestation here has a value, because the query above kept only
                            ' outcomes whose WeeksGestation is set. The Contains guard keeps the
                            ' factor to one entry however many outcomes match.
                            For Each item As Integer? In _PregnancyOutComes
                                If _PreTermNoAssistedBirth IsNot Nothing Then
                                    Dim PBirthOutcomeCHK As Func(Of Decimal, Decimal, Boolean) = GetOperator(_PreTermNoAssistedBirth.AssignmentThreshold.Operator.OperatorNameEnum)
                                    If PBirthOutcomeCHK.Invoke(item.Value, _PreTermNoAssistedBirth.AssignmentThreshold.Value) Then
                                        If Not _RiskFactorsAssigned.Contains(_PreTermNoAssistedBirth) Then
                                            _RiskFactorsAssigned.Add(_PreTermNoAssistedBirth)
                                        End If
                                    End If
                                End If
                            Next
                            ' Only outcomes whose result is not a death and that have a weight are
                            ' compared. This check always uses grams, whatever the outcome's
                            ' measurement flag.
                            Dim _AllPregnancyOutComes = _Pregnancies.Where(Function(_Item) _Item.DeliveryDate.HasValue).SelectMany(Function(_Item) _Item.PregnancyOutcomes, Function(_Item, _Item2) New With {_Item, _Item2}).Where(Function(a) ((a._Item2.PregnancyBirthResult.IsResultDeath = False) AndAlso (a._Item2.BirthWeight IsNot Nothing))).Select(Function(a) a._Item2.BirthWeight).ToList
                            For Each item In _AllPregnancyOutComes
                                If _LowBirthWeightBabyNot1stOrPrevAssistedBirth IsNot Nothing Then
                                    Dim BirthWeightCHK As Func(Of Decimal, Decimal, Boolean) = GetOperator(_LowBirthWeightBabyNot1stOrPrevAssistedBirth.AssignmentThreshold.Operator.OperatorNameEnum)
                                    If BirthWeightCHK.Invoke(item.TotalWeightInGrams, _LowBirthWeightBabyNot1stOrPrevAssistedBirth.AssignmentThreshold.Value) Then
                                        If Not _RiskFactorsAssigned.Contains(_LowBirthWeightBabyNot1stOrPrevAssistedBirth) Then
                                            _RiskFactorsAssigned.Add(_LowBirthWeightBabyNot1stOrPrevAssistedBirth)
                                        End If
                                    End If
                                End If
                            Next


                            'Stillbirth - Med Exp. Retained Placenta, High Blood Pressure, Seizure Disorder
                            If _MedExpHighBloodPressure IsNot Nothing Then
                                Dim HighBloodPressureCHK As Func(Of Decimal, Decimal, Boolean) = GetOperator(_MedExpHighBloodPressure.AssignmentThreshold.Operator.OperatorNameEnum)
                                ' Counts abortion outcomes of delivered pregnancies whose
                                ' gestation passes the configured threshold. The factor is added
                                ' further down only when this count reaches two.
                                _HighBloodPressureCount = _Pregnancies.Where(Function(_Item) _Item.DeliveryDate.HasValue).SelectMany(Function(_Item) _Item.PregnancyOutcomes, Function(_Item, _Item2) New With {_Item, _Item2}).Where(Function(a) a._Item2.PregnancyBirthResultID = PregnancyBirthResultEnum.Abortion AndAlso a._Item2.WeeksGestation.HasValue AndAlso HighBloodPressureCHK.Invoke(a._Item2.WeeksGestation.Value, _MedExpHighBloodPressure.AssignmentThreshold.Value)).Select(Function(a) a._Item2).Count


                            End If
                            If _MedExpSeizureDisorder IsNot Nothing Then
                                Dim SeizureDisorderCHK As Func(Of Decimal, Decimal, Boolean) = GetOperator(_MedExpSeizureDisorder.AssignmentThreshold.Operator.OperatorNameEnum)
                                ' Counts miscarriage outcomes of delivered pregnancies whose
                                ' gestation passes this factor's threshold. One such outcome is
                                ' enough to add it.
                                _SeizureDisorderCount = _Pregnancies.Where(Function(_Item) _Item.DeliveryDate.HasValue).SelectMany(Function(_Item) _Item.PregnancyOutcomes, Function(_Item, _Item2) New With {_Item, _Item2}).Where(Function(a) a._Item2.PregnancyBirthResultID = PregnancyBirthResultEnum.Miscarriage AndAlso a._Item2.WeeksGestation.HasValue AndAlso SeizureDisorderCHK.Invoke(a._Item2.WeeksGestation.Value, _MedExpSeizureDisorder.AssignmentThreshold.Value)).Select(Function(a) a._Item2).Count


                            End If
                            If _MedExpRetainedPlacenta IsNot Nothing Then
                                ' Counts fetal-death outcomes of delivered pregnancies with no
                                ' gestation threshold. One such outcome adds the retained placenta
                                ' factor.
                                _StillBirthCount = _Pregnancies.Where(Function(_Item) _Item.DeliveryDate.HasValue).SelectMany(Function(_Item) _Item.PregnancyOutcomes, Function(_Item, _Item2) New With {_Item, _Item2}).Where(Function(a) a._Item2.PregnancyBirthResultID = PregnancyBirthResultEnum.FetalDeath).Select(Function(a) a._Item2).Count


                            End If

                            ' All three related factors must be configured before any of them is
                            ' added, even though each count was computed on its own.
                            If _MedExpSeizureDisorder IsNot Nothing AndAlso _MedExpHighBloodPressure IsNot Nothing AndAlso _MedExpRetainedPlacenta IsNot Nothing Then
                                If _HighBloodPressureCount >= 2 Then

                                    ' The guard skips the addition only when all three factors are
                                    ' already in the result. The same guard is repeated before
                                    ' each of the three additions.
                                    If Not ((_RiskFactorsAssigned.Contains(_MedExpHighBloodPressure) AndAlso _RiskFactorsAssigned.Contains(_MedExpSeizureDisorder)) AndAlso _RiskFactorsAssigned.Contains(_MedExpRetainedPlacenta)) Then

                                        _RiskFactorsAssigned.Add(_MedExpHighBloodPressure)
                                    End If
                                End If
                                If _SeizureDisorderCount > 0 Then
                                    If Not ((_RiskFactorsAssigned.Contains(_MedExpHighBloodPressure) AndAlso _RiskFactorsAssigned.Contains(_MedExpSeizureDisorder)) AndAlso _RiskFactorsAssigned.Contains(_MedExpRetainedPlacenta)) Then

                                        _RiskFactorsAssigned.Add(_MedExpSeizureDisorder)
                                    End If
                                End If
                                If _StillBirthCount > 0 Then
                                    If Not ((_RiskFactorsAssigned.Contains(_MedExpHighBloodPressure) AndAlso _RiskFactorsAssigned.Contains(_MedExpSeizureDisorder)) AndAlso _RiskFactorsAssigned.Contains(_MedExpRetainedPlacenta)) Then

                                        _RiskFactorsAssigned.Add(_MedExpRetainedPlacenta)
                                    End If
                                End If
                            End If
                        ' For these categories the rules look only at the current pregnancy's
                        ' outcomes, not at the full history used for P.
                        Case Is = WicCategory.B, Is = WicCategory.N
                            ' This is the same household smoking test as category P uses.
                            If _IsSmoker IsNot Nothing AndAlso IsSmokerInHousehold(_Individual, True) Then
                                _RiskFactorsAssigned.Add(_IsSmoker)

                            End If

                            'All Outcomes, past and present - repeats gestation check for each pregnancy outcome and assigns risk factor if any outcome meets the threshold
                            If _Pregnancy.PregnancyOutcomes.Count > 0 Then
                                ' Unlike category P, there is no delivery-date filter here. Any
                                ' outcome of the current pregnancy with a gestation and a
                                ' live-term or fetal-death result is checked.
                                Dim _PregnancyOutComes = _Pregnancy.PregnancyOutcomes.Where(Function(_Item) (_Item.WeeksGestation.HasValue AndAlso ((_Item.PregnancyBirthResultID = PregnancyBirthResultEnum.LiveTermBirth) OrElse (_Item.PregnancyBirthResultID = PregnancyBirthResultEnum.FetalDeath)))).Select(Function(_Item) _Item.WeeksGestation).ToList
                                For Each item As Integer? In _PregnancyOutComes
                                    If _PreTermNoAssistedBirth IsNot Nothing Then
                                        Dim PBirthOutcomeCHK As Func(Of Decimal, Decimal, Boolean) = GetOperator(_PreTermNoAssistedBirth.AssignmentThreshold.Operator.OperatorNameEnum)
                                        If PBirthOutcomeCHK.Invoke(item.Value, _PreTermNoAssistedBirth.AssignmentThreshold.Value) Then
                                            If Not _RiskFactorsAssigned.Contains(_PreTermNoAssistedBirth) Then
                                                _RiskFactorsAssigned.Add(_PreTermNoAssistedBirth)
                                            End If
                                        End If
                                    End If
                                Next
                                ' Uses the same gram comparison as category P, limited to the
                                ' current pregnancy's live outcomes that have a weight.
                                Dim _PregnancyOutComeWeights = _Pregnancy.PregnancyOutcomes.Where(Function(_Item) ((_Item.PregnancyBirthResult.IsResultDeath = False) AndAlso (_Item.BirthWeight IsNot Nothing))).Select(Function(_Item) _Item.BirthWeight).ToList
                                For Each item In _PregnancyOutComeWeights
                                    If _LowBirthWeightBabyNot1stOrPrevAssistedBirth IsNot Nothing Then
                                        Dim BirthWeightCHK As Func(Of Decimal, Decimal, Boolean) = GetOperator(_LowBirthWeightBabyNot1stOrPrevAssistedBirth.AssignmentThreshold.Operator.OperatorNameEnum)
                                        If BirthWeightCHK.Invoke(item.TotalWeightInGrams, _LowBirthWeightBabyNot1stOrPrevAssistedBirth.AssignmentThreshold.Value) Then
                                            If Not _RiskFactorsAssigned.Contains(_LowBirthWeightBabyNot1stOrPrevAssistedBirth) Then
                                                _RiskFactorsAssigned.Add(_LowBirthWeightBabyNot1stOrPrevAssistedBirth)
                                            End If
                                        End If
                                    End If
                                Next
                            End If


                            ' These flags record whether any outcome of the current pregnancy
                            ' meets each condition. A single match sets a flag, unlike the
                            ' two-abortion count that category P needs.
                            Dim HasHighBloodPressure As Boolean = False
                            Dim HasSeizureDisorder As Boolean = False
                            Dim HasStillBirth As Boolean = False
                            Dim HasLiveBirth As Boolean = False

                            If _Pregnancy.PregnancyOutcomes.Count > 0 Then
                                ' The flag for this factor is set by any abortion outcome whose
                                ' gestation passes its threshold.
                                If _MedExpHighBloodPressure IsNot Nothing Then
                                    Dim PBirthOutcomeCHK As Func(Of Decimal, Decimal, Boolean) = GetOperator(_MedExpHighBloodPressure.AssignmentThreshold.Operator.OperatorNameEnum)
                                    For Each Outcome In _Pregnancy.PregnancyOutcomes
                                        If (Outcome.PregnancyBirthResultID = PregnancyBirthResultEnum.Abortion) AndAlso (Outcome.WeeksGestation.HasValue AndAlso PBirthOutcomeCHK.Invoke(Outcome.WeeksGestation.Value, _MedExpHighBloodPressure.AssignmentThreshold.Value)) Then
                                            HasHighBloodPressure = True
                                        End If
                                    Next
                                End If

                                If _MedExpSeizureDisorder IsNot Nothing Then
                                    Dim SeizureDisorderCHK As Func(Of Decimal, Decimal, Boolean) = GetOperator(_MedExpSeizureDisorder.AssignmentThreshold.Operator.OperatorNameEnum)
                                    For Each Outcome In _Pregnancy.PregnancyOutcomes
                                        ' The flag for this factor is set by any miscarriage
                                        ' outcome whose gestation passes this factor's threshold.
                                        If (Outcome.PregnancyBirthResultID = PregnancyBirthResultEnum.Miscarriage) AndAlso (Outcome.WeeksGestation.HasValue AndAlso SeizureDisorderCHK.Invoke(Outcome.WeeksGestation.Value, _MedExpSeizureDisorder.AssignmentThreshold.Value)) Then
                                            HasSeizureDisorder = True
                                        End If
                                    Next
                                End If

                                'Determine if the pregnancy had a still birth outcome
                                If _MedExpRetainedPlacenta IsNot Nothing Then
                                    For Each Outcome In _Pregnancy.PregnancyOutcomes
                                        ' Any fetal-death outcome sets the flag, with no gestation
                                        ' test.
                                        If (Outcome.PregnancyBirthResultID = PregnancyBirthResultEnum.FetalDeath) Then
                                            HasStillBirth = True
                                        End If
                                    Next
                                End If
                                'Determine if the pregnancy had a live birth outcome
                                For Each Outcome In _Pregnancy.PregnancyOutcomes
                                    ' This flag is computed whether or not any factor is
                                    ' configured, and only category B reads it.
                                    If Not (Outcome.PregnancyBirthResult.IsResultDeath) Then
                                        HasLiveBirth = True
                                    End If
                                Next


                                ' As in category P, all three related factors must be configured
                                ' before any of them is added.
                                If _MedExpSeizureDisorder IsNot Nothing AndAlso _MedExpHighBloodPressure IsNot Nothing AndAlso _MedExpRetainedPlacenta IsNot Nothing Then

                                    ' Category B needs at least one live outcome, and it never
                                    ' adds the high blood pressure factor.
                                    If (_WicCategory = WicCategory.B) AndAlso HasLiveBirth Then
                                        If HasSeizureDisorder Then
                                            ' By De Morgan's law this guard matches the one in
                                            ' category P: the addition is skipped only when all
                                            ' three factors are already present.
                                            If Not (_RiskFactorsAssigned.Contains(_MedExpHighBloodPressure) AndAlso _RiskFactorsAssigned.Contains(_MedExpSeizureDisorder)) OrElse Not (_RiskFactorsAssigned.Contains(_MedExpRetainedPlacenta)) Then
                                                _RiskFactorsAssigned.Add(_MedExpSeizureDisorder)
                                            End If
                                        End If

                                        If HasStillBirth Then
                                            If Not (_RiskFactorsAssigned.Contains(_MedExpHighBloodPressure) AndAlso _RiskFactorsAssigned.Contains(_MedExpSeizureDisorder)) OrElse Not (_RiskFactorsAssigned.Contains(_MedExpRetainedPlacenta)) Then
                                                _RiskFactorsAssigned.Add(_MedExpRetainedPlacenta)
                                            End If
                                        End If
                                    End If

                                    ' Category N needs no live outcome and can add all three
                                    ' factors, each driven by its own flag.
                                    If _WicCategory = WicCategory.N Then
                                        If HasHighBloodPressure Then
                                            If Not (_RiskFactorsAssigned.Contains(_MedExpHighBloodPressure) AndAlso _RiskFactorsAssigned.Contains(_MedExpSeizureDisorder)) OrElse Not (_RiskFactorsAssigned.Contains(_MedExpRetainedPlacenta)) Then
                                                _RiskFactorsAssigned.Add(_MedExpHighBloodPressure)
                                            End If
                                        End If

                                        If HasSeizureDisorder Then
                                            If Not (_RiskFactorsAssigned.Contains(_MedExpHighBloodPressure) AndAlso _RiskFactorsAssigned.Contains(_MedExpSeizureDisorder)) OrElse Not (_RiskFactorsAssigned.Contains(_MedExpRetainedPlacenta)) Then
                                                _RiskFactorsAssigned.Add(_MedExpSeizureDisorder)
                                            End If
                                        End If

                                        If HasStillBirth Then
                                            If Not (_RiskFactorsAssigned.Contains(_MedExpHighBloodPressure) AndAlso _RiskFactorsAssigned.Contains(_MedExpSeizureDisorder)) OrElse Not (_RiskFactorsAssigned.Contains(_MedExpRetainedPlacenta)) Then
                                                _RiskFactorsAssigned.Add(_MedExpRetainedPlacenta)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                    End Select
                End If
            End If
        ElseIf (_Individual Is Nothing) Then
            ' Only a Nothing individual reaches this branch, so any other input falls through to
            ' the return below.
            Throw New ArgumentException("Individual is nothing")
        End If

        ' The list may be empty, and items added in loops without a Contains guard may appear more
        ' than once.
        Return _RiskFactorsAssigned

    End Function
End Class
