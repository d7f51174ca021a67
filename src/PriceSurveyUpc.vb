' Models one UPC on a price survey as a serializable data contract with its survey price, flags,
' not-to-exceed (NTE) price and alternate unit of measure. Instances come from the vendor data
' service through the shared Get functions, or from the constructor, which attaches subcategory
' and category to the given UPC. The Populate functions then fill NTE or AlternateUnitOfMeasure in
' place across a batch. The single-item subs wrap one instance in a list to reuse that batch
' logic. Assigning UPC keeps UpcID equal to the UPC's ID through FixupUPC.
Imports System.Runtime.Serialization

<DataContract()>
Partial Public Class PriceSurveyUpc

    Inherits ModelBase

    'PriceSurveyUpcID int NOT NULL,
    'UPCID int NOT NULL,
    'SurveyPrice decimal(8, 2) NOT NULL,

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The UPC passed in is changed in place: its FoodSubcategory is replaced even when the
    ''' FoodSubcategory argument is Nothing. If VendorMinimumInventoryDetail is Nothing,
    ''' IsRequiredOnPriceSurvey keeps its default of False.
    ''' </summary>
    Public Sub New(ByVal UPC As UPC, FoodSubcategory As FoodSubcategory, FoodCategory As FoodCategory, VendorMinimumInventoryDetail As VendorMinimumInventoryDetail)
        Me.New()

        If UPC IsNot Nothing Then
            Me.UpcID = UPC.ID
            Me.UPC = UPC
            Me.UPC.FoodSubcategory = FoodSubcategory
            ' FoodCategory is reached through the subcategory, so it is set only when a
            ' subcategory was attached.
            If FoodSubcategory IsNot Nothing Then Me.UPC.FoodSubcategory.FoodCategory = FoodCategory
        End If
        If VendorMinimumInventoryDetail IsNot Nothing Then
            Me.IsRequiredOnPriceSurvey = VendorMinimumInventoryDetail.RequiredOnPriceSurvey
        End If
    End Sub

    Private _PriceSurveyID As Integer
    <DataMember()>
    Public Property PriceSurveyID As Integer
        Get
            Return _PriceSurveyID
        End Get
        Set(value As Integer)
            _PriceSurveyID = value
        End Set
    End Property

    Private m_UPCID As Integer
    <DataMember()>
    Public Property UpcID As Integer
        Get
            Return m_UPCID
        End Get
        Set(value As Integer)
            m_UPCID = value
        End Set
    End Property

    Private m_SurveyPrice As Decimal
    <DataMember()>
    Public Property SurveyPrice As Decimal
        Get
            Return m_SurveyPrice
        End Get
        Set(value As Decimal)
            m_SurveyPrice = value
        End Set
    End Property

    Private m_IsExcluded As Boolean
    <DataMember()>
    Public Property IsExcluded As Boolean
        Get
            Return m_IsExcluded
        End Get
        Set(value As Boolean)
            m_IsExcluded = value
        End Set
    End Property

    Private m_NTE As Nullable(Of Decimal)
    <DataMember()>
    Public Property NTE As Nullable(Of Decimal)
        Get
            Return m_NTE
        End Get
        Set(value As Nullable(Of Decimal))
            m_NTE = value
        End Set
    End Property

    Private m_IsRequiredOnPriceSurvey As Boolean
    <DataMember()>
    Public Property IsRequiredOnPriceSurvey As Boolean
        Get
            Return m_IsRequiredOnPriceSurvey
        End Get
        Set(value As Boolean)
            m_IsRequiredOnPriceSurvey = value
        End Set
    End Property

    Private m_IsAvailableOnPriceSurvey As Boolean
    <DataMember()>
    Public Property IsAvailableOnPriceSurvey As Boolean
        Get
            Return m_IsAvailableOnPriceSurvey
        End Get
        Set(value As Boolean)
            m_IsAvailableOnPriceSurvey = value
        End Set
    End Property

    Private m_AlternateUnitOfMeasure As AlternateUnitOfMeasure
    <DataMember()>
    Public Property AlternateUnitOfMeasure As AlternateUnitOfMeasure
        Get
            Return m_AlternateUnitOfMeasure
        End Get
        Set(value As AlternateUnitOfMeasure)
            m_AlternateUnitOfMeasure = value
        End Set
    End Property

    ''' <summary>
    ''' Each of these shared queries passes its arguments unchanged to the vendor data service and
    ''' returns that service's list.
    ''' </summary>
    Public Shared Function GetPriceSurveyUpcsByPriceSurveyId(PriceSurveyId As Integer) As List(Of PriceSurveyUpc)
        Return DataServicesFactory.GetVendorDataservice.GetPriceSurveyUpcsByPriceSurveyId(PriceSurveyId)
    End Function

    Public Shared Function GetPriceSurveyUpcsByPriceSurveyIdAndAllUpcs(PriceSurveyId As Integer, PeerGroupID As Integer) As List(Of PriceSurveyUpc)
        Return DataServicesFactory.GetVendorDataservice.GetPriceSurveyUpcsByPriceSurveyIdAndAllUpcs(PriceSurveyId, PeerGroupID)
    End Function

    Public Shared Function GetPriceSurveyUpcsByPriceSurveyIdAndAllUpcsByFoodCategoryId(PriceSurveyId As Integer, PeerGroupID As Integer, FoodCategoryId As Integer, FoodSubcategoryId As Integer) As List(Of PriceSurveyUpc)
        Return DataServicesFactory.GetVendorDataservice.GetPriceSurveyUpcsByPriceSurveyIdAndAllUpcsByFoodCategoryId(PriceSurveyId, PeerGroupID, FoodCategoryId, FoodSubcategoryId)
    End Function

    ''' <summary>
    ''' Wraps the item in a one-element list so the batch overload for List is used. Element 0 of
    ''' the result is that same instance, because the batch function returns the list it was given.
    ''' </summary>
    Public Shared Sub PopulateNTEPrice(ByRef PriceSurveyUPC As PriceSurveyUpc, ByVal VendorPeerGroupID As Integer)
        Dim ListOfOne = New List(Of PriceSurveyUpc)
        ListOfOne.Add(PriceSurveyUPC)
        Dim ListOfOneWithPrices = PopulateNTEPrices(ListOfOne, VendorPeerGroupID)
        PriceSurveyUPC.NTE = ListOfOneWithPrices(0).NTE
    End Sub
    ''' <summary>
    ''' Uses the same one-element wrapping as PopulateNTEPrice, so the single item goes through the
    ''' batch lookup rules.
    ''' </summary>
    Public Shared Sub PopulateAlternateUoM(ByRef PriceSurveyUPC As PriceSurveyUpc, ByVal VendorPeerGroupID As Integer)
        Dim ListOfOne = New List(Of PriceSurveyUpc)
        ListOfOne.Add(PriceSurveyUPC)
        Dim ListOfOneWithPrices = PopulateAlternateUoMs(ListOfOne, VendorPeerGroupID)
        PriceSurveyUPC.AlternateUnitOfMeasure = ListOfOneWithPrices(0).AlternateUnitOfMeasure
    End Sub

    ''' <summary>
    ''' Mutates each item in place and returns the same list. If no current minimum inventory
    ''' exists, nothing changes. Each item's UPC must be set, since its FoodSubcategoryID is read.
    ''' </summary>
    Public Shared Function PopulateAlternateUoMs(PriceSurveyUpcsModel As List(Of PriceSurveyUpc), VendorPeerGroupId As Integer) As List(Of PriceSurveyUpc)
        ' Units, the minimum inventory and all subcategories are loaded once, before the loop, and
        ' reused for every item.
        Dim uoms = AlternateUnitOfMeasure.GetActiveAlternateUOMs
        Dim Vmi = VendorMinimumInventory.GetCurrentVendorMinimumInventoryForPriceSurvey(VendorPeerGroupId)
        Dim subcats = FoodSubcategory.GetAllFoodSubCategories
        Dim Subcat As Integer
        If Vmi IsNot Nothing Then
            For Each SurveyUpc In PriceSurveyUpcsModel
                ' First choice is a detail for the UPC's own subcategory that names an alternate
                ' unit.
                Dim UpcRequirements = (From _I In Vmi.VendorMinimumInventoryDetails Where _I.FoodSubCategoryID = SurveyUpc.UPC.FoodSubcategoryID And _I.AlternateUnitOfMeasureID IsNot Nothing Select _I).FirstOrDefault
                If UpcRequirements IsNot Nothing Then
                    SurveyUpc.AlternateUnitOfMeasure = (From _Item In uoms Where _Item.ID = UpcRequirements.AlternateUnitOfMeasureID Select _Item).FirstOrDefault
                Else
                    ' Falls back to the category. Example: the UPC is in subcategory 12 and no
                    ' detail has 12; subcats maps 12 to category 3; a detail flagged
                    ' IsCategoryMinimum for subcategory 15, also in category 3, then supplies the
                    ' unit.
                    Subcat = (From _subcat In subcats Where _subcat.ID = SurveyUpc.UPC.FoodSubcategoryID Select _subcat.FoodCategoryID).FirstOrDefault
                    ' FirstOrDefault yields 0 when the subcategory is not in the list, and 0 skips
                    ' the category fallback. With no match at either level, AlternateUnitOfMeasure
                    ' is left as it was.
                    If Subcat <> Nothing AndAlso Subcat <> 0 Then
                        UpcRequirements = (From _I In Vmi.VendorMinimumInventoryDetails Join _subcat In subcats On _I.FoodSubCategoryID Equals _subcat.ID Where _I.IsCategoryMinimum And _subcat.FoodCategoryID = Subcat Select _I).FirstOrDefault
                        If UpcRequirements IsNot Nothing Then
                            SurveyUpc.AlternateUnitOfMeasure = (From _Item In uoms Where _Item.ID = UpcRequirements.AlternateUnitOfMeasureID Select _Item).FirstOrDefault
                        End If
                    End If
                End If
            Next
        End If

        Return PriceSurveyUpcsModel
    End Function
    ''' <summary>
    ''' Makes one NTE price fetch for the whole batch at the current time. Distinct removes repeats,
    ''' so two items with UpcID 7 send 7 only once, yet each item still gets its own lookup by UPC.
    ''' </summary>
    Public Shared Function PopulateNTEPrices(PriceSurveyUpcsModel As List(Of PriceSurveyUpc), VendorPeerGroupId As Integer) As List(Of PriceSurveyUpc)
        Dim UpcIDs As List(Of Integer) = (From _Item In PriceSurveyUpcsModel Select _Item.UpcID).Distinct.ToList
        Dim ListOfNTEPrices = NTEPrices.GetNtePrices(UpcIDs, VendorPeerGroupId, TormevoDateTime.Now)
        For Each PriceSurveyUpc In PriceSurveyUpcsModel
            PriceSurveyUpc.NTE = NTEPrices.GetNteFromList(ListOfNTEPrices, PriceSurveyUpc.UPC)
        Next
        Return PriceSurveyUpcsModel
    End Function

    ''' <summary>
    ''' Same steps as the List overload, for callers holding an ICollection. The same collection is
    ''' returned after being mutated.
    ''' </summary>
    Public Shared Function PopulateNTEPrices(PriceSurveyUpcsModel As ICollection(Of PriceSurveyUpc), VendorPeerGroupId As Integer) As ICollection(Of PriceSurveyUpc)
        Dim UpcIDs As List(Of Integer) = (From _Item In PriceSurveyUpcsModel Select _Item.UpcID).Distinct.ToList
        Dim ListOfNTEPrices = NTEPrices.GetNtePrices(UpcIDs, VendorPeerGroupId, TormevoDateTime.Now)
        For Each PriceSurveyUpc In PriceSurveyUpcsModel
            PriceSurveyUpc.NTE = NTEPrices.GetNteFromList(ListOfNTEPrices, PriceSurveyUpc.UPC)
        Next
        Return PriceSurveyUpcsModel
    End Function

    Private _UPC As UPC
    <DataMember()>
    Public Overridable Property UPC As UPC
        Get
            Return _UPC
        End Get
        Set(ByVal value As UPC)
            ' `Is` compares references, so assigning the instance already held skips the fixup.
            If Not _UPC Is value Then
                Dim previousValue = _UPC
                _UPC = value
                FixupUPC(previousValue)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Setting UPC to Nothing leaves UpcID unchanged.
    ''' </summary>
    Private Sub FixupUPC(previousValue As UPC)
        If Me.UPC IsNot Nothing Then
            ' Object.Equals compares the boxed Integer values, not references.
            If Not Object.Equals(Me.UpcID, Me.UPC.ID) Then Me.UpcID = Me.UPC.ID
        End If
    End Sub

End Class
