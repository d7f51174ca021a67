' Models a food-funding projection. ProjectionDetail takes participant count, pre-rebate cost per
' participant, rebates and third-party amounts, and derives gross spending, net food cost, federal
' funding and a whole-number spending percentage from them. Projection takes a participation
' month, its month-end totals, category totals and an annual funding amount, and lazily builds
' Current and Projected details that each get one twelfth of that funding. Gap figures flow from
' Projected: Variation compares its spending level with a target, FundsToSpend turns that gap into
' money, and two properties split the money as extra participants or extra cost per participant.
' The Calculated subclasses return precomputed averages instead.
Partial Public Class ProjectionDetail

    ''' <summary>
    ''' Stores only the per-month share of funding; FederalFunding is filled in when NumberOfMonths
    ''' is set.
    ''' </summary>
    Public Sub New(ByVal FederalFundingPerMonth As Decimal)
        m_FederalFundingPerMonth = FederalFundingPerMonth

        ' The self-assignment runs the NumberOfMonths setter with its default of 1, so
        ' FederalFunding becomes the per-month amount; without it FederalFunding stays 0 and
        ' SpendingLevel returns 0.
        NumberOfMonths = NumberOfMonths
    End Sub

    ''' <summary>
    ''' Per-month funding stays 0 with this constructor, so FederalFunding is 0 for any month count
    ''' and SpendingLevel returns 0.
    ''' </summary>
    Public Sub New()
    End Sub

#Region "WIC Category Adjustments"
    Private m_WICCategoryMonthlyTotals As IList(Of MonthlyTotalWICCategory)
    ''' <summary>
    ''' The getter never returns Nothing: an unset list, or one set to Nothing, is replaced by a new
    ''' empty list on the next read.
    ''' </summary>
    Public Property WICCategoryMonthlyTotals() As IList(Of MonthlyTotalWICCategory)
        Get
            If m_WICCategoryMonthlyTotals Is Nothing Then
                m_WICCategoryMonthlyTotals = New List(Of MonthlyTotalWICCategory)
            End If

            Return m_WICCategoryMonthlyTotals
        End Get
        Set(value As IList(Of MonthlyTotalWICCategory))
            m_WICCategoryMonthlyTotals = value
        End Set
    End Property
#End Region

#Region "Data"
#Region "Inputs"
    Public Overridable Property NumberOfParticipants As Integer

    ''' <summary>
    ''' Reads are rounded to three decimals (Decimal.Round, midpoint to even) while the stored value
    ''' keeps full precision; for example 12.34567 is stored but read as 12.346, and
    ''' FoodExpenditures uses the rounded figure.
    ''' </summary>
    Public Overridable Property CostPerParticipant As Decimal
        Get
            Return Decimal.Round(m_CostPerParticipant, 3)
        End Get
        Set(value As Decimal)
            m_CostPerParticipant = value
        End Set
    End Property
    Private m_CostPerParticipant As Decimal
    ''' <summary>
    ''' Net monthly cost per participant after rebates and third-party amounts, e.g. food cost 3000
    ''' over 100 participants and 3 months gives 10; returns 0 unless both counts are positive,
    ''' which also avoids division by zero.
    ''' </summary>
    Public Overridable ReadOnly Property PostrebateCostPerParticipant As Decimal
        Get
            If 0 < NumberOfParticipants And 0 < NumberOfMonths Then
                Return (FoodCost / NumberOfParticipants) / NumberOfMonths
            Else
                Return 0
            End If

        End Get
    End Property
    Public Property ParticipationCountAdjustment As Decimal = 1
    Public Property CostPerParticipantAdjustment As Decimal = 1
    Public Property RebateAmountAdjustment As Decimal = 1

#End Region

