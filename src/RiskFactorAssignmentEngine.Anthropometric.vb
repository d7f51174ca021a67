Imports System.Reflection.MethodInfo
Imports System.Data.Entity
Imports System.Xml.Serialization
Imports Tormevo.Common.WebServices
Imports System.Runtime.CompilerServices
Imports Tormevo.Framework

Partial Public Class RiskFactorAssignmentEngine
    Inherits ModelBase

    ''' <summary>
    ''' Returns the risk factors whose configured thresholds the individual's data meet, in the
    ''' order the rules below test them. An empty list means no rule matched. A Nothing individual
    ''' raises ArgumentException instead of returning a list. Threshold checks hand the measured
    ''' value to the operator first and the threshold value second, so the operator's direction
    ''' reads as "measured value compared with threshold".
    ''' </summary>
    Public Function AssignAnthropometricRiskFactors(ByVal _Individual As Individual, ByVal ComputeOnlySystemAssigned As Boolean) As IList(Of RiskFactor)
        ' Every rule below appends to this single list. Several later rules test it with Contains
        ' before adding, so the order of the blocks decides which checks can see earlier
        ' assignments.
        Dim _Return As IList(Of RiskFactor) = New List(Of RiskFactor)
        If _Individual IsNot Nothing Then
            ' Inside this With block every dotted member, such as .Pregnancy, .PregnancyOutcome
            ' and .WICCategoryID, is read from the individual's application, not from the
            ' individual.
            With _Individual.Application
                ' The one contact on the application is later viewed either as a child contact or
                ' as a woman contact, depending on which branch the individual takes.
                Dim _AnthropometricContact As AnthropometricContact = .AnthropometricContact
                Dim _Pregnancy As Pregnancy = .Pregnancy
                Dim _PregnancyOutcome As PregnancyOutcome = .PregnancyOutcome
                ' _Woman and _Child start as new objects and are replaced by the individual only
                ' in the matching branch below.
                Dim _Woman As Woman = New Woman
                Dim _Child As Child = New Child
                Dim _ChildAnthropometricContact As ChildAnthropometricContact = Nothing
                Dim _Age As Age
                Dim _WomanAnthropometricContact As WomanAnthropometricContact = Nothing
                Dim _WicCategory As WicCategory = Nothing

                ' Calendar age from the date of birth to today. Its AgeInMonths, AgeInWeeks and
                ' DateOfBirth drive the infant and child age bands, while ages at measurement time
                ' come from each contact or from new Age objects built on measurement dates.
                _Age = New Age(_Individual.DateOfBirth, TormevoDate.Today.Date)

                ' The individual is classified once here. The child path and the woman path each
                ' fix _WicCategory, and that category then selects the configuration used by every
                ' threshold lookup in the method.
                If _Individual.IsChild Then
                    _Child = _Individual
                    ' Copies the application's birth outcome onto the child. The infant
                    ' weight-loss rule for 039_006_017 reads birth weight through
                    ' _Child.PregnancyOutcome rather than through _PregnancyOutcome.
                    _Child.PregnancyOutcome = _Child.Application.PregnancyOutcome

                    ' The child's own category is kept, except that an infant whose application is
                    ' in category C is moved to C by the check that follows.
                    _WicCategory = _Child.WicCategory
                    ' An infant whose application carries the child category ID is assessed under the
                    ' child (C) rules instead of the infant rules.
                    If _WicCategory = WicCategory.I AndAlso .WICCategoryID = WicCategory.C Then _WicCategory = WicCategory.C

                    ' The application's contact is treated as a child contact. When it is Nothing,
                    ' every infant and child measurement rule is skipped, although the history
                    ' queries further down still run.
                    _ChildAnthropometricContact = _AnthropometricContact
                    If _ChildAnthropometricContact IsNot Nothing Then
                        ' Sets the contact's Child before any age, percentile or weight value is
                        ' read from it in the rules below.
                        _ChildAnthropometricContact.Child = _Child
                    End If
                ElseIf _Individual.IsWoman Then
                    _Woman = _Individual
                    _WicCategory = _Woman.WicCategory
                    ' The same contact is treated as a woman contact. The P, B and N rules all
                    ' require it to be present.
                    _WomanAnthropometricContact = _AnthropometricContact
                End If

                ' The index is the category value minus one, so the category numbered 1 is element
                ' 0. _WIC then supplies every WICCategoryRiskCodes lookup in this method, so a
                ' child and a woman never share thresholds unless their categories do.
                Dim _WIC = Configuration.Current.WICCategories(_WicCategory - 1)

                ' These are the thresholds for pregnancy total weight gain, one for each weight
                ' group from 1 to 4. The category P per-week rules reuse them later with a
                ' different gain value.
                Dim _WIC_039_005_002, _WIC_039_005_003, _WIC_039_005_001, _WIC_039_005_004 As RiskFactor
                _WIC_039_005_002 = Nothing
                _WIC_039_005_003 = Nothing
                _WIC_039_005_001 = Nothing
                _WIC_039_005_004 = Nothing

                ' Each lambda fills one local variable, and none reads another's, so the lambdas
                ' share no written state. The variables are read only after this call returns. A
                ' lookup keeps the category risk codes with the given code and uses only the first
                ' of them. It tests that code's own EffectiveDate and ExpirationDate against
                ' today. When the code is in effect, it takes the code's threshold with the
                ' earliest EffectiveDate; otherwise the result is Nothing. Nothing also comes back
                ' when no risk code matches.
                StartAsynchronousTasksAndWait(
                   Sub()

                       ' A null ExpirationDate means the code does not expire. An ExpirationDate
                       ' equal to today still counts as in effect, and so does an EffectiveDate
                       ' equal to today.
                       _WIC_039_005_003 = _WIC.WICCategoryRiskCodes.Where(Function(_R) _R.RiskCode.Code = WIC_039_005_003).Select(Function(_R) _R.RiskCodeThresholds.OrderBy(Function(_RT) _RT.EffectiveDate).Where(Function(_RT) (_R.EffectiveDate <= Today.Date) AndAlso (_R.ExpirationDate Is Nothing OrElse _R.ExpirationDate >= Today.Date)).FirstOrDefault).FirstOrDefault
                   End Sub _
                    , Sub()
                          _WIC_039_005_001 = _WIC.WICCategoryRiskCodes.Where(Function(_R) _R.RiskCode.Code = WIC_039_005_001).Select(Function(_R) _R.RiskCodeThresholds.OrderBy(Function(_RT) _RT.EffectiveDate).Where(Function(_RT) (_R.EffectiveDate <= Today.Date) AndAlso (_R.ExpirationDate Is Nothing OrElse _R.ExpirationDate >= Today.Date)).FirstOrDefault).FirstOrDefault
                      End Sub _
                    , Sub()
                          _WIC_039_005_002 = _WIC.WICCategoryRiskCodes.Where(Function(_R) _R.RiskCode.Code = WIC_039_005_002).Select(Function(_R) _R.RiskCodeThresholds.OrderBy(Function(_RT) _RT.EffectiveDate).Where(Function(_RT) (_R.EffectiveDate <= Today.Date) AndAlso (_R.ExpirationDate Is Nothing OrElse _R.ExpirationDate >= Today.Date)).FirstOrDefault).FirstOrDefault
                      End Sub _
                    , Sub()
                          _WIC_039_005_004 = _WIC.WICCategoryRiskCodes.Where(Function(_R) _R.RiskCode.Code = WIC_039_005_004).Select(Function(_R) _R.RiskCodeThresholds.OrderBy(Function(_RT) _RT.EffectiveDate).Where(Function(_RT) (_R.EffectiveDate <= Today.Date) AndAlso (_R.ExpirationDate Is Nothing OrElse _R.ExpirationDate >= Today.Date)).FirstOrDefault).FirstOrDefault
                      End Sub
                )

                If _Woman IsNot Nothing Then
                    ' The total-gain check runs only when all of these hold: the category is not
                    ' P, CheckDummyPregnancy passes, the pregnancy has a pre-pregnancy BMI above
                    ' zero, there is a single fetus, and the total gain is not negative. Category
                    ' P is assessed by the per-week rules further down instead, so a woman is
                    ' never checked by both paths for the same threshold.
                    If _WicCategory <> WicCategory.P AndAlso CheckDummyPregnancy(_Individual) AndAlso _Pregnancy IsNot Nothing AndAlso _Pregnancy.PrePregnancyBMI IsNot Nothing AndAlso _Pregnancy.PrePregnancyBMI > 0 AndAlso _Pregnancy.InfantFetusCount = 1 AndAlso _Pregnancy.IsTotalWeightGainNegative = False Then
                        ' GetWeightGroup picks which of the four thresholds applies. Any group
                        ' outside 1 to 4 assigns nothing here, and so does a group whose threshold
                        ' was not found.
                        Select Case _Pregnancy.GetWeightGroup()
                            Case 1
                                If _WIC_039_005_001 IsNot Nothing Then
                                    ' GetOperator turns the configured operator name into a
                                    ' comparison. The measured value is passed first and the
                                    ' threshold value second.
                                    Dim _Operator As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_005_001.AssignmentThreshold.Operator.OperatorNameEnum)
                                    ' Ounces are divided by 16, so the threshold is compared in
                                    ' pounds. For example, a total gain of 400 oz becomes 25, and
                                    ' that value is tested against the group 1 threshold.
                                    If (_Operator(_Pregnancy.TotalWeightGain.TotalWeightInOunces / 16, _WIC_039_005_001.AssignmentThreshold.Value)) Then
                                        _Return.Add(_WIC_039_005_001)
                                    End If
                                End If
                            ' Groups 2, 3 and 4 repeat the group 1 test in pounds, each against
                            ' the threshold of the same number. Only one group can match, so at
                            ' most one of the four factors is added by this block.
                            Case 2
                                If _WIC_039_005_002 IsNot Nothing Then
                                    Dim _Operator As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_005_002.AssignmentThreshold.Operator.OperatorNameEnum)
                                    If (_Operator(_Pregnancy.TotalWeightGain.TotalWeightInOunces / 16, _WIC_039_005_002.AssignmentThreshold.Value)) Then
                                        _Return.Add(_WIC_039_005_002)
                                    End If
                                End If
                            Case 3
                                If _WIC_039_005_003 IsNot Nothing Then
                                    Dim _Operator As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_005_003.AssignmentThreshold.Operator.OperatorNameEnum)
                                    If (_Operator(_Pregnancy.TotalWeightGain.TotalWeightInOunces / 16, _WIC_039_005_003.AssignmentThreshold.Value)) Then
                                        _Return.Add(_WIC_039_005_003)
                                    End If
                                End If
                            Case 4
                                If _WIC_039_005_004 IsNot Nothing Then
                                    Dim _Operator As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_005_004.AssignmentThreshold.Operator.OperatorNameEnum)
                                    If (_Operator(_Pregnancy.TotalWeightGain.TotalWeightInOunces / 16, _WIC_039_005_004.AssignmentThreshold.Value)) Then
                                        _Return.Add(_WIC_039_005_004)
                                    End If
                                End If
                        End Select

                    End If
                End If

                ' These are the birth-outcome rules. They need the application's pregnancy outcome
                ' and use the thresholds of the same category as the rest of the method.
                If _Child IsNot Nothing AndAlso _PregnancyOutcome IsNot Nothing Then
                    'Assign Risk Factor 039-005-000 if Birth Weight less than threshold
                    Dim _WIC_39_5_0_Risk_Factor As RiskFactor = Nothing
                    Dim _WIC_039_005_009, _WIC_039_005_010 As RiskFactor
                    ' Unlike the other lookups, 039_005_000 keeps the whole ordered threshold list
                    ' of its code. This lets one threshold be chosen later by unit of measure.
                    Dim _WIC_039_005_000 As List(Of RiskFactor)
                    _WIC_039_005_000 = Nothing
                    _WIC_039_005_009 = Nothing
                    _WIC_039_005_010 = Nothing

                    ' Uses the same lookup rule as the earlier group: only the first matching code
                    ' counts, and that code must be in effect today.
                    StartAsynchronousTasksAndWait(
                        Sub()
                            _WIC_039_005_010 = _WIC.WICCategoryRiskCodes.Where(Function(_R) _R.RiskCode.Code = WIC_039_005_010).Select(Function(_R) _R.RiskCodeThresholds.OrderBy(Function(_RT) _RT.EffectiveDate).Where(Function(_RT) (_R.EffectiveDate <= Today.Date) AndAlso (_R.ExpirationDate Is Nothing OrElse _R.ExpirationDate >= Today.Date)).FirstOrDefault).FirstOrDefault
                        End Sub _
                    , Sub()
                          ' ToList keeps every threshold of the code when the code is in effect. A
                          ' code that is out of date gives an empty list, which the Count test
                          ' below treats the same as Nothing.
                          _WIC_039_005_000 = _WIC.WICCategoryRiskCodes.Where(Function(_R) _R.RiskCode.Code = WIC_039_005_000).Select(Function(_R) _R.RiskCodeThresholds.OrderBy(Function(_RT) _RT.EffectiveDate).Where(Function(_RT) (_R.EffectiveDate <= Today.Date) AndAlso (_R.ExpirationDate Is Nothing OrElse _R.ExpirationDate >= Today.Date)).ToList).FirstOrDefault
                      End Sub _
                    , Sub()
                          _WIC_039_005_009 = _WIC.WICCategoryRiskCodes.Where(Function(_R) _R.RiskCode.Code = WIC_039_005_009).Select(Function(_R) _R.RiskCodeThresholds.OrderBy(Function(_RT) _RT.EffectiveDate).Where(Function(_RT) (_R.EffectiveDate <= Today.Date) AndAlso (_R.ExpirationDate Is Nothing OrElse _R.ExpirationDate >= Today.Date)).FirstOrDefault).FirstOrDefault
                      End Sub _
                    )

                    If (_WIC_039_005_010 IsNot Nothing) Then
                        'Lookup the Birth Weight In grams
                        Dim _Operator_249_007_002 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_005_010.AssignmentThreshold.Operator.OperatorNameEnum)
                        ' Birth weight is compared in grams exactly as the threshold value stands,
                        ' so the 039_005_010 threshold must be held in grams. A missing birth
                        ' weight skips this rule without error.
                        If _PregnancyOutcome.BirthWeight IsNot Nothing AndAlso _Operator_249_007_002(_PregnancyOutcome.BirthWeight.TotalWeightInGrams, _WIC_039_005_010.AssignmentThreshold.Value) Then
                            _Return.Add(_WIC_039_005_010)
                        End If
                    End If

                    If _WIC_039_005_009 IsNot Nothing AndAlso ((_PregnancyOutcome.WeeksGestation IsNot Nothing)) Then
                        'Compare the weeks of gestation with the threshold
                        Dim _Operator_249_007_009 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_005_009.AssignmentThreshold.Operator.OperatorNameEnum)
                        ' The nullable WeeksGestation is unwrapped with .Value only after the
                        ' Nothing test above. For example, a threshold of 37 with a less-than
                        ' operator would add the factor for 36 weeks.
                        If _Operator_249_007_009(_PregnancyOutcome.WeeksGestation.Value, _WIC_039_005_009.AssignmentThreshold.Value) Then
                            _Return.Add(_WIC_039_005_009)
                        End If
                    End If

                    ' This rule needs at least one configured threshold and a recorded birth
                    ' weight. The outcome's measurement system then decides which of the
                    ' configured thresholds applies.
                    If _WIC_039_005_000 IsNot Nothing AndAlso _WIC_039_005_000.Count > 0 AndAlso _PregnancyOutcome.BirthWeight IsNot Nothing Then

                        If _PregnancyOutcome.IsMeasurementStandard Then
                            ' SingleOrDefault throws if more than one configured threshold matches
                            ' the unit filter. The configuration must hold at most one threshold
                            ' for ounces or pounds together, and at most one for grams. If none
                            ' match, the birth-weight check is skipped.
                            _WIC_39_5_0_Risk_Factor = _WIC_039_005_000.Where(Function(_R) _R.AssignmentThreshold IsNot Nothing AndAlso (_R.AssignmentThreshold.UnitOfMeasureID = UnitOfMeasureTypeEnum.Ounces Or _R.AssignmentThreshold.UnitOfMeasureID = UnitOfMeasureTypeEnum.Pounds)).SingleOrDefault
                        Else
                            ' Metric outcomes use the single gram threshold. More than one gram
                            ' threshold makes SingleOrDefault throw, and none skips the check.
                            _WIC_39_5_0_Risk_Factor = _WIC_039_005_000.Where(Function(_R) _R.AssignmentThreshold IsNot Nothing AndAlso _R.AssignmentThreshold.UnitOfMeasureID = UnitOfMeasureTypeEnum.Grams).SingleOrDefault
                        End If

                        If _WIC_39_5_0_Risk_Factor IsNot Nothing Then
                            'Lookup Birth Weight In grams
                            Dim _Operator_245_007_003 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_39_5_0_Risk_Factor.AssignmentThreshold.Operator.OperatorNameEnum)
                            ' Metric outcomes compare grams with the threshold, and only if this
                            ' factor is not already in the result. Standard outcomes compare
                            ' ounces: an ounce threshold is used as it is, and a pound threshold
                            ' is multiplied by 16 first. Example: a pound value of 5.5 becomes 88
                            ' oz.
                            If ((Not _Return.Contains(_WIC_39_5_0_Risk_Factor)) AndAlso _PregnancyOutcome.IsMeasurementStandard = False AndAlso _Operator_245_007_003(_PregnancyOutcome.BirthWeight.TotalWeightInGrams, _WIC_39_5_0_Risk_Factor.AssignmentThreshold.Value)) _
                                OrElse (_PregnancyOutcome.IsMeasurementStandard = True AndAlso _WIC_39_5_0_Risk_Factor.AssignmentThreshold.UnitOfMeasureID = UnitOfMeasureTypeEnum.Ounces AndAlso _Operator_245_007_003(_PregnancyOutcome.BirthWeight.TotalWeightInOunces, _WIC_39_5_0_Risk_Factor.AssignmentThreshold.Value)) _
                                OrElse (_PregnancyOutcome.IsMeasurementStandard = True AndAlso _WIC_39_5_0_Risk_Factor.AssignmentThreshold.UnitOfMeasureID = UnitOfMeasureTypeEnum.Pounds AndAlso _Operator_245_007_003(_PregnancyOutcome.BirthWeight.TotalWeightInOunces, (_WIC_39_5_0_Risk_Factor.AssignmentThreshold.Value * 16))) Then
                                ' No other rule in this method adds the 039_005_000 threshold, so
                                ' this is the only point where it enters the result.
                                _Return.Add(_WIC_39_5_0_Risk_Factor)
                            End If
                        End If
                    End If
                End If

                ' The measurement rules run only when a contact exists and the day count from its
                ' measurement date to today is below m_AnthropometricCutOffDays. For example, with
                ' a cut-off of 30, a contact measured 29 days ago is assessed and one measured 30
                ' days ago is not.
                If _AnthropometricContact IsNot Nothing AndAlso DateDiffInDays(_AnthropometricContact.MeasurementDate, TormevoDate.Today.Date) < m_AnthropometricCutOffDays Then
                    ' These thresholds feed the measurement rules. The numbers 015, 016, 019 to
                    ' 021 and 023 are not fetched, and each category branch reads only the ones it
                    ' needs.
                    Dim _WIC_039_006_000, _WIC_039_006_001, _WIC_039_006_002, _WIC_039_006_003 As RiskFactor
                    Dim _WIC_039_006_004, _WIC_039_006_005, _WIC_039_006_006 As RiskFactor
                    Dim _WIC_039_006_007, _WIC_039_006_008 As RiskFactor
                    Dim _WIC_039_006_009, _WIC_039_006_010, _WIC_039_006_011 As RiskFactor
                    Dim _WIC_039_006_012, _WIC_039_006_013, _WIC_039_006_014 As RiskFactor
                    Dim _WIC_039_006_017, _WIC_039_006_018 As RiskFactor
                    Dim _WIC_039_006_022 As RiskFactor
                    Dim _WIC_039_006_024, _WIC_039_006_025 As RiskFactor
                    Dim _WIC_039_006_026, _WIC_039_006_027 As RiskFactor
                    _WIC_039_006_000 = Nothing
                    _WIC_039_006_001 = Nothing
                    _WIC_039_006_002 = Nothing
                    _WIC_039_006_003 = Nothing
                    _WIC_039_006_004 = Nothing
                    _WIC_039_006_005 = Nothing
                    _WIC_039_006_006 = Nothing
                    _WIC_039_006_007 = Nothing
                    _WIC_039_006_008 = Nothing
                    _WIC_039_006_009 = Nothing
                    _WIC_039_006_010 = Nothing
                    _WIC_039_006_011 = Nothing
                    _WIC_039_006_012 = Nothing
                    _WIC_039_006_013 = Nothing
                    _WIC_039_006_014 = Nothing
                    _WIC_039_006_017 = Nothing
                    _WIC_039_006_018 = Nothing
                    _WIC_039_006_022 = Nothing
                    _WIC_039_006_024 = Nothing
                    _WIC_039_006_025 = Nothing
                    _WIC_039_006_026 = Nothing
                    _WIC_039_006_027 = Nothing

                    ' Fills all the 039_006 thresholds in one call, using the same in-effect rule
                    ' as the earlier lookups. Any threshold that comes back Nothing switches off
                    ' its rule, because every use is guarded by IsNot Nothing.
                    StartAsynchronousTasksAndWait(
                    Sub()
                        _WIC_039_006_000 = _WIC.WICCategoryRiskCodes.Where(Function(_R) _R.RiskCode.Code = WIC_039_006_000).Select(Function(_R) _R.RiskCodeThresholds.OrderBy(Function(_RT) _RT.EffectiveDate).Where(Function(_RT) (_R.EffectiveDate <= Today.Date) AndAlso (_R.ExpirationDate Is Nothing OrElse _R.ExpirationDate >= Today.Date)).FirstOrDefault).FirstOrDefault
                    End Sub,
                    Sub()
                        _WIC_039_006_001 = _WIC.WICCategoryRiskCodes.Where(Function(_R) _R.RiskCode.Code = WIC_039_006_001).Select(Function(_R) _R.RiskCodeThresholds.OrderBy(Function(_RT) _RT.EffectiveDate).Where(Function(_RT) (_R.EffectiveDate <= Today.Date) AndAlso (_R.ExpirationDate Is Nothing OrElse _R.ExpirationDate >= Today.Date)).FirstOrDefault).FirstOrDefault
                    End Sub,
                    Sub()
                        _WIC_039_006_002 = _WIC.WICCategoryRiskCodes.Where(Function(_R) _R.RiskCode.Code = WIC_039_006_002).Select(Function(_R) _R.RiskCodeThresholds.OrderBy(Function(_RT) _RT.EffectiveDate).Where(Function(_RT) (_R.EffectiveDate <= Today.Date) AndAlso (_R.ExpirationDate Is Nothing OrElse _R.ExpirationDate >= Today.Date)).FirstOrDefault).FirstOrDefault
                    End Sub,
                    Sub()
                        _WIC_039_006_003 = _WIC.WICCategoryRiskCodes.Where(Function(_R) _R.RiskCode.Code = WIC_039_006_003).Select(Function(_R) _R.RiskCodeThresholds.OrderBy(Function(_RT) _RT.EffectiveDate).Where(Function(_RT) (_R.EffectiveDate <= Today.Date) AndAlso (_R.ExpirationDate Is Nothing OrElse _R.ExpirationDate >= Today.Date)).FirstOrDefault).FirstOrDefault
                    End Sub,
                    Sub()
                        _WIC_039_006_004 = _WIC.WICCategoryRiskCodes.Where(Function(_R) _R.RiskCode.Code = WIC_039_006_004).Select(Function(_R) _R.RiskCodeThresholds.OrderBy(Function(_RT) _RT.EffectiveDate).Where(Function(_RT) (_R.EffectiveDate <= Today.Date) AndAlso (_R.ExpirationDate Is Nothing OrElse _R.ExpirationDate >= Today.Date)).FirstOrDefault).FirstOrDefault
                    End Sub,
                    Sub()
                        _WIC_039_006_005 = _WIC.WICCategoryRiskCodes.Where(Function(_R) _R.RiskCode.Code = WIC_039_006_005).Select(Function(_R) _R.RiskCodeThresholds.OrderBy(Function(_RT) _RT.EffectiveDate).Where(Function(_RT) (_R.EffectiveDate <= Today.Date) AndAlso (_R.ExpirationDate Is Nothing OrElse _R.ExpirationDate >= Today.Date)).FirstOrDefault).FirstOrDefault
                    End Sub,
                    Sub()
                        _WIC_039_006_006 = _WIC.WICCategoryRiskCodes.Where(Function(_R) _R.RiskCode.Code = WIC_039_006_006).Select(Function(_R) _R.RiskCodeThresholds.OrderBy(Function(_RT) _RT.EffectiveDate).Where(Function(_RT) (_R.EffectiveDate <= Today.Date) AndAlso (_R.ExpirationDate Is Nothing OrElse _R.ExpirationDate >= Today.Date)).FirstOrDefault).FirstOrDefault
                    End Sub,
                    Sub()
                        _WIC_039_006_007 = _WIC.WICCategoryRiskCodes.Where(Function(_R) _R.RiskCode.Code = WIC_039_006_007).Select(Function(_R) _R.RiskCodeThresholds.OrderBy(Function(_RT) _RT.EffectiveDate).Where(Function(_RT) (_R.EffectiveDate <= Today.Date) AndAlso (_R.ExpirationDate Is Nothing OrElse _R.ExpirationDate >= Today.Date)).FirstOrDefault).FirstOrDefault
                    End Sub,
                    Sub()
                        _WIC_039_006_008 = _WIC.WICCategoryRiskCodes.Where(Function(_R) _R.RiskCode.Code = WIC_039_006_008).Select(Function(_R) _R.RiskCodeThresholds.OrderBy(Function(_RT) _RT.EffectiveDate).Where(Function(_RT) (_R.EffectiveDate <= Today.Date) AndAlso (_R.ExpirationDate Is Nothing OrElse _R.ExpirationDate >= Today.Date)).FirstOrDefault).FirstOrDefault
                    End Sub,
                    Sub()
                        _WIC_039_006_009 = _WIC.WICCategoryRiskCodes.Where(Function(_R) _R.RiskCode.Code = WIC_039_006_009).Select(Function(_R) _R.RiskCodeThresholds.OrderBy(Function(_RT) _RT.EffectiveDate).Where(Function(_RT) (_R.EffectiveDate <= Today.Date) AndAlso (_R.ExpirationDate Is Nothing OrElse _R.ExpirationDate >= Today.Date)).FirstOrDefault).FirstOrDefault
                    End Sub,
                    Sub()
                        _WIC_039_006_010 = _WIC.WICCategoryRiskCodes.Where(Function(_R) _R.RiskCode.Code = WIC_039_006_010).Select(Function(_R) _R.RiskCodeThresholds.OrderBy(Function(_RT) _RT.EffectiveDate).Where(Function(_RT) (_R.EffectiveDate <= Today.Date) AndAlso (_R.ExpirationDate Is Nothing OrElse _R.ExpirationDate >= Today.Date)).FirstOrDefault).FirstOrDefault
                    End Sub,
                    Sub()
                        _WIC_039_006_011 = _WIC.WICCategoryRiskCodes.Where(Function(_R) _R.RiskCode.Code = WIC_039_006_011).Select(Function(_R) _R.RiskCodeThresholds.OrderBy(Function(_RT) _RT.EffectiveDate).Where(Function(_RT) (_R.EffectiveDate <= Today.Date) AndAlso (_R.ExpirationDate Is Nothing OrElse _R.ExpirationDate >= Today.Date)).FirstOrDefault).FirstOrDefault
                    End Sub,
                    Sub()
                        _WIC_039_006_012 = _WIC.WICCategoryRiskCodes.Where(Function(_R) _R.RiskCode.Code = WIC_039_006_012).Select(Function(_R) _R.RiskCodeThresholds.OrderBy(Function(_RT) _RT.EffectiveDate).Where(Function(_RT) (_R.EffectiveDate <= Today.Date) AndAlso (_R.ExpirationDate Is Nothing OrElse _R.ExpirationDate >= Today.Date)).FirstOrDefault).FirstOrDefault
                    End Sub,
                    Sub()
                        _WIC_039_006_013 = _WIC.WICCategoryRiskCodes.Where(Function(_R) _R.RiskCode.Code = WIC_039_006_013).Select(Function(_R) _R.RiskCodeThresholds.OrderBy(Function(_RT) _RT.EffectiveDate).Where(Function(_RT) (_R.EffectiveDate <= Today.Date) AndAlso (_R.ExpirationDate Is Nothing OrElse _R.ExpirationDate >= Today.Date)).FirstOrDefault).FirstOrDefault
                    End Sub,
                    Sub()
                        _WIC_039_006_014 = _WIC.WICCategoryRiskCodes.Where(Function(_R) _R.RiskCode.Code = WIC_039_006_014).Select(Function(_R) _R.RiskCodeThresholds.OrderBy(Function(_RT) _RT.EffectiveDate).Where(Function(_RT) (_R.EffectiveDate <= Today.Date) AndAlso (_R.ExpirationDate Is Nothing OrElse _R.ExpirationDate >= Today.Date)).FirstOrDefault).FirstOrDefault
                    End Sub,
                    Sub()
                        _WIC_039_006_017 = _WIC.WICCategoryRiskCodes.Where(Function(_R) _R.RiskCode.Code = WIC_039_006_017).Select(Function(_R) _R.RiskCodeThresholds.OrderBy(Function(_RT) _RT.EffectiveDate).Where(Function(_RT) (_R.EffectiveDate <= Today.Date) AndAlso (_R.ExpirationDate Is Nothing OrElse _R.ExpirationDate >= Today.Date)).FirstOrDefault).FirstOrDefault
                    End Sub,
                    Sub()
                        _WIC_039_006_018 = _WIC.WICCategoryRiskCodes.Where(Function(_R) _R.RiskCode.Code = WIC_039_006_018).Select(Function(_R) _R.RiskCodeThresholds.OrderBy(Function(_RT) _RT.EffectiveDate).Where(Function(_RT) (_R.EffectiveDate <= Today.Date) AndAlso (_R.ExpirationDate Is Nothing OrElse _R.ExpirationDate >= Today.Date)).FirstOrDefault).FirstOrDefault
                    End Sub,
                    Sub()
                        _WIC_039_006_022 = _WIC.WICCategoryRiskCodes.Where(Function(_R) _R.RiskCode.Code = WIC_039_006_022).Select(Function(_R) _R.RiskCodeThresholds.OrderBy(Function(_RT) _RT.EffectiveDate).Where(Function(_RT) (_R.EffectiveDate <= Today.Date) AndAlso (_R.ExpirationDate Is Nothing OrElse _R.ExpirationDate >= Today.Date)).FirstOrDefault).FirstOrDefault
                    End Sub,
                    Sub()
                        _WIC_039_006_024 = _WIC.WICCategoryRiskCodes.Where(Function(_R) _R.RiskCode.Code = WIC_039_006_024).Select(Function(_R) _R.RiskCodeThresholds.OrderBy(Function(_RT) _RT.EffectiveDate).Where(Function(_RT) (_R.EffectiveDate <= Today.Date) AndAlso (_R.ExpirationDate Is Nothing OrElse _R.ExpirationDate >= Today.Date)).FirstOrDefault).FirstOrDefault
                    End Sub,
                    Sub()
                        _WIC_039_006_025 = _WIC.WICCategoryRiskCodes.Where(Function(_R) _R.RiskCode.Code = WIC_039_006_025).Select(Function(_R) _R.RiskCodeThresholds.OrderBy(Function(_RT) _RT.EffectiveDate).Where(Function(_RT) (_R.EffectiveDate <= Today.Date) AndAlso (_R.ExpirationDate Is Nothing OrElse _R.ExpirationDate >= Today.Date)).FirstOrDefault).FirstOrDefault
                    End Sub, _
                    Sub()
                        _WIC_039_006_026 = _WIC.WICCategoryRiskCodes.Where(Function(_R) _R.RiskCode.Code = WIC_039_006_026).Select(Function(_R) _R.RiskCodeThresholds.OrderBy(Function(_RT) _RT.EffectiveDate).Where(Function(_RT) (_R.EffectiveDate <= Today.Date) AndAlso (_R.ExpirationDate Is Nothing OrElse _R.ExpirationDate >= Today.Date)).FirstOrDefault).FirstOrDefault
                    End Sub,
                    Sub()
                        _WIC_039_006_027 = _WIC.WICCategoryRiskCodes.Where(Function(_R) _R.RiskCode.Code = WIC_039_006_027).Select(Function(_R) _R.RiskCodeThresholds.OrderBy(Function(_RT) _RT.EffectiveDate).Where(Function(_RT) (_R.EffectiveDate <= Today.Date) AndAlso (_R.ExpirationDate Is Nothing OrElse _R.ExpirationDate >= Today.Date)).FirstOrDefault).FirstOrDefault
                    End Sub
                )

                    ' Women are assessed by category. Only P, B and N have rules, so a woman in
                    ' any other category receives no measurement factor.
                    If _Individual.IsWoman Then
                        Select Case _WicCategory
                            Case WicCategory.P
                                ' Category P needs both the pregnancy and the woman contact.
                                ' Without either one, no pregnancy-weight factor is assigned.
                                If _Pregnancy IsNot Nothing AndAlso _WomanAnthropometricContact IsNot Nothing Then
                                    ' Pre-pregnancy BMI must be present and above zero, so zero is
                                    ' treated like no value. The BMI is passed first to the
                                    ' operator and the threshold second.
                                    If _WIC_039_006_000 IsNot Nothing AndAlso _Pregnancy.PrePregnancyBMI IsNot Nothing AndAlso _Pregnancy.PrePregnancyBMI > 0 Then
                                        'Lookup value for _WIC_039_006_000
                                        Dim _Operator_249_060_000 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_000.AssignmentThreshold.Operator.OperatorNameEnum)
                                        If _Operator_249_060_000(_Pregnancy.PrePregnancyBMI, _WIC_039_006_000.AssignmentThreshold.Value) Then
                                            _Return.Add(_WIC_039_006_000)
                                        End If
                                    End If
                                    ' 039_006_002 is tested independently of 039_006_000 on the
                                    ' same pre-pregnancy BMI. Both can be assigned if both
                                    ' thresholds are met.
                                    If _WIC_039_006_002 IsNot Nothing AndAlso _Pregnancy.PrePregnancyBMI IsNot Nothing AndAlso _Pregnancy.PrePregnancyBMI > 0 Then
                                        'Lookup value for _WIC_039_006_002
                                        Dim _Operator_249_060_002 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_002.AssignmentThreshold.Operator.OperatorNameEnum)
                                        If _Operator_249_060_002(_Pregnancy.PrePregnancyBMI, _WIC_039_006_002.AssignmentThreshold.Value) Then
                                            _Return.Add(_WIC_039_006_002)
                                        End If
                                    End If
                                    'Check the values for _WIC_039_006_003 and _WIC_039_006_004
                                    If _WIC_039_006_003 IsNot Nothing AndAlso _WIC_039_006_004 IsNot Nothing AndAlso _Pregnancy.PrePregnancyBMI IsNot Nothing AndAlso _Pregnancy.PrePregnancyBMI > 0 Then
                                        ' Both thresholds must exist, although at most one is
                                        ' assigned. 039_006_003 needs its weight-loss test to pass
                                        ' and GestationPeriod below 2. Otherwise 039_006_004 needs
                                        ' its own test to pass and GestationPeriod above 1. For
                                        ' example, with GestationPeriod 1 and a failing 003 test,
                                        ' control falls through, but 004 still fails because 1 is
                                        ' not above 1.
                                        Dim _Operator_249_060_003 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_003.AssignmentThreshold.Operator.OperatorNameEnum)
                                        Dim _Operator_249_060_004 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_004.AssignmentThreshold.Operator.OperatorNameEnum)
                                        ' TotalWeightLoss is compared with each threshold as it
                                        ' stands, so both thresholds must be in the same unit as
                                        ' that value.
                                        If _Operator_249_060_003(_WomanAnthropometricContact.TotalWeightLoss, _WIC_039_006_003.AssignmentThreshold.Value) = True AndAlso _WomanAnthropometricContact.GestationPeriod < 2 Then
                                            _Return.Add(_WIC_039_006_003)
                                        ElseIf _Operator_249_060_004(_WomanAnthropometricContact.TotalWeightLoss, _WIC_039_006_004.AssignmentThreshold.Value) = True AndAlso _WomanAnthropometricContact.GestationPeriod > 1 Then
                                            _Return.Add(_WIC_039_006_004)
                                        End If
                                    End If

                                    'Assign _WIC_039_006_005
                                    If (_WIC_039_006_005 IsNot Nothing) AndAlso _WomanAnthropometricContact.IsExpectedWeightGainAboveTopSlope Then
                                        ' 039_006_005 has no threshold comparison.
                                        ' IsExpectedWeightGainAboveTopSlope alone decides, as long
                                        ' as the threshold record exists.
                                        _Return.Add(_WIC_039_006_005)
                                    End If

                                    ' The weight group here comes from the woman contact, not from
                                    ' Pregnancy.GetWeightGroup used earlier. Each group pairs two
                                    ' 039_006 codes with the 039_005 total-gain code of the same
                                    ' number: group 1 uses 007, 008 and 005_001, up to group 4
                                    ' with 013, 014 and 005_004. Groups outside 1 to 4 add
                                    ' nothing.
                                    Select Case _WomanAnthropometricContact.WeightGroup
                                        Case 1
                                            ' The per-week pair needs both thresholds, a
                                            ' pre-pregnancy BMI above zero, and
                                            ' HasMultipleWeightEntriesAfter13Wks. The pregnancy
                                            ' reached through the contact must then carry a single
                                            ' fetus.
                                            If _WIC_039_006_007 IsNot Nothing AndAlso _WIC_039_006_008 IsNot Nothing AndAlso _Pregnancy.PrePregnancyBMI IsNot Nothing AndAlso _Pregnancy.PrePregnancyBMI > 0 AndAlso HasMultipleWeightEntriesAfter13Wks(_WomanAnthropometricContact) Then
                                                Dim _Operator_249_060_007 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_007.AssignmentThreshold.Operator.OperatorNameEnum)
                                                Dim _Operator_249_060_008 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_008.AssignmentThreshold.Operator.OperatorNameEnum)
                                                If (_WomanAnthropometricContact.Pregnancy IsNot Nothing AndAlso _WomanAnthropometricContact.Pregnancy.InfantFetusCount = 1) Then
                                                    Dim _PerWeekWeightGain1 = _WomanAnthropometricContact.PerWeekWeightGain1
                                                    ' Per-week gain is compared in ounces here, so a
                                                    ' gain of 10 oz per week is passed as 10.
                                                    ' 039_006_007 also needs GestationPeriod above 1.
                                                    ' When either part fails,
                                                    ' ExpectedWeightGainBelowLowSlope decides
                                                    ' 039_006_008, so at most one of the pair is added.
                                                    If _PerWeekWeightGain1 IsNot Nothing AndAlso _Operator_249_060_007(_PerWeekWeightGain1.TotalWeightInOunces, _WIC_039_006_007.AssignmentThreshold.Value) AndAlso _WomanAnthropometricContact.GestationPeriod > 1 Then
                                                        _Return.Add(_WIC_039_006_007)
                                                    ElseIf (ExpectedWeightGainBelowLowSlope(_Individual)) Then
                                                        _Return.Add(_WIC_039_006_008)
                                                    End If
                                                End If
                                            End If
                                            ' The earlier total-gain block excludes category P, so
                                            ' this is the only place a P participant can receive
                                            ' 039_005_001. The value tested is
                                            ' PerWeekWeightGain133 in pounds, not the total gain;
                                            ' for example, 24 oz is passed as 1.5.
                                            If _WIC_039_005_001 IsNot Nothing Then
                                                Dim _Operator_249_006_026 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_005_001.AssignmentThreshold.Operator.OperatorNameEnum)
                                                Dim _PerWeekWeightGain2 = _WomanAnthropometricContact.PerWeekWeightGain133
                                                If _PerWeekWeightGain2 IsNot Nothing AndAlso _Operator_249_006_026(_PerWeekWeightGain2.TotalWeightInOunces / 16, _WIC_039_005_001.AssignmentThreshold.Value) Then
                                                    _Return.Add(_WIC_039_005_001)
                                                End If
                                            End If
                                        ' Group 2 repeats the group 1 pattern with 039_006_009 and
                                        ' 010 in ounces, and then 039_005_002 in pounds.
                                        Case 2
                                            If _WIC_039_006_009 IsNot Nothing AndAlso _WIC_039_006_010 IsNot Nothing AndAlso _Pregnancy.PrePregnancyBMI IsNot Nothing AndAlso _Pregnancy.PrePregnancyBMI > 0 AndAlso HasMultipleWeightEntriesAfter13Wks(_WomanAnthropometricContact) Then
                                                Dim _Operator_249_060_009 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_009.AssignmentThreshold.Operator.OperatorNameEnum)
                                                Dim _Operator_249_060_010 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_010.AssignmentThreshold.Operator.OperatorNameEnum)
                                                If (_WomanAnthropometricContact.Pregnancy IsNot Nothing AndAlso _WomanAnthropometricContact.Pregnancy.InfantFetusCount = 1) Then
                                                    Dim _PerWeekWeightGain1 = _WomanAnthropometricContact.PerWeekWeightGain1
                                                    If _PerWeekWeightGain1 IsNot Nothing AndAlso _Operator_249_060_009(_PerWeekWeightGain1.TotalWeightInOunces, _WIC_039_006_009.AssignmentThreshold.Value) AndAlso _WomanAnthropometricContact.GestationPeriod > 1 Then
                                                        _Return.Add(_WIC_039_006_009)
                                                    ElseIf (ExpectedWeightGainBelowLowSlope(_Individual)) Then
                                                        _Return.Add(_WIC_039_006_010)
                                                    End If
                                                End If
                                            End If
                                            If _WIC_039_005_002 IsNot Nothing Then
                                                Dim _Operator_249_006_008 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_005_002.AssignmentThreshold.Operator.OperatorNameEnum)
                                                Dim _PerWeekWeightGain2 = _WomanAnthropometricContact.PerWeekWeightGain133
                                                If _PerWeekWeightGain2 IsNot Nothing AndAlso _Operator_249_006_008(_PerWeekWeightGain2.TotalWeightInOunces / 16, _WIC_039_005_002.AssignmentThreshold.Value) Then
                                                    _Return.Add(_WIC_039_005_002)
                                                End If
                                            End If
                                        ' Group 3 repeats the same pattern with 039_006_011 and
                                        ' 012, and then 039_005_003.
                                        Case 3
                                            If _WIC_039_006_011 IsNot Nothing AndAlso _WIC_039_006_012 IsNot Nothing AndAlso _Pregnancy.PrePregnancyBMI IsNot Nothing AndAlso _Pregnancy.PrePregnancyBMI > 0 AndAlso HasMultipleWeightEntriesAfter13Wks(_WomanAnthropometricContact) Then
                                                Dim _Operator_249_060_011 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_011.AssignmentThreshold.Operator.OperatorNameEnum)
                                                Dim _Operator_249_060_012 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_012.AssignmentThreshold.Operator.OperatorNameEnum)
                                                If (_WomanAnthropometricContact.Pregnancy IsNot Nothing AndAlso _WomanAnthropometricContact.Pregnancy.InfantFetusCount = 1) Then
                                                    Dim _PerWeekWeightGain1 = _WomanAnthropometricContact.PerWeekWeightGain1
                                                    If _PerWeekWeightGain1 IsNot Nothing AndAlso _Operator_249_060_011(_PerWeekWeightGain1.TotalWeightInOunces, _WIC_039_006_011.AssignmentThreshold.Value) AndAlso _WomanAnthropometricContact.GestationPeriod > 1 Then
                                                        _Return.Add(_WIC_039_006_011)
                                                    ElseIf (ExpectedWeightGainBelowLowSlope(_Individual)) Then
                                                        _Return.Add(_WIC_039_006_012)
                                                    End If
                                                End If
                                            End If
                                            If _WIC_039_005_003 IsNot Nothing Then
                                                Dim _Operator_249_006_030 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_005_003.AssignmentThreshold.Operator.OperatorNameEnum)
                                                Dim _PerWeekWeightGain2 = _WomanAnthropometricContact.PerWeekWeightGain133
                                                If _PerWeekWeightGain2 IsNot Nothing AndAlso _Operator_249_006_030(_PerWeekWeightGain2.TotalWeightInOunces / 16, _WIC_039_005_003.AssignmentThreshold.Value) Then
                                                    _Return.Add(_WIC_039_005_003)
                                                End If
                                            End If
                                        ' Group 4 repeats the same pattern with 039_006_013 and
                                        ' 014, and then 039_005_004.
                                        Case 4
                                            If _WIC_039_006_013 IsNot Nothing AndAlso _WIC_039_006_014 IsNot Nothing AndAlso _Pregnancy.PrePregnancyBMI IsNot Nothing AndAlso _Pregnancy.PrePregnancyBMI > 0 AndAlso HasMultipleWeightEntriesAfter13Wks(_WomanAnthropometricContact) Then
                                                Dim _Operator_249_060_013 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_013.AssignmentThreshold.Operator.OperatorNameEnum)
                                                Dim _Operator_249_060_014 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_014.AssignmentThreshold.Operator.OperatorNameEnum)

                                                If (_WomanAnthropometricContact.Pregnancy IsNot Nothing AndAlso _WomanAnthropometricContact.Pregnancy.InfantFetusCount = 1) Then
                                                    Dim _PerWeekWeightGain1 = _WomanAnthropometricContact.PerWeekWeightGain1
                                                    If _PerWeekWeightGain1 IsNot Nothing AndAlso _Operator_249_060_013(_PerWeekWeightGain1.TotalWeightInOunces, _WIC_039_006_013.AssignmentThreshold.Value) AndAlso _WomanAnthropometricContact.GestationPeriod > 1 Then
                                                        _Return.Add(_WIC_039_006_013)
                                                    ElseIf (ExpectedWeightGainBelowLowSlope(_Individual)) Then
                                                        _Return.Add(_WIC_039_006_014)

                                                    End If
                                                End If
                                            End If
                                            If _WIC_039_005_004 IsNot Nothing Then
                                                Dim _Operator_249_006_032 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_005_004.AssignmentThreshold.Operator.OperatorNameEnum)
                                                Dim _PerWeekWeightGain2 = _WomanAnthropometricContact.PerWeekWeightGain133
                                                If _PerWeekWeightGain2 IsNot Nothing AndAlso _Operator_249_006_032(_PerWeekWeightGain2.TotalWeightInOunces / 16, _WIC_039_005_004.AssignmentThreshold.Value) Then
                                                    _Return.Add(_WIC_039_005_004)
                                                End If
                                            End If
                                    End Select
                                End If
                            Case WicCategory.B
                                ' Category B adds CheckDummyPregnancy to the P preconditions.
                                ' Pregnancy.DeliveryDate is read with .Value in both rules below,
                                ' so it must be set whenever this branch runs; reading .Value of
                                ' an empty Nullable throws InvalidOperationException.
                                If _Pregnancy IsNot Nothing AndAlso _WomanAnthropometricContact IsNot Nothing AndAlso CheckDummyPregnancy(_Individual) Then
                                    If _WIC_039_006_000 IsNot Nothing Then
                                        Dim _Operator_249_060_000 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_000.AssignmentThreshold.Operator.OperatorNameEnum)
                                        ' DateDiff by month counts calendar-month boundaries and
                                        ' ignores the day. For example, delivery on the last day
                                        ' of a month and today on the first of the month six
                                        ' months later gives 6, which fails this test. Math.Abs
                                        ' makes a future delivery date count by its distance as
                                        ' well. Inside the window, either pre-pregnancy BMI or
                                        ' current BMI may meet the threshold.
                                        If _Pregnancy.PrePregnancyBMI IsNot Nothing AndAlso _Pregnancy.PrePregnancyBMI > 0 AndAlso Math.Abs(DateDiff(DateInterval.Month, _Pregnancy.DeliveryDate.Value.Date, TormevoDate.Today.Date)) < 6 Then
                                            ' Current BMI is computed from the contact in the
                                            ' measurement system it was recorded in. OrElse means
                                            ' the current BMI is skipped when the pre-pregnancy
                                            ' BMI already matched.
                                            If _Operator_249_060_000(_Pregnancy.PrePregnancyBMI, _WIC_039_006_000.AssignmentThreshold.Value) OrElse _Operator_249_060_000(_AnthropometricContact.BMI(_AnthropometricContact.IsMeasurementStandard), _WIC_039_006_000.AssignmentThreshold.Value) Then
                                                _Return.Add(_WIC_039_006_000)
                                            End If
                                        Else
                                            ' This path is taken outside the six-month window, or
                                            ' when pre-pregnancy BMI is missing or zero. Only the
                                            ' current BMI counts here.
                                            If _Operator_249_060_000(_AnthropometricContact.BMI(_AnthropometricContact.IsMeasurementStandard), _WIC_039_006_000.AssignmentThreshold.Value) Then
                                                _Return.Add(_WIC_039_006_000)
                                            End If

                                        End If
                                    End If
                                    If _WIC_039_006_002 IsNot Nothing Then
                                        Dim _Operator_249_060_002 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_002.AssignmentThreshold.Operator.OperatorNameEnum)
                                        ' The six-month split for 039_006_002 uses
                                        ' CalculateIntervalInMonths rather than the DateDiff test
                                        ' above. Under six months only pre-pregnancy BMI is
                                        ' tested, and a missing or zero value assigns nothing.
                                        ' From six months on, only the current BMI is tested.
                                        Dim _Months As Integer = CalculateIntervalInMonths(_Pregnancy.DeliveryDate.Value.Date, TormevoDate.Today.Date)
                                        If _Months < 6 Then
                                            If _Pregnancy.PrePregnancyBMI IsNot Nothing AndAlso _Pregnancy.PrePregnancyBMI > 0 AndAlso _Operator_249_060_002(_Pregnancy.PrePregnancyBMI, _WIC_039_006_002.AssignmentThreshold.Value) Then
                                                _Return.Add(_WIC_039_006_002)
                                            End If
                                        ElseIf _Months >= 6 Then
                                            If _Operator_249_060_002(_AnthropometricContact.BMI(_AnthropometricContact.IsMeasurementStandard), _WIC_039_006_002.AssignmentThreshold.Value) Then
                                                _Return.Add(_WIC_039_006_002)
                                            End If

                                        End If

                                    End If
                                End If
                            Case WicCategory.N
                                ' Category N uses the 039_006_000 rule of B without any
                                ' delivery-date window. Either BMI meeting the threshold is enough
                                ' when pre-pregnancy BMI is positive; otherwise the current BMI
                                ' alone decides.
                                If _Pregnancy IsNot Nothing AndAlso _WomanAnthropometricContact IsNot Nothing AndAlso CheckDummyPregnancy(_Individual) Then
                                    If _WIC_039_006_000 IsNot Nothing Then
                                        Dim _Operator_249_060_000 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_000.AssignmentThreshold.Operator.OperatorNameEnum)
                                        If _Pregnancy.PrePregnancyBMI IsNot Nothing AndAlso _Pregnancy.PrePregnancyBMI > 0 Then
                                            If _Operator_249_060_000(_Pregnancy.PrePregnancyBMI, _WIC_039_006_000.AssignmentThreshold.Value) OrElse _Operator_249_060_000(_AnthropometricContact.BMI(_AnthropometricContact.IsMeasurementStandard), _WIC_039_006_000.AssignmentThreshold.Value) Then
                                                _Return.Add(_WIC_039_006_000)
                                            End If
                                        Else
                                            If _Operator_249_060_000(_AnthropometricContact.BMI(_AnthropometricContact.IsMeasurementStandard), _WIC_039_006_000.AssignmentThreshold.Value) Then
                                                _Return.Add(_WIC_039_006_000)
                                            End If
                                        End If
                                    End If
                                    ' For category N, 039_006_002 looks only at pre-pregnancy BMI,
                                    ' so the current BMI never assigns it.
                                    If _WIC_039_006_002 IsNot Nothing AndAlso _Pregnancy.PrePregnancyBMI IsNot Nothing AndAlso _Pregnancy.PrePregnancyBMI > 0 Then
                                        'Lookup value for _WIC_039_006_002
                                        Dim _Operator_249_060_002 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_002.AssignmentThreshold.Operator.OperatorNameEnum)
                                        If _Operator_249_060_002(_Pregnancy.PrePregnancyBMI, _WIC_039_006_002.AssignmentThreshold.Value) Then
                                            _Return.Add(_WIC_039_006_002)
                                        End If
                                    End If
                                End If

                        End Select
                    ElseIf _Individual.IsChild Then
                        ' These cut-off dates are counted back from today by whole calendar
                        ' months. AddMonths clamps to the last valid day of the target month, so
                        ' one month back from the 31st of a month that follows a 30-day month
                        ' lands on the 30th.
                        Dim _MostRecentAnthropometricContactCutOffDateOneMonth As Date = TormevoDate.Today.Date.AddMonths(-1)
                        Dim _MostRecentAnthropometricContactCutOffDateTwoMonths As Date = TormevoDate.Today.Date.AddMonths(-2)
                        Dim _TwoMonthsPriorAnthropometricContactCutOffDate As Date = TormevoDate.Today.Date.AddMonths(-3)
                        Dim _ChildSevenMonthOrLessAssesmentCutOffDateFour As Date = TormevoDate.Today.Date.AddMonths(-4)
                        Dim _ChildSevenMonthOrLessAssesmentCutOffDateFive As Date = TormevoDate.Today.Date.AddMonths(-5)
                        Dim _ChildSevenMonthOrLessAssesmentCutOffDateSix As Date = TormevoDate.Today.Date.AddMonths(-6)
                        Dim _ChildSevenMonthOrLessAssesmentCutOffDateSeven As Date = TormevoDate.Today.Date.AddMonths(-7)
                        Dim _ChildSevenMonthOrLessAssesmentCutOffDateNine As Date = TormevoDate.Today.Date.AddMonths(-9)
                        ' The near-birth cut-offs add 15 more days. The most-recent cut-off is
                        ' five months and 15 days back, and the two-months-prior cut-off is six
                        ' months and 15 days back.
                        Dim _MostRecentAnthropometricContactCutOffDateNearBirth As Date = TormevoDate.Today.Date.AddMonths(-5).AddDays(-15)
                        Dim _TwoMonthsPriorAnthropometricContactCutOffDateNearBirth As Date = TormevoDate.Today.Date.AddMonths(-6).AddDays(-15)

                        ' The child's history supplies every earlier measurement used by the gain
                        ' and loss rules. Each query below takes the latest contact measured on or
                        ' before its cut-off, comparing dates without time.
                        Dim _ChildAnthropometricContactHistory As List(Of ChildAnthropometricContactHistoryItem) = _Child.GetAnthropometricContactHistory()
                        Dim mostRecentChildAnthropometricContact As ChildAnthropometricContact = Nothing
                        Dim twoMonthsPriorChildAnthropometricContact As ChildAnthropometricContact = Nothing

                        'Fetch most recent {mostRecentChildAnthropometricContact} and {twoMonthsPriorChildAnthropometricContact}.
                        If (_ChildAnthropometricContact IsNot Nothing) Then
                            ' These two are filled only when the current contact exists. A history
                            ' with no contact that old leaves them Nothing, which sends the infant
                            ' gain rules to their from-birth branches.
                            mostRecentChildAnthropometricContact = (From _Item In _ChildAnthropometricContactHistory Where (_Item.Contact.MeasurementDate.Date <= _MostRecentAnthropometricContactCutOffDateNearBirth) Order By _Item.Contact.MeasurementDate.Date Descending Select _Item.Contact).FirstOrDefault
                            twoMonthsPriorChildAnthropometricContact = (From _Item In _ChildAnthropometricContactHistory Where (_Item.Contact.MeasurementDate.Date <= _TwoMonthsPriorAnthropometricContactCutOffDateNearBirth) Order By _Item.Contact.MeasurementDate.Date Descending Select _Item.Contact).FirstOrDefault
                        End If

                        Dim mostRecentBirth2MonthsChildAnthropometricContact As ChildAnthropometricContact = Nothing
                        Dim twoMonthsPriorBirth2MonthsChildAnthropometricContact As ChildAnthropometricContact = Nothing
                        Dim mostRecentBirth3MonthsChildAnthropometricContact As ChildAnthropometricContact = Nothing
                        Dim mostRecentBirth4MonthsChildAnthropometricContact As ChildAnthropometricContact = Nothing
                        Dim mostRecentBirth5MonthsChildAnthropometricContact As ChildAnthropometricContact = Nothing
                        Dim mostRecentBirth6MonthsChildAnthropometricContact As ChildAnthropometricContact = Nothing
                        Dim mostRecentBirth7MonthsChildAnthropometricContact As ChildAnthropometricContact = Nothing

                        ' By the code, the cut-offs behind these names are: 2Months at 7 months
                        ' back, twoMonthsPrior 2Months at 9, 3Months at 6, 4Months at 5, 5Months
                        ' at 4, 6Months at 3 and 7Months at 2. So mostRecentBirth7Months is the
                        ' most recent of them. Each one is Nothing when the history has no contact
                        ' old enough.
                        mostRecentBirth2MonthsChildAnthropometricContact = (From _Item In _ChildAnthropometricContactHistory Where (_Item.Contact.MeasurementDate.Date <= _ChildSevenMonthOrLessAssesmentCutOffDateSeven) Order By _Item.Contact.MeasurementDate.Date Descending Select _Item.Contact).FirstOrDefault
                        twoMonthsPriorBirth2MonthsChildAnthropometricContact = (From _Item In _ChildAnthropometricContactHistory Where (_Item.Contact.MeasurementDate.Date <= _ChildSevenMonthOrLessAssesmentCutOffDateNine) Order By _Item.Contact.MeasurementDate.Date Descending Select _Item.Contact).FirstOrDefault

                        mostRecentBirth3MonthsChildAnthropometricContact = (From _Item In _ChildAnthropometricContactHistory Where (_Item.Contact.MeasurementDate.Date <= _ChildSevenMonthOrLessAssesmentCutOffDateSix) Order By _Item.Contact.MeasurementDate.Date Descending Select _Item.Contact).FirstOrDefault
                        mostRecentBirth4MonthsChildAnthropometricContact = (From _Item In _ChildAnthropometricContactHistory Where (_Item.Contact.MeasurementDate.Date <= _ChildSevenMonthOrLessAssesmentCutOffDateFive) Order By _Item.Contact.MeasurementDate.Date Descending Select _Item.Contact).FirstOrDefault

                        mostRecentBirth5MonthsChildAnthropometricContact = (From _Item In _ChildAnthropometricContactHistory Where (_Item.Contact.MeasurementDate.Date <= _ChildSevenMonthOrLessAssesmentCutOffDateFour) Order By _Item.Contact.MeasurementDate.Date Descending Select _Item.Contact).FirstOrDefault
                        mostRecentBirth6MonthsChildAnthropometricContact = (From _Item In _ChildAnthropometricContactHistory Where (_Item.Contact.MeasurementDate.Date <= _TwoMonthsPriorAnthropometricContactCutOffDate) Order By _Item.Contact.MeasurementDate.Date Descending Select _Item.Contact).FirstOrDefault

                        mostRecentBirth7MonthsChildAnthropometricContact = (From _Item In _ChildAnthropometricContactHistory Where (_Item.Contact.MeasurementDate.Date <= _MostRecentAnthropometricContactCutOffDateTwoMonths) Order By _Item.Contact.MeasurementDate.Date Descending Select _Item.Contact).FirstOrDefault

                        Select Case _WicCategory
                            Case WicCategory.I
                                ' Every infant rule needs the current contact. Its Weight and
                                ' Height objects are read directly, so they must be present.
                                If (_ChildAnthropometricContact IsNot Nothing) Then
                                    'Assign the risk factor if weight to length percentile below threshold
                                    If (_WIC_039_006_001 IsNot Nothing AndAlso (_ChildAnthropometricContact.Weight.TotalWeightInGrams > 0) AndAlso (_ChildAnthropometricContact.Height.Value > 0)) Then
                                        'Clone Child's Anthropometric Contact so that the original instance which has been used to assign one or more Risk Factors is not modified.
                                        Dim _ChildAnthropometricContact_Clone As ChildAnthropometricContact = _ChildAnthropometricContact.ShallowCopy(Of ChildAnthropometricContact)()
                                        ' Weight-for-length needs a positive weight and length.
                                        ' The clone takes the birth weight when it is larger than
                                        ' today's weight, and likewise the birth length; for
                                        ' example, 3400 g at birth against 3200 g now makes the
                                        ' percentile use 3400 g. Only this rule reads the clone.
                                        If (_PregnancyOutcome IsNot Nothing) AndAlso (_PregnancyOutcome.BirthWeight IsNot Nothing) AndAlso (_PregnancyOutcome.BirthWeight.TotalWeightInGrams > _ChildAnthropometricContact.Weight.TotalWeightInGrams) Then
                                            _ChildAnthropometricContact_Clone.Weight = _PregnancyOutcome.BirthWeight
                                        End If
                                        If (_PregnancyOutcome IsNot Nothing) AndAlso (_PregnancyOutcome.BirthLength IsNot Nothing) AndAlso (_PregnancyOutcome.BirthLength.Value > _ChildAnthropometricContact.Height.Value) Then
                                            _ChildAnthropometricContact_Clone.Height = _PregnancyOutcome.BirthLength
                                        End If
                                        Dim _Operator_249_007_062 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_001.AssignmentThreshold.Operator.OperatorNameEnum)
                                        ' The WHO weight-for-length percentile is computed from
                                        ' the clone, so it reflects any birth values substituted
                                        ' above.
                                        If (_Operator_249_007_062(_ChildAnthropometricContact_Clone.WHOWeightToLengthPercentile, _WIC_039_006_001.AssignmentThreshold.Value)) Then
                                            _Return.Add(_WIC_039_006_001)
                                        End If
                                    End If

                                    'Assign the risk factor if either parent's weight is not normal.
                                    If (_WIC_039_006_027 IsNot Nothing) Then
                                        ' Three sources can add 039_006_027: parent 1, parent 2,
                                        ' and the mother's pre-pregnancy BMI taken from the
                                        ' outcome's pregnancy.
                                        Dim _Operator_249_007_143 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_027.AssignmentThreshold.Operator.OperatorNameEnum)

                                        If (_ChildAnthropometricContact.Parent1Height IsNot Nothing AndAlso _ChildAnthropometricContact.Parent1Weight IsNot Nothing) Then
                                            ' A parent counts when the BMI from that parent's
                                            ' height and weight, in the child contact's
                                            ' measurement system, is 30 or more. For example, 31.2
                                            ' adds the factor and 29.9 does not.
                                            If Not (AnthropometricContact.GetBMI(_ChildAnthropometricContact.Parent1Height, _ChildAnthropometricContact.Parent1Weight, _ChildAnthropometricContact.IsMeasurementStandard) < 30) Then
                                                _Return.Add(_WIC_039_006_027)
                                            End If
                                        End If

                                        If (_ChildAnthropometricContact.Parent2Height IsNot Nothing AndAlso _ChildAnthropometricContact.Parent2Weight IsNot Nothing) Then
                                            ' Parent 2 and the pregnancy check below both test
                                            ' Contains first, so the factor is added at most once
                                            ' across the three sources.
                                            If Not (_Return.Contains(_WIC_039_006_027)) AndAlso Not (AnthropometricContact.GetBMI(_ChildAnthropometricContact.Parent2Height, _ChildAnthropometricContact.Parent2Weight, _ChildAnthropometricContact.IsMeasurementStandard) < 30) Then
                                                _Return.Add(_WIC_039_006_027)
                                            End If
                                        End If

                                        If (_PregnancyOutcome IsNot Nothing) AndAlso (_PregnancyOutcome.Pregnancy IsNot Nothing) Then
                                            ' The pregnancy's PrePregnancyBMI must be 30 or more.
                                            ' A missing value makes the comparison Nothing, which
                                            ' If treats as false.
                                            If Not _Return.Contains(_WIC_039_006_027) AndAlso (_PregnancyOutcome.Pregnancy.PrePregnancyBMI >= 30) Then
                                                _Return.Add(_WIC_039_006_027)
                                            End If
                                        End If
                                    End If

                                    'Assign the risk factor if length to age percentile below threshold
                                    If (_WIC_039_006_022 IsNot Nothing AndAlso (_ChildAnthropometricContact.Height.Value > 0)) Then
                                        ' Length-for-age reads the current contact only; birth
                                        ' length is not substituted here.
                                        Dim _Operator_249_007_064 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_022.AssignmentThreshold.Operator.OperatorNameEnum)
                                        If (_Operator_249_007_064(_ChildAnthropometricContact.WHOLengthToAgePercentile, _WIC_039_006_022.AssignmentThreshold.Value)) Then
                                            _Return.Add(_WIC_039_006_022)
                                        End If
                                    End If

                                    'Assign the risk factor if weight to length percentile below threshold
                                    If (_WIC_039_006_025 IsNot Nothing AndAlso (_ChildAnthropometricContact.Weight.TotalWeightInGrams > 0) AndAlso (_ChildAnthropometricContact.Height.Value > 0)) Then
                                        ' Unlike 039_006_001, this weight-for-length test reads
                                        ' the original contact, so a larger birth weight or length
                                        ' is not used. Both factors can be assigned from the same
                                        ' percentile.
                                        Dim _Operator_249_007_065 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_025.AssignmentThreshold.Operator.OperatorNameEnum)
                                        If (_Operator_249_007_065(_ChildAnthropometricContact.WHOWeightToLengthPercentile, _WIC_039_006_025.AssignmentThreshold.Value)) Then
                                            _Return.Add(_WIC_039_006_025)
                                        End If
                                    End If

                                    'Assign the risk factor if head circumference to age percentile below threshold
                                    If (_WIC_039_006_026 IsNot Nothing AndAlso _ChildAnthropometricContact.HeadCircumference IsNot Nothing) Then
                                        ' A head-circumference object whose value is 0 is skipped
                                        ' the same way as a missing one.
                                        Dim _Operator_249_007_00A As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_026.AssignmentThreshold.Operator.OperatorNameEnum)
                                        If (_ChildAnthropometricContact.HeadCircumference.Value > 0) Then
                                            If (_Operator_249_007_00A(_ChildAnthropometricContact.WHOHCToAgePercentile, _WIC_039_006_026.AssignmentThreshold.Value)) Then
                                                _Return.Add(_WIC_039_006_026)
                                            End If
                                        End If

                                    End If

                                    'Assign the risk factor if below expected weight gain
                                    If (_WIC_039_006_018 IsNot Nothing) Then
                                        'Assign the risk factor if current weight below birth weight
                                        If ((_Age.AgeInMonths >= 0) AndAlso (_Age.AgeInMonths <= 1) AndAlso Not (_ChildAnthropometricContact.AgeAtMeasurementInDays < 14)) Then
                                            ' This rule applies at calendar ages 0 and 1 month,
                                            ' and only to a measurement taken at 14 days or later.
                                            If (_PregnancyOutcome IsNot Nothing) AndAlso (_PregnancyOutcome.BirthWeight IsNot Nothing) Then
                                                ' Birth weight is cut to three decimals before the
                                                ' comparison. For example, 3400.1234 g becomes
                                                ' 3400.123, and a current weight of 3350 g is below
                                                ' it, so the factor is added.
                                                If (_ChildAnthropometricContact.Weight.TotalWeightInGrams < (Math.Truncate((_PregnancyOutcome.BirthWeight.TotalWeightInGrams * 1000)) / 1000)) Then
                                                    _Return.Add(_WIC_039_006_018)
                                                End If
                                            End If
                                        End If

                                        ' Ages 1 to 6 months compare the current weight with the
                                        ' latest contact at least five months and 15 days old.
                                        ' GetExpectedWeightGain gets both ages at measurement in
                                        ' days. For example, an expected gain of 800 g against a
                                        ' rise from 4000 g to 4700 g gives 700 < 800, so the
                                        ' factor is added.
                                        If ((_Age.AgeInMonths >= 1) AndAlso (_Age.AgeInMonths < 7)) Then
                                            If (mostRecentChildAnthropometricContact IsNot Nothing) Then
                                                Dim _ExpectedWeightGain As Decimal = GetExpectedWeightGain(_ChildAnthropometricContact.AgeAtMeasurementInDays, mostRecentChildAnthropometricContact.AgeAtMeasurementInDays)
                                                Dim _ActualWeightGain As Decimal = (_ChildAnthropometricContact.Weight.TotalWeightInGrams - mostRecentChildAnthropometricContact.Weight.TotalWeightInGrams)
                                                If (_ActualWeightGain < _ExpectedWeightGain) Then
                                                    _Return.Add(_WIC_039_006_018)
                                                End If
                                            ElseIf (_PregnancyOutcome IsNot Nothing AndAlso _PregnancyOutcome.BirthWeightInGrams IsNot Nothing) Then
                                                '2. If the measurement date, minus the date of birth, is >= 1month and < 7months prior to the current date, and if no weight measurement is available in the database from 1-2 months prior to the current date, find the weight difference from birth:  If the weight difference is less than the expected difference in these two weights, difference from birth:
                                                If Not (DateDiffInDays(_Age.DateOfBirth, _ChildAnthropometricContact.MeasurementDate) < DateDiffInDays(_MostRecentAnthropometricContactCutOffDateOneMonth, TormevoDate.Today.Date)) Then
                                                    ' Without such a contact, growth since birth is
                                                    ' used. It applies only when the child was measured
                                                    ' at least as many days after birth as the last
                                                    ' calendar month spans; for example, 40 days against
                                                    ' a 30-day month qualifies, and 25 days does not.
                                                    ' The expected gain then starts from age 0.
                                                    Dim _ExpectedWeightGain As Decimal = GetExpectedWeightGain(_ChildAnthropometricContact.AgeAtMeasurementInDays, 0)
                                                    ' BirthWeightInGrams is the nullable gram value
                                                    ' tested above, so .Value is safe to read here.
                                                    Dim _ActualWeightGain As Decimal = (_ChildAnthropometricContact.Weight.TotalWeightInGrams - _PregnancyOutcome.BirthWeightInGrams.Value)
                                                    If (_ActualWeightGain < _ExpectedWeightGain) Then
                                                        _Return.Add(_WIC_039_006_018)
                                                    End If
                                                End If
                                            End If
                                        ElseIf (_Age.AgeInMonths > 6) AndAlso (_Age.AgeInMonths <= c_ElevatedBloodLeadLevelCutOffMonths) Then
                                            ' From above 6 months up to
                                            ' c_ElevatedBloodLeadLevelCutOffMonths, the comparison
                                            ' contact is the latest one at least six months and 15
                                            ' days old. Age 6 itself belongs to the band above.
                                            If (twoMonthsPriorChildAnthropometricContact IsNot Nothing) Then
                                                Dim _ExpectedWeightGain As Decimal = GetExpectedWeightGain(_ChildAnthropometricContact.AgeAtMeasurementInDays, twoMonthsPriorChildAnthropometricContact.AgeAtMeasurementInDays)
                                                Dim _ActualWeightGain As Decimal = (_ChildAnthropometricContact.Weight.TotalWeightInGrams - twoMonthsPriorChildAnthropometricContact.Weight.TotalWeightInGrams)
                                                If (_ActualWeightGain < _ExpectedWeightGain) Then
                                                    _Return.Add(_WIC_039_006_018)

                                                End If
                                            ElseIf (_PregnancyOutcome IsNot Nothing AndAlso _PregnancyOutcome.BirthWeightInGrams IsNot Nothing) Then
                                                '4. If the measurement date, minus the date of birth, is >= 7months and < 12 months prior to the current date, and if no weight measurement is available in the database from 2-3 months prior to the current date, find the weight difference from birth:  If the weight difference is less than the expected difference in these two weights, difference from birth:
                                                If (DateDiffInDays(_Age.DateOfBirth, _ChildAnthropometricContact.MeasurementDate) >= DateDiffInDays(_TwoMonthsPriorAnthropometricContactCutOffDate, TormevoDate.Today.Date)) Then
                                                    ' The from-birth fallback here needs the age at
                                                    ' measurement in days to reach the day span of the
                                                    ' last three calendar months, which is about 89 to
                                                    ' 92 days.
                                                    Dim _ExpectedWeightGain As Decimal = GetExpectedWeightGain(_ChildAnthropometricContact.AgeAtMeasurementInDays, 0)
                                                    Dim _ActualWeightGain As Decimal = (_ChildAnthropometricContact.Weight.TotalWeightInGrams - _PregnancyOutcome.BirthWeightInGrams.Value)
                                                    If (_ActualWeightGain < _ExpectedWeightGain) Then
                                                        _Return.Add(_WIC_039_006_018)
                                                    End If
                                                End If
                                            End If
                                        End If

                                        ' This extra check runs only when 039_006_018 is not
                                        ' already in the result, so it never adds 039_006_018 a
                                        ' second time.
                                        If Not _Return.Contains(_WIC_039_006_018) Then
                                            ' This second method covers 5 months up to below the
                                            ' cut-off. It prefers the latest contact at least four
                                            ' months old; otherwise it uses one at least three
                                            ' months old.
                                            If (_Age.AgeInMonths >= 5) AndAlso (_Age.AgeInMonths < c_ElevatedBloodLeadLevelCutOffMonths) Then
                                                If (mostRecentBirth5MonthsChildAnthropometricContact IsNot Nothing) Then
                                                    Dim _Age_Six_MonthsCalculated As Age = New Age(_Age.DateOfBirth, mostRecentBirth5MonthsChildAnthropometricContact.MeasurementDate.Date)
                                                    Dim _Age_Current_MonthsCalculated As Age = New Age(_Age.DateOfBirth, _ChildAnthropometricContact.MeasurementDate)
                                                    ' This value is passed to
                                                    ' GetChildOverSixMonthsAverageWeightGain and then
                                                    ' used as the end month of the expected-gain span.
                                                    ' If the call leaves it unset, it stays 0, and the
                                                    ' span guard below then makes the expected monthly
                                                    ' gain 0.
                                                    Dim _Age_Current_MonthsMaxValue As Integer
                                                    ' Uses the age in whole months at the current
                                                    ' measurement, not today's age. The whole number
                                                    ' returned is compared as pounds.
                                                    Dim _AverageWeightGain As Integer = GetChildOverSixMonthsAverageWeightGain(_Age_Current_MonthsCalculated.AgeInMonths, _Age_Current_MonthsMaxValue)
                                                    Dim _ActualWeightGain As Decimal = (_ChildAnthropometricContact.Weight.TotalWeightInGrams - mostRecentBirth5MonthsChildAnthropometricContact.Weight.TotalWeightInGrams)
                                                    ' The gram gain becomes a metric Weight so that its
                                                    ' Pounds can be compared with the average. A loss
                                                    ' gives a negative gain, which is below any positive
                                                    ' average.
                                                    Dim _ActualWeightGainHelper As Weight = New Weight(MeasurementType.Metric, _ActualWeightGain)
                                                    If _ActualWeightGainHelper.Pounds < _AverageWeightGain Then
                                                        _Return.Add(_WIC_039_006_018)
                                                    End If
                                                ElseIf (mostRecentBirth6MonthsChildAnthropometricContact IsNot Nothing) Then
                                                    ' _Age_Six_MonthsCalculated is the child's age at
                                                    ' the earlier contact, whatever its name suggests.
                                                    Dim _Age_Six_MonthsCalculated As Age = New Age(_Age.DateOfBirth, mostRecentBirth6MonthsChildAnthropometricContact.MeasurementDate.Date)
                                                    Dim _Age_Current_MonthsCalculated As Age = New Age(_Age.DateOfBirth, _ChildAnthropometricContact.MeasurementDate)
                                                    Dim _Age_Current_MonthsMaxValue As Integer
                                                    Dim _AverageWeightGain As Integer = GetChildOverSixMonthsAverageWeightGain(_Age_Current_MonthsCalculated.AgeInMonths, _Age_Current_MonthsMaxValue)
                                                    ' The average is taken as whole pounds with 0 ounces
                                                    ' and converted to grams. Added to the earlier
                                                    ' weight, it gives the expected weight, so the
                                                    ' expected gain in grams equals that conversion.
                                                    Dim _AverageWeightGainHelper As Weight = New Weight(MeasurementType.Standard, _AverageWeightGain, 0)
                                                    Dim _ExpectedWeightAtChildAgeInMonths As Decimal = mostRecentBirth6MonthsChildAnthropometricContact.Weight.TotalWeightInGrams + _AverageWeightGainHelper.TotalWeightInGrams
                                                    ' Monthly rates are compared. Expected is the
                                                    ' average gain spread over the months from the
                                                    ' earlier age to the end month; actual is the real
                                                    ' gain over the months between the two measurements.
                                                    ' For example, if the average converts to 900 g, the
                                                    ' earlier contact was at 9 months, the end month is
                                                    ' 12 and the current one is at 11, expected is 900 /
                                                    ' 3 = 300 g and a 500 g gain gives 500 / 2 = 250, so
                                                    ' the factor is added.
                                                    Dim _MonthsToMaxValue As Integer = _Age_Current_MonthsMaxValue - _Age_Six_MonthsCalculated.AgeInMonths
                                                    Dim _ExpectedMonthlyWeightGain As Decimal
                                                    ' A span of zero or less sets the rate to 0 instead
                                                    ' of dividing by zero.
                                                    If _MonthsToMaxValue > 0 Then
                                                        _ExpectedMonthlyWeightGain = (_ExpectedWeightAtChildAgeInMonths - mostRecentBirth6MonthsChildAnthropometricContact.Weight.TotalWeightInGrams) / _MonthsToMaxValue
                                                    Else
                                                        _ExpectedMonthlyWeightGain = 0
                                                    End If
                                                    Dim _MonthsSinceLastMeasurement As Integer = _Age_Current_MonthsCalculated.AgeInMonths - _Age_Six_MonthsCalculated.AgeInMonths
                                                    Dim _ActualMonthlyWeightGain As Decimal
                                                    ' The actual monthly rate is guarded the same way
                                                    ' when both measurements fall in the same month of
                                                    ' age.
                                                    If _MonthsSinceLastMeasurement > 0 Then
                                                        _ActualMonthlyWeightGain = (_ChildAnthropometricContact.Weight.TotalWeightInGrams - mostRecentBirth6MonthsChildAnthropometricContact.Weight.TotalWeightInGrams) / _MonthsSinceLastMeasurement
                                                    Else
                                                        _ActualMonthlyWeightGain = 0
                                                    End If
                                                    If _ActualMonthlyWeightGain < _ExpectedMonthlyWeightGain Then
                                                        _Return.Add(_WIC_039_006_018)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If

                                    'Assign the risk factor if the child's current weight indicates a weight loss of 7% or more from birth weight, or a weight loss in the history.
                                    If (_WIC_039_006_017 IsNot Nothing) Then
                                        ' Weight loss is assessed only below 6 months of age. In
                                        ' the first two weeks the loss from birth counts; after
                                        ' that, the history is searched for a drop between
                                        ' measurements.
                                        If (_Age.AgeInMonths >= 0) AndAlso (_Age.AgeInMonths < 6) Then
                                            If (_Age.AgeInWeeks < 2) Then
                                                If (_Child.PregnancyOutcome IsNot Nothing) AndAlso (_Child.PregnancyOutcome.BirthWeight IsNot Nothing) Then
                                                    ' The greater-than test keeps gains out and also
                                                    ' avoids dividing by a zero birth weight.
                                                    If (_Child.PregnancyOutcome.BirthWeight.TotalWeightInGrams > _ChildAnthropometricContact.Weight.TotalWeightInGrams) Then
                                                        Dim _WeightLossInGrams As Decimal = (_Child.PregnancyOutcome.BirthWeight.TotalWeightInGrams - _ChildAnthropometricContact.Weight.TotalWeightInGrams)
                                                        ' A loss of 7 percent or more adds the factor. For
                                                        ' example, 3500 g at birth and 3200 g now gives 300
                                                        ' / 3500 × 100 ≈ 8.57, which qualifies, while 3300 g
                                                        ' gives about 5.71, which does not.
                                                        Dim _WeightLossThresholdInPercent As Decimal = (_WeightLossInGrams / _Child.PregnancyOutcome.BirthWeight.TotalWeightInGrams * 100)
                                                        If Not (_WeightLossThresholdInPercent < 7) Then
                                                            _Return.Add(_WIC_039_006_017)
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                ' This needs at least two history items. Each item
                                                ' flagged by IsIncrementalWeightGainNegative is
                                                ' checked in turn, and the first one that confirms a
                                                ' drop adds the factor and ends the loop, so it is
                                                ' added once.
                                                If (_ChildAnthropometricContactHistory.Count > 1) Then
                                                    Dim childAnthropometricContactHistory As List(Of ChildAnthropometricContactHistoryItem) = _ChildAnthropometricContactHistory.Where(Function(x) x.IsIncrementalWeightGainNegative).ToList()
                                                    If (childAnthropometricContactHistory.Any) Then
                                                        For Each _ContactPair As ChildAnthropometricContactHistoryItem In childAnthropometricContactHistory
                                                            Dim _timeFrame As Date = _ContactPair.Contact.MeasurementDate.AddDays(-56)
                                                            ' A drop is confirmed when any history contact
                                                            ' measured within 56 days before the flagged one, at
                                                            ' a younger age, weighed at least as much. For
                                                            ' example, 6100 g at 120 days and 6000 g at 150
                                                            ' days, measured 30 days apart, qualifies.
                                                            Dim _RaiseRiskFactor = _ChildAnthropometricContactHistory.Any(Function(_Item) _Item.Contact.MeasurementDate >= _timeFrame AndAlso _Item.Contact.AgeAtMeasurementInDays < _ContactPair.Contact.AgeAtMeasurementInDays AndAlso _Item.Contact.Weight.TotalWeightInGrams >= _ContactPair.Contact.Weight.TotalWeightInGrams)
                                                            If (_RaiseRiskFactor) Then
                                                                _Return.Add(_WIC_039_006_017)
                                                                Exit For
                                                            End If
                                                        Next
                                                    End If

                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Case WicCategory.C
                                If (_ChildAnthropometricContact IsNot Nothing) Then
                                    ' Age in whole months drives every C rule. An 11-month-old is
                                    ' treated as if at c_ElevatedBloodLeadLevelCutOffMonths, so an
                                    ' 11-month-old in category C falls into the bands that start
                                    ' at the cut-off.
                                    Dim _ChildAge As Integer = _Age.AgeInMonths
                                    If _ChildAge = 11 Then _ChildAge = c_ElevatedBloodLeadLevelCutOffMonths
                                    Dim _WIC_39_6_13_RiskFactor As RiskFactor
                                    'Calculate Anthropometric Risk Factor Assignments For Ages 12 To Less than 24 Months
                                    If (_ChildAge >= c_ElevatedBloodLeadLevelCutOffMonths) AndAlso (_ChildAge < 24) Then
                                        'If the length is greater than 0 inches, then the weight to length percentile is compared with the threshold.
                                        If (_WIC_039_006_001 IsNot Nothing) AndAlso (_ChildAnthropometricContact.Height.Value > 0) AndAlso (_ChildAnthropometricContact.Weight.TotalWeightInGrams > 0) Then
                                            ' In this band, 039_006_001 and 039_006_025 both test
                                            ' the WHO weight-for-length percentile against their
                                            ' own thresholds, so one measurement can assign both.
                                            ' No birth values are substituted for children.
                                            Dim _Operator_249_007_143 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_001.AssignmentThreshold.Operator.OperatorNameEnum)
                                            If (_Operator_249_007_143(_ChildAnthropometricContact.WHOWeightToLengthPercentile, _WIC_039_006_001.AssignmentThreshold.Value)) Then
                                                _Return.Add(_WIC_039_006_001)
                                            End If
                                        End If

                                        'If the weight and the length are greater than 0, then the weight to length percentile is compared with the threshold.
                                        If (_WIC_039_006_025 IsNot Nothing) AndAlso (_ChildAnthropometricContact.Weight.TotalWeightInGrams > 0) AndAlso (_ChildAnthropometricContact.Height.Value > 0) Then
                                            ' Uses the same percentile as the rule above but the
                                            ' 039_006_025 threshold. Weight and length must both
                                            ' be positive.
                                            Dim _Operator_249_007_145 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_025.AssignmentThreshold.Operator.OperatorNameEnum)
                                            If (_Operator_249_007_145(_ChildAnthropometricContact.WHOWeightToLengthPercentile, _WIC_039_006_025.AssignmentThreshold.Value)) Then
                                                _Return.Add(_WIC_039_006_025)
                                            End If
                                        End If

                                        'If the length is greater than 0 inches, then the length to age percentile is compared with the threshold.
                                        If (_WIC_039_006_022 IsNot Nothing) AndAlso (_ChildAnthropometricContact.Height.Value > 0) Then
                                            ' Length-for-age runs in the first band only; from 24
                                            ' months on, stature-for-age takes over.
                                            Dim _Operator_249_007_144 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_022.AssignmentThreshold.Operator.OperatorNameEnum)
                                            If (_Operator_249_007_144(_ChildAnthropometricContact.WHOLengthToAgePercentile, _WIC_039_006_022.AssignmentThreshold.Value)) Then
                                                _Return.Add(_WIC_039_006_022)
                                            End If
                                        End If

                                        'If the Head Circumference is greater than 0 inches, then the head circumference to age percentile is compared with the threshold.
                                        If (_WIC_039_006_026 IsNot Nothing) AndAlso (_ChildAnthropometricContact.HeadCircumference IsNot Nothing) Then
                                            ' A head circumference with value 0 is treated as
                                            ' missing.
                                            Dim _Operator_249_007_14A As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_026.AssignmentThreshold.Operator.OperatorNameEnum)
                                            If (_ChildAnthropometricContact.HeadCircumference.Value > 0) Then
                                                If (_Operator_249_007_14A(_ChildAnthropometricContact.WHOHCToAgePercentile, _WIC_039_006_026.AssignmentThreshold.Value)) Then
                                                    _Return.Add(_WIC_039_006_026)
                                                End If
                                            End If
                                        End If

                                    End If
                                    'If the child is age 12 (inclusively) to less than 61 months, compare the weight gain with the expected weight gain.
                                    If (_ChildAge >= c_ElevatedBloodLeadLevelCutOffMonths) AndAlso (_ChildAge < 61) Then
                                        ' This needs the latest contact at least six months old,
                                        ' measured at least as many days before the current
                                        ' measurement as the last three calendar months span. The
                                        ' expected gain uses ages in days built from each
                                        ' measurement date, not today's age.
                                        If _WIC_039_006_018 IsNot Nothing AndAlso (mostRecentBirth3MonthsChildAnthropometricContact IsNot Nothing AndAlso DateDiffInDays(mostRecentBirth3MonthsChildAnthropometricContact.MeasurementDate, _ChildAnthropometricContact.MeasurementDate) >= DateDiffInDays(_TwoMonthsPriorAnthropometricContactCutOffDate, TormevoDate.Today.Date)) Then
                                            Dim _Age_Previous_Calculated As Age = New Age(_Age.DateOfBirth, mostRecentBirth3MonthsChildAnthropometricContact.MeasurementDate)
                                            Dim _Age_Current_MonthsCalculated As Age = New Age(_Age.DateOfBirth, _ChildAnthropometricContact.MeasurementDate)
                                            Dim _ExpectedWeightGain As Decimal = GetExpectedWeightGain(_Age_Current_MonthsCalculated.AgeInDays, _Age_Previous_Calculated.AgeInDays)
                                            Dim _ActualWeightGain As Decimal = (_ChildAnthropometricContact.Weight.TotalWeightInGrams - mostRecentBirth3MonthsChildAnthropometricContact.Weight.TotalWeightInGrams)
                                            If (_ActualWeightGain < _ExpectedWeightGain) Then
                                                _Return.Add(_WIC_039_006_018)
                                            End If

                                        End If
                                    End If

                                    ' From 24 to 36 months, BMI-for-age is used only for a
                                    ' standing measurement, so a recumbent length skips both rules
                                    ' here.
                                    If (_ChildAge >= 24) AndAlso (_ChildAge < 37) Then
                                        If (Not _ChildAnthropometricContact.IsLengthRecumbent) Then
                                            ' BMI must be above zero; a missing height or weight
                                            ' that yields 0 skips the rule.
                                            If (_WIC_039_006_006 IsNot Nothing) AndAlso (_ChildAnthropometricContact.BMI(_ChildAnthropometricContact.IsMeasurementStandard) > 0) Then
                                                Dim _Operator1 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_006.AssignmentThreshold.Operator.OperatorNameEnum)
                                                If (_Operator1(_ChildAnthropometricContact.BMIToAgePercentile(_ChildAnthropometricContact.IsMeasurementStandard), _WIC_039_006_006.AssignmentThreshold.Value)) Then
                                                    _Return.Add(_WIC_039_006_006)
                                                End If
                                            End If
                                            If (_WIC_039_006_024 IsNot Nothing) AndAlso (_ChildAnthropometricContact.BMI(_ChildAnthropometricContact.IsMeasurementStandard) > 0) AndAlso Not (_ChildAnthropometricContact.IsLengthRecumbent) Then
                                                Dim _Operator5 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_024.AssignmentThreshold.Operator.OperatorNameEnum)
                                                Dim _Operator6 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_024.HighRiskThreshold.Operator.OperatorNameEnum)
                                                ' 039_006_024 needs the percentile to pass two
                                                ' thresholds, the assignment one and the high-risk
                                                ' one, so together they mark a band. For instance,
                                                ' with greater-or-equal 85 and less-than 95, a
                                                ' percentile of 90 would qualify and 97 would not.
                                                If (_Operator5(_ChildAnthropometricContact.BMIToAgePercentile(_ChildAnthropometricContact.IsMeasurementStandard), _WIC_039_006_024.AssignmentThreshold.Value)) AndAlso (_Operator6(_ChildAnthropometricContact.BMIToAgePercentile(_ChildAnthropometricContact.IsMeasurementStandard), _WIC_039_006_024.HighRiskThreshold.Value)) Then
                                                    _Return.Add(_WIC_039_006_024)
                                                End If
                                            End If
                                        End If
                                    End If

                                    ' From 24 to 60 months, 039_006_001 switches from
                                    ' weight-for-length to BMI-for-age, again only for a standing
                                    ' measurement.
                                    If (_ChildAge >= 24) AndAlso (_ChildAge < 61) Then
                                        'If the child is not recumbent and has a Body Mass Index greater than 0, the Body Mass Index to age percentile is compared with the threshold.
                                        If Not (_ChildAnthropometricContact.IsLengthRecumbent) Then

                                            If (_WIC_039_006_001 IsNot Nothing) AndAlso (_ChildAnthropometricContact.BMI(_ChildAnthropometricContact.IsMeasurementStandard) > 0) Then
                                                Dim _Operator3 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_001.AssignmentThreshold.Operator.OperatorNameEnum)
                                                If (_Operator3(_ChildAnthropometricContact.BMIToAgePercentile(_ChildAnthropometricContact.IsMeasurementStandard), _WIC_039_006_001.AssignmentThreshold.Value)) Then
                                                    _Return.Add(_WIC_039_006_001)
                                                End If
                                            End If
                                        End If
                                        'If the length is greater than 0 inches and the child was at least 24 months old when measured, the stature to age percentile is compared with the threshold.
                                        If (_WIC_039_006_022 IsNot Nothing) AndAlso (_ChildAnthropometricContact.Height.Value > 0) AndAlso Not (_ChildAnthropometricContact.AgeAtMeasurementInMonths < 24) Then
                                            ' Stature-for-age needs the measurement to have been
                                            ' taken at 24 months or later. _ChildAge is today's
                                            ' age, so a contact taken before the second birthday
                                            ' is skipped even when the child is now older.
                                            Dim _Operator4 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_022.AssignmentThreshold.Operator.OperatorNameEnum)
                                            If (_Operator4(_ChildAnthropometricContact.StatureToAgePercentile, _WIC_039_006_022.AssignmentThreshold.Value)) Then
                                                _Return.Add(_WIC_039_006_022)
                                            End If
                                        End If
                                    End If

                                    ' From 37 to 60 months, 039_006_006 is tested without the
                                    ' recumbent check used for ages 24 to 36, while 039_006_024
                                    ' keeps that check.
                                    If (_ChildAge >= 37) AndAlso (_ChildAge < 61) Then
                                        If (_WIC_039_006_006 IsNot Nothing) AndAlso (_ChildAnthropometricContact.BMI(_ChildAnthropometricContact.IsMeasurementStandard) > 0) Then
                                            Dim _Operator2 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_006.AssignmentThreshold.Operator.OperatorNameEnum)
                                            If (_Operator2(_ChildAnthropometricContact.BMIToAgePercentile(_ChildAnthropometricContact.IsMeasurementStandard), _WIC_039_006_006.AssignmentThreshold.Value)) Then
                                                _Return.Add(_WIC_039_006_006)
                                            End If
                                        End If
                                        If (_WIC_039_006_024 IsNot Nothing) AndAlso (_ChildAnthropometricContact.BMI(_ChildAnthropometricContact.IsMeasurementStandard) > 0) AndAlso Not (_ChildAnthropometricContact.IsLengthRecumbent) Then
                                            Dim _Operator5 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_024.AssignmentThreshold.Operator.OperatorNameEnum)
                                            Dim _Operator6 As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_024.HighRiskThreshold.Operator.OperatorNameEnum)
                                            If (_Operator5(_ChildAnthropometricContact.BMIToAgePercentile(_ChildAnthropometricContact.IsMeasurementStandard), _WIC_039_006_024.AssignmentThreshold.Value)) AndAlso (_Operator6(_ChildAnthropometricContact.BMIToAgePercentile(_ChildAnthropometricContact.IsMeasurementStandard), _WIC_039_006_024.HighRiskThreshold.Value)) Then
                                                _Return.Add(_WIC_039_006_024)
                                            End If
                                        End If
                                    End If

                                    'Find whether risk code 114 has already been assigned
                                    _WIC_39_6_13_RiskFactor = (From _Item In _Return Select _Item Where _Item.RiskCode.Code = "114").ToList.FirstOrDefault

                                    'If risk code 114 has not been assigned, assign the parent weight risk factor when either parent's weight is not normal.
                                    If (_WIC_039_006_027 IsNot Nothing) AndAlso (_WIC_39_6_13_RiskFactor Is Nothing) Then

                                        ' Uses the same three sources and the fixed BMI of 30 as
                                        ' the infant branch. Contains keeps the factor to a single
                                        ' entry, and a factor with code 114 already in the result
                                        ' blocks this rule entirely.
                                        Dim _Operator_249_007_0AA As Func(Of Decimal, Decimal, Boolean) = GetOperator(_WIC_039_006_027.AssignmentThreshold.Operator.OperatorNameEnum)

                                        If (_ChildAnthropometricContact.Parent1Height IsNot Nothing AndAlso _ChildAnthropometricContact.Parent1Weight IsNot Nothing) Then
                                            If Not (AnthropometricContact.GetBMI(_ChildAnthropometricContact.Parent1Height, _ChildAnthropometricContact.Parent1Weight, _ChildAnthropometricContact.IsMeasurementStandard) < 30) Then
                                                _Return.Add(_WIC_039_006_027)
                                            End If
                                        End If

                                        If (_ChildAnthropometricContact.Parent2Height IsNot Nothing AndAlso _ChildAnthropometricContact.Parent2Weight IsNot Nothing) Then
                                            If Not (_Return.Contains(_WIC_039_006_027)) AndAlso Not (AnthropometricContact.GetBMI(_ChildAnthropometricContact.Parent2Height, _ChildAnthropometricContact.Parent2Weight, _ChildAnthropometricContact.IsMeasurementStandard) < 30) Then
                                                _Return.Add(_WIC_039_006_027)
                                            End If
                                        End If

                                        If (_PregnancyOutcome IsNot Nothing) AndAlso (_PregnancyOutcome.Pregnancy IsNot Nothing) Then
                                            If Not _Return.Contains(_WIC_039_006_027) AndAlso (_PregnancyOutcome.Pregnancy.PrePregnancyBMI >= 30) Then
                                                _Return.Add(_WIC_039_006_027)
                                            End If
                                        End If
                                    End If

                                    'Compare the weight gain of the child with the average weight gain for the child's age.
                                    If (_WIC_039_006_018 IsNot Nothing) Then
                                        ' This fallback gain rule runs only if no earlier C rule
                                        ' added 039_006_018. Ages from the cut-off to 17 months
                                        ' use _ChildAge; ages 18 to 60 use the calendar age
                                        ' directly.
                                        If Not (_Return.Contains(_WIC_039_006_018)) Then
                                            If (_ChildAge >= c_ElevatedBloodLeadLevelCutOffMonths) AndAlso (_ChildAge < 18) Then

                                                ' Prefers the latest contact at least four months
                                                ' old; otherwise it uses one at least three months
                                                ' old.
                                                If (mostRecentBirth5MonthsChildAnthropometricContact IsNot Nothing) Then
                                                    'If there is an earlier weight on the profile, then compare weight gain to threshold
                                                    Dim _Age_Current_MonthsCalculated As Age = New Age(_Age.DateOfBirth, _ChildAnthropometricContact.MeasurementDate)
                                                    Dim _Age_Current_MonthsMaxValue As Integer
                                                    Dim _AverageWeightGain As Integer = GetChildOverSixMonthsAverageWeightGain(_Age_Current_MonthsCalculated.AgeInMonths, _Age_Current_MonthsMaxValue)
                                                    Dim _ActualWeightGain As Decimal = (_ChildAnthropometricContact.Weight.TotalWeightInGrams - mostRecentBirth5MonthsChildAnthropometricContact.Weight.TotalWeightInGrams)

                                                    Dim _ActualWeightGainHelper As Weight = New Weight(MeasurementType.Metric, _ActualWeightGain)
                                                    ' The gram gain is converted to a metric Weight, and
                                                    ' its Pounds is compared with the whole-number
                                                    ' average. A loss always falls short of a positive
                                                    ' average.
                                                    If _ActualWeightGainHelper.Pounds < _AverageWeightGain Then
                                                        _Return.Add(_WIC_039_006_018)

                                                    End If

                                                ElseIf (mostRecentBirth6MonthsChildAnthropometricContact IsNot Nothing) Then
                                                    'else compare the monthly weight gain since the last measured weight with the expected monthly weight gain
                                                    Dim _Age_Six_MonthsCalculated As Age = New Age(_Age.DateOfBirth, mostRecentBirth6MonthsChildAnthropometricContact.MeasurementDate.Date)
                                                    Dim _Age_Current_MonthsCalculated As Age = New Age(_Age.DateOfBirth, _ChildAnthropometricContact.MeasurementDate)
                                                    Dim _Age_Current_MonthsMaxValue As Integer
                                                    Dim _AverageWeightGain As Integer = GetChildOverSixMonthsAverageWeightGain(_Age_Current_MonthsCalculated.AgeInMonths, _Age_Current_MonthsMaxValue)
                                                    Dim _AverageWeightGainHelper As Weight = New Weight(MeasurementType.Standard, _AverageWeightGain, 0)
                                                    Dim _ExpectedWeightAtChildAgeInMonths As Decimal = mostRecentBirth6MonthsChildAnthropometricContact.Weight.TotalWeightInGrams + _AverageWeightGainHelper.TotalWeightInGrams
                                                    Dim _ExpectedMonthlyWeightGain, _ActualMonthlyWeightGain As Decimal
                                                    ' This is the same monthly-rate comparison as the
                                                    ' infant fallback. Here the span is a Decimal, and a
                                                    ' span of zero or less again gives a rate of 0.
                                                    Dim _MonthsToMaxValue As Decimal = _Age_Current_MonthsMaxValue - _Age_Six_MonthsCalculated.AgeInMonths
                                                    If _MonthsToMaxValue > 0 Then
                                                        _ExpectedMonthlyWeightGain = (_ExpectedWeightAtChildAgeInMonths - mostRecentBirth6MonthsChildAnthropometricContact.Weight.TotalWeightInGrams) / _MonthsToMaxValue
                                                    Else
                                                        _ExpectedMonthlyWeightGain = 0
                                                    End If
                                                    Dim _MonthsSinceLastMeasurement As Integer = _Age_Current_MonthsCalculated.AgeInMonths - _Age_Six_MonthsCalculated.AgeInMonths
                                                    If _MonthsSinceLastMeasurement > 0 Then
                                                        _ActualMonthlyWeightGain = (_ChildAnthropometricContact.Weight.TotalWeightInGrams - mostRecentBirth6MonthsChildAnthropometricContact.Weight.TotalWeightInGrams) / _MonthsSinceLastMeasurement
                                                    Else
                                                        _ActualMonthlyWeightGain = 0
                                                    End If
                                                    If _ActualMonthlyWeightGain < _ExpectedMonthlyWeightGain Then
                                                        _Return.Add(_WIC_039_006_018)
                                                    End If
                                                End If

                                            ElseIf (_Age.AgeInMonths >= 18) AndAlso (_Age.AgeInMonths < 61) Then

                                                ' From 18 to 60 months the four-month contact is
                                                ' again preferred; otherwise the latest contact at
                                                ' least two months old is used.
                                                If (mostRecentBirth5MonthsChildAnthropometricContact IsNot Nothing) Then
                                                    'If there is an earlier weight on the profile, then compare weight gain to threshold
                                                    Dim _Age_Current_MonthsCalculated As Age = New Age(_Age.DateOfBirth, _ChildAnthropometricContact.MeasurementDate)
                                                    Dim _Age_Current_MonthsMaxValue As Integer
                                                    Dim _AverageWeightGain As Integer = GetChildOverSixMonthsAverageWeightGain(_Age_Current_MonthsCalculated.AgeInMonths, _Age_Current_MonthsMaxValue)
                                                    Dim _ActualWeightGain As Decimal = (_ChildAnthropometricContact.Weight.TotalWeightInGrams - mostRecentBirth5MonthsChildAnthropometricContact.Weight.TotalWeightInGrams)
                                                    Dim _ActualWeightGainHelper As Weight = New Weight(MeasurementType.Metric, _ActualWeightGain)
                                                    If _ActualWeightGainHelper.Pounds < _AverageWeightGain Then
                                                        _Return.Add(_WIC_039_006_018)
                                                    End If

                                                ElseIf (mostRecentBirth7MonthsChildAnthropometricContact IsNot Nothing) Then
                                                    'else compare to the last measured weight
                                                    Dim _Age_Six_MonthsCalculated As Age = New Age(_Age.DateOfBirth, mostRecentBirth7MonthsChildAnthropometricContact.MeasurementDate.Date)
                                                    Dim _Age_Current_MonthsCalculated As Age = New Age(_Age.DateOfBirth, _ChildAnthropometricContact.MeasurementDate)
                                                    Dim _Age_Current_MonthsMaxValue As Integer

                                                    ' The average is turned into ounces and spread over
                                                    ' six months, then multiplied by the months between
                                                    ' the two measurements. For example, an average of 3
                                                    ' gives 48 oz, which is 8 oz per month, and a
                                                    ' two-month gap then expects 16 oz.
                                                    Dim _AverageWeightGainInOunce As Integer = GetChildOverSixMonthsAverageWeightGain(_Age_Current_MonthsCalculated.AgeInMonths, _Age_Current_MonthsMaxValue) * 16
                                                    Dim _WeightDifferenceMonths As Integer = _Age_Current_MonthsCalculated.AgeInMonths - _Age_Six_MonthsCalculated.AgeInMonths
                                                    Dim _WeightDifferenceOunces As Decimal = (_AverageWeightGainInOunce / 6) * _WeightDifferenceMonths
                                                    Dim _WeightDifferenceHelper As Weight = New Weight(MeasurementType.Standard, _WeightDifferenceOunces)

                                                    ' The expected weight is the earlier weight plus
                                                    ' that ounce gain converted to grams. A current
                                                    ' weight below it adds the factor, so the comparison
                                                    ' is on weights rather than on gains.
                                                    Dim _ExpectedWeightGainInGrams As Decimal = (mostRecentBirth7MonthsChildAnthropometricContact.Weight.TotalWeightInGrams + _WeightDifferenceHelper.TotalWeightInGrams)
                                                    If (_ChildAnthropometricContact.Weight.TotalWeightInGrams < _ExpectedWeightGainInGrams) Then
                                                        _Return.Add(_WIC_039_006_018)
                                                    End If
                                                End If

                                            End If
                                        End If
                                    End If

                                End If

                        End Select

                    End If
                End If

            End With
        ElseIf _Individual Is Nothing Then
            ' Reached only for a Nothing individual; every other path returns the list, which may
            ' be empty.
            Throw New ArgumentException("Individual Is Nothing")
        End If
        ' The list is returned in the order the rules ran.
        Return _Return

    End Function

End Class
