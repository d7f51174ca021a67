''' <summary>
''' Turns per-WIC-category annual growth rates into a participation multiplier that grows linearly
''' with the months elapsed since a start month, and leaves food cost unchanged by returning 1.
''' AdjustmentToParticipation keeps two per-instance caches, one of computed multipliers and one of
''' looked-up participation months, and neither is ever cleared. When a category is given, its own
''' rate is applied directly. Otherwise the start month's participation counts for the state agency
''' are grown category by category, and the result is expressed as a ratio to the original total.
''' AddOrUpdate saves the component and its details through the finance data service and writes the
''' generated IDs back onto them.
''' </summary>
<System.Runtime.Serialization.DataContract()> _
Public Class ForecastComponentParticipationGrowth
    Inherits ForecastComponentBaseClass

    Private m_ForecastComponentID As Integer
    Private m_ForecastComponentParticipationGrowthDetails As List(Of ForecastComponentParticipationGrowthDetail)

    <System.Runtime.Serialization.DataMember()> _
    Public Property ForecastComponentID() As Integer
        Get
            Return m_ForecastComponentID
        End Get
        Set(ByVal value As Integer)
            ' Setting the ID also copies it onto ForecastComponent.ID, so the base class's
            ' component carries the same key.
            m_ForecastComponentID = value
            ForecastComponent.ID = value
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()> _
    Public Property ForecastComponentParticipationGrowthDetails As List(Of ForecastComponentParticipationGrowthDetail)
        Get
            ' The getter never returns Nothing, even after Nothing was set, so the LINQ queries in
            ' AdjustmentToParticipation run without a null check.
            If m_ForecastComponentParticipationGrowthDetails Is Nothing Then
                m_ForecastComponentParticipationGrowthDetails = New List(Of ForecastComponentParticipationGrowthDetail)
            End If
            Return m_ForecastComponentParticipationGrowthDetails
        End Get
        Set(value As List(Of ForecastComponentParticipationGrowthDetail))
            m_ForecastComponentParticipationGrowthDetails = value
        End Set
    End Property

    ''' <summary>
    ''' Keyed by (ParticipationMonthID, StartParticipationMonthID, WicCategory). Because
    ''' stateAgencyID is not in the key, a multiplier computed for one agency is returned for later
    ''' calls with the same three values and any agency.
    ''' </summary>
    Private Property CachedParticipationAdjustments() As Dictionary(Of Tuple(Of Integer, Integer, Byte?), Decimal)
    ''' <summary>
    ''' Month lookups are cached by ID, including Nothing results, so each ID is fetched at most
    ''' once per instance.
    ''' </summary>
    Private Property CachedParticipationMonths() As Dictionary(Of Integer, ParticipationMonth)

    Public Overrides Function AdjustmentToFoodCost(ByVal stateAgencyID As Integer, ByVal ParticipationMonthID As Integer, ByVal StartParticipationMonthID As Integer, Optional ByVal WicCategory As System.Nullable(Of Byte) = Nothing, Optional ByVal FoodCategory As FoodCategory = Nothing) As Decimal
        ' 1 is the no-change value, the same one AdjustmentToParticipation returns when no growth
        ' applies.
        Return 1
    End Function


    Public Overrides Function AdjustmentToParticipation(ByVal stateAgencyID As Integer, ByVal ParticipationMonthID As Integer, ByVal StartParticipationMonthID As Integer, Optional ByVal WicCategory As System.Nullable(Of Byte) = Nothing) As Decimal
        If CachedParticipationAdjustments Is Nothing Then CachedParticipationAdjustments = New Dictionary(Of Tuple(Of Integer, Integer, Byte?), Decimal)
        If CachedParticipationMonths Is Nothing Then CachedParticipationMonths = New Dictionary(Of Integer, ParticipationMonth)
        Dim Key As Tuple(Of Integer, Integer, Byte?) = New Tuple(Of Integer, Integer, Byte?)(ParticipationMonthID, StartParticipationMonthID, WicCategory)
        ' Only results that reach the end of the calculation are stored, so each early return of 1
        ' below is recomputed on every call.
        If CachedParticipationAdjustments.ContainsKey(Key) Then
            Return CachedParticipationAdjustments(Key)
        End If


        Dim CurrentParticipationMonth As ParticipationMonth
        If CachedParticipationMonths.ContainsKey(ParticipationMonthID) Then
            CurrentParticipationMonth = CachedParticipationMonths(ParticipationMonthID)
        Else
            CurrentParticipationMonth = ParticipationMonth.GetParticipationMonth(ParticipationMonthID)
            CachedParticipationMonths.Add(ParticipationMonthID, CurrentParticipationMonth)
        End If
        Dim StartParticipationMonth As ParticipationMonth
        If CachedParticipationMonths.ContainsKey(StartParticipationMonthID) Then
            StartParticipationMonth = CachedParticipationMonths(StartParticipationMonthID)
        Else
            StartParticipationMonth = ParticipationMonth.GetParticipationMonth(StartParticipationMonthID)
            CachedParticipationMonths.Add(StartParticipationMonthID, StartParticipationMonth)
        End If


        ' An unknown month on either side means no growth is applied.
        If CurrentParticipationMonth Is Nothing = True Or StartParticipationMonth Is Nothing = True Then
            Return 1
        End If

        ' Both months are set to their first day, so DateDiff counts whole calendar months between
        ' them.
        Dim CurrentDate As New Date(CurrentParticipationMonth.Year, CurrentParticipationMonth.Month, 1)
        Dim StartDate As New Date(StartParticipationMonth.Year, StartParticipationMonth.Month, 1)

        ' The start month itself and any earlier month get no growth.
        If CurrentDate <= StartDate Then
            Return 1
        Else
            Dim ParticipationAdjustment As Decimal = 1

            ' A category value of 0 is treated like no category and takes the weighted path below.
            If WicCategory.HasValue AndAlso WicCategory.Value > 0 Then
                ' SingleOrDefault gives Nothing when no detail has this category and throws if two
                ' details share it, so category IDs must be unique in the details list.
                Dim GrowthTrend As ForecastComponentParticipationGrowthDetail = ForecastComponentParticipationGrowthDetails.Where(Function(_Item) _Item.WICCategoryID = WicCategory.Value).SingleOrDefault
                If GrowthTrend IsNot Nothing Then
                    ' Growth is linear, not compounded. A rate of 0.06 from January to April gives
                    ' 0.06 / 12 * 3 + 1 = 1.015. A category with no detail keeps the default of 1.
                    ParticipationAdjustment = (GrowthTrend.GrowthRate / 12 * DateDiff(DateInterval.Month, StartDate, CurrentDate)) + 1
                End If
            Else
                ' Weights come from the start month's counts for this state agency, not from the
                ' current month's counts.
                Dim AllCategories As List(Of MonthlyTotalWICCategory) = MonthlyTotalWICCategory.GetByParticipationMonthID(stateAgencyID, StartParticipationMonthID)

                If AllCategories Is Nothing OrElse AllCategories.Count = 0 Then
                    Return 1
                End If

                Dim TotalParticipationCount As Integer = AllCategories.Sum(Function(e) e.ParticipationCount)
                ' A zero total would divide by zero at the end, so 1 is returned instead.
                If TotalParticipationCount = 0 Then
                    Return 1
                End If
                Dim AdjustedParticipantCount As Integer = 0

                For Each _Item As MonthlyTotalWICCategory In AllCategories
                    ' Details are matched on each row's FoodClassification category, and the same
                    ' uniqueness rule as above applies.
                    Dim WICGrowthTrend As ForecastComponentParticipationGrowthDetail = ForecastComponentParticipationGrowthDetails.Where(Function(_Item2) _Item2.WICCategoryID = _Item.FoodClassification.ctWicCategoryID).SingleOrDefault
                    If WICGrowthTrend IsNot Nothing Then
                        ' Each category's growth is converted to Integer before it is added. This
                        ' rounds to the nearest whole number, with ties going to even.
                        AdjustedParticipantCount += _Item.ParticipationCount + CType((_Item.ParticipationCount * (WICGrowthTrend.GrowthRate / 12 * DateDiff(DateInterval.Month, StartDate, CurrentDate))), Integer)
                    Else
                        AdjustedParticipantCount += _Item.ParticipationCount
                    End If
                Next

                ' This equals AdjustedParticipantCount / TotalParticipationCount. Over 6 months,
                ' 1000 participants at rate 0.12 grow by 60 to 1060, and 500 with no detail stay
                ' at 500, so 1560 / 1500 = 1.04.
                ParticipationAdjustment = (CDec(AdjustedParticipantCount - TotalParticipationCount) / TotalParticipationCount) + 1
            End If

            ' The ContainsKey check at the top means the key is new here, so Add does not throw.
            CachedParticipationAdjustments.Add(Key, ParticipationAdjustment)
            Return ParticipationAdjustment
        End If
    End Function

    Public Sub AddOrUpdate()
        Dim ForecastComponentParticipationGrowthDetailIDs As New List(Of Integer)
        Dim ForecastComponentID As Integer
        ' The service receives this object, an Integer and an empty list. Whatever values they
        ' hold after the call are taken as the component ID and the detail IDs.
        ID = DataServicesFactory.GetFinanceDataService.AddOrUpdateForecastComponentParticipationGrowth(Me, ForecastComponentID, ForecastComponentParticipationGrowthDetailIDs)
        ' This assignment goes through the property setter, which also updates
        ' ForecastComponent.ID.
        Me.ForecastComponentID = ForecastComponentID
        ' Detail IDs are matched by position, so the service must return them in the same order as
        ' ForecastComponentParticipationGrowthDetails. A returned list longer than the details
        ' raises an index error, and details past its end keep their old IDs.
        For i As Integer = 0 To ForecastComponentParticipationGrowthDetailIDs.Count - 1 Step 1
            ForecastComponentParticipationGrowthDetails(i).ID = ForecastComponentParticipationGrowthDetailIDs(i)
            ' Each updated detail is linked to the ID just returned for this component.
            ForecastComponentParticipationGrowthDetails(i).ForecastComponentParticipationGrowthID = ID
        Next
    End Sub

    Public Shared Function GetAllParticipationGrowthForecastComponents() As IList(Of ForecastComponentParticipationGrowth)
        ' Loads every participation growth component through the finance data service.
        Return DataServicesFactory.GetFinanceDataService().GetAllParticipationGrowthForecastComponents()
    End Function

End Class
