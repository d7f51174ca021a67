' Holds one state agency's month-end close for a participation month as a serializable data
' contract. It records who closed or reopened the month and when, enrollment and participation
' counts, food and NSA cost and credit totals, benefit issuance counts, and nullable FI and FM
' voucher figures. The participation month object is lazily loaded from ParticipationMonthID and
' dropped whenever that ID changes. AverageFoodCost and IsMonthClosed derive values from the
' stored fields. The shared functions, Save and Update delegate to the finance or food data
' service from DataServicesFactory, and Update needs a nonzero ID, which Save supplies.
Imports System.Runtime.Serialization

<DataContract()>
Public Class MonthEndClose
	Inherits ModelBase

#Region "Properties"
	<DataMember> Public Property StateAgencyID As Integer
		Get
			Return _StateAgencyID
		End Get
		Set(value As Integer)
			_StateAgencyID = value
		End Set
	End Property
	Private _StateAgencyID As Integer

	''' <summary>
	''' The closer's ID and name are separate data members; nothing in this class keeps
	''' MonthClosedByAppUserName in step with this ID.
	''' </summary>
	<DataMember> Public Property MonthClosedByAppUserID As Integer
		Get
			Return _MonthClosedByAppUserID
		End Get
		Set(value As Integer)
			_MonthClosedByAppUserID = value
		End Set
	End Property
	Private _MonthClosedByAppUserID As Integer

	<DataMember> Public Property MonthClosedOnDateTime As DateTime
		Get
			Return _MonthClosedOnDateTime
		End Get
		Set(value As DateTime)
			_MonthClosedOnDateTime = value
		End Set
	End Property
	Private _MonthClosedOnDateTime As DateTime

	''' <summary>
	''' Read by IsMonthClosed: a true value makes the row count as not closed, regardless of the
	''' closing user and time above.
	''' </summary>
	<DataMember> Public Property IsMonthReopen As Boolean
		Get
			Return _IsMonthReopen
		End Get
		Set(value As Boolean)
			_IsMonthReopen = value
		End Set
	End Property
	Private _IsMonthReopen As Boolean

	''' <summary>
	''' Nullable, unlike the closing user and time, so a row need not carry any reopen user or time;
	''' neither setter checks IsMonthReopen.
	''' </summary>
	<DataMember> Public Property MonthReopenByAppUserID As Integer?
		Get
			Return _MonthReopenByAppUserID
		End Get
		Set(value As Integer?)
			_MonthReopenByAppUserID = value
		End Set
	End Property
	Private _MonthReopenByAppUserID As Integer?

	<DataMember> Public Property MonthReopenOnDateTime As DateTime?
		Get
			Return _MonthReopenOnDateTime
		End Get
		Set(value As DateTime?)
			_MonthReopenOnDateTime = value
		End Set
	End Property
	Private _MonthReopenOnDateTime As DateTime?

	<DataMember> Public Property EnrollmentCount As Integer
		Get
			Return _EnrollmentCount
		End Get
		Set(value As Integer)
			_EnrollmentCount = value
		End Set
	End Property
	Private _EnrollmentCount As Integer

	<DataMember> Public Property ParticipationCount As Integer
		Get
			Return _ParticipationCount
		End Get
		Set(value As Integer)
			_ParticipationCount = value
		End Set
	End Property
	Private _ParticipationCount As Integer

	''' <summary>
	''' Food and NSA amounts come in matching groups of fund cost, program income, post-payment
	''' vendor collections, participant collections and other credits; no code here sums or compares
	''' them.
	''' </summary>
	<DataMember> Public Property FoodFundCost As Decimal
		Get
			Return _FoodFundCost
		End Get
		Set(value As Decimal)
			_FoodFundCost = value
		End Set
	End Property
	Private _FoodFundCost As Decimal

	<DataMember> Public Property FoodProgramIncome As Decimal
		Get
			Return _FoodProgramIncome
		End Get
		Set(value As Decimal)
			_FoodProgramIncome = value
		End Set
	End Property
	Private _FoodProgramIncome As Decimal

	<DataMember> Public Property FoodPostPaymentVendorCollections As Decimal
		Get
			Return _FoodPostPaymentVendorCollections
		End Get
		Set(value As Decimal)
			_FoodPostPaymentVendorCollections = value
		End Set
	End Property
	Private _FoodPostPaymentVendorCollections As Decimal

	<DataMember> Public Property FoodParticipantCollections As Decimal
		Get
			Return _FoodParticipantCollections
		End Get
		Set(value As Decimal)
			_FoodParticipantCollections = value
		End Set
	End Property
	Private _FoodParticipantCollections As Decimal

	<DataMember> Public Property FoodOtherCredits As Decimal
		Get
			Return _FoodOtherCredits
		End Get
		Set(value As Decimal)
			_FoodOtherCredits = value
		End Set
	End Property
	Private _FoodOtherCredits As Decimal

	<DataMember> Public Property NsaFundCost As Decimal
		Get
			Return _NsaFundCost
		End Get
		Set(value As Decimal)
			_NsaFundCost = value
		End Set
	End Property
	Private _NsaFundCost As Decimal

	<DataMember> Public Property NsaProgramIncome As Decimal
		Get
			Return _NsaProgramIncome
		End Get
		Set(value As Decimal)
			_NsaProgramIncome = value
		End Set
	End Property
	Private _NsaProgramIncome As Decimal

	<DataMember> Public Property NsaPostPaymentVendorCollections As Decimal
		Get
			Return _NsaPostPaymentVendorCollections
		End Get
		Set(value As Decimal)
			_NsaPostPaymentVendorCollections = value
		End Set
	End Property
	Private _NsaPostPaymentVendorCollections As Decimal

	<DataMember> Public Property NsaParticipantCollections As Decimal
		Get
			Return _NsaParticipantCollections
		End Get
		Set(value As Decimal)
			_NsaParticipantCollections = value
		End Set
	End Property
	Private _NsaParticipantCollections As Decimal

	<DataMember> Public Property NsaOtherCredits As Decimal
		Get
			Return _NsaOtherCredits
		End Get
		Set(value As Decimal)
			_NsaOtherCredits = value
		End Set
	End Property
	Private _NsaOtherCredits As Decimal

	<DataMember> Public Property RebateAmount As Decimal
		Get
			Return _RebateAmount
		End Get
		Set(value As Decimal)
			_RebateAmount = value
		End Set
	End Property
	Private _RebateAmount As Decimal

	<DataMember> Public Property ThirdPartyReimbursements As Decimal
		Get
			Return _ThirdPartyReimbursements
		End Get
		Set(value As Decimal)
			_ThirdPartyReimbursements = value
		End Set
	End Property
	Private _ThirdPartyReimbursements As Decimal

	''' <summary>
	''' Also read by IsMonthClosed: an estimate row counts as not closed even when IsMonthReopen is
	''' false.
	''' </summary>
	<DataMember> Public Property IsPreClosureEstimate As Boolean
		Get
			Return _IsPreClosureEstimate
		End Get
		Set(value As Boolean)
			_IsPreClosureEstimate = value
		End Set
	End Property
	Private _IsPreClosureEstimate As Boolean

	<DataMember> Public Property FoodIssuedCount As Integer
		Get
			Return _FoodIssuedCount
		End Get
		Set(value As Integer)
			_FoodIssuedCount = value
		End Set
	End Property
	Private _FoodIssuedCount As Integer

	<DataMember> Public Property FoodRedeemedCount As Integer
		Get
			Return _FoodRedeemedCount
		End Get
		Set(value As Integer)
			_FoodRedeemedCount = value
		End Set
	End Property
	Private _FoodRedeemedCount As Integer

	<DataMember> Public Property FoodVoidedCount As Integer
		Get
			Return _FoodVoidedCount
		End Get
		Set(value As Integer)
			_FoodVoidedCount = value
		End Set
	End Property
	Private _FoodVoidedCount As Integer

	<DataMember> Public Property FoodExpiredCount As Integer
		Get
			Return _FoodExpiredCount
		End Get
		Set(value As Integer)
			_FoodExpiredCount = value
		End Set
	End Property
	Private _FoodExpiredCount As Integer

	''' <summary>
	''' Numerator of AverageFoodCost, paired with ParticipationCount as the divisor.
	''' </summary>
	<DataMember> Public Property FoodRedemptionAmountPaid As Decimal
		Get
			Return _FoodRedemptionAmountPaid
		End Get
		Set(value As Decimal)
			_FoodRedemptionAmountPaid = value
		End Set
	End Property
	Private _FoodRedemptionAmountPaid As Decimal

	''' <summary>
	''' From here down, the FI and FM figures are nullable, so Nothing stays distinct from a zero
	''' count or amount. The Food counts above are not nullable and default to 0.
	''' </summary>
	<DataMember> Public Property TotalFISettlementAmountRequested As Decimal?
		Get
			Return _TotalFISettlementAmountRequested
		End Get
		Set(value As Decimal?)
			_TotalFISettlementAmountRequested = value
		End Set
	End Property
	Private _TotalFISettlementAmountRequested As Decimal?

	<DataMember> Public Property FIUnmatched As Integer?
		Get
			Return _FIUnmatched
		End Get
		Set(value As Integer?)
			_FIUnmatched = value
		End Set
	End Property
	Private _FIUnmatched As Integer?

	<DataMember> Public Property FMVouchersIssued As Integer?
		Get
			Return _FMVouchersIssued
		End Get
		Set(value As Integer?)
			_FMVouchersIssued = value
		End Set
	End Property
	Private _FMVouchersIssued As Integer?

	<DataMember> Public Property FMVouchersRedeemed As Integer?
		Get
			Return _FMVouchersRedeemed
		End Get
		Set(value As Integer?)
			_FMVouchersRedeemed = value
		End Set
	End Property
	Private _FMVouchersRedeemed As Integer?

	<DataMember> Public Property FMVouchersVoided As Integer?
		Get
			Return _FMVouchersVoided
		End Get
		Set(value As Integer?)
			_FMVouchersVoided = value
		End Set
	End Property
	Private _FMVouchersVoided As Integer?

	<DataMember> Public Property FMVouchersExpired As Integer?
		Get
			Return _FMVouchersExpired
		End Get
		Set(value As Integer?)
			_FMVouchersExpired = value
		End Set
	End Property
	Private _FMVouchersExpired As Integer?

	<DataMember> Public Property FMRedemptionAmount As Decimal?
		Get
			Return _FMRedemptionAmount
		End Get
		Set(value As Decimal?)
			_FMRedemptionAmount = value
		End Set
	End Property
	Private _FMRedemptionAmount As Decimal?

	<DataMember> Public Property TotalFMVouchersProcessed As Integer?
		Get
			Return _TotalFMVouchersProcessed
		End Get
		Set(value As Integer?)
			_TotalFMVouchersProcessed = value
		End Set
	End Property
	Private _TotalFMVouchersProcessed As Integer?

	<DataMember> Public Property TotalFMVouchersAmountRequested As Decimal?
		Get
			Return _TotalFMVouchersAmountRequested
		End Get
		Set(value As Decimal?)
			_TotalFMVouchersAmountRequested = value
		End Set
	End Property
	Private _TotalFMVouchersAmountRequested As Decimal?

	<DataMember> Public Property CommentThreadID As Integer?
		Get
			Return _CommentThreadID
		End Get
		Set(value As Integer?)
			_CommentThreadID = value
		End Set
	End Property
	Private _CommentThreadID As Integer?

	''' <summary>
	''' Cache behind the ParticipationMonth property. It is not a data member, so after
	''' deserialization it starts as Nothing and is reloaded on first access.
	''' </summary>
	Private m_ParticipationMonth As ParticipationMonth
	<DataMember> Public Property ParticipationMonthID As Integer
		Get
			Return Me.m_ParticipationMonthID
		End Get
		Set(ByVal value As Integer)
			' Clearing the cache only on a real change keeps a loaded month when the same ID is
			' assigned again, yet never returns a stale month after the ID moves. For example,
			' changing 41 to 42 drops the month for 41, so the next read loads 42.
			If Not Me.m_ParticipationMonthID = value Then
				Me.m_ParticipationMonthID = value
				Me.m_ParticipationMonth = Nothing
			End If
		End Set
	End Property
	Private m_ParticipationMonthID As Integer

	Public ReadOnly Property ParticipationMonth As ParticipationMonth
		Get
			' Loads only when nothing is cached and the ID is positive. With an ID of 0, every
			' read returns Nothing and never calls GetParticipationMonth. If a load returns
			' Nothing, the cache stays empty and the next read tries again.
			If Me.m_ParticipationMonth Is Nothing And Me.ParticipationMonthID > 0 Then
				Me.m_ParticipationMonth = Tormevo.Model.ParticipationMonth.GetParticipationMonth(Me.ParticipationMonthID)
			End If
			Return Me.m_ParticipationMonth
		End Get
	End Property

	<DataMember> Public Property MonthClosedByAppUserName As String
		Get
			Return _MonthClosedByAppUserName
		End Get
		Set(value As String)
			_MonthClosedByAppUserName = value
		End Set
	End Property
	Private _MonthClosedByAppUserName As String

	''' <summary>
	''' Both user names are stored independently of the user IDs; nothing in this class fills or
	''' checks them.
	''' </summary>
	<DataMember> Public Property MonthReopenByAppUserName As String
		Get
			Return _MonthReopenByAppUserName
		End Get
		Set(value As String)
			_MonthReopenByAppUserName = value
		End Set
	End Property
	Private _MonthReopenByAppUserName As String

