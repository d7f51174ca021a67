' Models a food category whose code, description, display order and standard percentages are
' serialized as data members, while the shared lookups read the category list cached under key 0.
' The per-instance subcategory list is built lazily from the cached subcategory list, filtered by
' this category's ID, and expanded with alternate and optional copies. It is kept until
' RefreshSubcatList clears it, and the active-subcategory members filter that expanded list.
' Saving goes through the food data service and then drops the cached category list, so the next
' shared lookup reloads it.
Imports System.Runtime.Serialization
Imports Tormevo.Framework

<Serializable()> _
<DataContract()> _
Public Class FoodCategory
    Inherits ModelBase

    Public Sub New()

    End Sub

#Region "Properties"
    <DataMember()>
    Public Property CategoryCode() As String
        Get
            Return m_CategoryCode
        End Get
        Set(ByVal value As String)
            m_CategoryCode = value
        End Set
    End Property
    Private m_CategoryCode As String

    <DataMember()>
    Public Property Description() As String
        Get
            Return m_Description
        End Get
        Set(ByVal value As String)
            m_Description = value
        End Set
    End Property
    Private m_Description As String

    <DataMember()>
    Public Property DisplayOrder() As Nullable(Of Integer)
        Get
            Return m_DisplayOrder
        End Get
        Set(ByVal value As Nullable(Of Integer))
            m_DisplayOrder = value
        End Set
    End Property
    Private m_DisplayOrder As Nullable(Of Integer)

    <DataMember()>
    Public Property StandardPercentOfSurveysContainingUPC() As Nullable(Of Decimal)
        Get
            Return m_StandardPercentOfSurveysContainingUPC
        End Get
        Set(ByVal value As Nullable(Of Decimal))
            m_StandardPercentOfSurveysContainingUPC = value
        End Set
    End Property
    Private m_StandardPercentOfSurveysContainingUPC As Nullable(Of Decimal)
    
    <DataMember()>
    Public Property StandardPercentOfCategoryAverageForUPC() As Nullable(Of Decimal)
        Get
            Return m_StandardPercentOfCategoryAverageForUPC
        End Get
        Set(ByVal value As Nullable(Of Decimal))
            m_StandardPercentOfCategoryAverageForUPC = value
        End Set
    End Property
    Private m_StandardPercentOfCategoryAverageForUPC As Nullable(Of Decimal)
    
    Public ReadOnly Property FoodSubcategories() As IList(Of FoodSubcategory)

        Get

            ' Built only on the first read, or on the first read after RefreshSubcatList. Later
            ' reads return the same list object, so changes in the cache are not seen until the
            ' list is cleared.
            If m_FoodSubcategories Is Nothing Then

                m_FoodSubcategories = New List(Of FoodSubcategory)

                ' Filters the whole subcategory list cached under key 0 by FoodCategoryID, instead
                ' of reading a per-category list as ActualFoodSubCategories does.
                Dim tempList As List(Of FoodSubcategory) = Cache.RetrieveList(Of FoodSubcategory)(0).Where(Function(o) o.FoodCategoryID = Me.ID).ToList()

                For Each tempSubcategory In tempList
                    m_FoodSubcategories.Add(tempSubcategory)
                    ' A subcategory with both CanAlter and CanChooseOptional yields three entries
                    ' in this order: the original, its alternate copy, then its optional copy. ID
                    ' and Description are changed only on the new copies, so the cached instance
                    ' keeps its own values.
                    If tempSubcategory.CanAlter Then
                        Dim AlternateFoodSubcategory = New FoodSubcategory
                        tempSubcategory.CopyTo(AlternateFoodSubcategory)
                        AlternateFoodSubcategory.ID = FoodPrescriptionDetail.DetermineCorrectedFoodSubcategoryIDBasedOnAlternate(AlternateFoodSubcategory.ID)
                        AlternateFoodSubcategory.Description = tempSubcategory.DescriptionWithAlternateFoodSubcategory
                        m_FoodSubcategories.Add(AlternateFoodSubcategory)
                    End If
                    If tempSubcategory.CanChooseOptional Then
                        Dim OptionalFoodSubcategory = New FoodSubcategory
                        tempSubcategory.CopyTo(OptionalFoodSubcategory)
                        OptionalFoodSubcategory.ID = FoodPrescriptionDetail.DetermineCorrectedFoodSubcategoryIDBasedOnOrOption(OptionalFoodSubcategory.ID)
                        OptionalFoodSubcategory.Description = tempSubcategory.DescriptionWithOptionalFoodSubcategory
                        m_FoodSubcategories.Add(OptionalFoodSubcategory)
                    End If
                Next

                ' Runs once, when the list is built. The match on ALTERNATE and OPTIONAL is
                ' case-sensitive, and the earliest matching entry in list order goes.
                If m_FoodSubcategories.Where(Function(x) x.Description.Contains("ALTERNATE") Or x.Description.Contains("OPTIONAL")).Count() > 1 Then
                    Dim RemoveIt As FoodSubcategory = m_FoodSubcategories.Where(Function(x) x.Description.Contains("ALTERNATE") Or x.Description.Contains("OPTIONAL")).FirstOrDefault()
                    m_FoodSubcategories.Remove(RemoveIt)
                End If

            End If

            Return m_FoodSubcategories
        End Get
    End Property
    Private m_FoodSubcategories As IList(Of FoodSubcategory)

    Public ReadOnly Property ActiveFoodSubcategories() As IList(Of FoodSubcategory)
        Get
            Dim sc = FoodSubcategories()
            ' Builds a new list on every read from the expanded list, so the alternate and
            ' optional copies are tested with IsActiveNow like the originals.
            Return sc.Where(Function(_s) _s.IsActiveNow()).ToList()
        End Get
    End Property

    Public Function GetActiveFoodSubcategories(AsOfDate As Date) As IList(Of FoodSubcategory)
        Dim sc = FoodSubcategories()
        ' Same filtering as ActiveFoodSubcategories, but activity is tested at AsOfDate through
        ' GetIsActive.
        Return sc.Where(Function(_s) _s.GetIsActive(AsOfDate)).ToList()
    End Function

    Public Property ActualFoodSubCategories() As IList(Of FoodSubcategory)
        Get
            ' Re-reads the cache under this category's ID on every get, so a list assigned through
            ' the setter is replaced on the next read. This list has no alternate or optional
            ' copies.
            m_ActualFoodSubCategories = Cache.RetrieveList(Of FoodSubcategory)(Me.ID)
            Return m_ActualFoodSubCategories
        End Get
        Set(ByVal value As IList(Of FoodSubcategory))
            m_ActualFoodSubCategories = value
        End Set
    End Property
    Private m_ActualFoodSubCategories As IList(Of FoodSubcategory)

