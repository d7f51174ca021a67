' Holds lookup and test helpers used in assigning risk factors. The lookup filters the loaded
' m_RiskFactors list by code, age, WIC category and priority level, optionally only
' system-assigned ones. The date helpers wrap VB DateDiff with the Month and Day intervals
' imported from DateInterval. The other tests read pregnancy weight history and household smoking
' data.
Imports Tormevo.Model.Utility
Imports Microsoft.VisualBasic.DateInterval

Partial Public Class RiskFactorAssignmentEngine
    Inherits ModelBase

    ''' <summary>
    ''' Returns the Risk Factor object associated with a specified Priority Level ID (High, Medium, Low, None)
    ''' </summary>
    Private Function GetRiskFactorByPriorityLevel(Code As String, AgeInMonths As Integer, WICCategoryID As Integer, PriorityLevelId As Integer, ComputeOnlySystemAssigned As Boolean) As RiskFactor

        Dim _RiskFactor As RiskFactor = Nothing

        If ComputeOnlySystemAssigned Then
            ' SingleOrDefault yields Nothing when no factor matches and throws when more than one
            ' does; age matching only checks that the category's LowValue does not exceed
            ' AgeInMonths.
            _RiskFactor = (From _RF In m_RiskFactors
                               Where (_RF.RiskCode.Code = Code) AndAlso (_RF.RiskAgeCategory.LowValue <= AgeInMonths) AndAlso (_RF.WICCategoryID = WICCategoryID) AndAlso (_RF.PriorityLevelID = PriorityLevelId) AndAlso _RF.IsSystemAssigned).SingleOrDefault()
        Else
            _RiskFactor = (From _RF In m_RiskFactors
                               Where (_RF.RiskCode.Code = Code) AndAlso (_RF.RiskAgeCategory.LowValue <= AgeInMonths) AndAlso (_RF.WICCategoryID = WICCategoryID) AndAlso (_RF.PriorityLevelID = PriorityLevelId)).SingleOrDefault()
        End If

        Return _RiskFactor

    End Function

    Public Shared Function CalculateIntervalInMonths(StartDate As System.DateTime, EndDate As System.DateTime) As Integer

        Dim MaybeInt As Long = DateDiff(Month, StartDate, EndDate)

        ' DateDiff with Month counts calendar month boundaries crossed, so one is subtracted when
        ' the end day falls before the start day; Jan 31 to Feb 15 gives 1, then 0.
        If EndDate.Day < StartDate.Day Then
            ' A Feb 29 start ending on Feb 28 a year later stays at 12 rather than dropping to 11.
            If StartDate.Month = 2 AndAlso StartDate.Day = 29 AndAlso EndDate.Month = 2 Then
                If Not (EndDate.Day = 28) Then
                    MaybeInt -= 1
                End If
            Else
                MaybeInt -= 1
            End If
        End If

        Return MaybeInt

    End Function

    Private Function DateDiffInDays(ByVal Date1 As Date, ByVal Date2 As Date) As Integer
        ' Simply call DateDiff() method of VisualBasic and pass the Interval of this call.
        ' day
        Return DateDiff(Day, Date1, Date2)
    End Function

    Private Function HasMultipleWeightEntriesAfter13Wks(ByVal WomanAnthroContact As WomanAnthropometricContact) As Boolean
        Dim _RtnValue As Boolean = False

        ' Needs the current contact past 13 weeks gestation and more than one history item past 13
        ' weeks.
        If WomanAnthroContact.CurrentWeeksGestation > 13 Then
            Dim _ContactHistoryForWoman As List(Of WomanAnthropometricContactHistoryItem) = WomanAnthroContact.Woman.GetAnthropometricContactHistoryForWoman()

            If _ContactHistoryForWoman.Count > 1 Then
                Dim _WeightContactHistoryListAfter13Wks As IEnumerable(Of WomanAnthropometricContactHistoryItem) = _ContactHistoryForWoman.Where(Function(x) x.CurrentWeeksGestation > 13)

                _RtnValue = _WeightContactHistoryListAfter13Wks.Count > 1
            End If
        End If

        Return _RtnValue
    End Function

    Private Function IsSmokerInHousehold(ByVal [Individual] As [Individual], Optional ByVal UseCurrentNicotineUseQuestion As Boolean = False) As Boolean
        Dim _RtnValue As Boolean = False

        Dim _FamilyAssessmentContact As FamilyAssessmentContact = [Individual].Family.FamilyAssessmentContact

        ' With no family assessment contact the result is False whatever the optional flag.
        If Not _FamilyAssessmentContact Is Nothing Then
            If UseCurrentNicotineUseQuestion Then
                _RtnValue = _FamilyAssessmentContact.HasCurrentNicotineUse
            Else
                ' Only other living members count, either as nicotine users by category or by
                ' category ID 4.
                Dim _IsSmokerInHousehold As Boolean = [Individual].Family.LivingIndividuals.Any(Function(x) Not x Is [Individual] AndAlso (x.SmokeCategory.IsUser OrElse x.SmokeCategoryID = 4))
                _RtnValue = _IsSmokerInHousehold
                If Not _IsSmokerInHousehold Then
                    ' Falls back to the recorded household answer, treating an unanswered value as
                    ' False.
                    _RtnValue = _FamilyAssessmentContact.HasSmokerInHouse.HasValue AndAlso _FamilyAssessmentContact.HasSmokerInHouse.Value
                End If
            End If
        End If

        Return _RtnValue
    End Function

End Class
