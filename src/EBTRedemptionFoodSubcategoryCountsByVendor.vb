' Holds, for one food subcategory, its id and description together with a counted redemption total
' and a required redemption total. The class only stores these values and contains no logic.
Imports System.Runtime.Serialization

Partial Public Class EBTRedemptionFoodSubcategoryCountsByVendor
    Inherits ModelBase

    Private _FoodSubcategoryID As Integer
    <DataMember()>
    Public Property FoodSubcategoryID() As Integer
        Get
            Return _FoodSubcategoryID
        End Get
        Set(ByVal value As Integer)
            _FoodSubcategoryID = value
        End Set
    End Property

    Private _FoodSubcategoryDescrip As String
    <DataMember()>
    Public Property FoodSubcategoryDescrip() As String
        Get
            Return _FoodSubcategoryDescrip
        End Get
        Set(ByVal value As String)
            _FoodSubcategoryDescrip = value
        End Set
    End Property

    Private _RedemptionCount As Integer
    <DataMember()>
    Public Property RedemptionCount() As Integer
        Get
            Return _RedemptionCount
        End Get
        Set(ByVal value As Integer)
            _RedemptionCount = value
        End Set
    End Property

    ''' <summary>
    ''' Paired with RedemptionCount, but nothing in this class compares the two or enforces any
    ''' relation between them, so a count above or below the required total is stored as given.
    ''' </summary>
    Private _RequiredRedemptionCount As Integer
    <DataMember()>
    Public Property RequiredRedemptionCount() As Integer
        Get
            Return _RequiredRedemptionCount
        End Get
        Set(ByVal value As Integer)
            _RequiredRedemptionCount = value
        End Set
    End Property

End Class
