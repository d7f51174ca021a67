' Computes the risk factors that apply to one WIC participant: dietary, social and family ones,
' pregnancy-induced, medical health conditions and inappropriate nutrition practices. Each public
' method follows the same path. It resolves the individual's WIC category lookup object and their
' age in months. It then looks up candidate factors by risk code through GetRiskFactor,
' GetRiskFactors or GetRiskFactorByPriorityLevel, and adds each non-Nothing result whose condition
' holds to a fresh list that it returns. AssignOtherRiskFactors first fetches its social
' candidates in batches through StartAsynchronousTasksAndWait and only then checks the
' individual's flags. Its 601 and 702 factors take their priority level from a linked family
' member's risk contact.
Imports Tormevo.Framework.Core
Imports Tormevo.Framework.Data
Imports Tormevo.Framework.Serialization
Imports Tormevo.Model.Lookup
Imports Tormevo.Framework.Logging

Partial Public Class RiskFactorAssignmentEngine
    Inherits ModelBase

#Region "Private Methods using Risk Factor extensions"

    ''' <summary>
    ''' Returns False when any of the first two pregnancies in list order had only death outcomes,
    ''' and True otherwise. An empty list also gives True. A pregnancy counts as live once any one
    ''' of its outcomes is not a death. A pregnancy with no outcomes keeps the previous pregnancy's
    ''' state. Example: outcomes [death, live] then [death] give True after the first pregnancy and
    ''' False after the second, so the result is False.
    ''' </summary>
    Private Function IsPregnancyLiveBirth(pregnancyHistoryList As List(Of Pregnancy)) As Boolean
        Dim TakeCount As Integer = Math.Min(pregnancyHistoryList.Count, 2)
        Dim IsAvailable As Boolean = True

        For Each _Pregnancy In pregnancyHistoryList.Take(TakeCount)
            ' The state left by the previous pregnancy is checked at the start of the next
            ' iteration. The last pregnancy's state falls through to the final Return instead.
            If IsAvailable = False Then
                Return False
            End If

            For Each _PregnancyOutcome In _Pregnancy.PregnancyOutcomes

                ' Each outcome overwrites the flag, so only the first non-death outcome, or else
                ' the last death outcome, decides it.
                IsAvailable = Not _PregnancyOutcome.PregnancyBirthResult.IsResultDeath

                If IsAvailable Then
                    Exit For
                End If

            Next
        Next

        Return IsAvailable
    End Function

#End Region

#Region "Dietary Related Risk Factors"

    ''' <summary>
    ''' Builds the dietary factors. Only the unbalanced diet code 428 is looked up, for every
    ''' category. The category branches below add nothing.
    ''' </summary>
    Public Function AssignDietaryRiskFactors(ByVal _Individual As Individual, ByVal ComputeOnlySystemAssigned As Boolean) As IList(Of RiskFactor)

        Dim AssignedRiskFactors As IList(Of RiskFactor) = New List(Of RiskFactor)

        If _Individual IsNot Nothing Then

            Dim _Application As Application = _Individual.Application
            ' When the individual is not a woman, an empty Woman is used rather than Nothing, so
            ' later member reads need no null check. The same pattern is used for Child on the
            ' next line and in the other methods.
            Dim _Woman As Woman = If(_Individual.IsWoman, DirectCast(_Individual, Woman), New Woman)
            Dim _Child As Child = If(_Individual.IsChild, DirectCast(_Individual, Child), New Child)
            Dim _WicCategory As WicCategory = _Individual.GetWICCategory

            ' The lookup list is indexed by the category enum value minus one. For example, an
            ' enum value of 3 reads element 2. The list order must therefore match the enum
            ' numbering.
            Dim WicCatObj As Lookup.WICCategory = Configuration.Current.WICCategories(_WicCategory - 1)

            ' Age runs from date of birth to today. Only AgeInMonths feeds the lookups, while the
            ' year check in AssignOtherRiskFactors uses AgeInYears.
            Dim _Age As New Age(_Individual.DateOfBirth, TormevoDate.Today.Date)
            Dim _RiskFactor As RiskFactor
            'Unbalanced diet
            _RiskFactor = Me.GetRiskFactor("428", "1", _Age.AgeInMonths, WicCatObj.ID, ComputeOnlySystemAssigned)
            If _RiskFactor IsNot Nothing Then AssignedRiskFactors.Add(_RiskFactor)

            If _Individual.IsWoman Then

                Select Case WicCatObj.CategoryCode
                    Case "P"
                    Case "B"
                    Case "N"
                    Case Else
                End Select

                ' Assign risk factors for infants and children
            ElseIf _Individual.IsChild Then
                Select Case WicCatObj.CategoryCode
                    Case "I"
                    Case "C"
                    Case Else
                End Select
            End If


        ElseIf _Individual Is Nothing Then
            ' A Nothing individual is rejected with ArgumentException. Every public method in this
            ' region does the same.
            Throw New ArgumentException("Individual is nothing")
        End If

        Return AssignedRiskFactors

    End Function

#End Region

#Region "Other Risk Factors and Risk Factors Related to the Dietary Contacts"

    ''' <summary>
    ''' Builds the environmental, social and family factors. Candidates are looked up first and then
    ''' kept only when the individual's own data matches. The 601, 602, 702 and 603 factors depend
    ''' on other living members of the same family.
    ''' </summary>
    Public Function AssignOtherRiskFactors(ByVal _Individual As Individual, ByVal ComputeOnlySystemAssigned As Boolean) As IList(Of RiskFactor)

        Dim AssignedRiskFactors As IList(Of RiskFactor) = New List(Of RiskFactor)

        If _Individual IsNot Nothing Then
            Dim _Woman As Woman = If(_Individual.IsWoman, DirectCast(_Individual, Woman), New Woman)
            Dim _Child As Child = If(_Individual.IsChild, DirectCast(_Individual, Child), New Child)
            Dim _Application As Application = _Individual.Application
            Dim _WicCategory As WicCategory = _Individual.GetWICCategory
            Dim WicCatObj As Lookup.WICCategory = Configuration.Current.WICCategories(_WicCategory - 1)

            Dim _RiskAgeCategory As RiskAgeCategory = Nothing
            Dim _Age As Age = Nothing
            Dim _SocialContact As SocialContact = Nothing

            Dim _CertificationService As ICertificationDataService = DataServicesFactory.GetCertificationDataService

            ' The application's social contact decides whether the second batch of lookups runs at
            ' all, further down.
            _SocialContact = _Application.SocialContact

            _Age = New Age(_Individual.DateOfBirth, TormevoDate.Today.Date)
            WicCatObj = Configuration.Current.WICCategories(_WicCategory - 1)

            Dim _HomeLessRiskFactor As RiskFactor = Nothing
            Dim _MigrantFarmWorkerRiskFactor As RiskFactor = Nothing
            Dim _FosterCareRiskFactor As RiskFactor = Nothing
            Dim _SmokingRiskFactor As RiskFactor = Nothing

            ' Each lambda writes its own local, so no lookup depends on another. The locals are
            ' read only after this call returns. All four factors are looked up whether or not the
            ' individual qualifies.
            StartAsynchronousTasksAndWait(
                Sub()
                    _HomeLessRiskFactor = Me.AssignHomeLessRiskFactor(_Age, WicCatObj, ComputeOnlySystemAssigned)

                End Sub,
                Sub()
                    _MigrantFarmWorkerRiskFactor = Me.AssignMigrantFarmWorkerRiskFactor(_Age, WicCatObj, ComputeOnlySystemAssigned)

                End Sub,
                Sub()
                    _FosterCareRiskFactor = Me.AssignFosterCareRiskFactor(_Age, WicCatObj, ComputeOnlySystemAssigned)

                End Sub,
                Sub()
                    _SmokingRiskFactor = Me.AssignSmokingRiskFactor(_Age, WicCatObj, ComputeOnlySystemAssigned)
                End Sub)

            If _HomeLessRiskFactor IsNot Nothing Then
                If _Individual.IsIndividualHomeLess Then
                    AssignedRiskFactors.Add(_HomeLessRiskFactor)
                End If
            End If

            If _MigrantFarmWorkerRiskFactor IsNot Nothing Then
                If _Individual.IsIndividualMigrant Then
                    AssignedRiskFactors.Add(_MigrantFarmWorkerRiskFactor)
                End If
            End If

            If _FosterCareRiskFactor IsNot Nothing Then
                ' DateDiff by month counts calendar-month boundaries, not full months. An entry on
                ' Jan 31 with today Jun 30 gives 5 and qualifies, while today Jul 1 gives 6 and
                ' does not. An entry date in the future gives a negative value, which also
                ' qualifies.
                If _Individual.FosterCareEntryDate.HasValue AndAlso DateDiff(DateInterval.Month, _Individual.FosterCareEntryDate.Value, TormevoDate.Today.Date) < 6 Then
                    AssignedRiskFactors.Add(_FosterCareRiskFactor)
                End If
            End If

            If _SmokingRiskFactor IsNot Nothing Then
                ' Passes False as the second argument to IsSmokerInHousehold.
                If IsSmokerInHousehold(_Individual, False) Then
                    AssignedRiskFactors.Add(_SmokingRiskFactor)
                End If
            End If

            Dim _BreastFeedingAssessment As BreastFeedingContact


