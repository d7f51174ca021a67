' Works out which of an individual's assigned risk factors stay high-risk, and rebuilds a risk
' contact when the individual's WIC category changes. FindHighRiskFactors takes the assigned
' factors whose risk code is flagged high-risk and keeps each one that passes a per-code rule: a
' configured threshold check, a pairing rule, or no check at all.
' GetTranslatedRiskContactIDForNewWICCategory translates each factor on the current risk contact
' to the new category and may call FindHighRiskFactors to set the IsHighRisk flags. It then saves
' the result as a new contact and returns the lowest PriorityLevelID through a ByRef argument.
Partial Public Class RiskFactorAssignmentEngine
    Inherits ModelBase

    Public Function FindHighRiskFactors(ByVal _Individual As Individual, ByVal ComputeOnlySystemAssigned As Boolean, ByVal AssignedRiskFactors As List(Of RiskFactor)) As IList(Of RiskFactor)
        Dim hrfs As IList(Of RiskFactor) = New List(Of RiskFactor)

        If Not _Individual Is Nothing Then

            '' Age stuff
            Dim _App As Application = _Individual.Application
            ' A blank Woman or Child stands in when the individual is not of that kind, so the
            ' variable is never Nothing; _Woman is only read when IsWoman is true.
            Dim _Woman As Woman = _
                If(_Individual.IsWoman, CType(_Individual, Woman), New Woman)
            Dim _Child As Child = _
                If(_Individual.IsChild, CType(_Individual, Child), New Child)
            Dim _WicCategory As WicCategory = _Individual.GetWICCategory
            ' The category enum value is used as a one-based position, so the category with value
            ' 1 maps to index 0 of the configured list.
            Dim _WicCategoryObject As Tormevo.Model.Lookup.WICCategory = Configuration.Current.WICCategories(_WicCategory - 1)
            Dim _ChildAnthropometricContact As ChildAnthropometricContact = Nothing
            Dim _PregnancyObject As Pregnancy = Nothing

            ' Age is measured up to today, not to a measurement date, so the month bands below
            ' depend on the day the check runs.
            Dim _IdAge As New Age(_Individual.DateOfBirth, TormevoDate.Today.Date)

            If _Individual.IsChild Then
                _ChildAnthropometricContact = _Individual.Application.AnthropometricContact
            ElseIf _Individual.IsWoman Then
                _PregnancyObject = _Woman.Application.Pregnancy
            End If

            ' Only codes of factors whose RiskCode is flagged high-risk are examined; other
            ' assigned factors can never reach the result.
            Dim AssignedRiskFactorIds As New List(Of String)

            For Each _RiskFactor As RiskFactor In AssignedRiskFactors
                If _RiskFactor.RiskCode.IsHighRisk Then
                    AssignedRiskFactorIds.Add(_RiskFactor.RiskCode.Code)
                End If
            Next

            For Each RFC As String In AssignedRiskFactorIds
                ' Each branch looks the factor up again by code with Single, which throws if the
                ' assigned list holds none or more than one factor with that code. The Contains
                ' guard keeps the result free of duplicates.
                Select Case RFC
                    Case "101"
                        ' Codes 101 and 371 are kept only as a pair: each is added only when the
                        ' other is also an assigned high-risk code.
                        If AssignedRiskFactorIds.Contains("371") Then
                            Dim _RiskFactor101 As RiskFactor = AssignedRiskFactors.Where(Function(_RF) _RF.RiskCode.Code = "101").Single
                            If Not hrfs.Contains(_RiskFactor101) Then
                                hrfs.Add(_RiskFactor101)
                            End If
                        End If
                    Case "103"
                        ' The check state is built from the code, the age in months, the category
                        ' ID and the flag. It is run through StartAsynchronousTasksAndWait before
                        ' Threshold is read. If no threshold or no high-risk threshold is found,
                        ' the factor is dropped even though it is flagged high-risk.
                        Dim _ChildThinness As New HighRiskCheckState("103", _IdAge.AgeInMonths, _WicCategoryObject.ID, ComputeOnlySystemAssigned)
                        StartAsynchronousTasksAndWait(New Action() {New Action(AddressOf _ChildThinness.PerformCheck)})
                        Dim _Comparer As Func(Of Decimal, Decimal, Boolean)
                        If _ChildThinness.Threshold IsNot Nothing Then
                            If _ChildThinness.Threshold.HighRiskThreshold IsNot Nothing Then
                                ' GetOperator turns the configured operator into a comparison,
                                ' called as (measurement, threshold value).
                                _Comparer = GetOperator(_ChildThinness.Threshold.HighRiskThreshold.Operator.OperatorNameEnum)

                                ' The percentile used depends on the age band. Under 24 months it
                                ' is WHO weight-for-length. From 24 to 60 months it is
                                ' BMI-for-age. At 61 months or older nothing is added. For
                                ' example, a 30-month-old falls into the BMI branch.
                                If _IdAge.AgeInMonths < 24 Then

                                    If _Comparer.Invoke(_ChildAnthropometricContact.WHOWeightToLengthPercentile, _ChildThinness.Threshold.HighRiskThreshold.Value) Then
                                        Dim _RiskFactor103 As RiskFactor = AssignedRiskFactors.Where(Function(_RF) _RF.RiskCode.Code = "103").Single

                                        If Not hrfs.Contains(_RiskFactor103) Then
                                            hrfs.Add(_RiskFactor103)
                                        End If
                                    Else
                                    End If
                                ElseIf _IdAge.AgeInMonths < 61 Then
                                    If _Comparer.Invoke(_ChildAnthropometricContact.BMIToAgePercentile(_ChildAnthropometricContact.IsMeasurementStandard), _ChildThinness.Threshold.HighRiskThreshold.Value) Then
                                        Dim _RiskFactor103 As RiskFactor = AssignedRiskFactors.Where(Function(_RF) _RF.RiskCode.Code = "103").Single

                                        If Not hrfs.Contains(_RiskFactor103) Then
                                            hrfs.Add(_RiskFactor103)
                                        End If
                                    End If
                                End If
                            End If

                        End If
                    Case "121"
                        Dim _ChildStunting As New HighRiskCheckState("121", _IdAge.AgeInMonths, _WicCategoryObject.ID, ComputeOnlySystemAssigned)

                        StartAsynchronousTasksAndWait(New Action() {New Action(AddressOf _ChildStunting.PerformCheck)})
                        Dim _Comparer As Func(Of Decimal, Decimal, Boolean)
                        If _ChildStunting.Threshold IsNot Nothing Then
                            If _ChildStunting.Threshold.HighRiskThreshold IsNot Nothing Then
                                _Comparer = GetOperator(_ChildStunting.Threshold.HighRiskThreshold.Operator.OperatorNameEnum)

                                If _IdAge.AgeInMonths < 24 Then
                                    ' A height of zero or less skips the check, so the factor is
                                    ' not kept when no length was recorded.
                                    If _ChildAnthropometricContact.Height.Value > 0 Then
                                        If _Comparer.Invoke(_ChildAnthropometricContact.WHOLengthToAgePercentile, _ChildStunting.Threshold.HighRiskThreshold.Value) Then
                                            Dim _RiskFactor121 As RiskFactor = AssignedRiskFactors.Where(Function(_RF) _RF.RiskCode.Code = "121").Single

                                            If Not hrfs.Contains(_RiskFactor121) Then
                                                hrfs.Add(_RiskFactor121)
                                            End If
                                        End If
                                    End If
                                ElseIf _IdAge.AgeInMonths < 61 Then
                                    ' In the 24 to 60 month band the measurement itself must also
                                    ' have been taken at 24 months or later. Otherwise the
                                    ' stature-for-age percentile is not compared.
                                    If _ChildAnthropometricContact.Height.Value > 0 AndAlso _ChildAnthropometricContact.AgeAtMeasurementInMonths >= 24 Then
                                        If _Comparer.Invoke(_ChildAnthropometricContact.StatureToAgePercentile, _ChildStunting.Threshold.HighRiskThreshold.Value) Then
                                            Dim _RiskFactor121 As RiskFactor = AssignedRiskFactors.Where(Function(_RF) _RF.RiskCode.Code = "121").Single

                                            If Not hrfs.Contains(_RiskFactor121) Then
                                                hrfs.Add(_RiskFactor121)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If

                    Case "131"
                        ' Codes 131, 134, 135, 302 and 303 are kept with no further check, like
                        ' the Case Else branch.
                        Dim _RiskFactor131 As RiskFactor = AssignedRiskFactors.Where(Function(_RF) _RF.RiskCode.Code = "131").Single

                        If Not hrfs.Contains(_RiskFactor131) Then
                            hrfs.Add(_RiskFactor131)
                        End If
                    Case "134"
                        Dim _RiskFactor134 As RiskFactor = AssignedRiskFactors.Where(Function(_RF) _RF.RiskCode.Code = "134").Single

                        If Not hrfs.Contains(_RiskFactor134) Then
                            hrfs.Add(_RiskFactor134)
                        End If
                    Case "135"
                        Dim _RiskFactor135 As RiskFactor = AssignedRiskFactors.Where(Function(_RF) _RF.RiskCode.Code = "135").Single
                        If Not hrfs.Contains(_RiskFactor135) Then
                            hrfs.Add(_RiskFactor135)
                        End If
                    Case "141"
                        Dim _LBW As New HighRiskCheckState("141", _IdAge.AgeInMonths, _WicCategoryObject.ID, ComputeOnlySystemAssigned)
                        StartAsynchronousTasksAndWait(New Action() {New Action(AddressOf _LBW.PerformCheck)})

                        If _LBW.Threshold IsNot Nothing Then
                            If _LBW.Threshold.HighRiskThreshold IsNot Nothing Then
                                Dim _LBW_Comparer As Func(Of Decimal, Decimal, Boolean) = GetOperator(_LBW.Threshold.HighRiskThreshold.Operator.OperatorNameEnum)

                                ' Birth weight in grams from the child's pregnancy outcome is
                                ' compared against the threshold value.
                                If _LBW_Comparer.Invoke(_Child.PregnancyOutcome.BirthWeight.TotalWeightInGrams, _LBW.Threshold.HighRiskThreshold.Value) Then
                                    Dim _RiskFActor141 As RiskFactor = AssignedRiskFactors.Where(Function(_RF) _RF.RiskCode.Code = "141").Single

                                    If Not hrfs.Contains(_RiskFActor141) Then
                                        hrfs.Add(_RiskFActor141)
                                    End If
                                End If
                            End If
                        End If

                    Case "201"
                        Dim bwc As BloodworkContact = _App.BloodworkContact
                        ' AndAlso binds tighter than OrElse, so the factor is kept when either
                        ' value is present, non-zero and not above its high-risk threshold. For
                        ' example, an above-threshold hematocrit with a qualifying hemoglobin
                        ' still keeps 201.
                        If bwc.Hematocrit.HasValue AndAlso bwc.Hematocrit <> 0 AndAlso Not bwc.IsHematocritAboveHighRiskThreshold OrElse
                            bwc.Hemoglobin.HasValue AndAlso bwc.Hemoglobin <> 0 AndAlso Not bwc.IsHemoglobinAboveHighRiskThreshold Then
                            Dim _RiskFactor201 As RiskFactor = AssignedRiskFactors.Where(Function(_RF) _RF.RiskCode.Code = "201").Single

                            If Not hrfs.Contains(_RiskFactor201) Then
                                hrfs.Add(_RiskFactor201)
                            End If
                        End If
                    Case "302"
                        Dim _RiskFactor302 As RiskFactor = AssignedRiskFactors.Where(Function(_RF) _RF.RiskCode.Code = "302").Single
                        If Not hrfs.Contains(_RiskFactor302) Then
                            hrfs.Add(_RiskFactor302)
                        End If

                    Case "303"
                        Dim _RiskFactor303 As RiskFactor = AssignedRiskFactors.Where(Function(_RF) _RF.RiskCode.Code = "303").Single
                        If Not hrfs.Contains(_RiskFactor303) Then
                            hrfs.Add(_RiskFactor303)
                        End If
                    Case "331"
                        Dim _RRAP As New HighRiskCheckState("331", _IdAge.AgeInMonths, _WicCategoryObject.ID, ComputeOnlySystemAssigned)

                        StartAsynchronousTasksAndWait(New Action() {New Action(AddressOf _RRAP.PerformCheck)})
                        Dim _Comparer As Func(Of Decimal, Decimal, Boolean)
                        If _RRAP.Threshold IsNot Nothing Then
                            If _RRAP.Threshold.HighRiskThreshold IsNot Nothing Then
                                _Comparer = GetOperator(_RRAP.Threshold.HighRiskThreshold.Operator.OperatorNameEnum)

                                ' The mother's age at conception in whole years is compared
                                ' against the threshold value.
                                If _Comparer.Invoke(_PregnancyObject.AgeAtConception.AgeInYears, _RRAP.Threshold.HighRiskThreshold.Value) Then
                                    Dim _RiskFactor331 As RiskFactor = AssignedRiskFactors.Where(Function(_RF) _RF.RiskCode.Code = "331").Single

                                    If Not hrfs.Contains(_RiskFactor331) Then
                                        hrfs.Add(_RiskFactor331)
                                    End If
                                End If
                            End If
                        End If
                    Case "371"
                        If AssignedRiskFactorIds.Contains("101") Then
                            Dim _RiskFactor371 As RiskFactor = AssignedRiskFactors.Where(Function(_RF) _RF.RiskCode.Code = "371").Single

                            If Not hrfs.Contains(_RiskFactor371) Then
                                hrfs.Add(_RiskFactor371)
                            End If
                        End If
                    Case Else
                        ' The code is copied into a local so the lambda captures this iteration's
                        ' value rather than the loop variable.
                        Dim _RiskFactorCode As String = RFC
                        Dim _RiskFactor As RiskFactor = AssignedRiskFactors.Where(Function(_RF) _RF.RiskCode.Code = _RiskFactorCode).Single

                        If Not hrfs.Contains(_RiskFactor) Then
                            hrfs.Add(_RiskFactor)
                        End If
                End Select
            Next
        ElseIf _Individual Is Nothing Then
            Throw New ArgumentException("Individual is nothing")
        End If

        ' Factors appear in the order their codes first occur in the assigned list.
        Return hrfs
    End Function

    ''' <summary>
    ''' Returns Nothing and leaves TranslatedPriorityLevelID unchanged unless the category change is
    ''' one of the handled transitions and the contact has an individual.
    ''' </summary>
    Public Function GetTranslatedRiskContactIDForNewWICCategory(ByVal OldWICCategoryCode As WicCategory, ByVal NewWICCategoryCode As WicCategory, ByVal CurrentApplicationRiskContact As RiskContact, ByVal ComputeOnlySystemAssigned As Boolean, ByRef TranslatedPriorityLevelID As Int32) As RiskContact
        Dim ReturnRiskContact As RiskContact = Nothing
        If CurrentApplicationRiskContact IsNot Nothing Then
            Dim _Individual As Individual = CurrentApplicationRiskContact.Individual
            If _Individual IsNot Nothing Then
                'We want to determine possible risks by comparing the existing ones with age criteria
                'Risks must have changed for this individual and be deemed different for the analysis
                'to take place.
                Dim CurrentRiskContactDetails As List(Of RiskContactDetail) = CurrentApplicationRiskContact.RiskContactDetails
                Dim NewRiskContactDetails As List(Of RiskContactDetail) = New List(Of RiskContactDetail)
                Dim DoCompare As Boolean = False

                Dim _IndividualAge As Age = Nothing
                Dim _TranslatedWicCategoryObject As Tormevo.Model.Lookup.WICCategory = Nothing

                'Determine the new risks
                _IndividualAge = New Age(_Individual.DateOfBirth, TormevoDate.Today.Date)
                ' The same one-based enum-to-index mapping as in FindHighRiskFactors selects the
                ' new category's lookup entry.
                _TranslatedWicCategoryObject = Configuration.Current.WICCategories(NewWICCategoryCode - 1)

                If _Individual.IsChild Then
                    Select Case NewWICCategoryCode
                        Case Model.WicCategory.I
                            'No need at infant level
                        Case Model.WicCategory.C
                            If OldWICCategoryCode = Model.WicCategory.I Then
                                DoCompare = True
                            End If
                    End Select
                Else
                    Select Case NewWICCategoryCode
                        Case Model.WicCategory.P
                        Case Model.WicCategory.B
                            If OldWICCategoryCode = Model.WicCategory.N Then
                                DoCompare = True
                            End If
                        Case Model.WicCategory.N
                            If OldWICCategoryCode = Model.WicCategory.B Then
                                DoCompare = True
                            End If
                    End Select
                End If

                If DoCompare Then
                    For Each _RCD As RiskContactDetail In CurrentRiskContactDetails
                        Dim _CurrentRiskFactor As RiskFactor = _RCD.RiskFactor
                        ' The translation uses the new category, today's age in months and the new
                        ' category's lookup ID.
                        Dim _TranslatedRiskFactor As RiskFactor = GetTranslatedRiskFactor(_CurrentRiskFactor, NewWICCategoryCode, _IndividualAge.AgeInMonths, _TranslatedWicCategoryObject.ID)

                        If _TranslatedRiskFactor IsNot Nothing Then
                            ' When the factor is unchanged, the existing detail object is reused.
                            ' Otherwise a new detail carries only the translated RiskFactorID. A
                            ' factor with no translation is dropped.
                            If _CurrentRiskFactor.ID = _TranslatedRiskFactor.ID Then
                                NewRiskContactDetails.Add(_RCD)
                            Else
                                NewRiskContactDetails.Add(New RiskContactDetail() With {.RiskFactorID = _TranslatedRiskFactor.ID})
                            End If
                        Else
                            'A WIC risk factor existed in the old WIC category, but must not exist in the new WIC category
                        End If
                    Next

                    ' If every factor was dropped, the default factor for the new category and
                    ' date of birth is used. NewRiskContactDetails therefore always holds at least
                    ' one detail after this step.
                    If NewRiskContactDetails.Count = 0 Then
                        Dim RiskFactorForAge = RiskContact.GetDefaultRiskFactor(NewWICCategoryCode, _Individual.DateOfBirth)
                        NewRiskContactDetails.Add(New RiskContactDetail() With {.RiskFactorID = RiskFactorForAge.ID})
                    Else
                        'Check for high risk assignment
                        If SystemConfiguration.Current.AssignHighRisks Then
                            ' Details whose RiskFactor is Nothing are left out of the high-risk
                            ' check.
                            Dim _RiskFactors As List(Of RiskFactor) = (From _rcd As RiskContactDetail In NewRiskContactDetails Where _rcd.RiskFactor IsNot Nothing Select _rcd.RiskFactor).ToList
                            Dim hrfs As IList(Of RiskFactor) = Nothing
                            StartAsynchronousTasksAndWait(
                                New Action() {New Action(Sub() hrfs = FindHighRiskFactors(_Individual, Nothing, _RiskFactors))}
                            )

                            ' Every IsHighRisk flag is set from the result, so with no
                            ' high-risk factor the flags on reused details are cleared.
                            If hrfs IsNot Nothing Then
                                For Each _RCD As RiskContactDetail In NewRiskContactDetails
                                    ' The match is by ID, so a detail is flagged when any returned
                                    ' high-risk factor has its RiskFactorID.
                                    _RCD.IsHighRisk = hrfs.Any(Function(hrf) hrf.ID = _RCD.RiskFactorID)
                                Next
                            End If
                        End If
                    End If

                    ' The new contact copies the staff user and individual from the current one
                    ' and is dated today; the current contact is not modified.
                    Dim _RiskContact As New RiskContact() With {.ContactStaffAppUserID = CurrentApplicationRiskContact.ContactStaffAppUserID, .ContactDate = TormevoDate.Today, .Individual = _Individual}

                    For Each _RCD As RiskContactDetail In NewRiskContactDetails
                        _RiskContact.AddRiskContactDetail(_RCD)
                    Next

                    ' The contact is saved before the priority is read, so the returned contact is
                    ' the persisted one.
                    _RiskContact.SaveRiskContact()
                    ReturnRiskContact = _RiskContact

                    ' Ordering ascending by PriorityLevelID and taking the first gives the
                    ' smallest ID. For example, details with levels 3 and 1 give 1. FirstOrDefault
                    ' returns Nothing only if the saved contact has no details.
                    Dim _CurrentLowestPriorityRiskContactDetail As RiskContactDetail = _RiskContact.RiskContactDetails.OrderBy(Function(_RCD) _RCD.RiskFactor.PriorityLevelID).FirstOrDefault

                    TranslatedPriorityLevelID = _CurrentLowestPriorityRiskContactDetail.RiskFactor.PriorityLevelID
                End If
            End If
        End If

        Return ReturnRiskContact
    End Function

End Class
