''' <summary>
''' Holds a description, quantity text, and food category and subcategory IDs.
''' </summary>
Public Class VendorRiskAnalysisFITypeDetail
    Public Property Description As String
    Public Property Quantity As String
    Public Property FoodCategoryID As Integer
    Public Property FoodSubcategoryID As Integer
End Class