#Region "Porting existing risk factors from other modules"

            Dim _PhysicalDevelopmentContact As RiskContact

            'Other Risk Factors
            'assign Pregnancy Live Birth < 1 yr. Risk Factor
            Select Case _WicCategory
                ' For a pregnant or breastfeeding woman, looks for a living infant in the family
                ' whose pregnancy outcome belongs to her. That infant decides 601, and with the
                ' woman's age also 602.
                Case WicCategory.P, WicCategory.B

                    Dim _FamilyChildUnderOneIndivs As Individual
                    Dim _ApplicationForChildUnderOneIndivs As Application

                    'check if any living child under one, who is a sibling, has a dev contact
                    For Each _FamilyChildUnderOneIndivs In _Individual.Family.LivingIndividuals
                        ' Only the first living infant-category child found is examined, because
                        ' the loop exits after it whether or not the pregnancy matched this woman.
                        If _FamilyChildUnderOneIndivs.IsChild AndAlso _FamilyChildUnderOneIndivs.GetWICCategory = WicCategory.I Then
                            _ApplicationForChildUnderOneIndivs = _FamilyChildUnderOneIndivs.Application

                            Dim SiblingChildPrevPregOutcome As Integer
                            If _ApplicationForChildUnderOneIndivs IsNot Nothing Then
                                If _ApplicationForChildUnderOneIndivs.PregnancyOutcome IsNot Nothing AndAlso _ApplicationForChildUnderOneIndivs.PregnancyOutcome.PregnancyID IsNot Nothing Then
                                    ' Links the infant to this woman through the infant
                                    ' application's pregnancy outcome, its pregnancy and that
                                    ' pregnancy's WomanID.
                                    If _ApplicationForChildUnderOneIndivs.PregnancyOutcome.Pregnancy.WomanID = _Individual.ID Then

                                        'get the highest priority level from the sibling child's risk contact

                                        If CType(_ApplicationForChildUnderOneIndivs.RiskContactID, Boolean?) Then

                                            _PhysicalDevelopmentContact = _ApplicationForChildUnderOneIndivs.RiskContact

                                            ' Takes the lowest PriorityLevel ID among the infant's
                                            ' risk contact details, ignoring 702 entries.
                                            ' FirstOrDefault gives 0 when nothing remains.
                                            ' Example: details with priority IDs 3 and 1 plus a
                                            ' 702 give 1; a contact with only 702 gives 0, which
                                            ' later suppresses 601.
                                            Dim selectedDeterminationRF = (From _item In _PhysicalDevelopmentContact.RiskContactDetails Where _item.RiskFactor.RiskCode.Code <> "702"
                                                                        Select _item.RiskFactor.PriorityLevel.ID).OrderBy(Function(ID) ID).ToList.FirstOrDefault()
                                            SiblingChildPrevPregOutcome = selectedDeterminationRF


                                        Else
                                            SiblingChildPrevPregOutcome = 0
                                        End If
                                    End If
                                End If
                            End If


                            ' Reads the infant's participations to find the most recent food
                            ' package given to it.
                            Dim _BirthSpacings As List(Of Participation) = Participation.GetParticipationsbyIndividualID(_FamilyChildUnderOneIndivs.ID)

                            ' The highest ParticipationMonthID is taken as the current
                            ' participation. With no participations this is Nothing, the formula
                            ' check below stays False, and 601 remains possible.
                            Dim AppliedCurrentParticipation As Participation = (From x In _BirthSpacings Order By x.ParticipationMonthID Descending).FirstOrDefault

                            Dim AppliedCurrentFormulaID As Boolean = False

                            If AppliedCurrentParticipation IsNot Nothing Then
                                Dim _foodClassification As FoodClassification = FoodClassification.GetByID(AppliedCurrentParticipation.FoodClassificationID)

                                ' A fully formula-fed food classification on that participation
                                ' keeps 601 from the woman.
                                If _foodClassification IsNot Nothing AndAlso _foodClassification.ctFormulaGivenAmountID = FormulaGivenAmountEnum.FullyFormulaFed Then
                                    AppliedCurrentFormulaID = True
                                End If
                            End If

                            ' 601 is added only when the infant's current food classification is
                            ' not fully formula fed and a priority was derived above.
                            If AppliedCurrentFormulaID = False Then

                                If SiblingChildPrevPregOutcome > 0 Then
                                    'Woman Pregnancy Live Birth < one year
                                    Dim _RiskFactor As RiskFactor = Me.GetRiskFactorByPriorityLevel("601", _Age.AgeInMonths, WicCatObj.ID, SiblingChildPrevPregOutcome, False)
                                    If _RiskFactor IsNot Nothing Then
                                        AssignedRiskFactors.Add(_RiskFactor)
                                    End If
                                End If

                            End If


                            'The lactation complication risk factors will only apply if certified and at the age of 40 or above
                            If _Age.AgeInYears >= 40 AndAlso _FamilyChildUnderOneIndivs.ActiveCertification IsNot Nothing Then
                                ' Looks up the breastfeeding contact by the woman's own ID, even
                                ' though the certification check above was on the infant.
                                _BreastFeedingAssessment = BreastFeedingContact.GetBreastFeedingContactForWoman(_Woman.ID)

                                'Check if Lactation complications risk factors apply
                                If _BreastFeedingAssessment IsNot Nothing Then

                                    If _BreastFeedingAssessment.BreastFeedingContactComplications.Count > 0 Then

                                        ' Only complications marked as applying to the woman count
                                        ' toward 602. Any number of them adds 602 once.
                                        Dim _BreastFeedingComplications As List(Of BreastFeedingContactComplication) = _BreastFeedingAssessment.BreastFeedingContactComplications.Where(Function(_BFC) _BFC.Complication.AppliesToWoman = True).ToList

                                        If _BreastFeedingComplications.Count > 0 Then

                                            'Woman received a specific complication risk factor set -- 602
                                            Dim _RiskFactor As RiskFactor = Me.GetRiskFactor("602", "1", _Age.AgeInMonths, WicCatObj.ID, ComputeOnlySystemAssigned)
                                            If _RiskFactor IsNot Nothing Then
                                                AssignedRiskFactors.Add(_RiskFactor)
                                            End If
                                        End If

                                    End If


                                End If
                            End If

                            ' Ends the family search after the first infant-category child, so a
                            ' second infant in the family is never considered.
                            Exit For
                        End If
                    Next

                ' For an infant, every breastfeeding woman in the family whose current pregnancy
                ' matches the infant's pregnancy outcome can give 702. There is no early exit, so
                ' each matching woman adds her own 702 entry.
                Case WicCategory.I

                    Dim _ApplicationForPregntPregantOutcomeIndivs As Application

                    'check if any breastfeeding woman in the family has a risk contact for the pregnancy of this infant
                    For Each SbiblingIndivid In _Individual.Family.LivingIndividuals
                        If SbiblingIndivid.IsWoman AndAlso SbiblingIndivid.GetWICCategory = WicCategory.B Then
                            _ApplicationForPregntPregantOutcomeIndivs = SbiblingIndivid.Application

                            Dim SiblingChildPrevPregOutcome As Integer = 0
                            If _ApplicationForPregntPregantOutcomeIndivs IsNot Nothing AndAlso _ApplicationForPregntPregantOutcomeIndivs.PregnancyID IsNot Nothing Then

                                ' _Application here is the infant's own application, whose
                                ' pregnancy outcome is compared with the woman's pregnancy.
                                If _Application.PregnancyOutcomeID IsNot Nothing Then

                                    'matching the pregnancy of the infant's pregnancy outcome with the woman's pregnancy
                                    If (_Application.PregnancyOutcome IsNot Nothing AndAlso _Application.PregnancyOutcome.PregnancyID IsNot Nothing AndAlso _Application.PregnancyOutcome.PregnancyID.Value = _ApplicationForPregntPregantOutcomeIndivs.PregnancyID) AndAlso CType(_ApplicationForPregntPregantOutcomeIndivs.RiskContactID, Boolean?) Then

                                        _PhysicalDevelopmentContact = _ApplicationForPregntPregantOutcomeIndivs.RiskContact

                                        ' Mirrors the woman branch: it takes the lowest priority
                                        ' ID from the woman's risk contact, excluding 601 entries
                                        ' instead of 702, and gives 0 when none remain.
                                        Dim selectedDeterminationRF = (From _item In _PhysicalDevelopmentContact.RiskContactDetails Where _item.RiskFactor.RiskCode.Code <> "601"
                                                                        Select _item.RiskFactor.PriorityLevel.ID).OrderBy(Function(ID) ID).ToList.FirstOrDefault()
                                        SiblingChildPrevPregOutcome = selectedDeterminationRF


                                    Else
                                        SiblingChildPrevPregOutcome = 0
                                    End If
                                End If
                            End If


                            If SiblingChildPrevPregOutcome > 0 Then
                                Dim _RiskFactor As RiskFactor = Me.GetRiskFactorByPriorityLevel("702", _Age.AgeInMonths, WicCatObj.ID, SiblingChildPrevPregOutcome, False)
                                If _RiskFactor IsNot Nothing Then
                                    AssignedRiskFactors.Add(_RiskFactor)
                                End If
                            End If

                        End If


                    Next

                    Dim _BreastFeedingAssessmentChild As BreastFeedingContact

                    ' Looks up the breastfeeding contact by the infant's ID. If the individual
                    ' were not a child, this would be the empty Child's ID.
                    _BreastFeedingAssessmentChild = BreastFeedingContact.GetBreastFeedingContactForChild(_Child.ID)

                    'Check if Lactation complications risk factors apply
                    If _BreastFeedingAssessmentChild IsNot Nothing Then

                        If _BreastFeedingAssessmentChild.BreastFeedingContactComplications.Count > 0 Then

                            ' Only complications not marked as applying to the woman count toward
                            ' 603. Any number of them adds 603 once.
                            Dim _BreastFeedingComplications As List(Of BreastFeedingContactComplication) = _BreastFeedingAssessmentChild.BreastFeedingContactComplications.Where(Function(_BFC) _BFC.Complication.AppliesToWoman = False).ToList

                            If _BreastFeedingComplications.Count > 0 Then

                                'Child received a specific complication risk factor set -- 603
                                Dim _RiskFactor = Me.GetRiskFactor("603", "1", _Age.AgeInMonths, WicCatObj.ID, ComputeOnlySystemAssigned)
                                If _RiskFactor IsNot Nothing Then
                                    AssignedRiskFactors.Add(_RiskFactor)
                                End If
                            End If

                        End If


                    End If

            End Select

