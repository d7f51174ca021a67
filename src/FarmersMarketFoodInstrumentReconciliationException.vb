' Models a farmers market food instrument reconciliation exception, keeping each presented value
' (serial number, vendor WIC ID, instrument type, amount) beside an updated one, along with paid
' figures, rejection reason, comment and status flags. Two read-only properties turn the text
' serial numbers into numbers, and Save stores the record through the redemption data service and
' takes back the ID it returns.
Imports System.Runtime.Serialization

<DataContract>
Public Class FarmersMarketFoodInstrumentReconciliationException
	Inherits ModelBase

	<DataMember>
	Public Overridable Property FarmersMarketFoodInstrumentID As Integer?
	<DataMember>
	Public Overridable Property ExceptionDate As DateTime
	<DataMember>
	Public Overridable Property PaidDate As DateTime
	<DataMember>
	Public Overridable Property FIReconciliationExceptionID As Integer
	<DataMember>
	Public Overridable Property PresentedSerialNumber As String
	<DataMember>
	Public Overridable Property UpdatedSerialNumber As String
	<DataMember>
	Public Overridable Property PresentedVendorWicId As String
	<DataMember>
	Public Overridable Property UpdatedVendorWicId As String
	<DataMember>
	Public Overridable Property PresentedFoodInstrumentTypeId As String
	<DataMember>
	Public Overridable Property UpdatedFoodInstrumentTypeId As String
	<DataMember>
	Public Overridable Property PresentmentAmount As Decimal
	<DataMember>
	Public Overridable Property UpdatedAmount As Decimal?
	<DataMember>
	Public Overridable Property PaidAmount As Decimal
	<DataMember>
	Public Overridable Property FMRejectedReasonID As Integer?
	<DataMember>
	Public Overridable Property AuthorizationComment As String
	<DataMember>
	Public Overridable Property IsReApplied As Boolean
	<DataMember>
	Public Overridable Property IsCompleted As Boolean
	<DataMember>
	Public Overridable Property IsDismissed As Boolean?
	Public ReadOnly Property PresentedSerialNumberAsDecimal As Decimal
		Get
			Dim result As Decimal = 0D
			If Not String.IsNullOrEmpty(PresentedSerialNumber) Then
				' Decimal.TryParse sets result to 0 when parsing fails, so text such as "12A"
				' yields 0, the same as a null or empty value, while "12345" yields 12345.
				Decimal.TryParse(PresentedSerialNumber, result)
			End If
			Return result
		End Get
	End Property

	Public ReadOnly Property NewestSerialNumber As Integer
		Get
			Dim result = 0
			' The updated value wins whenever it is not blank, even if it cannot be parsed:
			' Updated "x" with Presented "500" returns 0, not 500. The Integer range also applies,
			' so "3000000000" gives 0 here while PresentedSerialNumberAsDecimal gives 3000000000.
			If Not String.IsNullOrWhiteSpace(UpdatedSerialNumber) Then
				Integer.TryParse(UpdatedSerialNumber, result)
			ElseIf Not String.IsNullOrWhiteSpace(PresentedSerialNumber) Then
				Integer.TryParse(PresentedSerialNumber, result)
			End If
			Return result
		End Get
	End Property

	Public Sub Save()
		ID = DataServicesFactory.GetRedemptionDataService().AddorUpdateFarmersMarketFoodInstrumentReconciliationException(Me)
	End Sub

	Public Shared Function GetFarmersMarketFoodInstrumentReconciliationExceptionbyId(id As Integer) As FarmersMarketFoodInstrumentReconciliationException
		Return DataServicesFactory.GetRedemptionDataService.GetFarmersMarketFoodInstrumentReconciliationExceptionbyId(id)
	End Function
End Class
