' Projects a state agency's monthly and yearly participation, food cost, rebate and third-party
' reimbursement figures. It multiplies adjustment factors from the selected forecast components
' onto a starting closed month and its per-category totals. Cached lookups (funding, fiscal year,
' recent closes, category totals, third-party percentages) feed InitializeMonthlyProjections,
' which builds one Projection per month. RunMonthlyProjection then applies the factors and
' ApplyMonthlyProjection turns them into values, after which the rebate correction runs and
' RunYearProjection averages the months into YearProjection. The shared state is
' m_MonthlyProjections and the cached starting points: the private GetMonthlyProjections overload
' swaps the list in only while it runs, and the starting points, once found, are reused by both
' RunProjection overloads.
Imports System.Runtime.Serialization

<DataContract()>
Partial Public Class ForecastModel
    Inherits ModelBase

    ''' <summary>
    ''' Leaves StateAgencyID at 0, so it must be set before any lazily loaded property below is
    ''' read, since each of them queries by agency.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Every agency-filtered query in this class reads StateAgencyID, so the value given here
    ''' decides which agency's closes, totals, funding and percentages are loaded.
    ''' </summary>
    Public Sub New(stateAgencyID As Integer)
        Me.StateAgencyID = stateAgencyID
    End Sub

#Region "Partial Properties"
    ''' <summary>
    ''' This flag ensures that monthly projection was run before it is accessed
    ''' </summary>
    ''' <remarks></remarks>
    Private m_IsProjected As Boolean = False

    Private _StateAgencyID As Integer
    <DataMember()>
    Public Property StateAgencyID() As Integer
        Get
            Return _StateAgencyID
        End Get
        Set(value As Integer)
            _StateAgencyID = value
        End Set
    End Property

    Private _Name As String
    <DataMember()>
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    ''' <summary>
    ''' Each component ID is nullable, and Nothing means that component is not part of the model;
    ''' the object properties further down rewrite these IDs whenever their object is assigned.
    ''' </summary>
    Private _ForecastComponentFoodCostInflationID As Nullable(Of Integer)
    <DataMember()>
    Public Property ForecastComponentFoodCostInflationID() As Nullable(Of Integer)
        Get
            Return _ForecastComponentFoodCostInflationID
        End Get
        Set(value As Nullable(Of Integer))
            _ForecastComponentFoodCostInflationID = value
        End Set
    End Property

    Private _ForecastComponentFoodCostSeasonalityID As Nullable(Of Integer)
    ''' <summary>
    ''' This is review for unused 798 and debug code
    ''' </summary>
    ''' <remarks>Sprint 15</remarks>
    <DataMember()>
    Public Property ForecastComponentFoodCostSeasonalityID() As Nullable(Of Integer)
        Get
            Return _ForecastComponentFoodCostSeasonalityID
        End Get
        Set(value As Nullable(Of Integer))
            _ForecastComponentFoodCostSeasonalityID = value
        End Set
    End Property

    Private _ForecastComponentFoodBasketID As Nullable(Of Integer)
    <DataMember()>
    Public Property ForecastComponentFoodBasketID() As Nullable(Of Integer)
        Get
            Return _ForecastComponentFoodBasketID
        End Get
        Set(value As Nullable(Of Integer))
            _ForecastComponentFoodBasketID = value
        End Set
    End Property

    Private _ForecastComponentParticipationTrendByMonthID As Nullable(Of Integer)
    <DataMember()>
    Public Property ForecastComponentParticipationTrendByMonthID() As Nullable(Of Integer)
        Get
            Return _ForecastComponentParticipationTrendByMonthID
        End Get
        Set(value As Nullable(Of Integer))
            _ForecastComponentParticipationTrendByMonthID = value
        End Set
    End Property

    Private _ForecastComponentParticipationGrowthID As Nullable(Of Integer)
    <DataMember()>
    Public Property ForecastComponentParticipationGrowthID() As Nullable(Of Integer)
        Get
            Return _ForecastComponentParticipationGrowthID
        End Get
        Set(value As Nullable(Of Integer))
            _ForecastComponentParticipationGrowthID = value
        End Set
    End Property

    Private _ForecastComponentWaitListID As Nullable(Of Integer)
    <DataMember()>
    Public Property ForecastComponentWaitListID() As Nullable(Of Integer)
        Get
            Return _ForecastComponentWaitListID
        End Get
        Set(value As Nullable(Of Integer))
            _ForecastComponentWaitListID = value
        End Set
    End Property

    Private _ForecastComponentRebateContractChangeID As Nullable(Of Integer)
    <DataMember()>
    Public Property ForecastComponentRebateContractChangeID() As Nullable(Of Integer)
        Get
            Return _ForecastComponentRebateContractChangeID
        End Get
        Set(value As Nullable(Of Integer))
            _ForecastComponentRebateContractChangeID = value
        End Set
    End Property

    ''' <summary>
    ''' Serialized with the rest of the model; nothing else in this class reads it.
    ''' </summary>
    Private _Is798Model As Boolean
    <DataMember()>
    Public Property Is798Model() As Boolean
        Get
            Return _Is798Model
        End Get
        Set(value As Boolean)
            _Is798Model = value
        End Set
    End Property

    Private _CommentThreadID As Nullable(Of Integer)
    <DataMember()>
    Public Property CommentThreadID As Nullable(Of Integer)
        Get
            Return _CommentThreadID
        End Get
        Set(value As Nullable(Of Integer))
            _CommentThreadID = value
        End Set
    End Property

    ''' <summary>
    ''' Each component setter also writes the matching ID through GetID, so assigning Nothing clears
    ''' the ID. Setting an ID alone does not load its object; only LoadForecastComponents does that,
    ''' and only for food cost inflation.
    ''' </summary>
    Private m_ForecastComponentFoodCostInflation As ForecastComponentFoodCostInflation
    <DataMember()>
    Public Overridable Property ForecastComponentFoodCostInflation() As ForecastComponentFoodCostInflation
        Get
            Return m_ForecastComponentFoodCostInflation
        End Get
        Set(value As ForecastComponentFoodCostInflation)
            m_ForecastComponentFoodCostInflation = value
            ForecastComponentFoodCostInflationID = GetID(value)
        End Set
    End Property

    ''' <summary>
    ''' This property is named ForecastComponentSeasonalityFoodCost, but its setter writes
    ''' ForecastComponentFoodCostSeasonalityID, so both names must change together.
    ''' </summary>
    Private m_ForecastComponentSeasonalityFoodCost As ForecastComponentSeasonalityFoodCost
    ''' <summary>
    ''' This is review for unused 798 and debug code
    ''' </summary>
    ''' <remarks>Sprint 15</remarks>
    <DataMember()>
    Public Overridable Property ForecastComponentSeasonalityFoodCost() As ForecastComponentSeasonalityFoodCost
        Get
            Return m_ForecastComponentSeasonalityFoodCost
        End Get
        Set(value As ForecastComponentSeasonalityFoodCost)
            m_ForecastComponentSeasonalityFoodCost = value
            ForecastComponentFoodCostSeasonalityID = GetID(value)
        End Set
    End Property

    Private m_ForecastComponentFoodBasket As ForecastComponentFoodBasket
    <DataMember()>
    Public Overridable Property ForecastComponentFoodBasket() As ForecastComponentFoodBasket
        Get
            Return m_ForecastComponentFoodBasket
        End Get
        Set(value As ForecastComponentFoodBasket)
            m_ForecastComponentFoodBasket = value
            ForecastComponentFoodBasketID = GetID(value)
        End Set
    End Property

    Private m_ForecastComponentParticipationTrendByMonth As ForecastComponentParticipationTrendByMonth
    <DataMember()>
    Public Overridable Property ForecastComponentParticipationTrendByMonth() As ForecastComponentParticipationTrendByMonth
        Get
            Return m_ForecastComponentParticipationTrendByMonth
        End Get
        Set(value As ForecastComponentParticipationTrendByMonth)
            m_ForecastComponentParticipationTrendByMonth = value
            ForecastComponentParticipationTrendByMonthID = GetID(value)
        End Set
    End Property

    Private m_ForecastComponentParticipationGrowth As ForecastComponentParticipationGrowth
    <DataMember()>
    Public Overridable Property ForecastComponentParticipationGrowth() As ForecastComponentParticipationGrowth
        Get
            Return m_ForecastComponentParticipationGrowth
        End Get
        Set(value As ForecastComponentParticipationGrowth)
            m_ForecastComponentParticipationGrowth = value
            ForecastComponentParticipationGrowthID = GetID(value)
        End Set
    End Property

    Private m_ForecastComponentWaitList As ForecastComponentWaitList
    <DataMember()>
    Public Overridable Property ForecastComponentWaitList() As ForecastComponentWaitList
        Get
            Return m_ForecastComponentWaitList
        End Get
        Set(value As ForecastComponentWaitList)
            m_ForecastComponentWaitList = value
            ForecastComponentWaitListID = GetID(value)
        End Set
    End Property

    Private m_ForecastComponentRebateContract As ForecastComponentRebateContractChange
    <DataMember()>
    Public Overridable Property ForecastComponentRebateContractChange() As ForecastComponentRebateContractChange
        Get
            Return m_ForecastComponentRebateContract
        End Get
        Set(value As ForecastComponentRebateContractChange)
            ' The ID is taken from the object's own ID through GetID, so a component whose ID is
            ' still 0 stores 0 here, not Nothing.
            m_ForecastComponentRebateContract = value
            'In past, we have issues related to ID = 0
            ForecastComponentRebateContractChangeID = GetID(value)
        End Set
    End Property

    ''' <summary>
    ''' The getter replaces a Nothing list with a new empty one on every read, so readers never get
    ''' Nothing even after the setter stores it. AddOrUpdate relies on this list's order when it
    ''' copies IDs back.
    ''' </summary>
    Private m_ForecastComponentExternalFactors As List(Of ForecastModelForecastComponentExternalFactor)
    <DataMember()>
    Public Overridable Property ForecastModelForecastComponentExternalFactors() As List(Of ForecastModelForecastComponentExternalFactor)
        Get
            If m_ForecastComponentExternalFactors Is Nothing Then
                m_ForecastComponentExternalFactors = New List(Of ForecastModelForecastComponentExternalFactor)
            End If
            Return m_ForecastComponentExternalFactors
        End Get
        Set(value As List(Of ForecastModelForecastComponentExternalFactor))
            m_ForecastComponentExternalFactors = value
        End Set
    End Property
