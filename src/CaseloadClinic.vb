' Holds one clinic's caseload figures for a fiscal year as a serializable data contract, with
' shared helpers that pass loading and saving to the finance data service from
' DataServicesFactory. Only the ID properties and the numeric and list fields are data members.
' The Clinic and FiscalYear objects are looked up lazily from those IDs and cached in private
' fields. Changing an ID through its property drops the matching cached object, and assigning an
' object sets the ID directly, so the ID and the cached object stay in step either way.
Imports System.Runtime.Serialization
Imports Tormevo.Common.WebServices.Contracts

<DataContract()> Public Class CaseloadClinic
	Inherits ModelBase

#Region "Properties"
	<DataMember()> Public Property ClinicID As Integer
		Get
			Return m_ClinicID
		End Get
		Set(value As Integer)
			' Only a real change clears the cache. Assigning the same ID again, such as 5 to 5,
			' keeps the loaded Clinic. Changing 5 to 7 makes the next Clinic read fetch clinic 7.
			If Not m_ClinicID = value Then
				m_ClinicID = value
				m_Clinic = Nothing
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

	Public Property Clinic As Clinic
		Get
			' The clinic is fetched once per ID and kept until the ID changes. When ClinicID is 0,
			' either unset or after Nothing is assigned to Clinic, no lookup is made and Nothing
			' is returned.
			If m_Clinic Is Nothing And Me.ClinicID > 0 Then m_Clinic = Clinic.GetClinic(Me.ClinicID)
			Return m_Clinic
		End Get
		Set(value As Clinic)
			m_Clinic = value
			' Writes the backing field instead of ClinicID, so the ID setter cannot discard the
			' object just stored. Assigning Nothing turns into ID 0.
			m_ClinicID = If(value IsNot Nothing, value.ID, Nothing)
		End Set
	End Property

	Public Property FiscalYear As FiscalYear
		Get
			' Uses the same cached lookup as Clinic, keyed on FiscalYearID.
			If m_FiscalYear Is Nothing And Me.FiscalYearID > 0 Then m_FiscalYear = FiscalYear.GetByID(Me.FiscalYearID)
			Return m_FiscalYear
		End Get
		Set(value As FiscalYear)
			m_FiscalYear = value
			m_FiscalYearID = If(value IsNot Nothing, value.ID, Nothing)

		End Set
	End Property

	<DataMember> Public Property PriorYearCaseload As Integer
	<DataMember> Public Property PriorYearEnrollment As Integer
	<DataMember> Public Property PriorYearParticipation As Integer
	<DataMember> Public Property CurrentYearMonthlyCaseloadSeasonalCoefficient As List(Of Decimal)  'believe name is wrong - should be enrollment rate and is used in both local agency and clinic calcs
	<DataMember> Public Property CurrentYearMonthlyParticipation As List(Of Integer)
	<DataMember> Public Property CurrentYearEnrollment As Integer

#End Region

	Public Shared Function GetCaseloadAssignment(clinicID As Integer, fiscalYearID As Integer) As Integer
		Return DataServicesFactory.GetFinanceDataService().GetCaseloadAssignmentClinic(clinicID, fiscalYearID)
	End Function
	Public Shared Function GetByStateAgencyIDWithPriorYearData(stateAgencyID As Integer, fiscalYearID As Integer, Optional ByVal TrialAllocationName As String = Nothing) As List(Of CaseloadClinic)
		Return DataServicesFactory.GetFinanceDataService().GetClinicCaseloadByStateWithPriorYearData(stateAgencyID, fiscalYearID, TrialAllocationName)
	End Function

	Public Shared Function GetByLocalAgencyIDWithPriorYearData(localAgencyID As Integer, fiscalYearID As Integer, Optional ByVal TrialAllocationName As String = Nothing) As List(Of CaseloadClinic)
		Return DataServicesFactory.GetFinanceDataService().GetClinicCaseloadWithPriorYearData(localAgencyID, fiscalYearID, TrialAllocationName)
	End Function


	Public Shared Function GetCaseloadAllocationExcludingLocalAgency(localAgencyID As Integer, fiscalYearID As Integer) As Integer
		' Calls the service with no trial allocation name. The prior-year lookups above let the
		' caller supply one.
		Return DataServicesFactory.GetFinanceDataService().GetClinicCaseloadExcludingLocalAgency(localAgencyID, fiscalYearID, Nothing)
	End Function
	Public Shared Sub SaveList(caseloads As List(Of CaseloadClinic))
		DataServicesFactory.GetFinanceDataService().SaveCaseloadClinicList(caseloads)
	End Sub
	Public Shared Sub SaveListAndLocalAgencyCaseload(caseloads As List(Of CaseloadClinic))
		DataServicesFactory.GetFinanceDataService().SaveCaseloadClinicAndLocalAgency(caseloads)
	End Sub
	Public Shared Function GetCaseLoadByClinicID(EffectiveDate As Date, ClinicID As Integer) As Integer
		Return DataServicesFactory.GetFinanceDataService().GetCaseLoadByClinicID(EffectiveDate, ClinicID)

	End Function
	''' <summary>
	''' These cache fields are not data members, so a deserialized copy starts with empty caches and
	''' reloads the objects from the IDs on first read.
	''' </summary>
	Private m_ClinicID As Integer
	Private m_Clinic As Clinic

	Private m_FiscalYearID As Integer
	Private m_FiscalYear As FiscalYear
End Class
