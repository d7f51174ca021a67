' Records a manual override payment on one EBT redemption transaction detail: the vendor and
' amount paid, a reason and comment, the NTE before and after, who made it and when, and whether
' it has been communicated to EBT. Every method passes straight through to the food data service.
Imports System.Runtime.Serialization

<DataContract>
Public Class EBTRedemptionOverride
	Inherits ModelBase

	<DataMember>
	Public Property EBTRedemptionTransactionDetailID As Integer
	<DataMember>
	Public Property FIOverridePaymentReasonID As Integer
	<DataMember>
	Public Property OverridePaymentVendorID As Integer
	<DataMember>
	Public Property OverridePaymentAmount As Decimal
	<DataMember>
	Public Property OverrideComment As String
	<DataMember>
	Public Property OriginalNTE As Decimal
	<DataMember>
	Public Property FinalNTE As Decimal
	<DataMember>
	Public Property OverrideByAppUserID As Integer
	<DataMember>
	Public Property OverrideDatetime As DateTime
	<DataMember>
	Public Property IsCommunicatedToEBT As Boolean

	''' <summary>
	''' Returns the service's Integer result to the caller and does not assign it to ID.
	''' </summary>
	Public Function Save() As Integer
		Return DataServicesFactory.GetFoodDataService().SaveOrUpdateEBTRedemptionOverride(Me)
	End Function

	Public Shared Sub SaveEBTRedemptionOverrideItems(EBTRedemptionOverrideItems As List(Of EBTRedemptionOverride))
		DataServicesFactory.GetFoodDataService().SaveOrUpdateEBTRedemptionOverrideItems(EBTRedemptionOverrideItems)
	End Sub

	Public Shared Function DeleteEBTRedemptionOverride(EBTRedemptionOverrideItem As EBTRedemptionOverride) As Boolean
		Return DataServicesFactory.GetFoodDataService().DeleteEBTRedemptionOverride(EBTRedemptionOverrideItem)
	End Function

	''' <summary>
	''' The service computes the amount, and IsPosted is passed to it unchanged.
	''' </summary>
	Public Shared Function CalculatePreviousEBTOverridePayment(EBTRedemptionTransactionDetailID As Integer, IsPosted As Boolean) As Decimal
		Return DataServicesFactory.GetFoodDataService().CalculatePreviousEBTOverridePayment(EBTRedemptionTransactionDetailID, IsPosted)
	End Function

	''' <summary>
	''' A filter left as Nothing is passed to the service as Nothing, and the results come back as
	''' EBTRedemptionOverridePayment rather than this type.
	''' </summary>
	Public Shared Function SearchOverridePayments(StartDate As DateTime?, EndDate As DateTime?, VendorID As Integer?) As List(Of EBTRedemptionOverridePayment)
		Return DataServicesFactory.GetFoodDataService().SearchOverridePayments(StartDate, EndDate, VendorID)
	End Function

End Class
