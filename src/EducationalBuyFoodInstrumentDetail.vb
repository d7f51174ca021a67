' Records one food subcategory and its quantity within an educational buy, with a private backing
' field behind each property. Only the two ID properties and Quantity carry DataMember, so under
' the DataContract the FoodSubcategory object reference is not part of the serialized data.
#Region " Imports "
Imports System.Runtime.Serialization
#End Region

<DataContract()>
Partial Public Class EducationalBuyFoodInstrumentDetail
    Inherits ModelBase

    Private m_EducationalBuyID As Integer
    <DataMember()>
    Public Property EducationalBuyID() As Integer
        Set(Value As Integer)
            Me.m_EducationalBuyID = Value
        End Set
        Get
            Return Me.m_EducationalBuyID
        End Get
    End Property

    Private m_FoodSubCategoryID As Integer
    <DataMember()>
    Public Property FoodSubcategoryID() As Integer
        Set(Value As Integer)
            Me.m_FoodSubCategoryID = Value
        End Set
        Get
            Return Me.m_FoodSubCategoryID
        End Get
    End Property
    Private m_FoodSubCategory As FoodSubcategory
    ''' <summary>
    ''' FoodSubcategory and FoodSubcategoryID use separate fields, and neither setter touches the
    ''' other, so setting one leaves the other unchanged.
    ''' </summary>
    Public Property FoodSubcategory As FoodSubcategory
        Set(Value As FoodSubcategory)
            Me.m_FoodSubCategory = Value
        End Set
        Get
            Return Me.m_FoodSubCategory
        End Get
    End Property

    ''' <summary>
    ''' Quantity is Decimal, so it can hold fractional amounts.
    ''' </summary>
    Private m_Quantity As Decimal
    <DataMember()>
    Public Property Quantity() As Decimal
        Set(Value As Decimal)
            Me.m_Quantity = Value
        End Set
        Get
            Return Me.m_Quantity
        End Get
    End Property

End Class
