' Holds one local agency's caseload figures for a fiscal year as a serializable data contract,
' with shared helpers that pass loading, assignment lookups and saving to the finance data
' service. It follows the same pattern as the clinic caseload type. The LocalAgency and FiscalYear
' objects are fetched lazily from their IDs and cached. Changing an ID clears its cache, and
' assigning an object sets the ID directly.
Imports System.Runtime.Serialization
Imports Tormevo.Common.WebServices.Contracts

<DataContract()> Public Class CaseloadLocalAgency
	Inherits ModelBase

#Region "Properties"
	<DataMember()> Public Property LocalAgencyID As Integer
		Get
			Return m_LocalAgencyID
		End Get
		Set(value As Integer)
			' Only a real change clears the cache. Changing 3 to 4 makes the next LocalAgency read
			' fetch agency 4, while reassigning 3 keeps the loaded object.
			If Not m_LocalAgencyID = value Then
				m_LocalAgencyID = value
				m_LocalAgency = Nothing
			End If
		End Set
	End Property

	<DataMember()> Public Property FiscalYearID As Integer
		Get
			Return m_FiscalYearID
		End Get
		Set(value As Integer)
			If Not m_FiscalYearID = value Then
				m_FiscalYearID = value
				m_FiscalYear = Nothing
			End If
		End Set
	End Property
	<DataMember()> Public Property CaseloadAmount As Integer
	<DataMember()> Public Property CalculatedCaseloadAmount As Integer?
	<DataMember()> Public Property OverThresholdPercent As Decimal
	<DataMember()> Public Property UnderThresholdPercent As Decimal
	<DataMember()> Public Property IsPublished As Boolean
	<DataMember()> Public Property PublishReminderDate As Date?
	<DataMember()> Public Property Version As Integer

	Public Property LocalAgency As LocalAgency
		Get
			' The agency is looked up once per ID and then cached. An ID of 0, including after
			' LocalAgency is set to Nothing, returns Nothing without a service call.
			If m_LocalAgency Is Nothing And Me.LocalAgencyID > 0 Then m_LocalAgency = LocalAgency.GetLocalAgency(Me.LocalAgencyID)
			Return m_LocalAgency
		End Get
		Set(value As LocalAgency)
			m_LocalAgency = value
			' Sets the field instead of LocalAgencyID, so the ID setter does not clear the object
			' just stored. Assigning Nothing turns into ID 0.
			m_LocalAgencyID = If(value IsNot Nothing, value.ID, Nothing)
		End Set
	End Property

	Public Property FiscalYear As FiscalYear
		Get
			' Uses the same cached lookup as LocalAgency, keyed on FiscalYearID.
			If m_FiscalYear Is Nothing And Me.FiscalYearID > 0 Then m_FiscalYear = FiscalYear.GetByID(Me.FiscalYearID)
			Return m_FiscalYear
		End Get
		Set(value As FiscalYear)
			m_FiscalYear = value
			m_FiscalYearID = If(value IsNot Nothing, value.ID, Nothing)

		End Set
	End Property
	<DataMember> Public Property PriorYearCaseload As Integer
	<DataMember> Public Property PriorYearParticipation As Integer
	<DataMember> Public Property CurrentYearMonthlyCaseloadSeasonalCoefficient As List(Of Decimal)
	<DataMember> Public Property CurrentYearMonthlyParticipation As List(Of Integer)
#End Region

	Public Shared Function GetCaseloadAssignment(localAgencyID As Integer, fiscalyearID As Integer) As Integer
		Return DataServicesFactory.GetFinanceDataService().GetCaseloadAssignmentLocalAgency(localAgencyID, fiscalyearID)
	End Function
	Public Shared Function GetUnpublishedCaseloadAssignment(localAgencyID As Integer, fiscalYearID As Integer) As Integer
		Return DataServicesFactory.GetFinanceDataService().GetUnpublishedCaseloadAssignmentLocalAgency(localAgencyID, fiscalYearID)
	End Function
	Public Shared Function GetByStateAgencyIDWithPriorYearData(stateAgencyID As Integer, fiscalYearID As Integer, Optional ByVal TrialAllocationname As String = Nothing) As List(Of CaseloadLocalAgency)
		Return DataServicesFactory.GetFinanceDataService().GetLocalAgencyCaseloadWithPriorYearData(stateAgencyID, fiscalYearID, TrialAllocationname)
	End Function

	Public Shared Function GetByStateAgencyID(stateAgencyID As Integer, fiscalYearID As Integer) As List(Of CaseloadLocalAgency)
		Return DataServicesFactory.GetFinanceDataService().GetLocalAgenciesCaseloadByStateAgencyID(stateAgencyID, fiscalYearID)
	End Function

	Public Shared Sub SaveList(caseloads As List(Of CaseloadLocalAgency))
		DataServicesFactory.GetFinanceDataService().SaveCaseloadLocalAgencyList(caseloads)
	End Sub
	''' <summary>
	''' These cache fields are not data members, so a deserialized copy reloads the agency and the
	''' fiscal year from their IDs on first read.
	''' </summary>
	Private m_LocalAgencyID As Integer
	Private m_LocalAgency As LocalAgency

	Private m_FiscalYearID As Integer
	Private m_FiscalYear As FiscalYear
End Class