#Region "Outputs"
    ''' <summary>
    ''' Setting the month count also recalculates FederalFunding as per-month funding times the
    ''' count, e.g. 5000 × 3 = 15000, so funding always matches the current span.
    ''' </summary>
    Public Property NumberOfMonths() As Integer
        Get
            Return m_NumberOfMonths
        End Get
        Set(value As Integer)
            m_NumberOfMonths = value
            m_FederalFunding = m_FederalFundingPerMonth * value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 1, so a detail covers a single month unless the count is set.
    ''' </summary>
    Private m_NumberOfMonths As Integer = 1

    ''' <summary>
    ''' Gross food spending before rebates: months × participants × rounded cost, e.g. 1 × 100 ×
    ''' 12.346 = 1234.6.
    ''' </summary>
    Public Overridable ReadOnly Property FoodExpenditures As Decimal
        Get
            Return Me.NumberOfMonths * Me.NumberOfParticipants * CostPerParticipant
        End Get
    End Property

    Public Overridable Property Rebates As Decimal

    Public Overridable Property ThirdParty As Decimal

    ''' <summary>
    ''' Subtracts rebates and third-party reimbursements from gross spending; the result goes
    ''' negative if those exceed expenditures.
    ''' </summary>
    Public Overridable ReadOnly Property FoodCost As Decimal
        Get
            Return FoodExpenditures - Rebates - ThirdParty
        End Get
    End Property

    ''' <summary>
    ''' The backing value is set only through the NumberOfMonths setter.
    ''' </summary>
    Public Overridable ReadOnly Property FederalFunding As Decimal
        Get
            Return m_FederalFunding
        End Get
    End Property
    Private m_FederalFunding As Decimal
    Private m_FederalFundingPerMonth As Decimal
#End Region

#End Region

#Region "Analysis"
    ''' <summary>
    ''' Net food cost as a whole-number percentage of federal funding, e.g. funding 10000 and food
    ''' cost 9500 give (100 / 10000) × 9500 = 95; returns 0 when funding is 0 to avoid dividing by
    ''' zero.
    ''' </summary>
    Public ReadOnly Property SpendingLevel() As Decimal
        Get
            If FederalFunding = 0 Then
                Return 0
            Else
                Return Decimal.Round((100 / FederalFunding) * FoodCost, 0)
            End If
        End Get
    End Property

#End Region

End Class

Partial Public Class Projection

    ''' <summary>
    ''' Month-end totals copied into Current and Projected the first time each is read.
    ''' </summary>
    Private m_MonthlyTotal As MonthEndClose
    Private m_WICCategoryMonthlyTotals As IList(Of MonthlyTotalWICCategory)
    ''' <summary>
    ''' FederalFunding here is an annual amount; Current and Projected each divide it by 12.
    ''' </summary>
    Public Sub New(ByVal ParticipationMonth As ParticipationMonth,
                   ByVal MonthlyTotal As MonthEndClose,
                   ByVal WICCategoryMonthlyTotals As IList(Of MonthlyTotalWICCategory),
                   ByVal FederalFunding As Decimal,
                   ByVal IsMonthClosed As Boolean)
        m_ParticipationMonth = ParticipationMonth

        m_MonthlyTotal = MonthlyTotal

        m_WICCategoryMonthlyTotals = WICCategoryMonthlyTotals

        m_FederalFunding = FederalFunding

        m_IsMonthClosed = IsMonthClosed
    End Sub

    ''' <summary>
    ''' Without a participation month, details built from this constructor get funding but no loaded
    ''' totals or category list.
    ''' </summary>
    Public Sub New(ByVal FederalFunding As Decimal)

        m_FederalFunding = FederalFunding
    End Sub

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Annual funding, e.g. 120000 gives each detail 10000 per month.
    ''' </summary>
    Private m_FederalFunding As Decimal

    Private m_ParticipationMonth As ParticipationMonth
    Public ReadOnly Property ParticipationMonth() As ParticipationMonth
        Get
            Return m_ParticipationMonth
        End Get
    End Property
    ''' <summary>
    ''' Falls back from the participation month's description to the stored one, then to an empty
    ''' string, so this getter never returns Nothing.
    ''' </summary>
    Public Overridable ReadOnly Property MonthDescription As String
        Get
            If m_ParticipationMonth IsNot Nothing Then
                Return m_ParticipationMonth.Description
            ElseIf m_Description IsNot Nothing Then
                Return m_Description
            Else
                Return String.Empty
            End If
        End Get
    End Property
    Private m_Description As String

    ''' <summary>
    ''' Built once and cached; totals are loaded only when both a participation month and month-end
    ''' totals exist, and category totals are attached whenever a participation month exists.
    ''' </summary>
    Public ReadOnly Property Current() As ProjectionDetail
        Get
            If m_Current Is Nothing Then
                m_Current = New ProjectionDetail(m_FederalFunding / 12) ' Distributes the annual funding evenly across all the months.

                If m_ParticipationMonth IsNot Nothing Then
                    If m_MonthlyTotal IsNot Nothing Then
                        LoadMonthlyTotal(m_Current, m_MonthlyTotal)
                    End If
                    m_Current.WICCategoryMonthlyTotals = m_WICCategoryMonthlyTotals
                End If
            End If

            Return m_Current
        End Get
    End Property
    Private m_Current As ProjectionDetail

    ''' <summary>
    ''' For a closed month this returns the very same object as Current; for an open month it builds
    ''' a separate detail loaded the same way, so number changes on one do not reach the other,
    ''' though both hold the same category totals list.
    ''' </summary>
    Public Overridable ReadOnly Property Projected() As ProjectionDetail
        Get
            If m_IsMonthClosed Then
                Return Me.Current
            Else
                If m_Projected Is Nothing Then
                    m_Projected = New ProjectionDetail(m_FederalFunding / 12) ' Distributes the annual funding evenly across all the months.

                    If m_ParticipationMonth IsNot Nothing Then
                        If m_MonthlyTotal IsNot Nothing Then
                            LoadMonthlyTotal(m_Projected, m_MonthlyTotal)
                        End If
                        m_Projected.WICCategoryMonthlyTotals = m_WICCategoryMonthlyTotals
                    End If
                End If

                Return m_Projected
            End If
        End Get
    End Property
    Private m_Projected As ProjectionDetail

#Region "Targets"

    ''' <summary>
    ''' Target in the same whole-percent units as SpendingLevel.
    ''' </summary>
    Public Property TargetedSpendingLevel As Decimal = 98

