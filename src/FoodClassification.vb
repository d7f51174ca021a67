' Describes a food classification through three integer lookup IDs and two flags, one for mother
' of multiples and one for active, all of them serialized. The matching lookup objects are
' resolved lazily from Configuration.Current and kept in private fields. Setting a lookup object
' also writes its ID, or 0 when it is set to Nothing, which keeps the serialized IDs in step. Name
' and MotherOfMultiplesDescription build display text from these values, and the package checks
' read the raw ID fields. Loading and saving go through the food data service.
Imports System.Runtime.Serialization

<Serializable()> _
<DataContract()> _
Public Class FoodClassification
    Inherits ModelBase

    Public Sub New()

    End Sub

#Region "Properties"
    Public Property WICCategory() As Tormevo.Model.Lookup.WICCategory
        Get
            ' Comparing an Integer with Nothing tests it against 0, so an ID of 0 leaves the
            ' property Nothing. Single throws unless exactly one configured WICCategory has the
            ' ID. The resolved object is kept, so changing ctWicCategoryID later does not resolve
            ' it again.
            If m_WICCategory Is Nothing AndAlso ctWicCategoryID <> Nothing Then
                m_WICCategory = Configuration.Current.WICCategories.Where(Function(i) i.ID = ctWicCategoryID).Single
            End If

            Return m_WICCategory
        End Get
        Set(value As Tormevo.Model.Lookup.WICCategory)
            m_WICCategory = value

            If value Is Nothing Then
                ctWicCategoryID = Nothing
            Else
                ctWicCategoryID = value.ID
            End If
        End Set
    End Property
    Private m_WICCategory As Tormevo.Model.Lookup.WICCategory

    Public Property FoodAgeCategory() As Tormevo.Model.Lookup.FoodAgeCategory
        Get
            ' Follows the same lazy pattern as WICCategory, using the configured
            ' FoodAgeCategories.
            If m_AgeCategory Is Nothing AndAlso ctFoodAgeCategoryID <> Nothing Then
                m_AgeCategory = Configuration.Current.FoodAgeCategories.Where(Function(i) i.ID = ctFoodAgeCategoryID).Single
            End If

            Return m_AgeCategory
        End Get
        Set(ByVal value As Tormevo.Model.Lookup.FoodAgeCategory)
            m_AgeCategory = value

            If value Is Nothing Then
                ctFoodAgeCategoryID = Nothing
            Else
                ctFoodAgeCategoryID = value.ID
            End If
        End Set
    End Property
    Private m_AgeCategory As Tormevo.Model.Lookup.FoodAgeCategory

    Public Property FormulaGivenAmount() As Tormevo.Model.Lookup.FormulaGivenAmount
        Get
            If m_FormulaGivenAmount Is Nothing AndAlso ctFormulaGivenAmountID <> Nothing Then
                m_FormulaGivenAmount = Configuration.Current.FormulaGivenAmount.Where(Function(i) i.ID = ctFormulaGivenAmountID).Single
            End If

            Return m_FormulaGivenAmount
        End Get
        Set(value As Tormevo.Model.Lookup.FormulaGivenAmount)
            m_FormulaGivenAmount = value

            If value Is Nothing Then
                ' Writes the backing field directly, which has the same effect as going through
                ' the ctFormulaGivenAmountID setter.
                m_ctFormulaGivenAmountID = Nothing
            Else
                m_ctFormulaGivenAmountID = value.ID
            End If
        End Set
    End Property
    Private m_FormulaGivenAmount As Tormevo.Model.Lookup.FormulaGivenAmount

    <DataMember()>
    Public Property IsMotherOfMultiples() As Boolean
        Get
            Return m_IsMotherOfMultiples
        End Get
        Set(ByVal value As Boolean)
            m_IsMotherOfMultiples = value
        End Set
    End Property
    Private m_IsMotherOfMultiples As Boolean

    <DataMember()>
    Public Property ctWicCategoryID() As Integer
        Get
            Return m_ctWicCategoryID
        End Get
        Set(ByVal value As Integer)
            m_ctWicCategoryID = value
        End Set
    End Property
    Private m_ctWicCategoryID As Integer

    <DataMember()>
    Public Property ctFoodAgeCategoryID() As Integer
        Get
            Return m_ctFoodAgeCategoryID
        End Get
        Set(ByVal value As Integer)
            m_ctFoodAgeCategoryID = value
        End Set
    End Property
    Private m_ctFoodAgeCategoryID As Integer

    <DataMember()>
    Public Property ctFormulaGivenAmountID() As Integer
        Get
            Return m_ctFormulaGivenAmountID
        End Get
        Set(ByVal value As Integer)
            m_ctFormulaGivenAmountID = value
        End Set
    End Property
    Private m_ctFormulaGivenAmountID As Integer

    <DataMember()>
    Public Property IsActive() As Boolean
        Get
            Return m_IsActive
        End Get
        Set(ByVal value As Boolean)
            m_IsActive = value
        End Set
    End Property
    Private m_IsActive As Boolean

    Public ReadOnly Property MotherOfMultiplesDescription() As String
        Get
            ' Example: IsMotherOfMultiples True with ctWicCategoryID 2 gives "Multiple Infants".
            ' An ID other than 1 or 2, or the flag being False, gives "Not Applicable".
            If Me.IsMotherOfMultiples = True Then
                Select Case Me.m_ctWicCategoryID
                    Case 2 : Return "Multiple Infants"
                    Case 1 : Return "Multiple Fetuses"
                    Case Else : Return "Not Applicable"
                End Select
            Else
                Return "Not Applicable"
            End If
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            ' The text is built on the first read and then kept, so later changes to the lookups
            ' or flags do not alter it. WICCategory and FoodAgeCategory must resolve to objects
            ' here, while FormulaGivenAmount is read only when its ID is not 1.
            If Me.m_Name Is Nothing Then
                Dim b As New System.Text.StringBuilder
                b.Append(Me.WICCategory.Name)
                ' Example: WIC name "A", amount ID 2 named "B", age description "C" and the
                ' multiples flag set give "A, B, C w/multiples". An amount ID of 1 would drop ",
                ' B".
                If Me.ctFormulaGivenAmountID <> 1 Then b.Append(", " & Me.FormulaGivenAmount.Name)
                If Not String.IsNullOrWhiteSpace(Me.FoodAgeCategory.Description) Then b.Append(", " & Me.FoodAgeCategory.Description)
                If Me.IsMotherOfMultiples = True Then b.Append(" w/multiples")
                m_Name = b.ToString
            End If
            Return Me.m_Name
        End Get
    End Property
    Private m_Name As String

