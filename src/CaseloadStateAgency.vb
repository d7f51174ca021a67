' Holds one state agency's caseload for a fiscal year, with over and under threshold percentages,
' a version and an optional comment thread. Every shared method hands its work to the finance data
' service from DataServicesFactory, and only GetCaseloadAssignmentValue adds logic of its own.
Imports System.Runtime.Serialization

<DataContract>
Public Class CaseloadStateAgency
	Inherits ModelBase

	' init with a value to prevent uninitialized property warning
	Private m_StateAgencyID As Integer = 0
	Private m_FiscalYearID As Integer

	<DataMember>
	Public Property StateAgencyID As Integer
		Get
			Return m_StateAgencyID
		End Get
		Set
			If Not (m_StateAgencyID = Value) Then
				m_StateAgencyID = Value
			End If
		End Set
	End Property

	<DataMember>
	Public Property FiscalYearID As Integer
		Get
			Return m_FiscalYearID
		End Get
		Set
			m_FiscalYearID = Value
		End Set
	End Property

	<DataMember>
	Public Property CaseloadAmount As Integer
	<DataMember>
	Public Property OverThresholdPercent As Decimal
	<DataMember>
	Public Property UnderThresholdPercent As Decimal
	<DataMember>
	Public Property Version As Integer
	<DataMember>
	Public Property CommentThreadID As Integer?

	''' <summary>
	''' Returns whatever the service gives back for this agency and year, with no default put in
	''' place when no record exists.
	''' </summary>
	Public Shared Function GetCaseloadAssignmentObject(ByVal StateAgencyID As Integer, ByVal FiscalYearID As Integer) As CaseloadStateAgency
		Return DataServicesFactory.GetFinanceDataService.GetCaseloadStateAgency(StateAgencyID, FiscalYearID)
	End Function

	''' <summary>
	''' Returns the stored CaseloadAmount, or 0 when the service returns Nothing, so a caller cannot
	''' tell a missing record from one saved with a caseload of zero.
	''' </summary>
	Public Shared Function GetCaseloadAssignmentValue(ByVal StateAgencyID As Integer, ByVal FiscalYearID As Integer) As Integer

		Dim CaseloadStateAgency As CaseloadStateAgency

		CaseloadStateAgency = DataServicesFactory.GetFinanceDataService.GetCaseloadStateAgency(StateAgencyID, FiscalYearID)

		If CaseloadStateAgency IsNot Nothing Then
			Return CaseloadStateAgency.CaseloadAmount
		Else
			Return 0
		End If

	End Function

	Public Shared Sub Save(ByVal Caseload As CaseloadStateAgency)
		DataServicesFactory.GetFinanceDataService.SaveCaseloadStateAgency(Caseload)
	End Sub

	''' <summary>
	''' The finance data service decides how long the list is and what order the months come in.
	''' </summary>
	Public Shared Function GetStateCaseloadAssignmentByMonth(ByVal stateAgencyID As Integer, ByVal fiscalYearID As Integer) As List(Of Integer)
		Return DataServicesFactory.GetFinanceDataService.GetCaseloadAssignmentStateAgencyByMonth(stateAgencyID, fiscalYearID)
	End Function

End Class
