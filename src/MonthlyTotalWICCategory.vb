' Holds one state agency's WIC category totals for a participation month, as serialized fields
' plus derived, lazily loaded views. FoodClassificationID and ParticipationMonthID are the
' serialized keys; the objects they point to are fetched on first read and cached, and changing a
' key clears its cache. The WIC category, its description and the formula amount all derive from
' the cached classification, while the shared functions pass queries and record creation to the
' food data service.
Imports System
Imports Tormevo.Framework.DataServices
Imports System.Runtime.Serialization

<DataContract>
Public Class MonthlyTotalWICCategory : Inherits ModelBase
    ''' <summary>
    ''' Backing key, kept in step with m_FoodClassification by both the ID setter and the
    ''' FoodClassification setter.
    ''' </summary>
    Private m_FoodClassificationID As Integer
    <DataMember>
    Public Property FoodClassificationID As Integer
        Get
            Return m_FoodClassificationID
        End Get
        Set(value As Integer)
            m_FoodClassificationID = value
            ' Dropping the cached object makes the next FoodClassification read reload it for the
            ' new ID instead of returning the old classification.
            m_FoodClassification = Nothing
        End Set
    End Property
    <DataMember>
    Public Property ParticipationCount As Integer
    <DataMember>
    Public Property StateAgencyID As Integer
    Private m_AverageFoodCost As Decimal
    <DataMember>
    Public Property AverageFoodCost As Decimal
        Get
            ' Only the read is rounded, with Decimal.Round's default midpoint-to-even rule, so a
            ' stored 2.3445 reads as 2.344 while the field keeps all its digits.
            Return Decimal.Round(m_AverageFoodCost, 3)
        End Get
        Set(value As Decimal)
            m_AverageFoodCost = value
        End Set
    End Property
    Private m_ParticipationMonthID As Integer
    <DataMember>
    Public Property ParticipationMonthID As Integer
        Get
            Return m_ParticipationMonthID
        End Get
        Set(value As Integer)
            m_ParticipationMonthID = value
            m_ParticipationMonth = Nothing
        End Set
    End Property
    Private m_ParticipationMonth As ParticipationMonth
    Public ReadOnly Property ParticipationMonth As ParticipationMonth
        Get
            ' Loads only for positive IDs; if the lookup yields Nothing, it is tried again on each
            ' later read.
            If m_ParticipationMonth Is Nothing And ParticipationMonthID > 0 Then
                m_ParticipationMonth = Model.ParticipationMonth.GetParticipationMonth(ParticipationMonthID)
            End If
            Return m_ParticipationMonth
        End Get
    End Property
    Public ReadOnly Property WICCategoryID As Integer
        Get
            ' Gives 0 when FoodClassificationID is 0 or lower or no classification was found.
            Return If(FoodClassification IsNot Nothing, FoodClassification.ctWicCategoryID, 0)
        End Get
    End Property
    Public ReadOnly Property WICCategory As WicCategory
        Get
            Return WICCategoryID
        End Get
    End Property
    Public ReadOnly Property FormulaGivenAmount As FormulaGivenAmountEnum
        Get
            If FoodClassification IsNot Nothing Then
                Return FoodClassification.ctFormulaGivenAmountID
            Else
                Return FormulaGivenAmountEnum.NotApplicable
            End If
        End Get
    End Property
    Private m_FoodClassification As FoodClassification
    Public Property FoodClassification As FoodClassification
        Get
            If m_FoodClassification Is Nothing And FoodClassificationID > 0 Then
                m_FoodClassification = Model.FoodClassification.GetByID(FoodClassificationID)
            End If
            Return m_FoodClassification
        End Get
        Set(value As FoodClassification)
            m_FoodClassification = value
            ' Sets the field directly rather than through FoodClassificationID, whose setter would
            ' discard the object just assigned.
            m_FoodClassificationID = If(value Is Nothing, 0, value.ID)

        End Set
    End Property
    Public ReadOnly Property WICCategoryDescription As String
        Get
            ' Enum ToString gives the member name, or the digits when the number matches no
            ' member.
            Return WICCategory.ToString
        End Get
    End Property
    Public ReadOnly Property FoodExpenditures As Decimal
        Get
            ' Uses the rounded cost, so 100 participants at a stored 2.3445 give 100 * 2.344 =
            ' 234.4.
            Return ParticipationCount * AverageFoodCost
        End Get
    End Property
    ''' <summary>
    ''' Not marked DataMember, so both adjustments stay out of the data contract; each starts at 1.
    ''' </summary>
    Public Property ParticipationCountAdjustment As Decimal = 1
    Public Property CostPerParticipantAdjustment As Decimal = 1

    Public Shared Function GetRecentOneYearWICCategoryMonthlyTotals(stateAgencyID As Integer) As IList(Of MonthlyTotalWICCategory)
        Return DataServicesFactory.GetFoodDataService.GetRecentOneYearWICCategoryMonthlyTotals(stateAgencyID)
    End Function
    Public Shared Function GetInRange(stateAgencyID As Integer, StartDate As Date, EndDate As Date) As IList(Of MonthlyTotalWICCategory)
        Return DataServicesFactory.GetFoodDataService.GetWICCategoryMonthlyTotalsInRange(stateAgencyID, StartDate, EndDate)
    End Function
    Public Shared Function GetLastClosedMonthTotals(stateAgencyID As Integer) As IList(Of MonthlyTotalWICCategory)
        Return DataServicesFactory.GetFoodDataService.GetRecentMonthWICCategoryTotals(stateAgencyID)
    End Function
    Public Shared Function GetByParticipationMonthID(stateAgencyID As Integer, participationMonthID As Integer) As List(Of MonthlyTotalWICCategory)
        Return DataServicesFactory.GetFoodDataService.GetMonthWicCategoryTotals(stateAgencyID, participationMonthID)
    End Function
    Public Shared Sub CreateRecords(stateAgencyID As Integer, participationMonthID As Integer)
        DataServicesFactory.GetFoodDataService.CreateMonthlyTotalWicCategoryRecords(stateAgencyID, participationMonthID)
    End Sub
    ''' <summary>
    ''' Overload of the date-based GetInRange that bounds the range by participation month IDs
    ''' instead of dates.
    ''' </summary>
    Public Shared Function GetInRange(stateAgencyID As Integer, StartParticipationMonthID As Integer, EndParticipationMonthID As Integer) As IList(Of MonthlyTotalWICCategory)
        Return DataServicesFactory.GetFoodDataService.GetWICCategoryMonthlyTotalsInRangeByParticipationMonth(stateAgencyID, StartParticipationMonthID, EndParticipationMonthID)
    End Function
End Class
