' Links a food subcategory to a product. Each side is loaded on first access through the food or
' inventory data service, and the link is saved through the food data service.
Imports System.Runtime.Serialization

Partial Public Class FoodSubcategoryProduct
    Inherits ModelBase

    Public Sub New()
    End Sub

    <DataMember()>
    Public Property FoodSubcategoryID As Integer

    <DataMember()>
    Public Property ProductID As Integer

    Private m_FoodSubcategory As FoodSubcategory
    Public Property FoodSubcategory As FoodSubcategory
    Get
        ' An ID of 0 counts as unset, since an Integer compared with Nothing is compared with 0.
        If (m_FoodSubcategory Is Nothing AndAlso FoodSubcategoryID <> Nothing) Then
            m_FoodSubcategory = DataServicesFactory.GetFoodDataService().GetFoodSubcategory(FoodSubcategoryID)
        End If
        Return m_FoodSubcategory
    End Get
        Set(value As FoodSubcategory)
            ' Assigning Nothing is ignored, so the cached object and FoodSubcategoryID both stay
            ' as they were.
            If (value IsNot Nothing) Then
                m_FoodSubcategory = value
                FoodSubcategoryID = value.ID
            End If
        End Set
    End Property

    Private m_Product As Product
    Public Property Product As Product
    Get
        ' The same 0-means-unset rule applies to ProductID, loading through the inventory data
        ' service.
        If (m_Product Is Nothing AndAlso ProductID <> Nothing) Then
            m_Product = DataServicesFactory.GetInventoryDataservice().GetProduct(ProductID)
        End If
        Return m_Product
    End Get
        Set(value As Product)
            ' As with the subcategory, a Nothing assignment leaves the product and ProductID
            ' unchanged.
            If (value IsNot Nothing) Then
                m_Product = value
                ProductID = value.ID
            End If
        End Set
    End Property

    Public Function Save() As Integer
        ' The returned ID is written back to this instance before it is returned.
        ID = DataServicesFactory.GetFoodDataService().AddOrUpdateFoodSubcategoryProduct(Me)
        Return ID
    End Function

    Public Shared Function GetFoodSubcategoryToProductbyProductId(productId As Integer) As FoodSubcategoryProduct
        Return DataServicesFactory.GetFoodDataService().GetFoodSubcategoryToProductbyProductId(productId)
    End Function

End Class
