''' <summary>
''' Row comparing one food subcategory's vendor item count and average price with the peer group's
''' average price and peer count.
''' </summary>
Public Class FoodBasketItemStatistic
  Public Property FoodSubcategoryId As Integer
  Public Property FoodSubcategoryDescription As String
  Public Property VendorItemCount As Integer
  Public Property VendorItemAveragePrice As Decimal
  Public Property PeerGroupItemAveragePrice As Decimal
  Public Property PeerCountWithSurveyItem As Integer
End Class
