' Holds a redemption percentage computed for an FI creation status on a calculation date, as a
' serializable data contract. The status object is looked up by ID in the current configuration on
' each read. Save and the shared functions hand off to the finance data service, which also runs
' the redemption probability calculation and estimates an agency's obligation for a participation
' month.
Imports System.Runtime.Serialization
Imports Tormevo.Model.Lookup

<DataContract()>
Public Class ObligationRedemptionPercentage
	Inherits ModelBase

	'Database Fields
	<DataMember> Public Property CalculationDate As Date
		Get
			Return _CalculationDate
		End Get
		Set(value As Date)
			_CalculationDate = value
		End Set
	End Property
	Private _CalculationDate As Date

	<DataMember> Public Property FICreationStatusID As Integer
		Get
			Return _FICreationStatusID
		End Get
		Set(value As Integer)
			_FICreationStatusID = value
		End Set
	End Property
	Private _FICreationStatusID As Integer

	<DataMember> Public Property RedemptionPercentage As Decimal
		Get
			Return _RedemptionPercentage
		End Get
		Set(value As Decimal)
			_RedemptionPercentage = value
		End Set
	End Property
	Private _RedemptionPercentage As Decimal

	'Visible Properties
	Public ReadOnly Property FICreationStatus As FICreationStatus
		Get
			' Looked up on every access, with no caching. Single throws InvalidOperationException
			' if the configured list has no entry, or more than one, with this ID. An ID of 0 or
			' below returns Nothing instead.
			If FICreationStatusID > 0 Then Return Configuration.Current.FICreationStatuses.Where(Function(_FICreationStatus) _FICreationStatus.ID = FICreationStatusID).Single
			Return Nothing
		End Get
	End Property

	'Save
	Public Sub Save()
		' Routes through the shared AddorUpdate function below, and its return value becomes ID.
		Me.ID = AddorUpdateObligationRedemptionPercentage(Me)
	End Sub

	Public Shared Function GetObligationRedemptionPercentageCalCulationDates() As List(Of Date)
		Return DataServicesFactory.GetFinanceDataService().GetObligationRedemptionPercentageCalCulationDates()
	End Function

	Public Shared Function GetObligationRedemptionPercentagesbyCalculationDate(calculationDate As Date) As List(Of ObligationRedemptionPercentage)
		Return DataServicesFactory.GetFinanceDataService().GetObligationRedemptionPercentagesbyCalculationDate(calculationDate)
	End Function

	Public Shared Function AddorUpdateObligationRedemptionPercentage(obligationRedemptionPercentage As ObligationRedemptionPercentage) As Integer
		Return DataServicesFactory.GetFinanceDataService().AddorUpdateObligationRedemptionPercentage(obligationRedemptionPercentage)
	End Function

	Public Shared Function CalculateFoodInstrumentRedemptionProbabilities() As Boolean
		Return DataServicesFactory.GetFinanceDataService().CalculateFoodInstrumentRedemptionProbabilities()
	End Function

	''' <summary>
	''' Forwards to the service's CalculateFoodInstrumentEstimatedObligation, passing
	''' includeRedemption through unchanged and returning its Decimal as-is.
	''' </summary>
	Public Shared Function CalculateProbableFoodInstrumentObligation(stateAgencyID As Integer, participationMonthID As Integer, includeRedemption As Boolean) As Decimal
		Return DataServicesFactory.GetFinanceDataService().CalculateFoodInstrumentEstimatedObligation(stateAgencyID, participationMonthID, includeRedemption)
	End Function

	Public Shared Function GetLatestByDate(calculationDate As Date) As List(Of ObligationRedemptionPercentage)
		Return DataServicesFactory.GetFinanceDataService().GetLatestObligationRedemptionPercentageByDate(calculationDate)
	End Function

End Class
