' Holds the lookup helpers that risk-factor assignment uses: reference tables keyed by child age
' or gestation week, a mapping from operator names to comparison delegates, and queries over the
' shared m_RiskFactors list by code, sub-code, WIC category and age. GetTranslatedRiskFactor
' decides whether a factor survives a change of WIC category, and it finds the replacement through
' the instance GetRiskFactor overload. GetExpectedWeightGain builds on GetChildAverageWeightGain
' by summing its per-day figures. The shared lookups read m_RiskFactors from Shared methods, so
' that list must be a shared member. Several lookups also share the constant
' c_ElevatedBloodLeadLevelCutOffMonths.
Partial Public Class RiskFactorAssignmentEngine
    Inherits ModelBase

    ''' <summary>
    ''' Returns the factor that replaces OldRiskFactor under the new category, or Nothing when the
    ''' factor is dropped. The old code and sub-code are kept, except that 411 becomes 425 for
    ''' category C.
    ''' </summary>
    Private Function GetTranslatedRiskFactor(OldRiskFactor As RiskFactor, _NewWICCategoryCode As WicCategory, AgeInMonths As Integer, WICCategoryID As Integer) As RiskFactor
        Dim _NewRiskFactor As RiskFactor = Nothing
        Dim OldRiskFactorCode As String = OldRiskFactor.RiskCode.Code
        Dim OldISC As String = OldRiskFactor.RiskCode.InternalSubCode
        ' When the old factor has no threshold, -1 is passed on. The instance GetRiskFactor then
        ' matches only a candidate whose threshold unit ID equals -1.
        Dim UnitOfMeasureID As Integer = If(OldRiskFactor.AssignmentThreshold IsNot Nothing, OldRiskFactor.AssignmentThreshold.UnitOfMeasureID, -1)
        ' Codes not listed here, and every empty Case arm below, leave _NewRiskFactor as Nothing,
        ' so the factor is not carried into the new category.
        Select Case OldRiskFactorCode
            'Any factors that are the same benafit should be translated to the new factor code specific to the risk factor.
            Case "101", "111", "133", "303", "304", "311", "312", "320", "321", "331", "332", "333", "335", "337", "339", "371", "401", "427", "501"
                ' Factors in this group carry over only into categories B and N.
                Select Case _NewWICCategoryCode
                    Case WicCategory.P
                    Case WicCategory.B, WicCategory.N
                        ' UnitOfMeasureID is an Integer, so this call binds to the instance
                        ' GetRiskFactor overload and not to the shared one that takes a Boolean.
                        ' It therefore also requires a matching assignment threshold.
                        _NewRiskFactor = GetRiskFactor(OldRiskFactorCode, OldISC, AgeInMonths, WICCategoryID, UnitOfMeasureID)
                    Case WicCategory.I
                    Case WicCategory.C
                End Select
            ' Factors in this group carry over only into category C.
            Case "103", "114", "121", "134", "135", "141", "142", "151", "382", "428"
                Select Case _NewWICCategoryCode
                    Case WicCategory.P
                    Case WicCategory.B
                    Case WicCategory.N
                    Case WicCategory.I
                    Case WicCategory.C
                        _NewRiskFactor = GetRiskFactor(OldRiskFactorCode, OldISC, AgeInMonths, WICCategoryID, UnitOfMeasureID)
                End Select
            Case "201", "211", "341", "342", "343", "344", "345", "346", "347", "348", "349", "351", "352", "353", "354", "355", "356", "357", "358", "359", "360", "361", "362", "363", "381", "502", "801", "802", "901", "902", "903", "904", "352a", "352b"
                ' Factors in this group carry over into B, N and C, but not into P or I.
                Select Case _NewWICCategoryCode
                    Case WicCategory.P
                    Case WicCategory.B, WicCategory.N, WicCategory.C
                        _NewRiskFactor = GetRiskFactor(OldRiskFactorCode, OldISC, AgeInMonths, WICCategoryID, UnitOfMeasureID)
                    Case WicCategory.I
                End Select
            Case "411"
                ' Code 411 is kept only on a move into C, where it is re-expressed as code 425.
                Select Case _NewWICCategoryCode
                    Case WicCategory.P
                    Case WicCategory.B
                    Case WicCategory.N
                    Case WicCategory.I
                    Case WicCategory.C
                        'Romove this if client tells us that 411 should be dropped when transitioning to Child.
                        Dim _CombinedWithCode As String = "425"
                        Dim _CombinedWithISC As String = String.Empty
                        ' The sub-code is shifted up by one for 2 and 3, so 411 sub-code 2 becomes
                        ' 425 sub-code 3. Sub-codes 10 and 11 clear the code so that nothing is
                        ' looked up. Any other sub-code is copied unchanged.
                        If OldISC = "2" Then
                            _CombinedWithISC = "3"
                        ElseIf OldISC = "3" Then
                            _CombinedWithISC = "4"
                        ElseIf OldISC = "10" OrElse OldISC = "11" Then
                            _CombinedWithCode = ""
                            _CombinedWithISC = "0"
                        Else
                            _CombinedWithISC = OldISC
                        End If
                        ' An emptied code means no factor is fetched, and the method returns
                        ' Nothing.
                        If Not String.IsNullOrEmpty(_CombinedWithCode) Then
                            _NewRiskFactor = GetRiskFactor(_CombinedWithCode, _CombinedWithISC, AgeInMonths, WICCategoryID, UnitOfMeasureID)
                        End If
                End Select
            Case "601", "602"
                ' Codes 601 and 602 carry over only into category B.
                Select Case _NewWICCategoryCode
                    Case WicCategory.P
                    Case WicCategory.B
                        _NewRiskFactor = GetRiskFactor(OldRiskFactorCode, OldISC, AgeInMonths, WICCategoryID, UnitOfMeasureID)
                    Case WicCategory.N
                    Case WicCategory.I
                    Case WicCategory.C
                End Select
        End Select
        Return _NewRiskFactor
    End Function

    ''' <summary>
    ''' Looks up an average gain for an age in days. The first True flag wins, tested in the order
    ''' six months, month, week, day, and no True flag gives 0. In every bracket the week figure is
    ''' seven times the day figure. For example, 200 days with only the per-day flag gives 9.
    ''' </summary>
    Private Function GetChildAverageWeightGain(childAgeInDays As Long, getForPerDay As Boolean, getForPerWeek As Boolean, getForPerMonth As Boolean, getForPerSixMonths As Boolean) As Decimal
        Dim AverageWeightGain As Decimal
        ' The brackets must stay in descending order, because Select Case takes the first match.
        ' Age 200 must stop at "> 180" before reaching "> 0".
        Select Case childAgeInDays

            Case Is > 360
                ' A six-month figure exists only above 180 days. Below that, a call with only the
                ' six-month flag returns 0.
                If getForPerSixMonths Then
                    AverageWeightGain = 450
                ElseIf getForPerMonth Then
                    AverageWeightGain = 80
                ElseIf getForPerWeek Then
                    AverageWeightGain = 17.5
                ElseIf getForPerDay Then
                    AverageWeightGain = 2.5
                End If
            Case Is > 180
                If getForPerSixMonths Then
                    AverageWeightGain = 1620
                ElseIf getForPerMonth Then
                    AverageWeightGain = 270
                ElseIf getForPerWeek Then
                    AverageWeightGain = 63
                ElseIf getForPerDay Then
                    AverageWeightGain = 9
                End If
            Case Is > 150
                If getForPerMonth Then
                    AverageWeightGain = 360
                ElseIf getForPerWeek Then
                    AverageWeightGain = 84
                ElseIf getForPerDay Then
                    AverageWeightGain = 12
                End If
            Case Is > 120
                If getForPerMonth Then
                    AverageWeightGain = 420
                ElseIf getForPerWeek Then
                    AverageWeightGain = 98
                ElseIf getForPerDay Then
                    AverageWeightGain = 14
                End If
            Case Is > 90
                If getForPerMonth Then
                    AverageWeightGain = 480
                ElseIf getForPerWeek Then
                    AverageWeightGain = 112
                ElseIf getForPerDay Then
                    AverageWeightGain = 16
                End If
            Case Is > 60
                If getForPerMonth Then
                    AverageWeightGain = 540
                ElseIf getForPerWeek Then
                    AverageWeightGain = 126
                ElseIf getForPerDay Then
                    AverageWeightGain = 18
                End If
            Case Is > 30
                If getForPerMonth Then
                    AverageWeightGain = 750
                ElseIf getForPerWeek Then
                    AverageWeightGain = 175
                ElseIf getForPerDay Then
                    AverageWeightGain = 25
                End If
            ' Days 1 to 30 reuse the 61 to 90 day figures. An age of 0 or less matches no case and
            ' returns 0.
            Case Is > 0
                If getForPerMonth Then
                    AverageWeightGain = 540
                ElseIf getForPerWeek Then
                    AverageWeightGain = 126
                ElseIf getForPerDay Then
                    AverageWeightGain = 18
                End If
        End Select
        Return AverageWeightGain
    End Function

    ''' <summary>
    ''' Returns a monthly gain for a child aged six months or more, and sets RefrenceAgeInMonths to
    ''' the lower bound of the matching bracket. For example, 20 months sets 18 and returns 1. Below
    ''' 6 months nothing matches: the result is 0 and the ByRef argument keeps the caller's value.
    ''' </summary>
    Private Function GetChildOverSixMonthsAverageWeightGain(AgeInMonths As Integer, ByRef RefrenceAgeInMonths As Integer) As Integer
        Dim AverageMonthWeightGain As Integer
        Select Case AgeInMonths

            Case Is >= 60
                RefrenceAgeInMonths = 60
                AverageMonthWeightGain = 1
            Case Is >= 54
                RefrenceAgeInMonths = 54
                AverageMonthWeightGain = 1
            Case Is >= 48
                RefrenceAgeInMonths = 48
                AverageMonthWeightGain = 1
            Case Is >= 42
                RefrenceAgeInMonths = 42
                AverageMonthWeightGain = 1
            Case Is >= 36
                RefrenceAgeInMonths = 36
                AverageMonthWeightGain = 1
            Case Is >= 30
                RefrenceAgeInMonths = 30
                AverageMonthWeightGain = 1
            Case Is >= 24
                RefrenceAgeInMonths = 24
                AverageMonthWeightGain = 1
            Case Is >= 18
                RefrenceAgeInMonths = 18
                AverageMonthWeightGain = 1
            ' The bracket for c_ElevatedBloodLeadLevelCutOffMonths is tested after 18 and before
            ' 9, so it applies only to ages below 18 that reach it.
            Case Is >= c_ElevatedBloodLeadLevelCutOffMonths
                RefrenceAgeInMonths = c_ElevatedBloodLeadLevelCutOffMonths
                AverageMonthWeightGain = 3
            Case Is >= 9
                RefrenceAgeInMonths = 9
                AverageMonthWeightGain = 5
            Case Is >= 6
                RefrenceAgeInMonths = 6
                AverageMonthWeightGain = 7
        End Select
        Return AverageMonthWeightGain
    End Function

    ''' <summary>
    ''' Maps weeks of gestation to a count, taking the first matching threshold from the top. For
    ''' example, 30 weeks is above 29 and gives 2, and 34 weeks gives 4. Thirteen weeks or fewer
    ''' match nothing and return the default 0.
    ''' </summary>
    Private Function GetPrenatalVisitCount(CurrentWeeksInGestation As Integer) As Integer
        Dim _Count As Integer

        Select Case CurrentWeeksInGestation
            Case Is > 33
                _Count = 4
            Case Is > 31
                _Count = 3
            Case Is > 29
                _Count = 2
            Case Is > 21
                _Count = 1
            Case Is > 13
                _Count = 0
        End Select
        Return _Count
    End Function

    ''' <summary>
    ''' Returns True only for a woman whose application has a pregnancy record holding the date her
    ''' category relies on: LMP for P, or a delivery date for B and N. Every other case returns
    ''' False.
    ''' </summary>
    Private Function CheckDummyPregnancy(ByVal Individual As Individual) As Boolean
        If Individual.IsWoman Then
            Dim PregFetch As Pregnancy = Individual.Application.Pregnancy
            If PregFetch IsNot Nothing Then
                Select Case Individual.GetWICCategory()
                    Case WicCategory.P
                        If (PregFetch.LMP.HasValue) Then Return True
                    Case WicCategory.B, WicCategory.N
                        If (PregFetch.DeliveryDate.HasValue) Then Return True
                End Select
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Adds the per-day average for each day after the history contact up to and including the
    ''' current one, so bracket changes apply day by day. For example, ages 178 to 182 add days 179
    ''' and 180 at 12 each and days 181 and 182 at 9 each, for 42. If the current age is not above
    ''' the history age, the loop does not run and the result is 0.
    ''' </summary>
    Private Function GetExpectedWeightGain(CurrentContactAgeInDays As Long, HistoryContactAgeInDays As Long) As Decimal
        Dim _ExpectedGain As Decimal = 0
        Dim Day As Long
        For Day = (HistoryContactAgeInDays + 1) To CurrentContactAgeInDays
            _ExpectedGain += GetChildAverageWeightGain(Day, True, False, False, False)
        Next
        Return _ExpectedGain
    End Function

    ''' <summary>
    ''' The returned delegate compares its first argument against its second, as in a &gt; b. An
    ''' operator name with no Case returns Nothing.
    ''' </summary>
    Public Shared Function GetOperator(OperatorNameEnum As Lookup.Operator.OperatorName) As Func(Of Decimal, Decimal, Boolean)
        Dim GreaterThanOperator As Func(Of Decimal, Decimal, Boolean) = Function(a, b) a > b
        Dim LessThanOperator As Func(Of Decimal, Decimal, Boolean) = Function(a, b) a < b
        Dim LessThanOrEqualOperator As Func(Of Decimal, Decimal, Boolean) = Function(a, b) a <= b
        Dim GreaterThanOrEqualOperator As Func(Of Decimal, Decimal, Boolean) = Function(a, b) a >= b
        Dim EqualOperator As Func(Of Decimal, Decimal, Boolean) = Function(a, b) a = b

        Dim SelectedOperator As Func(Of Decimal, Decimal, Boolean) = Nothing

        Select Case OperatorNameEnum
            Case Lookup.Operator.OperatorName.LESS_THAN
                SelectedOperator = LessThanOperator
            Case Lookup.Operator.OperatorName.LESS_THAN_OR_EQUAL
                SelectedOperator = LessThanOrEqualOperator
            Case Lookup.Operator.OperatorName.GREATER_THAN
                SelectedOperator = GreaterThanOperator
            Case Lookup.Operator.OperatorName.GREATER_THAN_OR_EQUAL
                SelectedOperator = GreaterThanOrEqualOperator
            Case Lookup.Operator.OperatorName.EQUAL
                SelectedOperator = EqualOperator
        End Select
        Return SelectedOperator
    End Function

    ''' <summary>
    ''' Callers must pick code, sub-code, category and age so that at most one factor matches.
    ''' Otherwise SingleOrDefault throws.
    ''' </summary>
    Public Shared Function GetRiskFactor(Code As String, InternalSubCode As String, AgeInMonths As Integer, WICCategoryID As Integer, ComputeOnlySystemAssigned As Boolean) As RiskFactor
        Return GetRiskFactors(Code, InternalSubCode, AgeInMonths, WICCategoryID, ComputeOnlySystemAssigned).SingleOrDefault
    End Function

    Public Shared Function GetRiskFactors(
        Code As String,
        InternalSubCode As String,
        AgeInMonths As Integer,
        WICCategoryID As Integer,
        ComputeOnlySystemAssigned As Boolean) As List(Of RiskFactor)

        ' A child in category C aged 11 months or less is looked up at the age
        ' c_ElevatedBloodLeadLevelCutOffMonths instead of the real one.
        If (WICCategoryID = WicCategory.C) AndAlso (AgeInMonths <= 11) Then
            AgeInMonths = c_ElevatedBloodLeadLevelCutOffMonths
        End If

        Dim _RiskFactorFetch As List(Of RiskFactor) = Nothing
        ' Both queries test only the lower bound of the risk age category. Age 24 therefore
        ' matches categories whose low value is 0, 12 or 24 alike. The only difference between the
        ' two branches is the extra IsSystemAssigned filter.
        If ComputeOnlySystemAssigned Then
            _RiskFactorFetch = (From _RF In m_RiskFactors
                                Where _RF.RiskCode.Code = Code AndAlso
                                      _RF.RiskCode.InternalSubCode = InternalSubCode AndAlso
                                      _RF.WicCategoryID = WICCategoryID AndAlso
                                      _RF.RiskAgeCategory.LowValue <= AgeInMonths AndAlso
                                      _RF.IsSystemAssigned).ToList
        Else
            _RiskFactorFetch = (From _RF In m_RiskFactors
                                Where _RF.RiskCode.Code = Code AndAlso
                                      _RF.RiskCode.InternalSubCode = InternalSubCode AndAlso
                                      _RF.WicCategoryID = WICCategoryID AndAlso
                                      _RF.RiskAgeCategory.LowValue <= AgeInMonths).ToList
        End If
        Return _RiskFactorFetch
    End Function

    ''' <summary>
    ''' Adds a threshold filter: the factor must have a threshold with a positive UnitTotalMonths
    ''' and the given unit ID. FirstOrDefault takes the first match in m_RiskFactors order and never
    ''' throws when several match.
    ''' </summary>
    Public Function GetRiskFactor(Code As String, InternalSubCode As String, AgeInMonths As Integer, WICCategoryID As Integer, UnitOfMeasureID As Integer) As RiskFactor
        Return (From _RF In m_RiskFactors
                             Where _RF.RiskCode.Code = Code AndAlso
                                   _RF.RiskCode.InternalSubCode = InternalSubCode AndAlso
                                   _RF.WicCategoryID = WICCategoryID AndAlso
                                   _RF.RiskAgeCategory.LowValue <= AgeInMonths AndAlso
                                   _RF.AssignmentThreshold IsNot Nothing AndAlso
                                   _RF.AssignmentThreshold.UnitTotalMonths > 0 AndAlso
                                   _RF.AssignmentThreshold.UnitOfMeasureID = UnitOfMeasureID
                                   ).FirstOrDefault
    End Function

    ''' <summary>
    ''' The category's single factor for one pregnancy check (see the overload of GetRiskFactors
    ''' below); SingleOrDefault throws if the check's code and sub-code give several.
    ''' </summary>
    Public Shared Function GetRiskFactor(WICCategory As Lookup.WICCategory, RiskFactorType As RiskFactorTypeEnum, RiskFactorSubType As RiskFactorSubTypeEnum, ComputeOnlySystemAssigned As Boolean) As RiskFactor
        Return GetRiskFactors(WICCategory, RiskFactorType, RiskFactorSubType, ComputeOnlySystemAssigned).SingleOrDefault
    End Function

    ''' <summary>
    ''' The category's factors for one pregnancy check of AssignClinicalOrMedicalRiskFactors. The
    ''' check names its national risk code (internal sub-code 1); the three fetal-loss counts share
    ''' 321 so that it is added once, and the stillbirth weights, which carry thresholds of their
    ''' own, are 321 sub-code 2. The checks pass no age, so every risk age category counts.
    ''' </summary>
    Public Shared Function GetRiskFactors(WICCategory As Lookup.WICCategory, RiskFactorType As RiskFactorTypeEnum, RiskFactorSubType As RiskFactorSubTypeEnum, ComputeOnlySystemAssigned As Boolean) As List(Of RiskFactor)
        ' A Code left as Nothing marks a type or subtype with no mapping.
        Dim Code As String = Nothing
        Dim InternalSubCode As String = "1"
        Select Case RiskFactorType
            Case RiskFactorTypeEnum.PREGNANCY_MSNFOD_MEDICALHISTORY
                ' Subtypes not listed under the medical-history type leave Code as Nothing.
                Select Case RiskFactorSubType
                    Case RiskFactorSubTypeEnum.PRETERMBELOW38WEEKS_MEDASSISTED
                        Code = "311"
                    Case RiskFactorSubTypeEnum.LOWBIRTHWEIGHTBABY_NOT1STORPREVASSIST
                        Code = "312"
                    Case RiskFactorSubTypeEnum.MEDICAL_EXPLANATION, RiskFactorSubTypeEnum.SEIZURE_DISORDER, RiskFactorSubTypeEnum.RETAINED_PLACENTA
                        Code = "321"
                    Case RiskFactorSubTypeEnum.STILLBIRHT
                        Code = "321"
                        InternalSubCode = "2"
                End Select
            Case RiskFactorTypeEnum.PREGNANCY_PRENATAL_AGEATCONCEPTION
                Code = "331"
            Case RiskFactorTypeEnum.PREGNANCY_PRENATAL_LESS18MONTHSBWPREGNANCY
                Code = "332"
            Case RiskFactorTypeEnum.PREGNANCY_PRENATAL_HIGHPARITY_YOUNGAGE
                Code = "333"
            Case RiskFactorTypeEnum.PREGNANCY_MSNFOD_PRENATALCARE_START
                Code = "334"
            Case RiskFactorTypeEnum.PREGNANCY_PRENATAL_MORETHAN2FETUS
                Code = "335"
            Case RiskFactorTypeEnum.PREGNANCY_POSTPARTUM_STILLBREASTFEEDING_CURRENTLY
                Code = "338"
            Case RiskFactorTypeEnum.PREGNANCY_POSTPARTUM_SMOKERINHOUSEHOLD
                Code = "371"
        End Select
        ' An unmapped check returns an empty list rather than querying with a Nothing code.
        If Code Is Nothing Then Return New List(Of RiskFactor)
        ' Integer.MaxValue passes every lower bound. Because it is above 11, it also skips the
        ' category C age rewrite in the overload it calls.
        Return GetRiskFactors(Code, InternalSubCode, Integer.MaxValue, WICCategory.ID, ComputeOnlySystemAssigned)
    End Function
End Class
