Imports Tormevo.Framework.Model
Imports System.Runtime.Serialization

<DataContract()> Partial Public Class FoodInstrumentDetail
    Inherits ModelBase

    ''' <summary>
    ''' Backing field for the linked instrument object; the setter keeps FoodInstrumentID in step
    ''' with it.
    ''' </summary>
    Private m_FoodInstrument As FoodInstrument
    Public Property FoodInstrument As FoodInstrument
        Get
            Return m_FoodInstrument
        End Get
        Set(value As FoodInstrument)
            ' The value must not be Nothing, because its ID is read on the next line to update
            ' FoodInstrumentID.
            m_FoodInstrument = value
            FoodInstrumentID = value.ID
        End Set
    End Property

    ''' <summary>
    ''' Backing field that either holds an assigned subcategory or caches the result of the lookup
    ''' in the getter.
    ''' </summary>
    Private m_FoodSubCategory As FoodSubcategory
    Public Property FoodSubcategory As FoodSubcategory
        Get

            ' The cache is consulted only while nothing is stored and the ID is positive; once
            ' found, the object stays in the field, so later changes to FoodSubcategoryID alone do
            ' not replace it.
            If m_FoodSubCategory Is Nothing And m_FoodSubCategoryID > 0 Then
                'if the object isn't assigned, check the cache
                m_FoodSubCategory = Cache.RetrieveFromList(Of FoodSubcategory)(ModelBase.CacheConstants.CategoryIDCodeLookup, m_FoodSubCategoryID)
            End If
            Return m_FoodSubCategory
        End Get
        Set(value As FoodSubcategory)
            ' Like the FoodInstrument setter, this reads value.ID, so Nothing must not be
            ' assigned; the ID property is updated to match.
            m_FoodSubCategory = value
            FoodSubcategoryID = value.ID
        End Set
    End Property

    Public Function QuantityString(ByVal AsOfDate As Date, ByVal AsOfIssueDate As Date) As String
        ' With a resolvable subcategory, formatting is handed to it along with both dates;
        ' otherwise the bare decimal is returned, for example "2.5".
        If Me.FoodSubcategory IsNot Nothing Then
            Return Me.FoodSubcategory.GetQuantityStringbyCategoryCode(Me.Quantity, AsOfDate, AsOfIssueDate).ToString
        Else
            Return Me.Quantity.ToString
        End If
    End Function

    Public ReadOnly Property FoodSubCategoryDescription As String
        Get
            ' The getter of IsOrOptionSelected turns Nothing into False, so an unset flag takes
            ' the plain Description branch.
            If IsOrOptionSelected Then
                Return FoodSubcategory.DescriptionWithOptionalFoodSubcategory
            Else
                Return FoodSubcategory.Description
            End If
        End Get
    End Property

    Private m_Quantity As Decimal
    <DataMember()> Public Property Quantity() As Decimal
        Get
            Return m_Quantity
        End Get
        Set(value As Decimal)
            m_Quantity = value
        End Set
    End Property

    Private m_FoodSubCategoryID As Integer
    <DataMember()> Public Property FoodSubcategoryID() As Integer
        Get
            Return m_FoodSubCategoryID
        End Get
        Set(value As Integer)
            m_FoodSubCategoryID = value
        End Set
    End Property

    Private m_FoodInstrumentID As Integer
    <DataMember()> Public Property FoodInstrumentID() As Integer
        Get
            Return m_FoodInstrumentID
        End Get
        Set(value As Integer)
            m_FoodInstrumentID = value
        End Set
    End Property

    Private m_IsOrOptionSelected As Boolean?
    ''' <summary>
    ''' The stored value may be Nothing, but the getter never returns Nothing: an unset flag reads
    ''' as False.
    ''' </summary>
    <DataMember()> Public Property IsOrOptionSelected As Boolean?
        Get
            Return If(Me.m_IsOrOptionSelected, False)
        End Get
        Set(value As Boolean?)
            m_IsOrOptionSelected = value
        End Set
    End Property

    ''' <summary>
    ''' An alternate funding source for this food item. When population epending, sometimes the family can apply food
    ''' towards their GAA/Conference instead of their MC.
    ''' </summary>
    <DataMember()> Public Property AlternateFundingSourceID As Integer?

    ''' <summary>
    ''' Copies only the benefit values into an existing detail; FoodInstrumentID and the object
    ''' references are left unchanged on the target, and an unset IsOrOptionSelected arrives there
    ''' as False.
    ''' </summary>
    Public Sub CopyTo(Detail As FoodInstrumentDetail)
        With Detail
            .FoodSubcategoryID = FoodSubcategoryID
            .Quantity = Quantity
            .IsOrOptionSelected = IsOrOptionSelected
            .AlternateFundingSourceID = AlternateFundingSourceID
        End With
    End Sub

    Public Shared Function GetFoodInstrumentDetail(ByVal foodInstrumentID As Integer, ByVal foodSubcategoryID As Integer) As FoodInstrumentDetail
        ' Loads every detail of the instrument, then filters in memory; the first match wins, and
        ' Nothing is returned when no detail has that subcategory.
        Dim detailList = FoodInstrumentDetail.GetFoodInstrumentDetailsByFoodInstrument(foodInstrumentID)
        Return detailList.Where(Function(detl) detl.FoodSubcategoryID = foodSubcategoryID).FirstOrDefault
    End Function

    Public Shared Function GetFoodInstrumentDetailsByFoodInstrument(ByVal FoodInstrumentID As Integer) As List(Of FoodInstrumentDetail)
        Dim dataservice = DataServicesFactory.GetFoodDataService()
        Return dataservice.GetFoodInstrumentDetailsList(FoodInstrumentID)
    End Function

    ''' <summary>
    ''' Takes as a list of Food Instrument Details. Groups the benefits together, adds up the quantities, 
    ''' and then returns an aggregated list by subcategory.
    ''' </summary>
    ''' <param name="List"></param>
    ''' <returns></returns>
    Public Shared Function AggregateBenefits(List As List(Of FoodInstrumentDetail)) As List(Of FoodInstrumentDetail)

        ' Each detail's FoodSubcategory must resolve, directly or through the cache, because its
        ' ID is read for grouping and joining. Groups use the subcategory ID, the Or-option flag
        ' and the funding source together. For example, (5, False, none, 2) and (5, False, none,
        ' 3) merge into quantity 5, while (5, True, none, 1) stays separate.
        Dim AggregatedSubcategories =
                From _Subcategory In List
                Group By SubcategoryKey = _Subcategory.FoodSubcategory.ID, OrOptionKey = _Subcategory.IsOrOptionSelected, funding = _Subcategory.AlternateFundingSourceID Into FoodBenefitGroup = Group
                Select
                    ' The group join back to the input list finds a FoodSubcategory object for
                    ' each group's ID; Take(1) keeps one match so that each group yields one row.
                    _AggregatedSubcategory = New With
                        {
                          .FoodSubcategoryID = SubcategoryKey,
                          .IsOrOptionSelected = OrOptionKey,
                          .AlternateFundingSourceID = funding,
                          .Quantity = FoodBenefitGroup.Sum(Function(e) e.Quantity)
                        }
                Group Join _Subcategory In List
                On _AggregatedSubcategory.FoodSubcategoryID Equals _Subcategory.FoodSubcategory.ID
                    Into SubcategoryGroup = Group
                From _Subcategory In SubcategoryGroup.Take(1)
                Select
                    _AggregatedSubcategory, _Subcategory.FoodSubcategory

        Dim ResultList As New List(Of FoodInstrumentDetail)

        For Each aggregatedSubcategory In AggregatedSubcategories
            ' Groups whose quantities cancel out, such as 4 and -4, are dropped from the result.
            If aggregatedSubcategory._AggregatedSubcategory.Quantity <> 0 Then
                ' Assigning the object through the setter also fills FoodSubcategoryID;
                ' FoodInstrumentID remains 0 on these aggregated details.
                ResultList.Add(New FoodInstrumentDetail() With {.FoodSubcategory = aggregatedSubcategory.FoodSubcategory, .Quantity = aggregatedSubcategory._AggregatedSubcategory.Quantity, .IsOrOptionSelected = aggregatedSubcategory._AggregatedSubcategory.IsOrOptionSelected, .AlternateFundingSourceID = aggregatedSubcategory._AggregatedSubcategory.AlternateFundingSourceID})
            End If
        Next
        Return ResultList

    End Function

    Public Shared Function GetCheckImage(ByVal FoodInstrument As FoodInstrument) As Tuple(Of Byte(), Byte())
        Dim ImageService = DataServicesFactory.GetFoodDataService()
        ' The data service builds the pair of byte arrays for the given instrument; this method
        ' only forwards the call.
        Return ImageService.GetCheckImage(FoodInstrument)
    End Function

End Class
