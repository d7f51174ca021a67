''' <summary>
''' Wraps one FoodIssuanceAggregation with two dates fixed at construction. Descriptions, unit,
''' subcategory and flags are read-only pass-throughs to the wrapped object. Quantity is the only
''' writable member and writes straight into that object, so every other holder of the same
''' aggregation sees the change. StringQuantity has the aggregation format its quantity against the
''' stored dates.
''' </summary>
Public Class FoodIssuanceAggregationHelper
    Private m_FoodIssuanceAggregation As FoodIssuanceAggregation
    ''' <summary>
    ''' Both dates are set only in the constructor. PrepareFoodInstument passes its FDTU here as
    ''' AsOfDate and its IssueDate as AsOfIssueDate.
    ''' </summary>
    Private m_AsOfDate As Date
    Private m_AsOfIssueDate As Date

    Sub New(FoodIssuanceAggregation As FoodIssuanceAggregation, AsOfDate As Date, AsOfIssueDate As Date)
        m_FoodIssuanceAggregation = FoodIssuanceAggregation
        m_AsOfDate = AsOfDate
        m_AsOfIssueDate = AsOfIssueDate
    End Sub
    Public ReadOnly Property FoodIssuanceAggregation As FoodIssuanceAggregation
        Get
            Return m_FoodIssuanceAggregation
        End Get
    End Property
    Public ReadOnly Property FoodCategoryDescription As String
        Get
            Return m_FoodIssuanceAggregation.FoodCategoryDescription
        End Get
    End Property
    Public ReadOnly Property FoodSubCategoryDescription As String
        Get
            Return m_FoodIssuanceAggregation.FoodSubCategoryDescription
        End Get
    End Property
    ''' <summary>
    ''' Nothing is cached here. A value set through this property is read back from the aggregation,
    ''' and StringQuantity reflects it on its next read.
    ''' </summary>
    Public Property Quantity As Decimal
        Get
            Return m_FoodIssuanceAggregation.Quantity
        End Get
        Set(value As Decimal)
            m_FoodIssuanceAggregation.Quantity = value
        End Set
    End Property
    Public ReadOnly Property StringQuantity As String
        Get
            ' This uses the aggregation's QuantityString with the dates captured in
            ' the constructor. Showing the text for other dates needs a new helper.
            Return m_FoodIssuanceAggregation.QuantityString(m_AsOfDate, m_AsOfIssueDate)
        End Get
    End Property
    Public ReadOnly Property UoM As String
        Get
            Return m_FoodIssuanceAggregation.UoM
        End Get
    End Property
    Public ReadOnly Property FoodSubCategory As FoodSubcategory
        Get
            Return m_FoodIssuanceAggregation.FoodSubCategory
        End Get
    End Property
    Public ReadOnly Property IsOrOptionSelected As Boolean
        Get
            Return m_FoodIssuanceAggregation.IsOrOptionSelected
        End Get
    End Property
    Public ReadOnly Property AlternateFundingSourceID As Integer?
        Get
            Return m_FoodIssuanceAggregation.AlternateFundingSourceID
        End Get
    End Property
End Class
