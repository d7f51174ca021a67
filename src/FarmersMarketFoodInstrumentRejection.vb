' Records a rejection of a farmers market food instrument, keyed by its decimal serial number,
' with the rejection reason and date. Both shared lookups go through the redemption data service:
' the list form returns every rejection for a serial number, and the service decides which one the
' single form returns.
Imports System.Runtime.Serialization

<DataContract>
Public Class FarmersMarketFoodInstrumentRejection
	Inherits ModelBase

	<DataMember>
	Public Overridable Property SerialNumber As Decimal
	<DataMember>
	Public Overridable Property FarmersMarketFoodInstrumentID As Integer?
	<DataMember>
	Public Overridable Property FMRejectedReasonID As Integer
	<DataMember>
	Public Overridable Property RejectedDate As DateTime

	Public Shared Function FarmersMarketFoodInstrumentRejectionBySerialNumber(serialNumber As Decimal) As FarmersMarketFoodInstrumentRejection
		Return DataServicesFactory.GetRedemptionDataService.FarmersMarketFoodInstrumentRejectionBySerialNumber(serialNumber)
	End Function

	Public Shared Function GetFarmersMarketFoodInstrumentRejectionListBySerialNumber(SerialNumber As Decimal) As List(Of FarmersMarketFoodInstrumentRejection)
		Return DataServicesFactory.GetRedemptionDataService.GetFarmersMarketFoodInstrumentRejectionListBySerialNumber(SerialNumber)
	End Function

End Class
