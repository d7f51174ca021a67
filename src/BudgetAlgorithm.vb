Imports Tormevo.Model.Lookup.AlgorithmPlaceholder

''' <summary>
''' Class used to perform calculations for Budget parameters and associated line items. Budget algorithms must be associated with
''' ctAlgorithmDomain = Budget(1).
''' </summary>
Public Class BudgetAlgorithm
	Inherits Algorithm

#Region "Properties"

	''' <summary>
	''' The fiscal year we are working on
	''' </summary>
	''' <remarks>Must be set immediately before calling Execute</remarks>
	Private Property Year As FiscalYear

	''' <summary>
	''' The ID of the local agency we are working on
	''' </summary>
	''' <remarks>Must be set immediately before calling Execute</remarks>
	Private Property LocalAgencyID As Integer

	''' <summary>
	''' The prior fiscal year
	''' </summary>
	Private ReadOnly Property PriorYear As FiscalYear
		Get
			' This is cached on first use until Execute sets a new Year. The prior year is the
			' fiscal year of the same year type, numbered by the calendar year of the day
			' before Year starts.
			If Me.m_PriorYear Is Nothing Then
				Me.m_PriorYear = FiscalYear.GetFiscalYear(Me.Year.StartDate.AddDays(-1).Year, CType(Me.Year.YearTypeID, YearTypeEnum))
			End If

			Return Me.m_PriorYear
		End Get
	End Property
	Private m_PriorYear As FiscalYear

#End Region

#Region "Constructors"

	Public Sub New(algorithmID As Integer)
		Dim a As Algorithm = Algorithm.GetByID(algorithmID)
		Me.ctAlgorithmDomainID = a.ctAlgorithmDomainID
		Me.Name = a.Name
		Me.AlgorithmDisplay = a.AlgorithmDisplay
		Me.AlgorithmStack = a.AlgorithmStack

		Me.PlaceholderEvaluator = New EvaluatePlaceholder(AddressOf Me.EvaluateBudgetPlaceholder)
	End Sub

#End Region

#Region "Methods"

	''' <summary>
	''' Year and LocalAgencyID must be set before PerformCalculation, because every placeholder
	''' is evaluated against them.
	''' </summary>
	Public Function Execute(fiscalYearID As Integer, localAgencyID As Integer) As Decimal
		Me.Year = FiscalYear.GetByID(fiscalYearID)
		Me.m_PriorYear = Nothing
		Me.LocalAgencyID = localAgencyID

		Return Me.PerformCalculation
	End Function

#End Region

#Region "Helper Methods"

	''' <summary>
	''' Given a placeholderID intended for Budget algorithms, returns the value to be used in evaluating the algorithm. This saves us from having to
	''' specify NUMERIC values for placeholders in the algorithm definition, making it MUCH clearer what is going on in cases where students have
	''' to look at algorithms and understand them.
	''' </summary>
	''' <param name="placeholderID">ID of placeholder to evaluate</param>
	Protected Function EvaluateBudgetPlaceholder(placeholderID As Integer) As Nullable(Of Decimal)
		Select Case CType(placeholderID, Budget)
			Case Budget.AgencyMostRecentAvgParticipation
				' Each window is measured back from Year.StartDate and ends the day before a
				' month boundary. This one covers the twelve months before the year starts.
				Return Participation.GetLocalAgencyAverageParticipationCountClosedMonths(Me.LocalAgencyID, Me.Year.StartDate.AddYears(-1), Me.Year.StartDate.AddDays(-1))
			Case Budget.AgencyMostRecentMaxParticipation
				Return Participation.GetLocalAgencyMaxParticipationCountClosedMonths(Me.LocalAgencyID, Me.Year.StartDate.AddYears(-1), Me.Year.StartDate.AddDays(-1))
			Case Budget.AgencyMostRecentAvg4QParticipation
				' This covers the three months before the year starts.
				Return Participation.GetLocalAgencyAverageParticipationCountClosedMonths(Me.LocalAgencyID, Me.Year.StartDate.AddMonths(-3), Me.Year.StartDate.AddDays(-1))
			Case Budget.AgencyMostRecentAvg4Q1MParticipation
				' This covers the three months before the year plus its first month, four
				' months in all.
				Return Participation.GetLocalAgencyAverageParticipationCountClosedMonths(Me.LocalAgencyID, Me.Year.StartDate.AddMonths(-3), Me.Year.StartDate.AddMonths(1).AddDays(-1))
			Case Budget.AgencyMostRecentAvg1HParticipation
				' This covers the earlier six of the twelve months before the year starts.
				Return Participation.GetLocalAgencyAverageParticipationCountClosedMonths(Me.LocalAgencyID, Me.Year.StartDate.AddYears(-1), Me.Year.StartDate.AddMonths(-6).AddDays(-1))
			Case Budget.AgencyMostRecentAvg2HParticipation
				' This covers the later six months before the year starts.
				Return Participation.GetLocalAgencyAverageParticipationCountClosedMonths(Me.LocalAgencyID, Me.Year.StartDate.AddMonths(-6), Me.Year.StartDate.AddDays(-1))
			Case Budget.AgencyMostRecentAvg2QParticipation
				' This covers the ninth through seventh months before the year starts, three
				' months in all.
				Return Participation.GetLocalAgencyAverageParticipationCountClosedMonths(Me.LocalAgencyID, Me.Year.StartDate.AddMonths(-9), Me.Year.StartDate.AddMonths(-6).AddDays(-1))
			Case Budget.AgencyMostRecentMax4Q1MParticipation
				Return Participation.GetLocalAgencyMaxParticipationCountClosedMonths(Me.LocalAgencyID, Me.Year.StartDate.AddMonths(-3), Me.Year.StartDate.AddMonths(1).AddDays(-1))
			Case Budget.AgencyMostRecentMax1HParticipation
				Return Participation.GetLocalAgencyMaxParticipationCountClosedMonths(Me.LocalAgencyID, Me.Year.StartDate.AddYears(-1), Me.Year.StartDate.AddMonths(-6).AddDays(-1))
			Case Budget.AgencyMostRecentMax4QParticipation
				Return Participation.GetLocalAgencyMaxParticipationCountClosedMonths(Me.LocalAgencyID, Me.Year.StartDate.AddMonths(-3), Me.Year.StartDate.AddDays(-1))
			Case Budget.AgencyMostRecentMax2HParticipation
				Return Participation.GetLocalAgencyMaxParticipationCountClosedMonths(Me.LocalAgencyID, Me.Year.StartDate.AddMonths(-6), Me.Year.StartDate.AddDays(-1))
			Case Budget.AgencyMostRecentMax2QParticipation
				Return Participation.GetLocalAgencyMaxParticipationCountClosedMonths(Me.LocalAgencyID, Me.Year.StartDate.AddMonths(-9), Me.Year.StartDate.AddMonths(-6).AddDays(-1))
			Case Budget.AgencyCurrentTargetCaseload
				Return CaseloadLocalAgency.GetUnpublishedCaseloadAssignment(Me.LocalAgencyID, Me.Year.ID)
			Case Budget.AgencyPriorYearTargetCaseload
				' The prior-year cases use PriorYear, so the first of them to run also looks
				' up that fiscal year.
				Return CaseloadLocalAgency.GetUnpublishedCaseloadAssignment(Me.LocalAgencyID, Me.PriorYear.ID)
			Case Budget.AgencyPriorYearNsaAllocation
				Return FundAllocation.GetFundAmountByFiscalYear(Me.LocalAgencyID, CType(FundEnum.NSA, Integer), Me.PriorYear.ID)
			Case Budget.AgencyCurrentNsaAllocation
				Return FundAllocation.GetFundAmountByFiscalYear(Me.LocalAgencyID, CType(FundEnum.NSA, Integer), Me.Year.ID)
			Case Budget.AgencyPriorYearBfpcAllocation
				Return FundAllocation.GetFundAmountByFiscalYear(Me.LocalAgencyID, CType(FundEnum.BFPC, Integer), Me.PriorYear.ID)
			Case Budget.AgencyCurrentBfpcAllocation
				Return FundAllocation.GetFundAmountByFiscalYear(Me.LocalAgencyID, CType(FundEnum.BFPC, Integer), Me.Year.ID)
			Case Budget.AgencyPriorYearFMAllocation
				Return FundAllocation.GetFundAmountByFiscalYear(Me.LocalAgencyID, CType(FundEnum.FarmersMarket, Integer), Me.PriorYear.ID)
			Case Budget.AgencyCurrentFMAllocation
				Return FundAllocation.GetFundAmountByFiscalYear(Me.LocalAgencyID, CType(FundEnum.FarmersMarket, Integer), Me.Year.ID)
			Case Budget.StateCurrentYearMaxParticipationByLocalAgency
				' This uses the whole current fiscal year, from its start date through its end
				' date, unlike the windows above.
				Return Participation.GetStateAgencyMaxParticipationCountByLocalAgencyClosedMonths(Me.LocalAgencyID, Me.Year.StartDate, Me.Year.EndDate)
			Case Budget.StatePriorYearMaxParticipationByLocalAgency
				Return Participation.GetStateAgencyMaxParticipationCountByLocalAgencyClosedMonths(Me.LocalAgencyID, Me.Year.StartDate.AddYears(-1), Me.Year.StartDate.AddDays(-1))
			Case Else
				' An ID outside the Budget enum prints as its number in this message, and
				' Execute does not catch the exception.
				Throw New ArgumentException("No such budget placeholder: " & CType(placeholderID, Budget).ToString)
		End Select
	End Function

#End Region

End Class
