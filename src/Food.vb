' Food ties a food classification and a subcategory to an initial, a maximum and an optional
' medical-documentation quantity. Most reads come from cached food lists stored under the food
' type keys 1, 2 and 3, which the shared query methods filter with LINQ. Writes go through the
' food data service and then remove the affected cached lists so that later reads rebuild them.
' The related subcategory and classification objects are loaded on first request and kept in
' private fields. The maintenance-only lookups bypass the cache.
Imports System.Runtime.Serialization

<Serializable()> <DataContract()> _
Partial Public Class Food
    Inherits ModelBase
    Implements ICloneable
    ' if we need to distinguish classifcations supplied by a partnering organization- 
    '   This can be done by placing them in a seperate table of classifications specific to the partner
    '   and preceding the classification with an indicator that it comes from a partner.

#Region " Characteristics "

    Private m_InitialQuantity As Decimal
    <DataMember()>
    Public Overridable Property InitialQuantity() As Decimal
        Get
            Return m_InitialQuantity
        End Get
        Set(ByVal value As Decimal)
            m_InitialQuantity = value
        End Set
    End Property
    ''' <summary>
    ''' Cash-value fruit and vegetable subcategories format the quantity themselves: CInt rounds it
    ''' to a whole number first, so 2.5 becomes 2, and today's date and time are passed along. Any
    ''' other quantity uses "###.##", which drops trailing zeros (3.50 gives "3.5") and renders zero
    ''' as an empty string.
    ''' </summary>
    Public ReadOnly Property StringInitialQuantity() As String
        Get
            If (GetFoodSubcategory.IsFruitAndVegetablesCashValue) Then
                Return GetFoodSubcategory.GetQuantityStringbyCategoryCode(CInt(InitialQuantity), TormevoDate.Today, TormevoDateTime.Now)
            Else
                Return InitialQuantity.ToString("###.##")
            End If
        End Get
    End Property

    Private m_MaximumQuantity As Decimal
    <DataMember()>
    Public Overridable Property MaximumQuantity() As Decimal
        Get
            Return m_MaximumQuantity
        End Get
        Set(ByVal value As Decimal)
            m_MaximumQuantity = value
        End Set
    End Property
    ''' <summary>
    ''' Nothing means no medical-documentation quantity is set. The filters below treat such a food
    ''' as if the value were not greater than zero.
    ''' </summary>
    Private m_MedicalDocumentationQuantity As Decimal?
    <DataMember()>
    Public Overridable Property MedicalDocumentationQuantity() As Decimal?
        Get
            Return m_MedicalDocumentationQuantity
        End Get
        Set(ByVal value As Decimal?)
            m_MedicalDocumentationQuantity = value
        End Set
    End Property
    Private m_FoodCategoryID As Integer
    <DataMember()>
    Public Property FoodCategoryID() As Integer
        Get
            Return m_FoodCategoryID
        End Get
        Set(ByVal value As Integer)
            m_FoodCategoryID = value
        End Set
    End Property

    Private m_FoodSubcategoryID As Integer
    Private m_FoodSubcategory As FoodSubcategory
    ''' <summary>
    ''' The setter discards the loaded subcategory so that GetFoodSubcategory fetches the one
    ''' matching the new ID.
    ''' </summary>
    <DataMember()> Public Property FoodSubcategoryID() As Integer
        Get
            Return m_FoodSubcategoryID
        End Get
        Set(ByVal value As Integer)
            m_FoodSubcategoryID = value
            m_FoodSubcategory = Nothing
        End Set
    End Property
    Private m_FoodClasificationID As Integer
    Private m_FoodClasification As FoodClassification
    ''' <summary>
    ''' Unlike FoodSubcategoryID, this setter leaves any classification already loaded into
    ''' m_FoodClasification in place.
    ''' </summary>
    <DataMember()> Public Property FoodClassificationID() As Integer
        Get
            Return m_FoodClasificationID
        End Get
        Set(ByVal value As Integer)
            m_FoodClasificationID = value
        End Set
    End Property

    ''' <summary>
    ''' The classification is fetched by ID only while none is held and the ID is positive.
    ''' Otherwise the held object, or Nothing, is returned.
    ''' </summary>
    Public Function GetFoodClassification() As FoodClassification
        If m_FoodClasification Is Nothing And m_FoodClasificationID > 0 Then
            m_FoodClasification = FoodClassification.GetByID(m_FoodClasificationID)
        End If
        Return m_FoodClasification
    End Function
    ''' <summary>
    ''' The subcategory is loaded on first use for any nonzero ID, then reused until
    ''' FoodSubcategoryID is set again.
    ''' </summary>
    Public Function GetFoodSubcategory() As FoodSubcategory
        If (m_FoodSubcategory Is Nothing AndAlso m_FoodSubcategoryID <> 0) Then
            m_FoodSubcategory = FoodSubcategory.GetFoodSubcategory(m_FoodSubcategoryID)
        End If
        Return m_FoodSubcategory
    End Function
    Public Sub SaveFood()
        ' The ID returned by the data service replaces this object's ID, so a newly added food
        ' takes its stored ID. Only the cached list for this food's type, derived from
        ' FoodCategoryID, is removed afterward.
        Me.ID = DataServicesFactory.GetFoodDataService.AddOrUpdateFood(Me, FoodClassificationID, FoodSubcategoryID)
        'remove cache so that a new one has to be initiated
        Cache.RemoveList(GetType(Food), FoodCategory.DetermineFoodTypeID(FoodCategoryID))
    End Sub
    ''' <summary>
    ''' A bulk update can touch foods of every type, so all three cached type lists are removed
    ''' rather than one.
    ''' </summary>
    Public Shared Sub UpdateFoodListByFoodCategory(ByVal FoodClassificationID As Integer, ByVal FoodCategoryID As Integer, ByVal MaxQty As Decimal, ByVal MedcalDocQty As Decimal)
        DataServicesFactory.GetFoodDataService.UpdateFoodListByFoodCategory(FoodClassificationID, FoodCategoryID, MaxQty, MedcalDocQty)
        'remove cache so that a new one has to be initiated 
        RemoveFoodsForAllSubcategories()
    End Sub

    Public Shared Function SaveDefaultFoodPackage(ByVal foodList As List(Of Food)) As List(Of Integer)

        Dim classificationIDList = DataServicesFactory.GetFoodDataService.AddorUpdateFoodList(foodList)
        'remove cache so that a new one has to be initiated
        RemoveFoodsForAllSubcategories()
        Return classificationIDList
    End Function
    ''' <summary>
    ''' Concatenates the cached lists for type keys 1, 2 and 3 in that order.
    ''' RemoveFoodsForAllSubcategories clears the same three keys, so the two must stay in step.
    ''' </summary>
    Public Shared Function GetFoodsForAllSubcategories() As List(Of Food)
        Dim foodList As New List(Of Food)
        Dim templist = Cache.RetrieveList(Of Food)(1)
        foodList.AddRange(templist)
        templist = Cache.RetrieveList(Of Food)(2)
        foodList.AddRange(templist)
        templist = Cache.RetrieveList(Of Food)(3)
        foodList.AddRange(templist)
        Return foodList
    End Function
    ''' <summary>
    ''' The cached items are copied into a new list, so callers can add to or remove from the result
    ''' without changing the cached list itself.
    ''' </summary>
    Public Shared Function GetFoodsForAFoodCategory(ByVal FoodCategoryID As Integer) As List(Of Food)
        Dim foodList As New List(Of Food)
        foodList.AddRange(Cache.RetrieveList(Of Food)(FoodCategory.DetermineFoodTypeID(FoodCategoryID)))
        Return foodList
    End Function
    Public Shared Sub RemoveFoodsForAllSubcategories()
        Cache.RemoveList(GetType(Food), 1)
        Cache.RemoveList(GetType(Food), 2)
        Cache.RemoveList(GetType(Food), 3)
    End Sub
    Public Function UpdateFoodDetails(ByVal FoodDetails As List(Of Food)) As Integer
        DataServicesFactory.GetFoodDataService.UpdateFoodDetails(FoodDetails)
        'remove cache so that a new one has to be initiated 
        RemoveFoodsForAllSubcategories()
    End Function
    ''' <summary>
    ''' The cached subcategory list (key 0) supplies the category, and the category picks which food
    ''' type list to search. The result is the first food matching both IDs, or Nothing.
    ''' </summary>
    Public Shared Function GetFoodByFoodClassificationAndFoodSubcategory(ByVal FoodClassificationID As Integer, ByVal FoodSubcategoryID As Integer) As Food
        Dim foodSubcategory = Cache.RetrieveFromList(Of FoodSubcategory)(0, FoodSubcategoryID)
        Return (From _F As Food In Cache.RetrieveList(Of Food)(FoodCategory.DetermineFoodTypeID(foodSubcategory.FoodCategoryID))
                Where _F.FoodClassificationID = FoodClassificationID And _F.FoodSubcategoryID = FoodSubcategoryID).FirstOrDefault
    End Function
    Public Shared Function GetPrescribableFoodSubcategoriesByFoodClassificationAndFoodCategory(ByVal FoodClassificationID As Integer, ByVal FoodCategoryID As Integer, ByVal MedicallyPrescribedSubcatIDs As List(Of Integer)) As List(Of FoodSubcategory)
        'get the maximum quantities of the subcategories in the food class for the given category
        '   maximum has been prescribed or given any amount if in the medically prescribed list
        'For the foods like canned meats, we need to cycle through the prescribable cans for a classification 
        Dim listFoods = GetFoodsForAFoodCategory(FoodCategoryID)
        ' With no prescribed list, only subcategories with a positive maximum qualify. With a
        ' list, a subcategory whose maximum is 0 still qualifies when its ID appears in
        ' MedicallyPrescribedSubcatIDs.
        If MedicallyPrescribedSubcatIDs Is Nothing Then
            Return (From _F As Food In listFoods
                   Join _FS As FoodSubcategory In Cache.RetrieveList(Of FoodSubcategory)(0)
                   On _F.FoodSubcategoryID Equals _FS.ID
                   Where _F.FoodClassificationID = FoodClassificationID And
                            _FS.FoodCategoryID = FoodCategoryID And
                                    _F.MaximumQuantity > 0D
                   Select _FS).ToList
        Else
            Return (From _F As Food In listFoods
                   Join _FS As FoodSubcategory In Cache.RetrieveList(Of FoodSubcategory)(0)
                   On _F.FoodSubcategoryID Equals _FS.ID
                   Where _F.FoodClassificationID = FoodClassificationID And
                            _FS.FoodCategoryID = FoodCategoryID And
                                    (_F.MaximumQuantity > 0D Or
                                     MedicallyPrescribedSubcatIDs.Contains(_FS.ID))
                   Select _FS).ToList
        End If
    End Function
    Public Shared Function GetFoodsByFoodClassificationID(ByVal FoodClassificationID As Integer) As List(Of Food)
        Return (From _F As Food In GetFoodsForAllSubcategories()
                Where _F.FoodClassificationID = FoodClassificationID).ToList
    End Function

    ''' <summary>
    ''' VB's And binds tighter than Or, so a food qualifies when InitialQuantity &gt; 0, or when it
    ''' is category "54", subcategory "000" with a positive maximum. Because Or and And don't
    ''' short-circuit, every food of the classification loads its subcategory, even when its initial
    ''' quantity already decides the result.
    ''' </summary>
    Public Shared Function GetDefaultFoodPrescription(ByVal FoodClassificationID As Integer) As List(Of Food)
        Return (From _F As Food In GetFoodsForAllSubcategories()
                Where _F.FoodClassificationID = FoodClassificationID _
                    AndAlso (_F.InitialQuantity > 0D _
                    Or _F.GetFoodSubcategory.FoodCategory.CategoryCode = "54" _
                        And _F.GetFoodSubcategory.SubcategoryCode = "000" _
                         And _F.MaximumQuantity > 0D)).ToList
    End Function
    ''' <summary>
    ''' The filter actually applied is a positive MaximumQuantity or a positive
    ''' MedicalDocumentationQuantity. A Nothing medical quantity compares as not true, so such a
    ''' food is included only on its maximum.
    ''' </summary>
    Public Shared Function GetAllAllowableFood(ByVal FoodClassificationID As Integer) As IList(Of Food)

        'get all foods that have been given an initial quantity > 0 or
        'TEFAP can be prescribed as a substitute if the required minimum quantity is not obtainable with the subcategories available


        Return (From _Item As Food In GetFoodsForAllSubcategories()
                Where _Item.FoodClassificationID = FoodClassificationID _
                AndAlso (_Item.MaximumQuantity > 0D OrElse (_Item.MedicalDocumentationQuantity > 0D))).ToList
    End Function

    ''' <summary>
    ''' Includes a food only when its medical quantity exceeds its normal maximum. For example, a
    ''' maximum of 2 with a medical quantity of 4 is included, while a medical quantity of 2 or
    ''' Nothing is not.
    ''' </summary>
    Public Shared Function GetFoodsRequiringMedicalDocumentation(ByVal foodClassificationIDs As List(Of Integer)) As List(Of Food)
        Return (From _Food As Food In GetFoodsForAllSubcategories()
                Where foodClassificationIDs.Contains(_Food.FoodClassificationID) _
                    And (_Food.MedicalDocumentationQuantity.HasValue AndAlso _Food.MedicalDocumentationQuantity.Value > _Food.MaximumQuantity)).ToList
    End Function
    ''' <summary>
    ''' Reads straight from the data service instead of the cached lists.
    ''' </summary>
    Public Shared Function GetMaximumFoodQuantityByCategory(ByVal FoodCategoryID As Integer, ByVal FoodClassificationID As Integer) As Decimal
        Return DataServicesFactory.GetFoodDataService.GetMaximumFoodQuantityByCategory(FoodCategoryID, FoodClassificationID)
    End Function
    ''' <summary>
    ''' Uses the same subcategory-to-food-type lookup as
    ''' GetFoodByFoodClassificationAndFoodSubcategory. When no food matches, FirstOrDefault over
    ''' Decimal yields 0.
    ''' </summary>
    Public Shared Function GetMaximumFoodQuantityBySubCategory(ByVal FoodClassificationID As Integer, ByVal FoodSubcategoryID As Integer) As Decimal
        Dim foodSubcategory = Cache.RetrieveFromList(Of FoodSubcategory)(0, FoodSubcategoryID)
        Return (From _F As Food In Cache.RetrieveList(Of Food)(FoodCategory.DetermineFoodTypeID(foodSubcategory.FoodCategoryID))
                Where _F.FoodClassificationID = FoodClassificationID _
                    And _F.FoodSubcategoryID = FoodSubcategoryID).Select(Function(_F As Food) _F.MaximumQuantity).FirstOrDefault
    End Function
    ''' <summary>
    ''' Reads from the data service rather than the cache, so the result reflects stored data even
    ''' while a cached list has not yet been rebuilt.
    ''' </summary>
    Public Shared Function GetFoodsByFoodClassificationIDMaintenanceONLY(ByVal FoodClassificationID As Integer) As List(Of Food)
        Return DataServicesFactory.GetFoodDataService.GetFoodByFoodClassification(FoodClassificationID)
    End Function
    Public Shared Function GetFoodsBySubcategoryMaintenanceONLY(ByVal FoodSubcategoryID As Integer) As List(Of Food)
        Return DataServicesFactory.GetFoodDataService.GetFoodByFoodSubcategory(FoodSubcategoryID)
    End Function
#End Region
    ''' <summary>
    ''' Copies each backing field, including the loaded classification and subcategory references,
    ''' so the copy does not have to load them again.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim food As New Food
        food.ID = Me.ID
        food.m_InitialQuantity = m_InitialQuantity
        food.m_MaximumQuantity = m_MaximumQuantity
        food.m_MedicalDocumentationQuantity = m_MedicalDocumentationQuantity
        food.m_FoodClasificationID = m_FoodClasificationID
        food.m_FoodSubcategoryID = m_FoodSubcategoryID
        food.m_FoodCategoryID = m_FoodCategoryID
        food.m_FoodClasification = Me.m_FoodClasification
        food.m_FoodSubcategory = m_FoodSubcategory
        Return food
    End Function
End Class