#End Region

#Region "Calculated Properties"
	Public ReadOnly Property AverageFoodCost As Decimal
		Get
			' Divides only when ParticipationCount is positive, so a zero or negative count gives
			' 0 instead of a Decimal division-by-zero error. For example, 15,000.00 paid over
			' 3,000 participants gives 5.00.
			Return If(ParticipationCount > 0, FoodRedemptionAmountPaid / ParticipationCount, 0)
		End Get
	End Property

#End Region

#Region "DB Functions"
	''' <summary>
	''' Passes the agency straight to the finance service; IsMonthClosed is not applied to the
	''' result here.
	''' </summary>
	Public Shared Function GetLastClosedMonth(StateAgencyID As Integer) As MonthEndClose
		Return DataServicesFactory.GetFinanceDataService.GetLastClosedMonth(StateAgencyID)
	End Function

	Public Shared Function GetLastClosedMonthBeforeGivenMonth(stateAgencyID As Integer, participationMonthID As Integer) As MonthEndClose
		Return DataServicesFactory.GetFinanceDataService.GetLastClosedMonthBeforeGivenMonth(stateAgencyID, participationMonthID)
	End Function

	Public Shared Function GetClosedParticipationMonthIDs(stateAgencyID As Integer) As List(Of Integer)
		Return DataServicesFactory.GetFinanceDataService.GetClosedParticipationMonthIDs(stateAgencyID)
	End Function

	Public Shared Function GetAllClosedMonths(StateAgencyID As Integer) As List(Of MonthEndClose)
		Return DataServicesFactory.GetFinanceDataService.GetAllClosedMonths(StateAgencyID)
	End Function

	''' <summary>
	''' Takes the month first and the agency second, the reverse of
	''' GetMonthEndCloseByParticipationMonth below. Both are Integers, so swapped arguments still
	''' compile.
	''' </summary>
	Public Shared Function GetMonthClosed(ParticipationMonthID As Integer, StateAgencyID As Integer) As MonthEndClose
		Return DataServicesFactory.GetFinanceDataService.GetMonthClosed(ParticipationMonthID, StateAgencyID)
	End Function

	''' <summary>
	''' This call and the next two use the food data service, not the finance one. This call and
	''' GetRecentOneYearMonthEndCloses take no agency argument.
	''' </summary>
	Public Shared Function GetMonthlyTotalsbyYear(year As Integer) As List(Of MonthEndClose)
		Return DataServicesFactory.GetFoodDataService().GetMonthlyTotalsbyYear(year)
	End Function

	Public Shared Function GetAllByMonth(stateAgencyID As Integer) As Dictionary(Of Date, MonthEndClose)
		Return DataServicesFactory.GetFoodDataService.GetAllMonthlyTotalsByMonth(stateAgencyID)
	End Function

	Public Shared Function GetRecentOneYearMonthEndCloses() As IList(Of MonthEndClose)
		Return DataServicesFactory.GetFoodDataService().GetRecentOneYearMonthlyTotals()
	End Function


	''' <summary>
	''' Takes the dates first and the agency last, while both GetInRange overloads take the agency
	''' first.
	''' </summary>
	Public Shared Function GetInRangeByStateAgency(StartDate As Date, EndDate As Date, StateAgencyID As Integer) As IList(Of MonthEndClose)
		Return DataServicesFactory.GetFinanceDataService.GetMonthEndClosesInRangeByStateAgency(StartDate, EndDate, StateAgencyID)
	End Function

	''' <summary>
	''' Overloaded with the participation-month version below: two Date arguments select this one,
	''' and two Integer month IDs select the other.
	''' </summary>
	Public Shared Function GetInRange(stateAgencyID As Integer, StartDate As Date, EndDate As Date) As IList(Of MonthEndClose)
		Return DataServicesFactory.GetFinanceDataService.GetMonthEndClosesInRange(stateAgencyID, StartDate, EndDate)
	End Function

	''' <summary>
	''' Returns the finance service's GetEstimatedOverallInflationRate result under the growth-rate
	''' name, with no agency or month argument.
	''' </summary>
	Public Shared Function GetEstimatedOverallGrowthRate() As Decimal
		Return DataServicesFactory.GetFinanceDataService().GetEstimatedOverallInflationRate()
	End Function

	''' <summary>
	''' The three lists are ByRef, so lists the service assigns reach the caller. Results come back
	''' through these arguments rather than a return value, and GetFoodBenefitDetails below works
	''' the same way.
	''' </summary>
	Public Shared Sub GetEBTBenefitDetails(ByRef BenefitsIssued As List(Of CatHelper), ByRef BenefitsVoided As List(Of CatHelper), ByRef BenefitsRedeemed As List(Of CatHelper), ParticipationMonth As ParticipationMonth, StateAgencyID As Integer)
		DataServicesFactory.GetFoodDataService().GetEBTBenefitDetails(BenefitsIssued, BenefitsVoided, BenefitsRedeemed, ParticipationMonth, StateAgencyID)
	End Sub

	Public Shared Sub GetFoodBenefitDetails(ByRef BenefitsIssued As List(Of CatHelper), ByRef BenefitsVoided As List(Of CatHelper), ByRef BenefitsRedeemed As List(Of CatHelper), ParticipationMonth As ParticipationMonth, StateAgencyID As Integer)
		DataServicesFactory.GetFoodDataService().GetFoodBenefitDetails(BenefitsIssued, BenefitsVoided, BenefitsRedeemed, ParticipationMonth, StateAgencyID)
	End Sub

	''' <summary>
	''' Bounds the range by participation month IDs rather than dates, forwarding to a different
	''' service method than the Date overload.
	''' </summary>
	Public Shared Function GetInRange(StateAgencyID As Integer, StartParticipationMonthID As Integer, EndParticipationMonthID As Integer) As IList(Of MonthEndClose)
		Return DataServicesFactory.GetFinanceDataService.GetMonthEndClosesInRangeByParticipationMonth(StateAgencyID, StartParticipationMonthID, EndParticipationMonthID)
	End Function

	Public Shared Function GetMonthEndCloseByParticipationMonth(stateAgencyID As Integer, participationMonthID As Integer) As MonthEndClose
		Return DataServicesFactory.GetFinanceDataService.GetMonthEndCloseByParticipationMonth(stateAgencyID, participationMonthID)
	End Function
#End Region

	''' <summary>
	''' True only when the row is neither reopened nor a pre-closure estimate. For example,
	''' IsMonthReopen False with IsPreClosureEstimate True gives False. VB's And evaluates both
	''' sides, which is harmless for two fields.
	''' </summary>
	Public Function IsMonthClosed() As Boolean
		Return Not Me.IsMonthReopen And Not Me.IsPreClosureEstimate
	End Function

	Public Function Save() As Integer
		' Stores the service's returned key in ID before returning it, so the object and the
		' caller hold the same value.
		Me.ID = DataServicesFactory.GetFinanceDataService.SaveMonthEndClose(Me)
		Return Me.ID
	End Function

	Public Function Update() As Boolean
		' An ID of 0 returns False without calling the service; call Save first so ID holds a key.
		If Me.ID = 0 Then Return False
		Return DataServicesFactory.GetFinanceDataService.UpdateMonthEndClose(Me)
	End Function

End Class
