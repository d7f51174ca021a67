Imports System.Runtime.Serialization

<DataContract()>
Partial Public Class FoodPrescriptionDetail
    Inherits ModelBase

    ''' <summary>
    ''' Has no DataMember, so it is not carried in WCF messages.
    ''' </summary>
    Public Property TempQuantity As Decimal
    <DataMember()>
    Public Property Quantity As Decimal
    <DataMember()>
    Public Property FoodSubcategoryID As Integer
    <DataMember()>
    Public Property FoodPrescriptionID As Integer
    Private m_IsOrOptionSelected As Boolean?
    <DataMember()>
    Public Property IsOrOptionSelected As Boolean?
        Get
            ' Never returns Nothing, even though the stored value may be Nothing. Callers can
            ' test it directly as a Boolean.
            Return If(m_IsOrOptionSelected, False)
        End Get
        Set(value As Boolean?)
            m_IsOrOptionSelected = value
        End Set
    End Property
    Private m_IsAlternateSelected As Boolean?
    <DataMember()>
    Public Property IsAlternateSelected As Boolean?
        Get
            Return If(m_IsAlternateSelected, False)
        End Get
        Set(value As Boolean?)
            m_IsAlternateSelected = value
        End Set
    End Property
    <DataMember()>
    Public Property IsHalfQuantitySelected As Boolean?
    <DataMember()>
    Public Property ctAlternateFundingSouceID As Integer?

    Private m_FoodSubcategory As FoodSubcategory
    Public Property FoodSubcategory As FoodSubcategory
        Get
            ' Loaded lazily and then held. Changing FoodSubcategoryID or the option flags
            ' later does not reload it; only the setter replaces it. An ID of 0 yields
            ' Nothing.
            If m_FoodSubcategory Is Nothing AndAlso FoodSubcategoryID <> 0 Then
                m_FoodSubcategory = Cache.RetrieveFromList(Of FoodSubcategory)(0, FoodSubcategoryID)
                ' When an option is selected, the category's subcategory list is searched for
                ' the entry whose ID equals the encoded ModifiedFoodSubcategoryID. If none
                ' matches, the base subcategory from the cache is kept.
                If IsOrOptionSelected OrElse IsAlternateSelected Then
                    m_FoodSubcategory.FoodCategory.RefreshSubcatList()
                    Dim MatchingFoodSubcategory As FoodSubcategory = m_FoodSubcategory.FoodCategory.FoodSubcategories.Where(Function(_fs) _fs.ID = ModifiedFoodSubcategoryID).FirstOrDefault
                    If MatchingFoodSubcategory IsNot Nothing Then m_FoodSubcategory = MatchingFoodSubcategory
                End If
            End If
            Return m_FoodSubcategory
        End Get
        Set(value As FoodSubcategory)
            If value IsNot Nothing Then
                m_FoodSubcategory = value
                ' The ID is copied as is, so assigning a subcategory found by an encoded ID
                ' stores that encoded ID here.
                FoodSubcategoryID = value.ID
            Else
                m_FoodSubcategory = Nothing
                ' Nothing converts to 0 for an Integer, which the getter treats as "no
                ' subcategory".
                FoodSubcategoryID = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' This PROPERTY *CAN* be persisted to the database, but it would likely be preferable to persist related entities in separate tables
    ''' </summary>
    Public ReadOnly Property ModifiedFoodSubcategoryID As Integer
        Get
            ' Or option is tested first, so a line with both flags set takes the or-option
            ' encoding.
            If IsOrOptionSelected Then
                Return DetermineCorrectedFoodSubcategoryIDBasedOnOrOption(FoodSubcategoryID)
            ElseIf IsAlternateSelected Then
                Return DetermineCorrectedFoodSubcategoryIDBasedOnAlternate(FoodSubcategoryID)
            Else
                Return FoodSubcategoryID
            End If
        End Get
    End Property
    ''' <summary>
    ''' Added before negating an or-option subcategory ID, so encoded or-option IDs land below
    ''' -1000000 and stay apart from the alternate IDs.
    ''' </summary>
    Public Const OrOptionValue As Integer = 1000000
    Public Shared Function DetermineCorrectedFoodSubcategoryIDBasedOnOrOption(FoodSubcategoryID As Integer) As Integer
        Return -(FoodSubcategoryID + OrOptionValue)
    End Function
    Public Shared Function DetermineCorrectedFoodSubcategoryIDBasedOnAlternate(FoodSubcategoryID As Integer) As Integer
        Return -(FoodSubcategoryID)
    End Function
    ''' <summary>
    ''' Both encodings undo themselves. Negation is its own inverse, and -(-(x + OrOptionValue)
    ''' + OrOptionValue) = x. So the same functions decode, as long as or-option IDs land below
    ''' -1000000 and alternate IDs between -1000000 and -1. Example: alternate 42 becomes -42,
    ''' which maps back to 42.
    ''' </summary>
    Public Shared Function ConvertFoodSubcategoryIDBack(ID As Integer) As Integer
        If ID < -1000000 Then
            Return DetermineCorrectedFoodSubcategoryIDBasedOnOrOption(ID)
        ElseIf ID < 0 Then
            Return DetermineCorrectedFoodSubcategoryIDBasedOnAlternate(ID)
        Else
            Return ID
        End If
    End Function
    Public Shared Function IsOrOptionUtilized(ID As Integer) As Boolean
        Return ID < -1000000
    End Function
    Public Shared Function IsAlternateOptionUtilized(ID As Integer) As Boolean
        ' Zero and all positive IDs count as neither option, matching
        ' ConvertFoodSubcategoryIDBack, which returns them unchanged.
        Return ID < 0 And ID >= -1000000
    End Function
    Public Shared MaximumPrescribedQuantityValueAllowed As Decimal = 99999.99D

    ''' <summary>
    ''' Aggregates by Food Subcategory (in order to properly track Quantity Prescribed in Database.SatteliteFacilityOrderFoodQuantities
    ''' </summary>
    Public Shared Function AggregagateByFoodSubcategory(FoodPrescriptionDetails As List(Of FoodPrescriptionDetail)) As List(Of FoodPrescriptionDetail)
        ' Grouping uses the raw FoodSubcategoryID, not ModifiedFoodSubcategoryID. Example: (5,
        ' 2.5), (5, 1.0), (7, 3) gives (5, 3.5), (7, 3). An empty input gives an empty list.
        Dim AggregatedQuantities = From _Item In FoodPrescriptionDetails
                                   Group _Item By FoodSubcategoryID = _Item.FoodSubcategoryID Into FoodSubcategoryGroup = Group
                                   Select FoodSubcategoryID, Quantity = Aggregate _Detail In FoodSubcategoryGroup Into Sum(_Detail.Quantity)
        Dim AggregatedDetails = From _Aggregated In AggregatedQuantities
                                Group Join _FoodSubcategory In FoodPrescriptionDetails
                                    On _Aggregated.FoodSubcategoryID Equals _FoodSubcategory.FoodSubcategoryID Into FoodSubcategoryGroup = Group
                                From _FoodSubcategory In FoodSubcategoryGroup.Take(1) 'See http://msdn.microsoft.com/en-us/library/bb384063.aspx
                                Select _FoodSubcategory.FoodSubcategoryID, _FoodSubcategory.FoodSubcategory, _Aggregated.Quantity
        Dim AggregatedList As New List(Of FoodPrescriptionDetail)
        For Each AggregatedDetail In AggregatedDetails
            ' Only subcategory and summed quantity are kept. Option flags, FoodPrescriptionID
            ' and TempQuantity are not copied to the result.
            AggregatedList.Add(New FoodPrescriptionDetail With {.FoodSubcategory = AggregatedDetail.FoodSubcategory, .FoodSubcategoryID = AggregatedDetail.FoodSubcategoryID, .Quantity = AggregatedDetail.Quantity})
        Next
        AggregagateByFoodSubcategory = AggregatedList
    End Function
End Class

''' <summary>
''' This class represents a Food Purchase Size.
''' </summary>
<DataContract()>
<Serializable()>
Partial Public Class FoodPurchaseSize
    Inherits ModelBase

#Region "Properties"

    Private m_FoodSubcategory As FoodSubcategory
    ''' <summary>
    ''' Represents the Food Subcategory unit of measurement which this Food Purchase Sise is associated with. (i.e. US Dollars, etc).
    ''' </summary>
    <DataMember()>
    Public Overridable Property FoodSubcategory() As FoodSubcategory
        Get
            Return m_FoodSubcategory
        End Get
        Set(ByVal value As FoodSubcategory)
            m_FoodSubcategory = value
        End Set
    End Property

    Private m_Name As String
    ''' <summary>
    ''' Represtents the name of the Food Purchase size (i.e. x-small,small,medium,etc.)
    ''' </summary>
    <DataMember()>
    Public Overridable Property Name As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            m_Name = value
        End Set
    End Property

    Private m_ConversionFactor As Decimal
    ''' <summary>
    ''' Represents the Conversion Factor of this Food Purchase Size in comparison to another.
    ''' </summary>
    <DataMember()>
    Public Overridable Property ConversionFactor As Decimal
        Get
            Return m_ConversionFactor
        End Get
        Set(ByVal value As Decimal)
            m_ConversionFactor = value
        End Set
    End Property

    Private m_FoodSubCategoryID As Integer
    ''' <summary>
    ''' An Integer that uniquely identifies the Food Subcategory which this Food Purchase Size is associated with.
    ''' </summary>
    <DataMember()>
    Public Property FoodSubcategoryID As Integer
        Get
            Return m_FoodSubCategoryID
        End Get
        Set(ByVal value As Integer)
            m_FoodSubCategoryID = value
        End Set
    End Property
#End Region

#Region "Methods"

    ''Inserts FoodPurchaseSize into a database
    Public Sub AddFoodPurchaseSize(ByVal FoodSubcategoryID As Integer)
        Dim MyFoodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService
        ' The subcategory sent is the argument, not this object's FoodSubcategoryID property.
        MyFoodDataService.AddFoodPurchaseSize(Me, FoodSubcategoryID)
    End Sub

    '' Deletes the Food Purchase Size from the database
    Public Sub DeleteFoodPurchaseSize()
        Dim MyFoodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService
        MyFoodDataService.DeleteFoodPurchaseSize(Me)
    End Sub

    ''' <summary>
    ''' Returns a list of the Food Purchase Size associated with the FoodSubcategoyID 
    ''' </summary>
    Public Function GetPurchaseSizes(ByVal FoodSubcategoryID As Integer) As List(Of FoodPurchaseSize)
        GetPurchaseSizes = New List(Of FoodPurchaseSize)
        Dim MyFoodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService
        GetPurchaseSizes = MyFoodDataService.GetPurchaseSize(FoodSubcategoryID)
    End Function

    ''' <summary>
    ''' Updates the  Food Purchase Serving Sizes associated with FoodPurchaseDetails in the database and returns the number of rows affected.
    ''' </summary>
    ''' <param name="FoodPurchaseDetails">A List of Purchase Sizes in the database to update.</param>
    ''' <param name="FoodSubcategoryID">The Food Subcategoy ID which the Purchase Size belongs to.</param>
    Public Function UpdateFoodPurchaseSizes(ByVal FoodPurchaseDetails As List(Of FoodPurchaseSize), ByVal FoodSubcategoryID As Integer) As Integer
        Dim MyFoodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService
        ' The count is whatever the data service reports for the whole list.
        Dim NumRowsAffected As Integer = MyFoodDataService.UpdateFoodPurchaseSize(FoodPurchaseDetails, FoodSubcategoryID)
        UpdateFoodPurchaseSizes = NumRowsAffected
    End Function

    ''' <summary>
    ''' Returns a list of Purchase Sizes for a particular subcategory, ordered by highest Conversion Factor first.
    ''' </summary>
    ''' <param name="FoodSubcategoryID">Unique Identfier of the SubcategoryID for which purhase sizes should be returned.</param>
    Public Shared Function GetFoodPurchaseSizesBySubcategoryID(FoodSubcategoryID As Integer) As List(Of FoodPurchaseSize)
        ' Reads the configured sizes, not the data service. Ties on ConversionFactor keep
        ' configuration order because OrderByDescending is stable. No match gives an empty
        ' list.
        GetFoodPurchaseSizesBySubcategoryID = (From _fpSize In Configuration.Current.FoodPurchaseSizes
                                               Where _fpSize.FoodSubcategoryID = FoodSubcategoryID).OrderByDescending(Function(_fpSize) _fpSize.ConversionFactor).ToList
    End Function

#End Region
End Class