#End Region

    Public Function IsOnePointFive() As Boolean
        ' All three conditions must hold: the multiples flag is set, the formula amount ID is 2,
        ' and the WIC category ID is 1 or 2. And evaluates every operand without short-circuiting.
        Return (Me.m_IsMotherOfMultiples) And (Me.m_ctFormulaGivenAmountID = 2) And (Me.m_ctWicCategoryID = 2 Or Me.m_ctWicCategoryID = 1)
    End Function
    Public Function IsFoodPackageVII() As Boolean
        ' And binds tighter than Or, so the result is True in three cases: multiples with WIC
        ' category 1 or 2; WIC category 2 with amount 2; or WIC category 1 with amount 2 or 3.
        ' Example: no multiples, category 1 and amount 3 give True.
        Return (Me.m_IsMotherOfMultiples) And (Me.m_ctWicCategoryID = 2 Or Me.m_ctWicCategoryID = 1) Or
                (Me.m_ctWicCategoryID = 2 And Me.m_ctFormulaGivenAmountID = 2) Or
                (Me.m_ctWicCategoryID = 1 And (Me.m_ctFormulaGivenAmountID = 2 Or Me.m_ctFormulaGivenAmountID = 3))
    End Function
#Region "Methods"
    Public Function SaveFoodClassification() As FoodClassification
        ' The service's return value becomes ID. Unlike SaveFoodCategory, no cache is cleared
        ' here.
        Me.ID = DataServicesFactory.GetFoodDataService().AddOrUpdateFoodClassification(Me)
        Return Me
    End Function

    Public Shared Function GetByID(foodClassificationID As Integer) As FoodClassification
        ' Reads from the data service on every call, without the cache that FoodCategory lookups
        ' use.
        Return DataServicesFactory.GetFoodDataService().GetFoodClassificationByID(foodClassificationID)
    End Function

    Public Shared Function GetAll() As List(Of FoodClassification)
        Return DataServicesFactory.GetFoodDataService().GetAllFoodClassifications()
    End Function

#End Region

End Class