#End Region
    'Used for In Retail Mode Where food costs can change
    Public Sub RefreshSubcatList()
        ' Because of this, the next read of FoodSubcategories, ActiveFoodSubcategories or
        ' GetActiveFoodSubcategories rebuilds the list from the cache.
        m_FoodSubcategories = Nothing
    End Sub
    'Adding capacity to save from the screens
    'Save a Category.  All properties are updated
    Public Function SaveFoodCategory() As FoodCategory
        ' The service's return value becomes ID, so a new category gets its key here. The cache
        ' removal comes after the save so that the reloaded list holds the saved values.
        ID = DataServicesFactory.GetFoodDataService().AddOrUpdateFoodCategory(Me)
        'Clear Cache
        Cache.RemoveList(GetType(FoodCategory), 0)
        Return Me
    End Function

    'Given a Food Classification, find all Food Category in which the passed Food Classification has an allowable food
    Public Shared Function GetAllAllowablePerClassification(FoodClassificationID As Integer) As ThreadSafeObservableCollection(Of FoodCategory)
        Dim FoodCategoryList As New ThreadSafeObservableCollection(Of FoodCategory)
        Dim FoodList As IList(Of Food) = Food.GetAllAllowableFood(FoodClassificationID)
        ' If no food is allowable, the ID set is empty and an empty collection is returned. Each
        ' category appears once, in GetAllFoodCategories order rather than in food order.
        Dim FoodCategoryIDs = FoodList.Select(Function(_Item) _Item.FoodCategoryID).Distinct
        Dim Query = From _Category In GetAllFoodCategories() Where FoodCategoryIDs.Contains(_Category.ID)
        For Each C As FoodCategory In Query
            FoodCategoryList.Add(C)
        Next
        Return FoodCategoryList
    End Function
    Public Function IsCashValue() As Boolean
        ' CategoryCode must not be Nothing, because Trim is called on it. Surrounding spaces are
        ' ignored by this test and by the other code tests.
        Return Me.CategoryCode.Trim = "19" 'Cash Value Voucher
    End Function
    Public Function IsFormula() As Boolean
        Return (Me.CategoryCode.Trim = "21") OrElse (Me.CategoryCode.Trim = "31") OrElse (Me.CategoryCode.Trim = "41")
    End Function
    Public Function IsMilk() As Boolean
        Return Me.CategoryCode.Trim = "51" OrElse Me.CategoryCode.Trim = "52" '51 - Milk, 52 - CY Milk
    End Function
    Public Shared Function GetFoodCategory(ByVal FoodCategoryID As Integer) As FoodCategory
        Return Cache.RetrieveFromList(Of FoodCategory)(0, FoodCategoryID)
    End Function
    Public Shared Function GetAllFormulaFoodCategory() As List(Of FoodCategory)
        ' Uses the IsFormula test on each category in the list cached under key 0.
        Return Cache.RetrieveList(Of FoodCategory)(0).Where(Function(o) o.IsFormula()).ToList
    End Function
    Public Shared Function GetAllFoodCategories() As List(Of FoodCategory)
        Return Cache.RetrieveList(Of FoodCategory)(0)
    End Function
    Public Shared Function GetFoodCategoryID(ByVal FoodCategoryCode As String) As Integer
        ' Left-pads to two characters, so "5" becomes "05" and "19" stays unchanged. The
        ' comparison is exact and untrimmed, unlike the Is* checks.
        Dim PaddedCategoryCode = FoodCategoryCode.PadLeft(2, "0"c)
        Dim Query = From _FC In Cache.RetrieveList(Of FoodCategory)(0) Where _FC.CategoryCode = PaddedCategoryCode
        ' Returns 0 when no category has the code. SingleOrDefault throws if more than one
        ' category matches.
        Return (From _FC In Query Select _FC.ID).SingleOrDefault()
    End Function
    Public Shared Sub ClearCache()
        ' Performs the same removal as SaveFoodCategory. Subcategory lists already built on
        ' instances are not cleared by this.
        Cache.RemoveList(GetType(FoodCategory), 0)
    End Sub
    '1 = Food Based Food
    '2 = Not Food Based (Cash Value Voucher)
    '3 = Milk (1%, 2%, Skim, Goat, CY)
    '4 = WIC Friendly (Cereal, Baby Food Fruit Juice, Baby Food Vegetable, Beans, Tuna Fish, Infant Formula, Adult/Medical Formula, Calf Formula)
    '5 = Produce
    '6 = Meat
    '7 = Soup

    'Decided to use this before the categories were finalized, therefore rather than using default of zero for "un-categorized"
    'decided to use 1 because there were no other changes to do.
    Public Shared Function DetermineFoodTypeID(ByVal FoodCategoryID As Integer) As Integer
        ' Example: ID 16 or 17 returns 2, and ID 15 returns 3. Every other ID, including 0,
        ' returns 1.
        Select Case FoodCategoryID
            Case 15
                Return 3
            Case 16, 17
                Return 2
            Case Else
                Return 1
        End Select
    End Function
End Class