#End Region '#Region "Partial Properties"

#Region "Properites To Support Forecast Input UI and Business Logic"
    ''' <summary>
    ''' Loaded on first read and then kept for the object's lifetime, so one model instance keeps
    ''' using the same federal year even if the calendar moves on.
    ''' </summary>
    Private m_CurrentFederalFiscalYear As FiscalYear

    Public ReadOnly Property CurrentFederalFiscalYear As FiscalYear
        Get
            If m_CurrentFederalFiscalYear Is Nothing Then
                m_CurrentFederalFiscalYear = FiscalYear.GetCurrent(YearTypeEnum.Federal)
            End If
            Return m_CurrentFederalFiscalYear
        End Get
    End Property

    Private m_FederalFunding As Decimal
    Public ReadOnly Property FederalFunding As Decimal
        Get
            ' Zero doubles as the not-yet-loaded marker, so an agency whose allocation really is 0
            ' triggers both lookups again on every read.
            If m_FederalFunding = 0 Then
                ' The fund is chosen by the federal award category as of today, and the amount is
                ' then read for this agency and the current federal fiscal year.
                Dim FundID As Integer = Fund.GetFundIDByExpenseRevenueCategory(Lookup.ExpenseRevenueCategory.Category.FederalAward, TormevoDate.Today.Date)
                m_FederalFunding = GrantAllocation.GetFundAmountByFiscalYear(StateAgencyID, FundID, CurrentFederalFiscalYear.ID)
            End If
            Return m_FederalFunding
        End Get
    End Property

    Private m_RecentOneYearMonthEndCloses As IList(Of MonthEndClose)
    Public ReadOnly Property RecentOneYearMonthEndCloses As IList(Of MonthEndClose)
        Get
            If m_RecentOneYearMonthEndCloses Is Nothing Then
                ' Cached on first use; both the lazy MonthlyProjections list and RunProjection's
                ' starting-point search read this same list.
                m_RecentOneYearMonthEndCloses = MonthEndClose.GetRecentOneYearMonthEndCloses()
            End If
            Return m_RecentOneYearMonthEndCloses
        End Get
    End Property


    Private m_RecentOneYearWICCategoryMonthlyTotals As IList(Of MonthlyTotalWICCategory)
    Public ReadOnly Property RecentOneYearWICCategoryMonthlyTotals As IList(Of MonthlyTotalWICCategory)
        Get
            If m_RecentOneYearWICCategoryMonthlyTotals Is Nothing Then
                ' Filtered by this model's agency and cached. It seeds both the per-month category
                ' rows in MonthlyProjections and the category starting point in RunProjection.
                m_RecentOneYearWICCategoryMonthlyTotals = MonthlyTotalWICCategory.GetRecentOneYearWICCategoryMonthlyTotals(StateAgencyID)
            End If
            Return m_RecentOneYearWICCategoryMonthlyTotals
        End Get
    End Property


    Private m_YearProjection As Projection


    Public ReadOnly Property YearProjection As Projection
        Get
            If m_YearProjection Is Nothing Then
                ' Built once from the federal funding. Both halves get a full set of zero-valued
                ' category rows, so RunWICCategoryYearlyProjection finds a row to overwrite
                ' instead of adding one.
                m_YearProjection = New Projection(Me.FederalFunding)
                m_YearProjection.Current.WICCategoryMonthlyTotals = CreateDefaultWICCategoryMonthlyTotals(1)
                m_YearProjection.Projected.WICCategoryMonthlyTotals = CreateDefaultWICCategoryMonthlyTotals(1)
            End If
            Return m_YearProjection
        End Get
    End Property

    Private m_ThirdPartyReimbursementPercentages As List(Of ThirdPartyReimbursementPercentage)
    Public ReadOnly Property ThirdPartyPercentages As List(Of ThirdPartyReimbursementPercentage)
        Get
            If m_ThirdPartyReimbursementPercentages Is Nothing Then
                ' The percentages come from the agency's last closed month before the current
                ' month, found through GetLastClosedMonth with today as the start, and are cached
                ' for every later ApplyMonthlyProjection call.
                Dim LastClosedMonth As MonthEndClose = GetLastClosedMonth(TormevoDate.Today, TormevoDate.Today)
                m_ThirdPartyReimbursementPercentages = DataServicesFactory.GetFinanceDataService.CalculateThirdPartyReimbursementCategoryPercentages(StateAgencyID, LastClosedMonth.ParticipationMonthID)
            End If
            Return m_ThirdPartyReimbursementPercentages
        End Get
    End Property


    ''' <summary>
    ''' Both RunMonthlyProjection overloads iterate whatever list this field holds, so swapping it
    ''' decides which months a run touches.
    ''' </summary>
    Private m_MonthlyProjections As IList(Of Projection)

    Public Property MonthlyProjections() As IList(Of Projection)
        Get
            ' This is built lazily for the current federal year from the recent one-year data. The
            ' GetMonthlyProjections overloads replace it only while they run and then restore it.
            If m_MonthlyProjections Is Nothing Then
                ' The range is the current federal year's start and end dates, and the months are
                ' fed from the recent one-year closes and category totals, not from a query for
                ' that exact year.
                m_MonthlyProjections = InitializeMonthlyProjections(CurrentFederalFiscalYear.StartDate,
                                                                  CurrentFederalFiscalYear.EndDate,
                                                                  RecentOneYearMonthEndCloses,
                                                                  RecentOneYearWICCategoryMonthlyTotals)
            End If
            Return m_MonthlyProjections
        End Get
        Set(value As IList(Of Projection))
            m_MonthlyProjections = value
        End Set
    End Property

    ''' <summary>
    ''' A new list is built on each read, so adding to or removing from it does not change the
    ''' model. Food basket is added last, after the external factors, and only non-Nothing
    ''' components are included.
    ''' </summary>
    Public ReadOnly Property SelectedForecastComponents As IList(Of ForecastComponentBaseClass)
        Get
            Dim ReturnList As New List(Of ForecastComponentBaseClass)
            If Me.ForecastComponentFoodCostInflation IsNot Nothing Then ReturnList.Add(Me.ForecastComponentFoodCostInflation)
            If Me.ForecastComponentSeasonalityFoodCost IsNot Nothing Then ReturnList.Add(Me.ForecastComponentSeasonalityFoodCost)
            If Me.ForecastComponentParticipationTrendByMonth IsNot Nothing Then ReturnList.Add(Me.ForecastComponentParticipationTrendByMonth)
            If Me.ForecastComponentParticipationGrowth IsNot Nothing Then ReturnList.Add(Me.ForecastComponentParticipationGrowth)
            If Me.ForecastComponentWaitList IsNot Nothing Then ReturnList.Add(Me.ForecastComponentWaitList)
            If Me.ForecastComponentRebateContractChange IsNot Nothing Then ReturnList.Add(Me.ForecastComponentRebateContractChange)
            ' The Count test passes for any non-empty list; each join row contributes its
            ' ForecastComponentExternalFactor.
            If Me.ForecastModelForecastComponentExternalFactors IsNot Nothing AndAlso Me.ForecastModelForecastComponentExternalFactors.Count Then
                ReturnList.AddRange(Me.ForecastModelForecastComponentExternalFactors.Select(Function(_Item) _Item.ForecastComponentExternalFactor))
            End If
            If Me.ForecastComponentFoodBasket IsNot Nothing Then ReturnList.Add(Me.ForecastComponentFoodBasket)
            Return ReturnList
        End Get
    End Property

    ''' <summary>
    ''' Calculate the projected participation count for given participation month using the currently selected forecast components
    ''' </summary>
    ''' <param name="ParticipationMonthID"></param>
    ''' <returns>The projected participant count for the given participation month</returns>
    ''' <remarks>Sprint 14</remarks>
    Public Function GetProjectedParticipationCount(ByVal ParticipationMonthID As Integer, ByVal YearType As YearTypeEnum) As Integer
        Dim FiscalYear As FiscalYear
        Dim MonthlyProjections As IList(Of Projection)
        Dim MonthlyProjection As Projection
        ' This goes through the public GetMonthlyProjections, which leaves MonthlyProjections as it was.
        ' It returns 0 when no starting point is found.
        FiscalYear = FiscalYear.GetFiscalYearByParticipationMonth(ParticipationMonthID, YearType)
        ' The fiscal year follows YearType, but the public overload below still finds its starting
        ' close as the last closed month before that year's start.
        MonthlyProjections = Me.GetMonthlyProjections(FiscalYear.StartDate, FiscalYear.EndDate)
        If MonthlyProjections Is Nothing OrElse MonthlyProjections.Count = 0 Then
            Return 0
        End If
        ' A month outside the projected range, or one skipped because it has no participation
        ' month, leaves MonthlyProjection Nothing and yields 0.
        MonthlyProjection = MonthlyProjections.Where(Function(_Item) _Item.ParticipationMonth.ID = ParticipationMonthID).FirstOrDefault
        If MonthlyProjection IsNot Nothing Then
            Return MonthlyProjection.Projected.NumberOfParticipants
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Calculate the adjustment that would be applied to the starting point calculation for participation based on current selected forecast components
    ''' </summary>
    ''' <param name="ParticipationMonthID"></param>
    ''' <param name="StartParticipationMonthID"></param>
    ''' <returns>Percentage adjustment a number 1 based, for example if adjustment is 150% return value would be 1.5</returns>
    ''' <remarks>Sprint 14</remarks>
    Public Function AdjustmentToParticipation(ByVal ParticipationMonthID As Integer, ByVal StartParticipationMonthID As Integer, Optional ByVal WicCategory As Byte? = Nothing) As Decimal
        ' Starts at 1, so with no components the result is 1. Example: factors 1.10, 0 and 0.90
        ' give 1 × 1.10 × 0.90 = 0.99, because the 0 is left out.
        Dim PercentageSum As Decimal = 1
        For Each ComponentItem As ForecastComponentBaseClass In Me.SelectedForecastComponents
            ' A zero factor from any component is skipped here, as the projection runs skip it.
            Dim Factor As Decimal = ComponentItem.AdjustmentToParticipation(StateAgencyID, ParticipationMonthID, StartParticipationMonthID, WicCategory)
            If Factor <> 0 Then
                PercentageSum *= Factor
            End If
        Next
        Return PercentageSum
    End Function

    ''' <summary>
    ''' Calculate the projected rebate amount for given participation month using the currently selected forecast components
    ''' </summary>
    ''' <param name="ParticipationMonthID"></param>
    ''' <returns>The projected rebate amount for the given participation month</returns>
    ''' <remarks>Sprint 14</remarks>
    Public Function GetProjectedRebateAmount(ByVal ParticipationMonthID As Integer) As Decimal
        Dim FiscalYear As FiscalYear
        Dim MonthEndCloses As IList(Of MonthEndClose)
        Dim WICCategoryMonthlyTotals As IList(Of MonthlyTotalWICCategory)
        Dim MonthlyProjections As IList(Of Projection)
        Dim MonthlyProjection As Projection
        Dim StartMonthEndClose As MonthEndClose
        Dim WICCategoryMonthlyTotalStartingPoint As IList(Of MonthlyTotalWICCategory)

        ' Always uses the federal year, whatever year type other callers use.
        FiscalYear = FiscalYear.GetFiscalYearByParticipationMonth(ParticipationMonthID, YearTypeEnum.Federal)
        ' Unlike the public GetMonthlyProjections, this path takes its starting close from inside
        ' the fiscal year. If the year has no closes at all, it returns 0 without falling back to
        ' an earlier year.
        MonthEndCloses = MonthEndClose.GetInRange(Me.StateAgencyID, FiscalYear.StartDate, FiscalYear.EndDate)
        If MonthEndCloses Is Nothing OrElse MonthEndCloses.Count = 0 Then
            Return 0
        End If
        WICCategoryMonthlyTotals = MonthlyTotalWICCategory.GetInRange(Me.StateAgencyID, FiscalYear.StartDate, FiscalYear.EndDate)
        'Logic to get starting point monthend close: the latest closed month of the fiscal year
        StartMonthEndClose = MonthEndCloses.OrderByDescending(Function(_MonthEndClose) _MonthEndClose.ParticipationMonth.Year).ThenByDescending(Function(_MonthEndClose) _MonthEndClose.ParticipationMonth.Month).FirstOrDefault()
        ' The helper returns default zero rows when no month has totals, so the count check below
        ' only fails when the range holds no participation months.
        WICCategoryMonthlyTotalStartingPoint = GetWICCategoryMonthlyTotalStartingPoint(WICCategoryMonthlyTotals, FiscalYear.StartDate, FiscalYear.EndDate)
        If StartMonthEndClose Is Nothing OrElse WICCategoryMonthlyTotalStartingPoint Is Nothing OrElse WICCategoryMonthlyTotalStartingPoint.Count = 0 Then
            Return 0
        End If
        ' This call leaves the model's MonthlyProjections as they were.
        MonthlyProjections = GetMonthlyProjections(FiscalYear.StartDate, FiscalYear.EndDate, MonthEndCloses, WICCategoryMonthlyTotals, StartMonthEndClose, WICCategoryMonthlyTotalStartingPoint)
        MonthlyProjection = MonthlyProjections.Where(Function(_Item) _Item.ParticipationMonth.ID = ParticipationMonthID).FirstOrDefault
        If MonthlyProjection IsNot Nothing Then
            ' Projected.Rebates already includes the food-expenditure correction from
            ' UpdateReabteAmountForIncreasedFoodExpenditure.
            Return MonthlyProjection.Projected.Rebates
        End If
        Return 0
    End Function

    Private m_FiscalYearMonthEndCloses As IList(Of MonthEndClose)
    ''' <summary>
    ''' Loads closes and category totals for the date range and agency. Passing False makes the
    ''' starting close the agency's last closed month before StartDate's month, not one inside the
    ''' range.
    ''' </summary>
    Public Function GetMonthlyProjections(ByVal StartDate As DateTime, ByVal EndDate As DateTime) As IList(Of Projection)
        Dim WICCategoryMonthlyTotals As IList(Of MonthlyTotalWICCategory)
        Dim MonthEndCloseStartingPoint As MonthEndClose
        Dim WICCategoryMonthlyTotalStartingPoint As IList(Of MonthlyTotalWICCategory)

        m_FiscalYearMonthEndCloses = MonthEndClose.GetInRange(Me.StateAgencyID, StartDate, EndDate)
        WICCategoryMonthlyTotals = MonthlyTotalWICCategory.GetInRange(Me.StateAgencyID, StartDate, EndDate)
        MonthEndCloseStartingPoint = GetMonthEndCloseStartingPoint(StartDate, EndDate, m_FiscalYearMonthEndCloses, False)
        WICCategoryMonthlyTotalStartingPoint = GetWICCategoryMonthlyTotalStartingPoint(WICCategoryMonthlyTotals, StartDate, EndDate)
        If MonthEndCloseStartingPoint IsNot Nothing AndAlso
            WICCategoryMonthlyTotalStartingPoint IsNot Nothing AndAlso WICCategoryMonthlyTotalStartingPoint.Count Then
            Return GetMonthlyProjections(StartDate, EndDate, m_FiscalYearMonthEndCloses, WICCategoryMonthlyTotals, MonthEndCloseStartingPoint, WICCategoryMonthlyTotalStartingPoint)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' These starting points are found once for the current federal year and then reused by both
    ''' RunProjection overloads and the incremental RunMonthlyProjection. Nothing in the class
    ''' clears them.
    ''' </summary>
    Private m_MonthEndCloseStartingPoint As MonthEndClose
    Private m_WICCategoryMonthlyTotalsStartingPoint As IList(Of MonthlyTotalWICCategory)
    'Note - Currently it is assumed that we always project current federal year.ie. RunProjection() will run projection for Current Federal Year
    Public Sub RunProjection()
        ' The flag is set before the starting-point checks, so a run that finds no starting point
        ' still counts as projected and GetFoodExpenditureByMonth will not retry it.
        m_IsProjected = True
        If m_MonthEndCloseStartingPoint Is Nothing Then
            ' True makes the search look first for the latest close inside the current federal
            ' year among the recent closes, and only then for the last close before the year
            ' starts.
            m_MonthEndCloseStartingPoint = GetMonthEndCloseStartingPoint(CurrentFederalFiscalYear.StartDate, CurrentFederalFiscalYear.EndDate, RecentOneYearMonthEndCloses, True)
        End If
        If m_WICCategoryMonthlyTotalsStartingPoint Is Nothing Then
            m_WICCategoryMonthlyTotalsStartingPoint = GetWICCategoryMonthlyTotalStartingPoint(RecentOneYearWICCategoryMonthlyTotals, CurrentFederalFiscalYear.StartDate, CurrentFederalFiscalYear.EndDate)
        End If
        If m_MonthEndCloseStartingPoint IsNot Nothing AndAlso
            m_WICCategoryMonthlyTotalsStartingPoint IsNot Nothing AndAlso m_WICCategoryMonthlyTotalsStartingPoint.Count() <> 0 Then
            ' Works on the lazily built MonthlyProjections list, and the year roll-up reads the
            ' result, so the two calls must stay in this order.
            Me.RunMonthlyProjection(m_MonthEndCloseStartingPoint, m_WICCategoryMonthlyTotalsStartingPoint)
            RunYearProjection()
        End If
    End Sub

    ''' <summary>
    ''' Adds or removes one component's effect on the adjustment values the projections already
    ''' hold, rather than resetting them to 1. Its result therefore depends on an earlier full
    ''' RunProjection(), and it does not set m_IsProjected.
    ''' </summary>
    Public Sub RunProjection(Component As ForecastComponentBaseClass, IsSelected As Boolean)
        If m_MonthEndCloseStartingPoint Is Nothing Then
            m_MonthEndCloseStartingPoint = GetMonthEndCloseStartingPoint(CurrentFederalFiscalYear.StartDate, CurrentFederalFiscalYear.EndDate, RecentOneYearMonthEndCloses, True)
        End If
        If m_WICCategoryMonthlyTotalsStartingPoint Is Nothing Then
            m_WICCategoryMonthlyTotalsStartingPoint = GetWICCategoryMonthlyTotalStartingPoint(RecentOneYearWICCategoryMonthlyTotals, CurrentFederalFiscalYear.StartDate, CurrentFederalFiscalYear.EndDate)
        End If
        If m_MonthEndCloseStartingPoint IsNot Nothing AndAlso
            m_WICCategoryMonthlyTotalsStartingPoint IsNot Nothing AndAlso m_WICCategoryMonthlyTotalsStartingPoint.Count() <> 0 Then
            Me.RunMonthlyProjection(Component, IsSelected)
            RunYearProjection()
        End If
    End Sub

#End Region

#Region "Methods"
    Public Function Delete() As Boolean
        ' Deletes by this model's ID and returns the data service's Boolean result.
        Return DataServicesFactory.GetFinanceDataService.DeleteForecastModelByID(Me.ID)
    End Function

    Public Function AddOrUpdate() As Boolean
        Dim Success As Boolean
        Dim IDs As List(Of Integer) = Nothing
        Dim CreatedByUser As AppUser = Nothing
        Dim LastModifiedByUser As AppUser = Nothing
        Dim PreviousID As Integer = Me.ID
        ' Passes the model and three locals to the service. The loop below expects IDs, after this
        ' call, to hold one entry per external factor in list order.
        Me.ID = DataServicesFactory.GetFinanceDataService.AddOrUpdateForecastModel(Me, IDs, CreatedByUser, LastModifiedByUser)
        ' Success means the service returned a positive ID; the timestamps and user stamps below
        ' are set whether or not it succeeded.
        Success = Me.ID > 0
        ' A previous ID of 0 marks a new model, so only then are the created date and creator
        ' recorded.
        If PreviousID = 0 Then
            Me.CreatedDate = TormevoDateTime.Now
            Me.CreatedByAppUser = CreatedByUser

        End If
        Me.LastModifiedDate = TormevoDateTime.Now
        Me.LastModifiedByAppUser = LastModifiedByUser
        ' Each external factor join row gets the model's ID and the ID at its own position in IDs.
        ' The getter never returns Nothing, so an empty list just skips the loop.
        For i As Integer = 0 To Me.ForecastModelForecastComponentExternalFactors.Count - 1
            Me.ForecastModelForecastComponentExternalFactors(i).ForecastModelID = Me.ID
            Me.ForecastModelForecastComponentExternalFactors(i).ID = IDs(i)
        Next
        Return Success
    End Function
#End Region

#Region "FoodExpenditureReportServices"

    ''' <summary>
    ''' Gets the projected food expenditure for the given participation month, running the projection first if needed.
    ''' </summary>
    ''' <param name="ParticipationMonthID"></param>
    ''' <returns>The projected food expenditure or 0</returns>
    ''' <remarks></remarks>
    Public Function GetFoodExpenditureByMonth(ByVal ParticipationMonthID As Integer) As Decimal
        ' RunProjection() always works on the current federal year, so a month outside that year
        ' is not found and yields 0.
        If Not m_IsProjected Then
            Me.RunProjection()
        End If
        Dim MonthlyProjection As Projection
        ' MonthlyProjections is read as it stands. Calls through GetMonthlyProjections restore it
        ' when they finish, so it keeps the range of the one-time RunProjection.
        MonthlyProjection = MonthlyProjections.Where(Function(_Item) _Item.ParticipationMonth.ID = ParticipationMonthID).FirstOrDefault
        If MonthlyProjection IsNot Nothing Then
            Return MonthlyProjection.Projected.FoodExpenditures
        Else
            Return 0
        End If
    End Function

    Public Sub LoadForecastComponents()
        ' The nullable ID is used as a condition: Nothing and 0 both skip the load, and any other
        ' value runs it.
        If (ForecastComponentFoodCostInflationID) Then
            Dim ForecastComponentFoodCostInflations As IList(Of ForecastComponentFoodCostInflation)
            Dim ForecastComponentFoodCostInflation As ForecastComponentFoodCostInflation
            ' Loads every food cost inflation component and picks the one whose ID matches.
            ' Assigning it through the property writes the same ID back.
            ForecastComponentFoodCostInflations = ForecastComponentFoodCostInflation.GetAllFoodCostInflationForecastComponents()
            ForecastComponentFoodCostInflation = ForecastComponentFoodCostInflations.Where(Function(_Item) _Item.ID = ForecastComponentFoodCostInflationID).FirstOrDefault
            If ForecastComponentFoodCostInflation IsNot Nothing Then
                Me.ForecastComponentFoodCostInflation = ForecastComponentFoodCostInflation
            End If
        End If
    End Sub

#End Region 'Foodexpenditure ReportServices

#Region "Projection Components"

    ''' <summary>
    ''' Calculates the projected food costs for the given ID using the given closed month participant count.
    ''' </summary>
    ''' <param name="currentParticipationMonthID"></param>
    ''' <param name="closedParticipationMonthID"></param>
    ''' <returns>The projected food cost for the given month</returns>
    ''' <remarks></remarks>
    Public Function GetProjectedFoodAmount(ByVal currentParticipationMonthID As Integer, ByVal closedParticipationMonthID As Integer) As Decimal
        ' Uses the private month-ID overload, which returns Nothing when data is too thin. In that
        ' case, and when the month is missing, the result is 0.
        Dim monthlyProjections As IList(Of Projection) = GetMonthlyProjections(currentParticipationMonthID, closedParticipationMonthID)
        Dim monthlyProjection As Projection
        Dim projectedParticipationCount As Decimal

        If monthlyProjections IsNot Nothing AndAlso monthlyProjections.Any() Then
            monthlyProjection = monthlyProjections.Where(Function(_Item) _Item.ParticipationMonth.ID = currentParticipationMonthID).FirstOrDefault
            If monthlyProjection IsNot Nothing AndAlso monthlyProjection.Projected IsNot Nothing Then
                ' Food amount is projected participants times projected cost per participant.
                ' Example: 1,000 × 45.50 = 45,500.
                projectedParticipationCount = monthlyProjection.Projected.NumberOfParticipants * monthlyProjection.Projected.CostPerParticipant
            Else
                projectedParticipationCount = 0
            End If
        Else
            projectedParticipationCount = 0
        End If

        Return projectedParticipationCount
    End Function


    ''' <summary>
    ''' Calculates the projected rebate amount for the given ID
    ''' </summary>
    ''' <param name="currentParticipationMonthID"></param>
    ''' <param name="closedParticipationMonthID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetProjectedRebateAmount(ByVal currentParticipationMonthID As Integer, ByVal closedParticipationMonthID As Integer) As Decimal
        ' The rebate figure comes from the same projection run as the other month-ID getters,
        ' recomputed on every call rather than cached.
        Dim monthlyProjections As IList(Of Projection) = GetMonthlyProjections(currentParticipationMonthID, closedParticipationMonthID)
        Dim monthlyProjection As Projection

        If monthlyProjections IsNot Nothing Then
            monthlyProjection = monthlyProjections.Where(Function(_Item) _Item.ParticipationMonth.ID = currentParticipationMonthID).FirstOrDefault
            If monthlyProjection IsNot Nothing AndAlso monthlyProjection.Projected IsNot Nothing Then
                Return monthlyProjection.Projected.Rebates
            End If
        End If

        'If not "succesful" return 0
        Return 0
    End Function

    ''' <summary>
    ''' Calculates the projected third party reimbursements for the given ID
    ''' </summary>
    ''' <param name="currentParticipationMonthID"></param>
    ''' <param name="closedParticipationMonthID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetProjectedThirdPartyReimbursements(ByVal currentParticipationMonthID As Integer, ByVal closedParticipationMonthID As Integer) As Decimal
        ' ThirdParty is filled by ApplyMonthlyProjection for open months and copied from the
        ' actuals for closed months.
        Dim monthlyProjections As IList(Of Projection) = GetMonthlyProjections(currentParticipationMonthID, closedParticipationMonthID)
        Dim monthlyProjection As Projection

        If monthlyProjections IsNot Nothing Then
            monthlyProjection = monthlyProjections.Where(Function(_Item) _Item.ParticipationMonth.ID = currentParticipationMonthID).FirstOrDefault
            If monthlyProjection IsNot Nothing AndAlso monthlyProjection.Projected IsNot Nothing Then
                Return monthlyProjection.Projected.ThirdParty
            End If
        End If

        'If not "succesful" return 0
        Return 0
    End Function

    ''' <summary>
    ''' Calculates the projected federal participation rate for the given ID
    ''' </summary>
    ''' <param name="currentParticipationMonthID"></param>
    ''' <param name="closedParticipationMonthID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetProjectedFederalParticipation(ByVal currentParticipationMonthID As Integer, ByVal closedParticipationMonthID As Integer) As Integer
        ' Returns the projected participant count; 0 covers both a Nothing projection list and a
        ' month missing from it.
        Dim monthlyProjections As IList(Of Projection) = GetMonthlyProjections(currentParticipationMonthID, closedParticipationMonthID)
        Dim monthlyProjection As Projection

        If monthlyProjections IsNot Nothing Then
            monthlyProjection = monthlyProjections.Where(Function(_Item) _Item.ParticipationMonth.ID = currentParticipationMonthID).FirstOrDefault
            If monthlyProjection IsNot Nothing AndAlso monthlyProjection.Projected IsNot Nothing Then
                Return monthlyProjection.Projected.NumberOfParticipants
            End If
        Else
            Return 0
        End If
        Return 0
    End Function

    'Internal method for getting monthly projections based on closed month ID
    Private Function GetMonthlyProjections(ByVal CurrentParticipationMonthID As Integer, ByVal ClosedParticipationMonthID As Integer) As IList(Of Projection)
        Dim MonthEndCloses As IList(Of MonthEndClose)
        Dim WICCategoryMonthlyTotals As IList(Of MonthlyTotalWICCategory)
        Dim MonthEndCloseStartingPoint As MonthEndClose
        Dim WICCategoryMonthlyTotalStartingPoint As IList(Of MonthlyTotalWICCategory)

        ' Both queries run from the closed month to the current month, so callers pass the closed
        ' month as the earlier of the two IDs.
        MonthEndCloses = MonthEndClose.GetInRange(Me.StateAgencyID, ClosedParticipationMonthID, CurrentParticipationMonthID)

        'if there's no valid data, then return null
        If MonthEndCloses Is Nothing OrElse MonthEndCloses.Count = 0 Then
            Return Nothing
        End If

        WICCategoryMonthlyTotals = MonthlyTotalWICCategory.GetInRange(Me.StateAgencyID, ClosedParticipationMonthID, CurrentParticipationMonthID)

        'if there's no valid data, then return null
        If WICCategoryMonthlyTotals Is Nothing OrElse WICCategoryMonthlyTotals.Count < 5 Then
            Return Nothing
        End If

        ' The starting close must be the exact close for ClosedParticipationMonthID, with no
        ' fallback to an earlier month.
        MonthEndCloseStartingPoint = MonthEndCloses.Where(Function(_Item) _Item.ParticipationMonthID = ClosedParticipationMonthID).FirstOrDefault

        'if there's no closed data, return null
        If MonthEndCloseStartingPoint Is Nothing Then
            Return Nothing
        End If

        WICCategoryMonthlyTotalStartingPoint = WICCategoryMonthlyTotals.Where(Function(_Item) _Item.ParticipationMonthID = ClosedParticipationMonthID).ToList

        ' The starting month itself must also hold at least five category rows, or no projection
        ' is made.
        If WICCategoryMonthlyTotalStartingPoint Is Nothing OrElse WICCategoryMonthlyTotalStartingPoint.Count < 5 Then
            Return Nothing
        Else
            Dim ParticipationMonths As List(Of ParticipationMonth) = ParticipationMonth.GetInRange(ClosedParticipationMonthID, CurrentParticipationMonthID)
            ' The date range spans the first participation month's start to the last one's end, so
            ' InitializeMonthlyProjections walks each month between them.
            Return Me.GetMonthlyProjections(ParticipationMonths(0).StartDate, ParticipationMonths(ParticipationMonths.Count - 1).EndDate, MonthEndCloses, WICCategoryMonthlyTotals, MonthEndCloseStartingPoint, WICCategoryMonthlyTotalStartingPoint)
        End If

    End Function

    Private Function GetMonthlyProjections(ByVal StartDate As DateTime, ByVal EndDate As DateTime, ByVal MonthEndCloses As IList(Of MonthEndClose), ByVal WICCategoryMonthlyTotals As IList(Of MonthlyTotalWICCategory), ByVal MonthEndCloseStartingPoint As MonthEndClose, ByVal WICCategoryMonthlyTotalStartingPoint As IList(Of MonthlyTotalWICCategory)) As IList(Of Projection)
        ' RunMonthlyProjection works on Me.MonthlyProjections, so the list must be replaced before
        ' it runs. The model's previous list is put back afterwards, so later readers of
        ' MonthlyProjections do not see this range.
        Dim PreviousMonthlyProjections As IList(Of Projection) = m_MonthlyProjections
        Try
            Me.MonthlyProjections = Me.InitializeMonthlyProjections(StartDate, EndDate, MonthEndCloses, WICCategoryMonthlyTotals)
            ' This overload of RunMonthlyProjection takes the starting points as arguments, so the
            ' cached current-year starting points do not affect it.
            RunMonthlyProjection(MonthEndCloseStartingPoint, WICCategoryMonthlyTotalStartingPoint)
            ' The Return value is read before Finally runs, so the caller gets the temporary list
            ' while the field goes back to its previous value.
            Return Me.MonthlyProjections
        Finally
            m_MonthlyProjections = PreviousMonthlyProjections
        End Try

    End Function

    ''' <summary>
    ''' Get the last closed month befor or starting StartParticipationMonth or nothing if no months have been closed.
    ''' </summary>
    ''' <param name="StartDate"></param>
    ''' <param name="EndDate"></param>
    ''' <param name="MonthEndCloses"></param>
    ''' <param name="CurrentFiscalYear"></param>
    ''' <returns>MonthEndClose or Nothing</returns>
    ''' <remarks></remarks>
    Private Function GetMonthEndCloseStartingPoint(ByVal StartDate As DateTime, ByVal EndDate As DateTime, ByVal MonthEndCloses As IList(Of MonthEndClose), ByVal CurrentFiscalYear As Boolean) As MonthEndClose
        Dim ReturnMonthEndClose As MonthEndClose
        If Not CurrentFiscalYear Then
            ' For a past range the passed closes are ignored. Example: a StartDate in October
            ' gives the agency's last closed month before October.
            ReturnMonthEndClose = GetLastClosedMonth(StartDate, EndDate)
        Else 'if current fiscal year
            Dim ParticipationMonths As List(Of ParticipationMonth) = ParticipationMonth.GetInRange(StartDate, EndDate)
            ' Keeps only closes whose month lies in the range and takes the latest by year, then
            ' month.
            ReturnMonthEndClose = (From _MonthEndClose In MonthEndCloses
                                   Join _PMonth In ParticipationMonths
                                   On _MonthEndClose.ParticipationMonthID Equals _PMonth.ID
                                   Order By _PMonth.Year Descending, _PMonth.Month Descending
                                   Select _MonthEndClose).FirstOrDefault
            If ReturnMonthEndClose Is Nothing Then 'Means there are no month end close for current fiscal year
                'Get Last closed month for Prior Fiscal Year
                ReturnMonthEndClose = GetLastClosedMonth(StartDate, EndDate)
            End If
        End If
        Return ReturnMonthEndClose
    End Function

    Private Function GetLastClosedMonth(ByVal StartDate As DateTime, ByVal EndDate As DateTime) As MonthEndClose
        ' EndDate plays no part in the result; only StartDate's month and year pick the base
        ' participation month.
        Dim BaseParticipationMonth As ParticipationMonth = ParticipationMonth.GetByMonth(StartDate.Month, StartDate.Year)
        If BaseParticipationMonth Is Nothing Then
            Return Nothing
        Else
            Return Tormevo.Model.MonthEndClose.GetLastClosedMonthBeforeGivenMonth(StateAgencyID, BaseParticipationMonth.ID)
        End If
    End Function

    Private Function GetWICCategoryMonthlyTotalStartingPoint(WICCategoryMonthlyTotals As IList(Of MonthlyTotalWICCategory), StartDate As DateTime, EndDate As DateTime) As IList(Of MonthlyTotalWICCategory)
        ' Months are walked in calendar order so the earliest month that has any category totals
        ' wins.
        Dim ParticipationMonths As IEnumerable(Of ParticipationMonth) = ParticipationMonth.GetInRange(StartDate, EndDate).OrderBy(Function(_Item) _Item.Year).ThenBy(Function(_Item) _Item.Month)
        Dim WICCategoryMonthlyTotalStartingPoint As IList(Of MonthlyTotalWICCategory) = Nothing
        '24th Feb 2015 - Changes to find month with wic category monthly totals
        'This is done to solve the scenario, when MonthEndClose (not wicCategory month totals) are present for month and wic totals are not present till next year.
        For Each _Item In ParticipationMonths
            WICCategoryMonthlyTotalStartingPoint = WICCategoryMonthlyTotals.Where(Function(_StartingPoint) _StartingPoint.ParticipationMonthID = _Item.ID).ToList
            If WICCategoryMonthlyTotalStartingPoint IsNot Nothing AndAlso WICCategoryMonthlyTotalStartingPoint.Count() <> 0 Then
                Exit For
            End If
        Next
        ' When months exist but none has totals, five zero-valued rows for the first month are
        ' used, so the starting point still has one row per category.
        If WICCategoryMonthlyTotalStartingPoint Is Nothing OrElse (WICCategoryMonthlyTotalStartingPoint.Count = 0 And System.Linq.Enumerable.Count(ParticipationMonths) > 0) Then
            WICCategoryMonthlyTotalStartingPoint = CreateDefaultWICCategoryMonthlyTotals(ParticipationMonths.ElementAtOrDefault(0).ID)
        End If

        Return WICCategoryMonthlyTotalStartingPoint
    End Function

    Private Function InitializeMonthlyProjections(ByVal StartDate As DateTime, ByVal EndDate As DateTime, ByVal MonthEndCloses As IList(Of MonthEndClose), ByVal WICCategoryMonthlyTotals As IList(Of MonthlyTotalWICCategory)) As IList(Of Projection)
        Dim MonthlyMonthEndClose As MonthEndClose
        Dim ParticipationMonths As List(Of ParticipationMonth)
        Dim MonthlyProjections As New List(Of Projection)
        Dim MonthEndCloseStartingPoint As MonthEndClose = Nothing
        Dim WICCategoryMonthlyTotalStartingPoint As IList(Of MonthlyTotalWICCategory) = Nothing
        Dim WICCategoryMonthlyTotalsList As IList(Of MonthlyTotalWICCategory)
        Dim IsMonthClosed As Boolean
        ' Participation months are fetched once for the whole range; each loop step then picks the
        ' one whose month and year match StartDate.
        ParticipationMonths = ParticipationMonth.GetInRange(StartDate.Month, StartDate.Year, EndDate.Month, EndDate.Year)
        ' The agency's closed month IDs decide IsMonthClosed. This is kept apart from
        ' MonthEndCloses, because a month can have a close row here yet not be in this list, or
        ' the reverse.
        Dim MonthsClosedInMonthEndFiscalReport As List(Of Integer) = MonthEndClose.GetClosedParticipationMonthIDs(Me.StateAgencyID)
        While StartDate <= EndDate
            Dim CurrentMonthParticipationMonth As ParticipationMonth = System.Linq.Enumerable.FirstOrDefault(Of ParticipationMonth) _
                (From _Item In ParticipationMonths
                                                                       Where _Item.Month = StartDate.Month AndAlso _Item.Year = StartDate.Year)
            If CurrentMonthParticipationMonth IsNot Nothing Then
                'Get the month end close for month
                MonthlyMonthEndClose = (From _Item In MonthEndCloses
                                                             Where _Item.ParticipationMonthID = CurrentMonthParticipationMonth.ID).FirstOrDefault
                WICCategoryMonthlyTotalsList = WICCategoryMonthlyTotals.Where(Function(_Item) _Item.ParticipationMonthID = CurrentMonthParticipationMonth.ID).ToList
                ' A month without its own totals takes over the last month's found totals, and
                ' before any month has totals it gets zero rows. Example: October has totals and
                ' November has none, so November reuses October's rows.
                If WICCategoryMonthlyTotalsList IsNot Nothing AndAlso WICCategoryMonthlyTotalsList.Count <> 0 Then
                    WICCategoryMonthlyTotalStartingPoint = WICCategoryMonthlyTotalsList
                ElseIf WICCategoryMonthlyTotalStartingPoint IsNot Nothing AndAlso WICCategoryMonthlyTotalStartingPoint.Count <> 0 Then
                    WICCategoryMonthlyTotalsList = WICCategoryMonthlyTotalStartingPoint
                Else
                    WICCategoryMonthlyTotalsList = CreateDefaultWICCategoryMonthlyTotals(CurrentMonthParticipationMonth.ID)
                End If

                'GET CLOSED MONTH
                IsMonthClosed = MonthsClosedInMonthEndFiscalReport.Contains(CurrentMonthParticipationMonth.ID)
                ' A month without its own close reuses the latest close seen earlier in the walk.
                ' Months before the first close get Nothing, because the carried value starts as
                ' Nothing.
                If MonthlyMonthEndClose Is Nothing Then
                    MonthlyProjections.Add(New Projection(CurrentMonthParticipationMonth, MonthEndCloseStartingPoint, WICCategoryMonthlyTotalsList, Me.FederalFunding, IsMonthClosed))
                Else
                    MonthlyProjections.Add(New Projection(CurrentMonthParticipationMonth, MonthlyMonthEndClose, WICCategoryMonthlyTotalsList, Me.FederalFunding, IsMonthClosed))
                    'Set Month End Close for next months to show current month by month report
                    MonthEndCloseStartingPoint = MonthlyMonthEndClose
                End If
            End If
            ' Stepping by calendar month keeps the day of StartDate, and the loop ends once it
            ' passes EndDate.
            StartDate = StartDate.AddMonths(1)
        End While
        Return MonthlyProjections
    End Function

    ''' <summary>
    ''' Returns the entity's ID, or Nothing for a Nothing entity, so a component setter can clear
    ''' its ID.
    ''' </summary>
    Private Function GetID(ByVal Entity As ForecastComponentBaseClass) As Nullable(Of Integer)
        If Entity IsNot Nothing Then
            Return Entity.ID
        End If
        Return Nothing
    End Function

