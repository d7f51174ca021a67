' Models one EBT benefit reconciliation exception, which links an EBT benefit activity, a food
' instrument and a void transaction by nullable IDs and records its outcome, when it was set and
' by which user. Each linked object is loaded lazily: on first read, its getter calls the related
' type's shared lookup with the stored ID and keeps the result in a private field. Save writes
' through the food data service, and the shared function queries by date range.
Imports System.Runtime.Serialization

<DataContract>
Public Class EBTBenefitReconciliationException
	Inherits ModelBase
	''' <summary>
	''' These cache fields carry no DataMember, so they are not serialized, and they are filled
	''' again from the IDs on first access after deserialization.
	''' </summary>
	Private m_EBTVoidTransaction As EBTVoidTransaction
	Private m_FoodInstrument As FoodInstrument
	Private m_EBTBenefitActivity As EBTBenefitActivity

	<DataMember>
	Public Property ctEBTBenefitReconciliationExceptionID As Integer?
	<DataMember>
	Public Property EBTBenefitActivityID As Integer?
	<DataMember>
	Public Property FoodInstrumentID As Integer?
	<DataMember>
	Public Property EBTVoidTransactionID As Integer?
	<DataMember>
	Public Property lkEBTBenefitReconciliationExceptionOutcomeID As Integer?
	<DataMember>
	Public Property OutcomeDateTime As DateTime?
	<DataMember>
	Public Property OutcomeAppUserID As Integer?
	<DataMember>
	Public Property ReportedFoodInstrumentSerialNumber As String
	<DataMember>
	Public Property ReportedFamilyWicId As String
	Public Property EBTVoidTransaction As EBTVoidTransaction
		Get
			' go get the object if it hasn't already been retrieved
			If m_EBTVoidTransaction Is Nothing AndAlso Me.EBTVoidTransactionID.HasValue Then
				' Runs only while the cache is empty and the ID has a value; if the lookup returns
				' Nothing, the field stays empty and the next read queries again.
				m_EBTVoidTransaction = EBTVoidTransaction.GetEBTVoidTransactionbyId(Me.EBTVoidTransactionID.Value)
			End If
			Return m_EBTVoidTransaction
		End Get
		Set(value As EBTVoidTransaction)
			' Changing EBTVoidTransactionID does not clear this cache, so assign Nothing here to
			' make the next read load by the new ID; the other two properties work the same way.
			m_EBTVoidTransaction = value
		End Set
	End Property
	Public Property FoodInstrument As FoodInstrument
		Get
			' go get the object if it hasn't already been retrieved
			If m_FoodInstrument Is Nothing AndAlso Me.FoodInstrumentID.HasValue Then
				m_FoodInstrument = FoodInstrument.GetFoodInstrument(Me.FoodInstrumentID.Value)
			End If
			Return m_FoodInstrument
		End Get
		Set(value As FoodInstrument)
			m_FoodInstrument = value
		End Set
	End Property
	Public Property EBTBenefitActivity As EBTBenefitActivity
		Get
			' go get the object if it hasn't already been retrieved
			If m_EBTBenefitActivity Is Nothing AndAlso Me.EBTBenefitActivityID.HasValue Then
				m_EBTBenefitActivity = EBTBenefitActivity.GetEBTBenefitActivitybyId(Me.EBTBenefitActivityID.Value)
			End If
			Return m_EBTBenefitActivity
		End Get
		Set(value As EBTBenefitActivity)
			m_EBTBenefitActivity = value
		End Set
	End Property
	Public Sub Save()
		' Only ID is copied back from the object the service returns; no other field of this
		' instance is refreshed.
		ID = DataServicesFactory.GetFoodDataService().SaveorUpdateEBTBenefitReconciliationException(Me).ID
	End Sub
	Public Shared Function GetEBTBenefitReconciliationExceptionsbyDateandOutcome(startdate As DateTime, enddate As DateTime, includeOutcomes As Boolean) As List(Of EBTBenefitReconciliationException)
		Return DataServicesFactory.GetFoodDataService.GetEBTBenefitReconciliationExceptionsbyDateandOutcome(startdate, enddate, includeOutcomes)
	End Function
End Class