#End Region

#Region "Gap Goal"
    ''' <summary>
    ''' Money needed to lift spending to target, scaled from current food cost: target 98, spending
    ''' level 90 and food cost 9000 give (8 / 90) × 9000 = 800. Returns 0 when spending is already
    ''' at or above target or the spending level is 0.
    ''' </summary>
    Public ReadOnly Property FundsToSpend() As Decimal
        Get
            If 0 < Variation AndAlso 0 <> Projected.SpendingLevel Then
                Return (Variation / Projected.SpendingLevel) * Projected.FoodCost
            Else
                Return 0
            End If
        End Get
    End Property
#End Region
#Region "Increase Spending Detailed"

    ''' <summary>
    ''' How many more participants FundsToSpend covers at the projected cost, truncated toward zero:
    ''' 800 / 12.346 ≈ 64.8 gives 64. Returns 0 when there is nothing to spend or the cost is 0.
    ''' </summary>
    Public Overridable ReadOnly Property AdditionalParticipants() As Integer
        Get
            If 0 < FundsToSpend AndAlso 0 <> Projected.CostPerParticipant Then
                Return CInt(Math.Truncate(FundsToSpend / Projected.CostPerParticipant))
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Spreads FundsToSpend over the existing participants and rounds to cents, e.g. 800 / 100 =
    ''' 8.00; returns 0 when there is nothing to spend or no participants.
    ''' </summary>
    Public Overridable ReadOnly Property IncreasedCostPerParticipant() As Decimal
        Get
            Dim GlobalTotalIncreaseCostPerParticipant As Decimal
            If FundsToSpend > 0 And Projected.NumberOfParticipants <> 0 Then
                GlobalTotalIncreaseCostPerParticipant = FundsToSpend / Projected.NumberOfParticipants
                GlobalTotalIncreaseCostPerParticipant = Decimal.Round(GlobalTotalIncreaseCostPerParticipant, 2)
            Else
                GlobalTotalIncreaseCostPerParticipant = 0
            End If
            Return GlobalTotalIncreaseCostPerParticipant
        End Get
    End Property

#End Region

#Region "Reduction of Spending"
    ''' <summary>
    ''' Positive when projected spending is below target, which is the only case where FundsToSpend
    ''' is non-zero; zero or negative at or above target, e.g. 98 − 90 = 8.
    ''' </summary>
    Public ReadOnly Property Variation() As Decimal
        Get
            Return TargetedSpendingLevel - Me.Projected.SpendingLevel
        End Get
    End Property

#End Region

#Region "General"
    ''' <summary>
    ''' Decides whether Projected is the same object as Current.
    ''' </summary>
    Public ReadOnly Property IsMonthClosed() As Boolean
        Get
            Return m_IsMonthClosed
        End Get
    End Property
    Private m_IsMonthClosed As Boolean