#End Region

            '-------------------- Social Contact Risk Factors ------------------------------------
            If _SocialContact IsNot Nothing Then

                Dim _LowIncomeRiskFactor As RiskFactor = Nothing
                Dim _LowResourcesRiskFactor As RiskFactor = Nothing
                Dim _WICMotherRiskFactor As RiskFactor = Nothing
                Dim _MaternalSubstanceAbuseRiskFactor As RiskFactor = Nothing
                Dim _RecipientOfAbuseRiskFactor As RiskFactor = Nothing
                Dim _LimitedAbilityToFeedRiskFactor As RiskFactor = Nothing

                ' Second batch of lookups, run only when a social contact exists. As with the
                ' first batch, every candidate is fetched up front and filtered below by the
                ' contact's answers.
                StartAsynchronousTasksAndWait(
                    Sub()
                        _LowIncomeRiskFactor = Me.AssignLowIncomeRiskFactor(_Age, WicCatObj, ComputeOnlySystemAssigned)
                    End Sub,
                    Sub()
                        _LowResourcesRiskFactor = Me.AssignLowResourcesRiskFactor(_Age, WicCatObj, ComputeOnlySystemAssigned)

                    End Sub,
                    Sub()
                        _WICMotherRiskFactor = Me.AssignWICMotherRiskFactor(_Age, WicCatObj, ComputeOnlySystemAssigned)

                    End Sub,
                    Sub()
                        _MaternalSubstanceAbuseRiskFactor = Me.AssignMaternalSubstanceAbuseRiskFactor(_Age, WicCatObj, ComputeOnlySystemAssigned)

                    End Sub,
                    Sub()
                        _RecipientOfAbuseRiskFactor = Me.AssignRecipientOfAbuseRiskFactor(_Age, WicCatObj, ComputeOnlySystemAssigned)

                    End Sub,
                    Sub()
                        _LimitedAbilityToFeedRiskFactor = Me.AssignLimitedAbilityToFeedRiskFactor(_Age, WicCatObj, ComputeOnlySystemAssigned)

                    End Sub)


                If _Individual.IsWoman Then
                    ' DirectCast throws InvalidCastException if the woman's social contact is not
                    ' a WomanSocialContact.
                    Dim _WomanSocialContact As WomanSocialContact = DirectCast(_SocialContact, WomanSocialContact)

                    If _WomanSocialContact IsNot Nothing Then

                        If _RecipientOfAbuseRiskFactor IsNot Nothing Then
                            If _WomanSocialContact.IsParticipantAbused Then
                                AssignedRiskFactors.Add(_RecipientOfAbuseRiskFactor)
                            End If
                        End If

                        If _LimitedAbilityToFeedRiskFactor IsNot Nothing Then
                            ' For a woman, being 17 or younger by AgeInYears is enough for 902
                            ' even when no social-contact flag is set. The child branch below has
                            ' no age condition.
                            If _WomanSocialContact.IsParticipantLimitedInAbilityToFeed OrElse _WomanSocialContact.IsParentGaurdianLimitedInAbilityToFeed OrElse _WomanSocialContact.IsMaternalIntellectualDisability OrElse _Age.AgeInYears <= 17 Then
                                AssignedRiskFactors.Add(_LimitedAbilityToFeedRiskFactor)
                            End If
                        End If

                    End If

                ElseIf _Individual.IsChild Then
                    ' DirectCast throws InvalidCastException if the child's social contact is not
                    ' a ChildSocialContact.
                    Dim _ChildSocialContact As ChildSocialContact = DirectCast(_SocialContact, ChildSocialContact)

                    If _ChildSocialContact IsNot Nothing Then

                        If _RecipientOfAbuseRiskFactor IsNot Nothing Then
                            If _ChildSocialContact.IsParticipantAbused Then
                                AssignedRiskFactors.Add(_RecipientOfAbuseRiskFactor)
                            End If
                        End If

                        If _LimitedAbilityToFeedRiskFactor IsNot Nothing Then
                            If _ChildSocialContact.IsParticipantLimitedInAbilityToFeed OrElse _ChildSocialContact.IsParentGaurdianLimitedInAbilityToFeed OrElse _ChildSocialContact.IsMaternalIntellectualDisability Then
                                AssignedRiskFactors.Add(_LimitedAbilityToFeedRiskFactor)
                            End If
                        End If

                        ' 703 is kept only for infants, even though it was looked up for any
                        ' child.
                        If _WicCategory = WicCategory.I Then
                            If _MaternalSubstanceAbuseRiskFactor IsNot Nothing Then
                                If _ChildSocialContact.DidMotherUseAlcoholDrugAbuseDuringRecentPregnancy OrElse _ChildSocialContact.IsMaternalIntellectualDisability Then
                                    AssignedRiskFactors.Add(_MaternalSubstanceAbuseRiskFactor)
                                End If
                            End If
                        End If

                        ' 701 needs the child to be six months or younger. Each nullable answer
                        ' must have a value and be True, so an unanswered question counts as not
                        ' met.
                        If _Age.AgeInMonths <= 6 Then
                            If _WICMotherRiskFactor IsNot Nothing Then
                                If (_ChildSocialContact.WasMotherWICEligibleButDidNotParticipate.HasValue AndAlso _ChildSocialContact.WasMotherWICEligibleButDidNotParticipate.Value) OrElse (_ChildSocialContact.WasMotherWICParticipantDuringPregnancy.HasValue AndAlso _ChildSocialContact.WasMotherWICParticipantDuringPregnancy.Value) Then
                                    AssignedRiskFactors.Add(_WICMotherRiskFactor)
                                End If
                            End If
                        End If

                    End If
                End If
            End If


        ElseIf _Individual Is Nothing Then
            AssignedRiskFactors = Nothing
            Throw New ArgumentException("Individual is nothing")
        End If

        Return AssignedRiskFactors

    End Function

    ''' <summary>
    ''' Adds one factor per inappropriate nutrition practice recorded on the application's dietary
    ''' contact, keyed by that practice's own risk code and internal sub code.
    ''' </summary>
    Public Function AssignInappropriateNutritionPracticesRiskFactors(ByVal _Individual As Individual, ByVal ComputeOnlySystemAssigned As Boolean) As IList(Of RiskFactor)
        Dim AssignedRiskFactors As IList(Of RiskFactor) = New List(Of RiskFactor)

        If _Individual IsNot Nothing Then

            Dim _Application As Application = _Individual.Application
            Dim _RiskContact As DietaryContact = _Application.DietaryContact
            Dim _Woman As Woman = If(_Individual.IsWoman, DirectCast(_Individual, Woman), New Woman)
            Dim _Child As Child = If(_Individual.IsChild, DirectCast(_Individual, Child), New Child)

            Dim _WicCategory As WicCategory = _Individual.GetWICCategory
            Dim WicCatObj As Lookup.WICCategory = Configuration.Current.WICCategories(_WicCategory - 1)

            Dim _Age As New Age(_Individual.DateOfBirth, TormevoDate.Today.Date)

            If _RiskContact IsNot Nothing Then

                'Inappropriate nutrition practices if selected
                If _RiskContact.InappropriateNutritionPractices.Count > 0 Then
                    Dim _RiskFactor As RiskFactor

                    ' Practices are not de-duplicated, so two practices sharing a code each add
                    ' the factor found for that code.
                    For Each _InappropriateNutritionPractice As DietaryContactInappropriateNutritionPractice In _Application.DietaryContact.InappropriateNutritionPractices
                        Dim _LookupInappropriateNutritionPractice As InappropriateNutritionPractice = _InappropriateNutritionPractice.InappropriateNutritionPractice
                        _RiskFactor = Me.GetRiskFactor(_LookupInappropriateNutritionPractice.RiskCode.Code, _LookupInappropriateNutritionPractice.RiskCode.InternalSubCode, _Age.AgeInMonths, WicCatObj.ID, ComputeOnlySystemAssigned)
                        If _RiskFactor IsNot Nothing Then
                            AssignedRiskFactors.Add(_RiskFactor)
                        End If
                    Next

                End If

            End If


        ElseIf _Individual Is Nothing Then
            AssignedRiskFactors = Nothing
            Throw New ArgumentException("Individual is nothing")
        End If


        Return AssignedRiskFactors

    End Function


