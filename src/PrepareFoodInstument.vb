''' <summary>
''' Holds one food instrument being prepared: its usage window (FDTU, LDTU), issue date, name
''' fields, and the aggregation rows shown for it. CreateFoodIssuanceAggregationList turns raw
''' aggregations into FoodIssuanceAggregationHelper rows sorted by subcategory display order. Each
''' row is bound to the FDTU and IssueDate current at that moment. The formula collections and
''' IsExpanded are plain values that callers set and read. The name fields are set only by the
''' six-argument constructor.
''' </summary>
Public Class PrepareFoodInstument
    ''' <summary>
    ''' These dates can be changed through their properties at any time. Helpers that already exist
    ''' keep the FDTU and IssueDate they were built with, so rebuild the list after changing either
    ''' one.
    ''' </summary>
    Private m_FDTU As Date
    Private m_LDTU As Date
    Private m_IssueDate As Date

    Private m_PrintName As String
    Private m_FirstName As String
    Private m_LastName As String

    Private m_FoodIssuanceAggregationList As ObjectModel.ObservableCollection(Of FoodIssuanceAggregationHelper)
    Private m_FormulaAggregations As IEnumerable(Of FoodIssuanceAggregationHelper)
    Private m_FormulaActualQuantities As IEnumerable(Of Decimal)

    Public Property FDTU As Date
        Get
            Return m_FDTU
        End Get
        Set(value As Date)
            m_FDTU = value
        End Set
    End Property

    Public Property LDTU As Date
        Get
            Return m_LDTU
        End Get
        Set(value As Date)
            m_LDTU = value
        End Set
    End Property

    Public Property IssueDate As Date
        Get
            Return m_IssueDate
        End Get
        Set(value As Date)
            m_IssueDate = value
        End Set
    End Property
    Public ReadOnly Property PrintName As String
        Get
            Return m_PrintName
        End Get
    End Property

    Public ReadOnly Property FirstName As String
        Get
            Return m_FirstName
        End Get
    End Property

    Public ReadOnly Property LastName As String
        Get
            Return m_LastName
        End Get
    End Property

    Public Property FoodIssuanceAggregationList() As ObjectModel.ObservableCollection(Of FoodIssuanceAggregationHelper)
        Get
            Return m_FoodIssuanceAggregationList
        End Get
        Set(value As ObjectModel.ObservableCollection(Of FoodIssuanceAggregationHelper))
            m_FoodIssuanceAggregationList = value
        End Set
    End Property
    Public Property FormulaAggregations() As IEnumerable(Of FoodIssuanceAggregationHelper)
        Get
            Return m_FormulaAggregations
        End Get
        Set(value As IEnumerable(Of FoodIssuanceAggregationHelper))
            m_FormulaAggregations = value
        End Set
    End Property

    Public Property FormulaActualQuantities() As IEnumerable(Of Decimal)
        Get
            Return m_FormulaActualQuantities
        End Get
        Set(value As IEnumerable(Of Decimal))
            m_FormulaActualQuantities = value
        End Set
    End Property
    Private m_IsExpanded As Boolean = False

    Public Property IsExpanded As Boolean
        Get
            Return m_IsExpanded
        End Get
        Set(value As Boolean)
            m_IsExpanded = value
        End Set
    End Property

    Sub New(FDTU As Date, LDTU As Date, IssueDate As Date, PrintName As String, FirstName As String, LastName As String)
        m_FDTU = FDTU
        m_LDTU = LDTU
        m_IssueDate = IssueDate
        m_PrintName = PrintName
        m_FirstName = FirstName
        m_LastName = LastName

        ' Create the default FoodissuanceAggregationList
        m_FoodIssuanceAggregationList = New ObjectModel.ObservableCollection(Of FoodIssuanceAggregationHelper)
    End Sub
    ''' <summary>
    ''' This assigns a new collection instead of clearing the current one. The old instance is left
    ''' untouched, so anything still holding it keeps the previous rows.
    ''' </summary>
    Public Sub CreateFoodIssuanceAggregationList(List As IList(Of FoodIssuanceAggregation))
        FoodIssuanceAggregationList = CreateHelperList(List)
    End Sub

    ''' <summary>
    ''' Name fields stay Nothing and LDTU stays at the default Date value. FDTU and IssueDate come
    ''' from TormevoDate.Today and TormevoDateTime.Now.
    ''' </summary>
    Public Sub New()
        ' Set default for the FDTU (First Date To Use) and IssueDate
        m_FDTU = TormevoDate.Today
        m_IssueDate = TormevoDateTime.Now
    End Sub

    Private Function CreateHelperList(List As IList(Of FoodIssuanceAggregation)) As ObjectModel.ObservableCollection(Of FoodIssuanceAggregationHelper)
        Dim pts As ObjectModel.ObservableCollection(Of FoodIssuanceAggregationHelper)

        pts = New ObjectModel.ObservableCollection(Of FoodIssuanceAggregationHelper)

        ' Rows are sorted ascending by DisplayOrder, and LINQ's ordering is stable, so ties keep
        ' their input order. An item whose FoodSubCategory is Nothing throws here, and an empty
        ' input gives an empty collection.
        For Each _l In From i In List Order By i.FoodSubCategory.DisplayOrder Select i
            ' FDTU is passed as the helper's AsOfDate and IssueDate as its AsOfIssueDate, both as
            ' they stand during this call.
            pts.Add(New FoodIssuanceAggregationHelper(_l, m_FDTU, m_IssueDate))
        Next

        Return pts
    End Function

End Class