#End Region

#Region "LoadMonthlyTotal type methods"
    ''' <summary>
    ''' Copies month-end figures into a detail; NumberOfMonths is left at 1, so the detail's
    ''' FederalFunding stays the single-month share.
    ''' </summary>
    Private Sub LoadMonthlyTotal(ProjectionDetail As ProjectionDetail, MonthlyTotal As MonthEndClose)
        ProjectionDetail.NumberOfParticipants = MonthlyTotal.ParticipationCount

        ProjectionDetail.CostPerParticipant = MonthlyTotal.AverageFoodCost

        ProjectionDetail.Rebates = MonthlyTotal.RebateAmount

        ProjectionDetail.ThirdParty = MonthlyTotal.ThirdPartyReimbursements
    End Sub
#End Region

End Class

''' <summary>
''' Every override returns a value handed to the constructor, so FoodExpenditures, FoodCost and
''' PostrebateCostPerParticipant are not derived and CostPerParticipant is not rounded.
''' SpendingLevel still comes from the base class but runs on the overridden FederalFunding and
''' FoodCost, e.g. 10000 and 9500 give 95.
''' </summary>
Public Class CalculatedProjectionDetail
    Inherits ProjectionDetail
#Region "Constructors"
    ''' <summary>
    ''' The base parameterless constructor runs first, so base per-month funding is 0;
    ''' FederalFunding is overridden, so that zero is not what callers read.
    ''' </summary>
    Public Sub New(ByVal AverageTotalnumberofParticipants As Integer, ByVal AverageTotalCostPerParticipantbeforeRebate As Decimal, ByVal AverageTotalExpenditures As Decimal, ByVal AverageTotalRebates As Decimal, ByVal AverageTotalThirdParty As Decimal, ByVal AverageTotalFoodCost As Decimal, ByVal AverageTotalFederalFunding As Decimal, ByVal AverageTotalCostPerParticipantAfterRebate As Decimal)
        m_AverageTotalnumberofParticipants = AverageTotalnumberofParticipants
        m_AverageTotalCostPerParticipantbeforeRebate = AverageTotalCostPerParticipantbeforeRebate
        m_AverageTotalExpenditures = AverageTotalExpenditures
        m_AverageTotalRebates = AverageTotalRebates
        m_AverageTotalThirdParty = AverageTotalThirdParty
        m_AverageTotalFoodCost = AverageTotalFoodCost
        m_AverageTotalFederalFunding = AverageTotalFederalFunding
        m_AverageTotalCostPerParticipantAfterRebate = AverageTotalCostPerParticipantAfterRebate
    End Sub

#End Region

#Region "Overrides"

    Public Overrides Property CostPerParticipant As Decimal
        Get
            Return m_AverageTotalCostPerParticipantbeforeRebate
        End Get
        Set(value As Decimal)
            m_AverageTotalCostPerParticipantbeforeRebate = value
        End Set
    End Property

    Public Overrides ReadOnly Property FederalFunding As Decimal
        Get
            Return m_AverageTotalFederalFunding
        End Get
    End Property

    Public Overrides ReadOnly Property FoodCost As Decimal
        Get
            Return m_AverageTotalFoodCost
        End Get
    End Property

    Public Overrides ReadOnly Property FoodExpenditures As Decimal
        Get
            Return m_AverageTotalExpenditures
        End Get
    End Property

    Public Overrides Property NumberOfParticipants As Integer
        Get
            Return m_AverageTotalnumberofParticipants
        End Get
        Set(value As Integer)
            m_AverageTotalnumberofParticipants = value
        End Set
    End Property

    Public Overrides ReadOnly Property PostrebateCostPerParticipant As Decimal
        Get
            Return m_AverageTotalCostPerParticipantAfterRebate
        End Get
    End Property

    Public Overrides Property Rebates As Decimal
        Get
            Return m_AverageTotalRebates
        End Get
        Set(value As Decimal)
            m_AverageTotalRebates = value
        End Set
    End Property

    Public Overrides Property ThirdParty As Decimal
        Get
            Return m_AverageTotalThirdParty
        End Get
        Set(value As Decimal)
            m_AverageTotalThirdParty = value
        End Set
    End Property