#End Region

#Region "Risk Factors Assigned based on Woman's Pregnancy Induced Health Condition"

    ''' <summary>
    ''' Only women are handled; any other individual gets an empty list.
    ''' </summary>
    Public Function AssignWomanPregnancyInducedRiskFactors(ByVal _Individual As Individual, ByVal ComputeOnlySystemAssigned As Boolean) As IList(Of RiskFactor)
        Dim AssignedRiskFactors As IList(Of RiskFactor) = New List(Of RiskFactor)

        If _Individual IsNot Nothing Then

            If _Individual.IsWoman Then

                Dim _Application As Application = _Individual.Application
                Dim _Woman As Woman = If(_Individual.IsWoman, DirectCast(_Individual, Woman), New Woman)
                Dim _Pregnancy As Pregnancy = _Application.Pregnancy

                Dim _WicCategory As WicCategory = _Individual.GetWICCategory
                Dim WicCatObj As Lookup.WICCategory = Configuration.Current.WICCategories(_WicCategory - 1)

                Dim _Age As New Age(_Individual.DateOfBirth, TormevoDate.Today.Date)

                ' Needs both a pregnancy on the application and CheckDummyPregnancy returning True
                ' for this individual.
                If _Pregnancy IsNot Nothing AndAlso CheckDummyPregnancy(_Individual) Then

                    If _Pregnancy.WomanPregnancyInducedHealthConditions.Count > 0 Then

                        For Each _WhichIndictorAndRiskPresent As WomanPregnancyInducedHealthCondition In _Pregnancy.WomanPregnancyInducedHealthConditions
                            Dim _LookupHealthCondition As HealthCondition = _WhichIndictorAndRiskPresent.HealthCondition
                            ' Takes the first of the factors returned for the condition's code and
                            ' sub code, or Nothing when the list is empty. Further matches for the
                            ' same code are dropped.
                            Dim _RiskFactor As RiskFactor = GetRiskFactors(_LookupHealthCondition.RiskCode.Code, _LookupHealthCondition.RiskCode.InternalSubCode, _Age.AgeInMonths, WicCatObj.ID, ComputeOnlySystemAssigned).FirstOrDefault
                            If _RiskFactor IsNot Nothing Then
                                AssignedRiskFactors.Add(_RiskFactor)
                            End If
                        Next

                    End If

                End If
            End If


        ElseIf _Individual Is Nothing Then
            AssignedRiskFactors = Nothing
            Throw New ArgumentException("Individual is nothing")
        End If

        Return AssignedRiskFactors

    End Function

#End Region

#Region "Risk Factors Assigned based on Health Condition"

    ''' <summary>
    ''' Women's conditions come from the application's pregnancy, children's from the application's
    ''' pregnancy outcome. Any other individual gets an empty list.
    ''' </summary>
    Public Function AssignMedicalHealthCondRiskFactors(ByVal _Individual As Individual, ByVal ComputeOnlySystemAssigned As Boolean) As IList(Of RiskFactor)
        Dim AssignedRiskFactors As IList(Of RiskFactor) = New List(Of RiskFactor)

        If _Individual IsNot Nothing Then

            Dim _Application As Application = _Individual.Application
            Dim _Woman As Woman = If(_Individual.IsWoman, DirectCast(_Individual, Woman), New Woman)
            Dim _Child As Child = If(_Individual.IsChild, DirectCast(_Individual, Child), New Child)

            Dim _WicCategory As WicCategory = _Individual.GetWICCategory
            Dim WicCatObj As Lookup.WICCategory = Configuration.Current.WICCategories(_WicCategory - 1)

            Dim _Age As New Age(_Individual.DateOfBirth, TormevoDate.Today.Date)

            If _Individual.IsWoman Then

                Dim _Pregnancy As Pregnancy = _Application.Pregnancy

                If _Pregnancy IsNot Nothing AndAlso CheckDummyPregnancy(_Individual) Then

                    If _Pregnancy.WomanMedicalHealthConditions.Count > 0 Then

                        For Each _WhichHealthProblems As WomanMedicalHealthCondition In _Pregnancy.WomanMedicalHealthConditions
                            Dim _LookupHealthCondition As HealthCondition = _WhichHealthProblems.HealthCondition
                            Dim _RiskFactor As RiskFactor = GetRiskFactors(_LookupHealthCondition.RiskCode.Code, _LookupHealthCondition.RiskCode.InternalSubCode, _Age.AgeInMonths, WicCatObj.ID, ComputeOnlySystemAssigned).FirstOrDefault
                            If _RiskFactor IsNot Nothing Then
                                AssignedRiskFactors.Add(_RiskFactor)
                            End If
                        Next

                    End If

                End If

            ElseIf _Individual.IsChild Then  'Health Conditions Assigned to infants and children
                ' Writes to the passed-in individual, because _Child is the same object cast to
                ' Child. The caller sees PregnancyOutcome set after this call.
                _Child.PregnancyOutcome = _Child.Application.PregnancyOutcome

                If _Child.Application.PregnancyOutcome IsNot Nothing Then

                    If _Child.Application.PregnancyOutcome.ChildMedicalHealthConditions.Count > 0 Then

                        For Each _WhichChildHealthProblems As ChildMedicalHealthCondition In _Child.Application.PregnancyOutcome.ChildMedicalHealthConditions
                            Dim _LookupHealthCondition As HealthCondition = _WhichChildHealthProblems.HealthCondition
                            ' Same first-match rule as for women, so each recorded child condition
                            ' adds at most one factor.
                            Dim _RiskFactor As RiskFactor = GetRiskFactors(_LookupHealthCondition.RiskCode.Code, _LookupHealthCondition.RiskCode.InternalSubCode, _Age.AgeInMonths, WicCatObj.ID, ComputeOnlySystemAssigned).FirstOrDefault
                            If _RiskFactor IsNot Nothing Then
                                AssignedRiskFactors.Add(_RiskFactor)
                            End If
                        Next

                    End If

                End If

            End If


        ElseIf _Individual Is Nothing Then
            Throw New ArgumentException("Individual is nothing")
        End If

        Return AssignedRiskFactors

    End Function

    ''' <summary>
    ''' The low income factor for the age and category, or Nothing when the category has none. No
    ''' national risk code covers income; 803, next to homelessness (801) and migrancy (802), is
    ''' the code this engine gives it.
    ''' </summary>
    Private Function AssignLowIncomeRiskFactor(ByVal _Age As Age, ByVal WicCatObj As Lookup.WICCategory, ByVal ComputeOnlySystemAssigned As Boolean) As RiskFactor
        ' The caller's ComputeOnlySystemAssigned flag passes straight through to the lookup, as in
        ' each of the wrappers below.
        Return GetRiskFactor("803", "1", _Age.AgeInMonths, WicCatObj.ID, ComputeOnlySystemAssigned)
    End Function

    ''' <summary>
    ''' The low resources factor for the age and category, or Nothing when the category has none.
    ''' Like low income it has no national code; 804 is the code this engine gives it.
    ''' </summary>
    Private Function AssignLowResourcesRiskFactor(ByVal _Age As Age, ByVal WicCatObj As Lookup.WICCategory, ByVal ComputeOnlySystemAssigned As Boolean) As RiskFactor
        Return GetRiskFactor("804", "1", _Age.AgeInMonths, WicCatObj.ID, ComputeOnlySystemAssigned)
    End Function

    ''' <summary>
    ''' The homelessness factor (risk code 801) for the age and category, or Nothing when the
    ''' category has none.
    ''' </summary>
    Private Function AssignHomeLessRiskFactor(ByVal _Age As Age, ByVal WicCatObj As Lookup.WICCategory, ByVal ComputeOnlySystemAssigned As Boolean) As RiskFactor
        ' The lookup itself has no condition; AssignOtherRiskFactors keeps the result only when
        ' IsIndividualHomeLess holds.
        Return GetRiskFactor("801", "1", _Age.AgeInMonths, WicCatObj.ID, ComputeOnlySystemAssigned)
    End Function

    ''' <summary>
    ''' The migrancy factor (risk code 802) for the age and category, or Nothing when the category
    ''' has none.
    ''' </summary>
    Private Function AssignMigrantFarmWorkerRiskFactor(ByVal _Age As Age, ByVal WicCatObj As Lookup.WICCategory, ByVal ComputeOnlySystemAssigned As Boolean) As RiskFactor
        Return GetRiskFactor("802", "1", _Age.AgeInMonths, WicCatObj.ID, ComputeOnlySystemAssigned)
    End Function

    ''' <summary>
    ''' The recipient of abuse factor (risk code 901) for the age and category, or Nothing when the
    ''' category has none.
    ''' </summary>
    Private Function AssignRecipientOfAbuseRiskFactor(ByVal _Age As Age, ByVal WicCatObj As Lookup.WICCategory, ByVal ComputeOnlySystemAssigned As Boolean) As RiskFactor
        Return GetRiskFactor("901", "1", _Age.AgeInMonths, WicCatObj.ID, ComputeOnlySystemAssigned)
    End Function

    ''' <summary>
    ''' The limited ability to make feeding decisions factor (risk code 902) for the age and
    ''' category, or Nothing when the category has none.
    ''' </summary>
    Private Function AssignLimitedAbilityToFeedRiskFactor(ByVal _Age As Age, ByVal WicCatObj As Lookup.WICCategory, ByVal ComputeOnlySystemAssigned As Boolean) As RiskFactor
        Return GetRiskFactor("902", "1", _Age.AgeInMonths, WicCatObj.ID, ComputeOnlySystemAssigned)
    End Function

    ''' <summary>
    ''' The foster care factor (risk code 903) for the age and category, or Nothing when the
    ''' category has none.
    ''' </summary>
    Private Function AssignFosterCareRiskFactor(ByVal _Age As Age, ByVal WicCatObj As Lookup.WICCategory, ByVal ComputeOnlySystemAssigned As Boolean) As RiskFactor
        ' The six-month window since foster care entry is applied by the caller, not here.
        Return GetRiskFactor("903", "1", _Age.AgeInMonths, WicCatObj.ID, ComputeOnlySystemAssigned)
    End Function

    ''' <summary>
    ''' The environmental tobacco smoke exposure factor (risk code 904) for the age and category, or
    ''' Nothing when the category has none.
    ''' </summary>
    Private Function AssignSmokingRiskFactor(ByVal _Age As Age, ByVal WicCatObj As Lookup.WICCategory, ByVal ComputeOnlySystemAssigned As Boolean) As RiskFactor
        Return GetRiskFactor("904", "1", _Age.AgeInMonths, WicCatObj.ID, ComputeOnlySystemAssigned)
    End Function

    ''' <summary>
    ''' The infant of a WIC mother or of a WIC-eligible mother factor (risk code 701) for the age
    ''' and category, or Nothing when the category has none.
    ''' </summary>
    Private Function AssignWICMotherRiskFactor(ByVal _Age As Age, ByVal WicCatObj As Lookup.WICCategory, ByVal ComputeOnlySystemAssigned As Boolean) As RiskFactor
        ' Looked up for any age. AssignOtherRiskFactors applies the six-month limit and the
        ' mother's WIC answers.
        Return GetRiskFactor("701", "1", _Age.AgeInMonths, WicCatObj.ID, ComputeOnlySystemAssigned)
    End Function

    ''' <summary>
    ''' The infant born of a woman with intellectual disability or alcohol or drug abuse factor
    ''' (risk code 703) for the age and category, or Nothing when the category has none.
    ''' </summary>
    Private Function AssignMaternalSubstanceAbuseRiskFactor(ByVal _Age As Age, ByVal WicCatObj As Lookup.WICCategory, ByVal ComputeOnlySystemAssigned As Boolean) As RiskFactor
        ' The infant-only rule and the substance use or disability answers are checked by the
        ' caller.
        Return GetRiskFactor("703", "1", _Age.AgeInMonths, WicCatObj.ID, ComputeOnlySystemAssigned)
    End Function

#End Region

End Class