#End Region 'Projection Components

#Region "Monthly Projections"

    ''' <summary>
    ''' Runs the monthly projections and calculates the Federal and WIC category values.
    ''' </summary>
    ''' <param name="Component"></param>
    ''' <param name="IsSelected"></param>
    ''' <remarks>There are two paths on this method ' 1 is for selected Forecast component, 2 is for unselected Forecast Component.  </remarks>
    Private Sub RunMonthlyProjection(ByVal Component As ForecastComponentBaseClass, ByVal IsSelected As Boolean)
        'Run Federal Year Monthly Projection
        Dim AverageMonthlyAward As Decimal = Me.FederalFunding / 12
        For Each _Projection As Projection In Me.MonthlyProjections
            ' Despite the names, FoodCostAdjustmentFraction holds the component's participation
            ' factor and scales ParticipationCountAdjustment, while
            ' ParticipationAdjustmentFraction holds the rebate factor and stays 1 for every
            ' component except a rebate contract change.
            Dim ParticipationAdjustmentFraction As Decimal = 1
            Dim FoodCostAdjustmentFraction As Decimal = Component.AdjustmentToParticipation(Me.StateAgencyID, _Projection.ParticipationMonth.ID, m_MonthEndCloseStartingPoint.ParticipationMonthID, Nothing)
            Dim FoodCostAdjustmentPercentage As Decimal = Component.AdjustmentToFoodCost(Me.StateAgencyID, _Projection.ParticipationMonth.ID, m_MonthEndCloseStartingPoint.ParticipationMonthID, Nothing, Nothing)
            'Adjustment To Rebate Amount will only applicable for contract rebate change forecast component
            If TypeOf Component Is ForecastComponentRebateContractChange Then
                ParticipationAdjustmentFraction = DirectCast(Component, ForecastComponentRebateContractChange).AdjustmentToRebateAmount(_Projection.ParticipationMonth.ID, m_MonthEndCloseStartingPoint.ParticipationMonthID)
            End If
            ' Selecting multiplies and deselecting divides, so toggling the same factor cancels
            ' out. Example: 1.00 × 1.05 = 1.05, then 1.05 ÷ 1.05 = 1.00. A 0 factor is skipped, so
            ' there is no division by zero.
            If FoodCostAdjustmentFraction <> 0 Then
                If IsSelected Then
                    _Projection.Projected.ParticipationCountAdjustment *= FoodCostAdjustmentFraction
                Else
                    _Projection.Projected.ParticipationCountAdjustment /= FoodCostAdjustmentFraction
                End If
            End If

            If FoodCostAdjustmentPercentage <> 0 Then
                If IsSelected Then
                    _Projection.Projected.CostPerParticipantAdjustment *= FoodCostAdjustmentPercentage
                Else
                    _Projection.Projected.CostPerParticipantAdjustment /= FoodCostAdjustmentPercentage
                End If
            End If

            If ParticipationAdjustmentFraction <> 0 Then
                If IsSelected Then
                    _Projection.Projected.RebateAmountAdjustment *= ParticipationAdjustmentFraction
                Else
                    _Projection.Projected.RebateAmountAdjustment /= ParticipationAdjustmentFraction
                End If
            End If

            'Run Monthly Participation projection
            Dim WICCategoryMonthlyTotalStartingPoint As MonthlyTotalWICCategory
            For Each _ItemWICCategoryProjection As MonthlyTotalWICCategory In _Projection.Projected.WICCategoryMonthlyTotals
                Dim InnerFoodCostAdjustmentPercentage As Decimal
                Dim WICParticipantCategoryAdjustmentFraction As Decimal
                ' Each category row in the projection needs a starting row with the same category
                ' ID, and the category factor is measured from that row's month, not from the
                ' starting close's month.
                WICCategoryMonthlyTotalStartingPoint = m_WICCategoryMonthlyTotalsStartingPoint.Where(Function(_StartingPoint) _StartingPoint.FoodClassification.ctWicCategoryID = _ItemWICCategoryProjection.FoodClassification.ctWicCategoryID).FirstOrDefault
                WICParticipantCategoryAdjustmentFraction = Component.AdjustmentToParticipation(Me.StateAgencyID, _Projection.ParticipationMonth.ID, WICCategoryMonthlyTotalStartingPoint.ParticipationMonthID, _ItemWICCategoryProjection.FoodClassification.ctWicCategoryID)
                InnerFoodCostAdjustmentPercentage = Component.AdjustmentToFoodCost(Me.StateAgencyID, _Projection.ParticipationMonth.ID, WICCategoryMonthlyTotalStartingPoint.ParticipationMonthID, _ItemWICCategoryProjection.FoodClassification.ctWicCategoryID, Nothing)
                If WICParticipantCategoryAdjustmentFraction <> 0 Then
                    If IsSelected Then
                        _ItemWICCategoryProjection.ParticipationCountAdjustment *= WICParticipantCategoryAdjustmentFraction
                    Else
                        _ItemWICCategoryProjection.ParticipationCountAdjustment /= WICParticipantCategoryAdjustmentFraction
                    End If
                End If
                If InnerFoodCostAdjustmentPercentage <> 0 Then
                    If IsSelected Then
                        _ItemWICCategoryProjection.CostPerParticipantAdjustment *= InnerFoodCostAdjustmentPercentage
                    Else
                        _ItemWICCategoryProjection.CostPerParticipantAdjustment /= InnerFoodCostAdjustmentPercentage
                    End If
                End If
            Next

            'Apply The Monthly Projections
            If _Projection.IsMonthClosed Then
                'If month is already closed, then use when actual for the projected.
                _Projection.Projected.NumberOfParticipants = _Projection.Current.NumberOfParticipants
                _Projection.Projected.CostPerParticipant = _Projection.Current.CostPerParticipant
                _Projection.Projected.Rebates = _Projection.Current.Rebates
                _Projection.Projected.ThirdParty = _Projection.Current.ThirdParty
            Else
                'Apply the other adjustments to Projected.
                ApplyMonthlyProjection(_Projection, m_MonthEndCloseStartingPoint, m_WICCategoryMonthlyTotalsStartingPoint)
            End If

        Next

        ' Every month's Rebates was rewritten just above, so this correction is applied once per
        ' run and does not stack across toggles.
        UpdateReabteAmountForIncreasedFoodExpenditure(Me.MonthlyProjections)

    End Sub

    ''' <summary>
    ''' Applies the previously calculated projections to our starting values.
    ''' </summary>
    ''' <param name="MonthlyProjection"></param>
    ''' <param name="MonthEndCloseStartingPoint"></param>
    ''' <param name="WICCategoryMonthlyTotalsStartingPoint"></param>
    ''' <remarks></remarks>
    Private Sub ApplyMonthlyProjection(ByVal MonthlyProjection As Projection, ByVal MonthEndCloseStartingPoint As MonthEndClose, ByVal WICCategoryMonthlyTotalsStartingPoint As IList(Of MonthlyTotalWICCategory))
        ' Projected values are starting values times their adjustments. Example: 10,000 × 1.03 =
        ' 10,300 participants; Convert.ToInt32 rounds halves to even, so 10,300.5 becomes 10,300.
        MonthlyProjection.Projected.NumberOfParticipants = Convert.ToInt32(MonthEndCloseStartingPoint.ParticipationCount * MonthlyProjection.Projected.ParticipationCountAdjustment)
        MonthlyProjection.Projected.CostPerParticipant = MonthEndCloseStartingPoint.AverageFoodCost * MonthlyProjection.Projected.CostPerParticipantAdjustment
        MonthlyProjection.Projected.Rebates = MonthEndCloseStartingPoint.RebateAmount * MonthlyProjection.Projected.RebateAmountAdjustment
        Dim CategoryStartingPoint As MonthlyTotalWICCategory
        For Each _WICCategoryItem As MonthlyTotalWICCategory In MonthlyProjection.Projected.WICCategoryMonthlyTotals
            ' Each category row needs a matching starting row by category ID; its count and cost
            ' are scaled in the same way as the month totals.
            CategoryStartingPoint = WICCategoryMonthlyTotalsStartingPoint.Where(Function(_ItemStartingPoint) _ItemStartingPoint.FoodClassification.ctWicCategoryID = _WICCategoryItem.FoodClassification.ctWicCategoryID).FirstOrDefault
            _WICCategoryItem.ParticipationCount = Convert.ToInt32(CategoryStartingPoint.ParticipationCount * _WICCategoryItem.ParticipationCountAdjustment)
            _WICCategoryItem.AverageFoodCost = CategoryStartingPoint.AverageFoodCost * _WICCategoryItem.CostPerParticipantAdjustment
        Next

        ' Rebuilt from zero on each call. For each category ID 1 to 5 that has a percentage, it
        ' adds starting reimbursements × Percentage × the category's average participation
        ' adjustment. Example: 20,000 × 0.25 × 1.1 = 5,500.
        MonthlyProjection.Projected.ThirdParty = 0
        For WicCategoryID As Integer = 1 To 5
            Dim thirdPartyPercentage As ThirdPartyReimbursementPercentage = Me.ThirdPartyPercentages.Where(Function(_tpp) _tpp.WICCategoryID = WicCategoryID).FirstOrDefault()
            If thirdPartyPercentage IsNot Nothing Then
                ' DefaultIfEmpty makes a category with no rows average to 0, so it adds nothing.
                Dim average As Decimal = MonthlyProjection.Projected.WICCategoryMonthlyTotals.Where(Function(_Cats) _Cats.WICCategoryID = WicCategoryID).Select(Function(_Cats) _Cats.ParticipationCountAdjustment).DefaultIfEmpty().Average()
                MonthlyProjection.Projected.ThirdParty += (MonthEndCloseStartingPoint.ThirdPartyReimbursements * thirdPartyPercentage.Percentage) * average
            End If
        Next
    End Sub

    ''' <summary>
    ''' Recalculates the Rebate Amount based on the percentage increase of the projected FoodExpenditures. Rebate and Food Expediture usually have an inverse relationship but 
    ''' when the Food Expenditure increases due to an increase in participation then rebate amounts needs to respond accordingly.
    ''' </summary>
    ''' <param name="monthlyProjections">All projections for the federal fiscal year initialized</param>
    ''' <remarks></remarks>
    Private Sub UpdateReabteAmountForIncreasedFoodExpenditure(ByVal MonthlyProjections As IList(Of Projection))
        ' The current rebates-to-food-expenditure ratio for the year scales each month's change in
        ' food expenditures. Example: 300,000 ÷ 1,000,000 gives 30, so a month projected at
        ' 110,000 against 100,000 gains 10,000 × 0.30 = 3,000 in rebates.
        Dim CurrentFoodExpendituresYearTotal As Decimal = MonthlyProjections.Select(Function(_Item) _Item.Current.FoodExpenditures).DefaultIfEmpty().Sum()
        Dim CurrentRebateYearTotal As Decimal = MonthlyProjections.Select(Function(_Item) _Item.Current.Rebates).DefaultIfEmpty().Sum()
        ' With no current food expenditures the ratio is 0 and no month is changed; a projected
        ' drop in expenditures lowers rebates by the same ratio.
        Dim PercentageOfIncrease As Decimal = If(CurrentFoodExpendituresYearTotal <> 0, (100 / CurrentFoodExpendituresYearTotal) * CurrentRebateYearTotal, 0)

        If PercentageOfIncrease <> 0 Then
            For Each _Projection As Projection In MonthlyProjections
                _Projection.Projected.Rebates += (_Projection.Projected.FoodExpenditures - _Projection.Current.FoodExpenditures) * (PercentageOfIncrease / 100)
            Next
        End If
    End Sub

    Private Sub RunMonthlyProjection(ByVal MonthEndCloseStartingPoint As MonthEndClose, ByVal WICCategoryMonthlyTotalsStartingPoint As IList(Of MonthlyTotalWICCategory))
        'Run Federal Year Monthly Projection
        Dim AverageMonthlyAward As Decimal = Me.FederalFunding / 12
        For Each _Projection As Projection In Me.MonthlyProjections
            ' Every adjustment is reset to 1 before the components run, so a full run never builds
            ' on values left by the incremental overload.
            _Projection.Projected.ParticipationCountAdjustment = 1
            _Projection.Projected.CostPerParticipantAdjustment = 1
            _Projection.Projected.RebateAmountAdjustment = 1
            For Each _WICCategoryParticipationProjection As MonthlyTotalWICCategory In _Projection.Projected.WICCategoryMonthlyTotals
                _WICCategoryParticipationProjection.ParticipationCountAdjustment = 1
                _WICCategoryParticipationProjection.CostPerParticipantAdjustment = 1
            Next

            'Loop through the forecast components
            For Each _ForecastComponentItem As ForecastComponentBaseClass In Me.SelectedForecastComponents
                RunComponentAdjustment(_ForecastComponentItem,
                                        _Projection,
                                        MonthEndCloseStartingPoint,
                                        WICCategoryMonthlyTotalsStartingPoint)
            Next

            'Adjustment to rebates are done separately since it has different adjustment logic
            If Me.ForecastComponentRebateContractChange IsNot Nothing Then
                _Projection.Projected.RebateAmountAdjustment *= Me.ForecastComponentRebateContractChange.AdjustmentToRebateAmount(_Projection.ParticipationMonth.ID, MonthEndCloseStartingPoint.ParticipationMonthID)
            End If

            'Apply The Monthly Projections
            If _Projection.IsMonthClosed Then  'If month is already closed, then use when actual for the projected.
                _Projection.Projected.NumberOfParticipants = _Projection.Current.NumberOfParticipants
                _Projection.Projected.CostPerParticipant = _Projection.Current.CostPerParticipant
                _Projection.Projected.Rebates = _Projection.Current.Rebates
                _Projection.Projected.ThirdParty = _Projection.Current.ThirdParty
            Else  'Apply the other adjustments to Projected
                ApplyMonthlyProjection(_Projection, MonthEndCloseStartingPoint, WICCategoryMonthlyTotalsStartingPoint)
            End If

        Next

        UpdateReabteAmountForIncreasedFoodExpenditure(Me.MonthlyProjections)

    End Sub

    ''' <summary>
    ''' Runs the year projection based on monthly projections for the fiscal year.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RunYearProjection()
        ' Counts months from the federal year's start up to today, inclusive. Example: a year
        ' starting 1 October with today in January gives 3 + 1 = 4 months.
        Dim FiscalYearAverageMonthCount As Integer = CInt(DateDiff(DateInterval.Month, Me.CurrentFederalFiscalYear.StartDate, TormevoDate.Today.Date)) + 1
        ' Months are split by list position, so this relies on MonthlyProjections starting at the
        ' current federal year's first month, as its lazy getter builds it.
        Dim ClosedMonthsProjection As IEnumerable(Of Projection) = Me.MonthlyProjections.Where(Function(_Item) Me.MonthlyProjections.IndexOf(_Item) < FiscalYearAverageMonthCount)
        Dim UnClosedMonthsProjection As IEnumerable(Of Projection)
        Dim UnClosedMonthCount As Integer
        'Run the current (based on closed months) year projection. Note that the monthly projection was already run in the preceding loop.
        Me.YearProjection.Current.NumberOfMonths = FiscalYearAverageMonthCount
        ' Participants and cost are averaged over the counted months, while rebates and
        ' third-party amounts are summed.
        Me.YearProjection.Current.NumberOfParticipants = CInt(ClosedMonthsProjection.Select(Function(_Item) _Item.Current.NumberOfParticipants).Sum() / FiscalYearAverageMonthCount)
        Me.YearProjection.Current.CostPerParticipant = ClosedMonthsProjection.Select(Function(_Item) _Item.Current.CostPerParticipant).Sum() / FiscalYearAverageMonthCount
        Me.YearProjection.Current.Rebates = ClosedMonthsProjection.Select(Function(_Item) _Item.Current.Rebates).Sum()
        Me.YearProjection.Current.ThirdParty = ClosedMonthsProjection.Select(Function(_item) _item.Current.ThirdParty).Sum()
        Dim WICCategoryMonthlyProjectionsTotals As New List(Of MonthlyTotalWICCategory)
        For Each _WICCategoryMonthlyTotalProjections As Projection In ClosedMonthsProjection
            WICCategoryMonthlyProjectionsTotals.AddRange(_WICCategoryMonthlyTotalProjections.Current.WICCategoryMonthlyTotals)
        Next
        ' Pools the actual category rows of the counted months so each category can be averaged
        ' over them.
        Me.RunWICCategoryYearlyProjection(WICCategoryMonthlyProjectionsTotals,
                                          Me.YearProjection.Current,
                                          ClosedMonthsProjection.Count, WicCategory.P)
        Me.RunWICCategoryYearlyProjection(WICCategoryMonthlyProjectionsTotals,
                                          Me.YearProjection.Current,
                                          ClosedMonthsProjection.Count, WicCategory.B)
        Me.RunWICCategoryYearlyProjection(WICCategoryMonthlyProjectionsTotals,
                                          Me.YearProjection.Current,
                                          ClosedMonthsProjection.Count, WicCategory.N)
        Me.RunWICCategoryYearlyProjection(WICCategoryMonthlyProjectionsTotals,
                                          Me.YearProjection.Current,
                                          ClosedMonthsProjection.Count, WicCategory.I)
        Me.RunWICCategoryYearlyProjection(WICCategoryMonthlyProjectionsTotals,
                                          Me.YearProjection.Current,
                                          ClosedMonthsProjection.Count, WicCategory.C)
        'Run the projection (based on unclosed months)
        UnClosedMonthsProjection = Me.MonthlyProjections.Where(Function(_Item) Me.MonthlyProjections.IndexOf(_Item) >= FiscalYearAverageMonthCount)
        ' Assumes a twelve-month year. When no months remain, the projected averages copy the
        ' current ones.
        UnClosedMonthCount = 12 - FiscalYearAverageMonthCount
        Me.YearProjection.Projected.NumberOfMonths = UnClosedMonthCount
        If UnClosedMonthCount <> 0 Then
            Me.YearProjection.Projected.NumberOfParticipants = CInt(UnClosedMonthsProjection.Select(Function(_Item) _Item.Projected.NumberOfParticipants).Sum() / UnClosedMonthCount)
            Me.YearProjection.Projected.CostPerParticipant = UnClosedMonthsProjection.Select(Function(_Item) _Item.Projected.CostPerParticipant).Sum() / UnClosedMonthCount
        Else
            Me.YearProjection.Projected.NumberOfParticipants = Me.YearProjection.Current.NumberOfParticipants
            Me.YearProjection.Projected.CostPerParticipant = Me.YearProjection.Current.CostPerParticipant
        End If
        Me.YearProjection.Projected.Rebates = UnClosedMonthsProjection.Select(Function(_Item) _Item.Projected.Rebates).Sum()
        Me.YearProjection.Projected.ThirdParty = UnClosedMonthsProjection.Select(Function(_Item) _Item.Projected.ThirdParty).Sum()
        ' The list is cleared and reused, so the projected averages use only the remaining months'
        ' projected category rows.
        WICCategoryMonthlyProjectionsTotals.Clear()
        For Each _WICCategoryMonthlyTotalProjections As Projection In UnClosedMonthsProjection
            WICCategoryMonthlyProjectionsTotals.AddRange(_WICCategoryMonthlyTotalProjections.Projected.WICCategoryMonthlyTotals)
        Next
        Me.RunWICCategoryYearlyProjection(WICCategoryMonthlyProjectionsTotals,
                                          Me.YearProjection.Projected,
                                          UnClosedMonthsProjection.Count, WicCategory.P)
        Me.RunWICCategoryYearlyProjection(WICCategoryMonthlyProjectionsTotals,
                                          Me.YearProjection.Projected,
                                          UnClosedMonthsProjection.Count, WicCategory.B)
        Me.RunWICCategoryYearlyProjection(WICCategoryMonthlyProjectionsTotals,
                                          Me.YearProjection.Projected,
                                          UnClosedMonthsProjection.Count, WicCategory.N)
        Me.RunWICCategoryYearlyProjection(WICCategoryMonthlyProjectionsTotals,
                                          Me.YearProjection.Projected,
                                          UnClosedMonthsProjection.Count, WicCategory.I)
        Me.RunWICCategoryYearlyProjection(WICCategoryMonthlyProjectionsTotals,
                                          Me.YearProjection.Projected,
                                          UnClosedMonthsProjection.Count, WicCategory.C)
    End Sub

    ''' <summary>
    ''' Applies the participation and food cost adjustments of a forecast component to a projected month.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RunComponentAdjustment(ByVal Component As ForecastComponentBaseClass, ByRef ProjectedMonth As Projection, ByVal MonthEndCloseStartingPoint As MonthEndClose, ByVal WICCategoryMonthlyTotalsStartingPoint As IList(Of MonthlyTotalWICCategory))
        ' Both month-level factors are measured from the starting close's month, and the category
        ' factors below use that same month.
        Dim ParticipationPercentageFactor As Decimal = Component.AdjustmentToParticipation(Me.StateAgencyID, ProjectedMonth.ParticipationMonth.ID, MonthEndCloseStartingPoint.ParticipationMonthID, Nothing)
        Dim FoodCostPercentageFactor As Decimal = Component.AdjustmentToFoodCost(Me.StateAgencyID, ProjectedMonth.ParticipationMonth.ID, MonthEndCloseStartingPoint.ParticipationMonthID, Nothing, Nothing)

        ' A 0 factor means no effect and is skipped, so one component cannot zero out the running
        ' product.
        If ParticipationPercentageFactor <> 0 Then
            ProjectedMonth.Projected.ParticipationCountAdjustment *= ParticipationPercentageFactor
        End If

        If FoodCostPercentageFactor <> 0 Then
            ProjectedMonth.Projected.CostPerParticipantAdjustment *= FoodCostPercentageFactor
        End If
        For Each _ItemWICCategoryProjection As MonthlyTotalWICCategory In ProjectedMonth.Projected.WICCategoryMonthlyTotals
            Dim WICParticipantCategoryAdjustmentFraction As Decimal = Component.AdjustmentToParticipation(Me.StateAgencyID, ProjectedMonth.ParticipationMonth.ID, MonthEndCloseStartingPoint.ParticipationMonthID, _ItemWICCategoryProjection.FoodClassification.ctWicCategoryID)
            Dim InnerFoodCostPercentageFactor As Decimal = Component.AdjustmentToFoodCost(Me.StateAgencyID, ProjectedMonth.ParticipationMonth.ID, MonthEndCloseStartingPoint.ParticipationMonthID, _ItemWICCategoryProjection.FoodClassification.ctWicCategoryID, Nothing)
            If WICParticipantCategoryAdjustmentFraction <> 0 Then
                _ItemWICCategoryProjection.ParticipationCountAdjustment *= WICParticipantCategoryAdjustmentFraction
            End If
            If InnerFoodCostPercentageFactor <> 0 Then
                _ItemWICCategoryProjection.CostPerParticipantAdjustment *= InnerFoodCostPercentageFactor
            End If
        Next
    End Sub

    ''' <summary>
    ''' Averages the monthly totals of the selected WIC category into the yearly projection detail.
    ''' </summary>
    ''' <param name="WICCategoryMonthlyProjections"></param>
    ''' <param name="YearlyProjectionDetail"></param>
    ''' <remarks></remarks>
    Private Sub RunWICCategoryYearlyProjection(ByVal WICCategoryMonthlyProjections As IList(Of MonthlyTotalWICCategory), ByVal YearlyProjectionDetail As ProjectionDetail, ByVal MonthCount As Integer, ByVal SelectedWICCategory As WicCategory)
        Dim Categories As IEnumerable(Of MonthlyTotalWICCategory) = WICCategoryMonthlyProjections.Where(Function(_Item) _Item.FoodClassification.ctWicCategoryID = CByte(SelectedWICCategory))
        Dim NewParticipants As Integer
        Dim NewFoodCost As Decimal
        ' With months to divide by, the totals are summed and divided. Example: 900, 950 and 1,000
        ' over 3 months give 950. With no months, Average over DefaultIfEmpty gives 0 for an empty
        ' set.
        If MonthCount <> 0 Then
            NewParticipants = CInt(Categories.Select(Function(_Item) _Item.ParticipationCount).DefaultIfEmpty().Sum() / MonthCount)
            NewFoodCost = Categories.Select(Function(_Item) _Item.AverageFoodCost).DefaultIfEmpty().Sum() / MonthCount
        Else
            NewParticipants = CInt(Categories.Select(Function(_Item) _Item.ParticipationCount).DefaultIfEmpty().Average())
            NewFoodCost = Categories.Select(Function(_Item) _Item.AverageFoodCost).DefaultIfEmpty().Average()
        End If
        Dim YearlyWICCategory As MonthlyTotalWICCategory
        ' Overwrites the detail's existing row for the category, or adds one that carries only the
        ' category, count and cost.
        YearlyWICCategory = YearlyProjectionDetail.WICCategoryMonthlyTotals.Where(Function(_Item) _Item.FoodClassification.ctWicCategoryID = CByte(SelectedWICCategory)).FirstOrDefault
        If YearlyWICCategory IsNot Nothing Then
            YearlyWICCategory.ParticipationCount = NewParticipants
            YearlyWICCategory.AverageFoodCost = NewFoodCost
        Else
            YearlyProjectionDetail.WICCategoryMonthlyTotals.Add(New MonthlyTotalWICCategory With {.ParticipationCount = NewParticipants, .AverageFoodCost = NewFoodCost, .FoodClassification = New FoodClassification With {.ctWicCategoryID = CByte(SelectedWICCategory)}})
        End If
    End Sub
#End Region 'Monthly Projections

#Region "Create Default New entities"
    Private Function CreateDefaultWICCategoryMonthlyTotal(Category As WicCategory, ParticipationMonthID As Integer) As MonthlyTotalWICCategory
        ' A zero row tagged with the month and category, used wherever real totals are missing.
        Return New MonthlyTotalWICCategory With {
            .ParticipationCount = 0,
            .AverageFoodCost = 0,
            .ParticipationMonthID = ParticipationMonthID,
            .FoodClassification = New FoodClassification With {
                .ctWicCategoryID = CByte(Category)
                }
        }
    End Function

    ''' <summary>
    ''' Builds one zero row per category in a fixed order, five rows for the given month.
    ''' </summary>
    Private Function CreateDefaultWICCategoryMonthlyTotals(ParticipationMonthID As Integer) As IList(Of MonthlyTotalWICCategory)
        Dim WICCategoryMonthlyTotals As New List(Of MonthlyTotalWICCategory)
        WICCategoryMonthlyTotals.Add(CreateDefaultWICCategoryMonthlyTotal(WicCategory.P, ParticipationMonthID))
        WICCategoryMonthlyTotals.Add(CreateDefaultWICCategoryMonthlyTotal(WicCategory.B, ParticipationMonthID))
        WICCategoryMonthlyTotals.Add(CreateDefaultWICCategoryMonthlyTotal(WicCategory.N, ParticipationMonthID))
        WICCategoryMonthlyTotals.Add(CreateDefaultWICCategoryMonthlyTotal(WicCategory.I, ParticipationMonthID))
        WICCategoryMonthlyTotals.Add(CreateDefaultWICCategoryMonthlyTotal(WicCategory.C, ParticipationMonthID))

        Return WICCategoryMonthlyTotals
    End Function

#End Region 'Create Default New entities
#Region "Shared Fetchers"

    Public Shared Function GetByID(ByVal forecastModelID As Integer) As ForecastModel
        ' Loads a single model by its ID through the finance data service.
        Return DataServicesFactory.GetFinanceDataService.GetForecastModelByID(forecastModelID)
    End Function

    Public Shared Function GetAllForecastModels(ByVal stateAgencyID As Integer) As List(Of ForecastModel)
        ' Returns every forecast model the finance data service holds for the agency.
        Return DataServicesFactory.GetFinanceDataService.GetAllForecastModels(stateAgencyID)
    End Function

    ''' <summary>
    ''' This is review for unused 798 and debug code
    ''' </summary>
    ''' <param name="stateAgencyID"></param>
    ''' <returns></returns>
    ''' <remarks>Sprint 15</remarks>
    Public Shared Function Get798Model(ByVal stateAgencyID As Integer) As ForecastModel
        Return DataServicesFactory.GetFinanceDataService.Get798ForecastModel(stateAgencyID)
    End Function
#End Region 'Shared Fetchers

End Class