#End Region

#Region "Variables"

    Private m_AverageTotalnumberofParticipants As Integer
    Private m_AverageTotalCostPerParticipantbeforeRebate As Decimal
    Private m_AverageTotalExpenditures As Decimal
    Private m_AverageTotalRebates As Decimal
    Private m_AverageTotalThirdParty As Decimal
    Private m_AverageTotalFoodCost As Decimal
    Private m_AverageTotalFederalFunding As Decimal
    Private m_AverageTotalCostPerParticipantAfterRebate As Decimal

#End Region

End Class

''' <summary>
''' Projected is replaced by a CalculatedProjectionDetail, and AdditionalParticipants,
''' IncreasedCostPerParticipant and MonthDescription return stored values. Variation and
''' FundsToSpend keep the base formulas, which now read the stored detail through the overridden
''' Projected.
''' </summary>
Public Class CalculatedProjection
    Inherits Projection
#Region "Constructors"
    ''' <summary>
    ''' Stores the gap results directly instead of deriving them from FundsToSpend; Current is not
    ''' overridden and comes from the base getter.
    ''' </summary>
    Public Sub New(ByVal Description As String, ByVal AverageTotalnumberofParticipants As Integer, ByVal AverageTotalCostPerParticipantbeforeRebate As Decimal, ByVal AverageTotalExpenditures As Decimal, ByVal AverageTotalRebates As Decimal, ByVal AverageTotalThirdParty As Decimal, ByVal AverageTotalFoodCost As Decimal, ByVal AverageTotalFederalFunding As Decimal, ByVal AverageTotalofAdditionalParticipants As Integer, ByVal AverageTotalIncreaseCostPerParticipant As Decimal, ByVal AverageTotalCostPerParticipantAfterRebate As Decimal)
        m_Description = Description
        m_AverageTotalofAdditionalParticipants = AverageTotalofAdditionalParticipants
        m_AverageTotalIncreaseCostPerParticipant = AverageTotalIncreaseCostPerParticipant
        m_Projected = New CalculatedProjectionDetail(AverageTotalnumberofParticipants, AverageTotalCostPerParticipantbeforeRebate, AverageTotalExpenditures, AverageTotalRebates, AverageTotalThirdParty, AverageTotalFoodCost, AverageTotalFederalFunding, AverageTotalCostPerParticipantAfterRebate)
    End Sub

#End Region

#Region "Overrides"
    Public Overrides ReadOnly Property AdditionalParticipants As Integer
        Get
            Return m_AverageTotalofAdditionalParticipants
        End Get
    End Property
    Public Overrides ReadOnly Property IncreasedCostPerParticipant As Decimal
        Get
            Return m_AverageTotalIncreaseCostPerParticipant
        End Get
    End Property

    Public Overrides ReadOnly Property Projected As ProjectionDetail
        Get
            Return m_Projected
        End Get
    End Property
    ''' <summary>
    ''' Separate from the base class's private cached detail; the base Projected getter is not
    ''' reached through this type.
    ''' </summary>
    Private m_Projected As ProjectionDetail

    ''' <summary>
    ''' Returns the stored description without the base fallback, so it is Nothing if Nothing was
    ''' passed.
    ''' </summary>
    Public Overrides ReadOnly Property MonthDescription As String
        Get
            Return m_Description
        End Get
    End Property

#End Region

#Region "Variables"
    Private m_Description As String
    Private m_AverageTotalofAdditionalParticipants As Integer
    Private m_AverageTotalIncreaseCostPerParticipant As Decimal

#End Region

End Class
