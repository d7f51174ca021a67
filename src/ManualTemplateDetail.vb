' Holds one line of a manual template: a food subcategory and the quantity of it. The template and
' subcategory are referenced by integer IDs, and the subcategory can also be carried as an object.
Imports System.Runtime.Serialization

<DataContract()>
Public Class ManualTemplateDetail
    Inherits ModelBase

#Region " Constructors "
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region " Properties "


    <DataMember()> _
    Public Property ManualTemplateID As Integer
        Get
            Return m_ManualTemplateID
        End Get
        Set(ByVal Value As Integer)
            m_ManualTemplateID = Value
        End Set
    End Property
    Private m_ManualTemplateID As Integer

    ''' <summary>
    ''' ID and object are separate DataMembers with no link in code, so callers that set one must
    ''' set the other themselves.
    ''' </summary>
    <DataMember()> _
    Public Property FoodSubcategoryID As Integer
        Get
            Return m_FoodSubCategoryID
        End Get
        Set(ByVal Value As Integer)
            m_FoodSubCategoryID = Value
        End Set
    End Property
    Private m_FoodSubCategoryID As Integer

    <DataMember()> _
     Public Property FoodSubcategory As FoodSubcategory
        Get
            Return m_FoodSubCategory
        End Get
        Set(ByVal Value As FoodSubcategory)
            m_FoodSubCategory = Value
        End Set
    End Property
    Private m_FoodSubCategory As FoodSubcategory

    ''' <summary>
    ''' Decimal allows fractional quantities such as 0.5.
    ''' </summary>
    <DataMember()>
    Public Property Quantity As Decimal
        Get
            Return m_Quantity
        End Get
        Set(ByVal Value As Decimal)
            m_Quantity = Value
        End Set
    End Property
    Private m_Quantity As Decimal

#End Region

End Class
