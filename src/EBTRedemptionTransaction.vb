' Models one EBT redemption transaction: who redeemed (family, individual or mock participant), at
' which vendor and peer group, and in which participation month. It also holds requested, paid,
' adjustment and discount amounts, EBT and vendor identifiers, and a list of line-item details.
' The vendor WIC ID, vendor name and peer group name fill themselves on first read by loading the
' vendor or peer group by ID and caching the text in fields. The shared functions pass straight
' through to the food data service for lookups, clinic and vendor views, searches and monthly
' totals, and do no work of their own.
Imports System.Runtime.Serialization

Partial Public Class EBTRedemptionTransaction
	Inherits ModelBase


	''' <summary>
	''' Nullable, like MockParticipantID and IndividualID below, so a transaction may carry any of
	''' these IDs or none.
	''' </summary>
	Private _FamilyID As Nullable(Of Integer)
	<DataMember()>
	Public Property FamilyID As Nullable(Of Integer)
		Get
			Return _FamilyID
		End Get
		Set(value As Nullable(Of Integer))
			_FamilyID = value
		End Set
	End Property

	Private _MockParticipantID As Nullable(Of Integer)
	<DataMember()>
	Public Property MockParticipantID As Nullable(Of Integer)
		Get
			Return _MockParticipantID
		End Get
		Set(value As Nullable(Of Integer))
			_MockParticipantID = value
		End Set
	End Property

	Private _IndividualID As Nullable(Of Integer)
	<DataMember()>
	Public Property IndividualID As Nullable(Of Integer)
		Get
			Return _IndividualID
		End Get
		Set(value As Nullable(Of Integer))
			_IndividualID = value
		End Set
	End Property

	Private _FamilyWicID As String
	<DataMember()>
	Public Property FamilyWicID As String
		Get
			Return _FamilyWicID
		End Get
		Set(value As String)
			_FamilyWicID = value
		End Set
	End Property

	Private _VendorID As Integer
	<DataMember()>
	Public Property VendorID As Integer
		Get
			Return _VendorID
		End Get
		Set(value As Integer)
			_VendorID = value
		End Set
	End Property

	Private _StateAgencyID As Integer
	<DataMember()>
	Public Property StateAgencyID As Integer
		Get
			Return _StateAgencyID
		End Get
		Set(value As Integer)
			_StateAgencyID = value
		End Set
	End Property

	Private _ParticipationMonthID As Integer
	<DataMember()>
	Public Property ParticipationMonthID As Integer
		Get
			Return _ParticipationMonthID
		End Get
		Set(value As Integer)
			_ParticipationMonthID = value
		End Set
	End Property

	Private _PeerGroupID As Integer
	<DataMember()>
	Public Property PeerGroupID As Integer
		Get
			Return _PeerGroupID
		End Get
		Set(value As Integer)
			_PeerGroupID = value
		End Set
	End Property

	Private _IsDebit As Boolean
	<DataMember()>
	Public Property IsDebit As Boolean
		Get
			Return _IsDebit
		End Get
		Set(value As Boolean)
			_IsDebit = value
		End Set
	End Property

	''' <summary>
	''' A plain Date, so an unset value reads as Date.MinValue rather than Nothing; the first-use,
	''' last-use and vendor transaction times further down are nullable instead.
	''' </summary>
	Private _PaidDate As Date
	<DataMember()>
	Public Property PaidDate As Date
		Get
			Return _PaidDate
		End Get
		Set(value As Date)
			_PaidDate = value
		End Set
	End Property

	Private _RequestedAmount As Decimal
	<DataMember()>
	Public Property RequestedAmount As Decimal
		Get
			Return _RequestedAmount
		End Get
		Set(value As Decimal)
			_RequestedAmount = value
		End Set
	End Property

	Private _PaidAmount As Decimal
	<DataMember()>
	Public Property PaidAmount As Decimal
		Get
			Return _PaidAmount
		End Get
		Set(value As Decimal)
			_PaidAmount = value
		End Set
	End Property

	Private _TotalNTEAdjustment As Decimal
	<DataMember()>
	Public Property TotalNTEAdjustment As Decimal
		Get
			Return _TotalNTEAdjustment
		End Get
		Set(value As Decimal)
			_TotalNTEAdjustment = value
		End Set
	End Property

	Private _DiscountAmount As Decimal
	<DataMember()>
	Public Property DiscountAmount As Decimal
		Get
			Return _DiscountAmount
		End Get
		Set(value As Decimal)
			_DiscountAmount = value
		End Set
	End Property

	Private _EBTUniqueTransactionID As String
	<DataMember()>
	Public Property EBTUniqueTransactionID As String
		Get
			Return _EBTUniqueTransactionID
		End Get
		Set(value As String)
			_EBTUniqueTransactionID = value
		End Set
	End Property

	Private _EBTTransactionDateTime As DateTime
	<DataMember()>
	Public Property EBTTransactionDateTime As DateTime
		Get
			Return _EBTTransactionDateTime
		End Get
		Set(value As DateTime)
			_EBTTransactionDateTime = value
		End Set
	End Property

	Private _ctEBTRedemptionTransactionTypeID As Integer
	<DataMember()>
	Public Property ctEBTRedemptionTransactionTypeID As Integer
		Get
			Return _ctEBTRedemptionTransactionTypeID
		End Get
		Set(value As Integer)
			_ctEBTRedemptionTransactionTypeID = value
		End Set
	End Property

	Private _lkEBTRejectionReasonID As Integer
	<DataMember()>
	Public Property lkEBTRejectionReasonID As Integer
		Get
			Return _lkEBTRejectionReasonID
		End Get
		Set(value As Integer)
			_lkEBTRejectionReasonID = value
		End Set
	End Property

	Private _EBTCardInventoryItemID As Nullable(Of Integer)
	<DataMember()>
	Public Property EBTCardInventoryItemID As Nullable(Of Integer)
		Get
			Return _EBTCardInventoryItemID
		End Get
		Set(value As Nullable(Of Integer))
			_EBTCardInventoryItemID = value
		End Set
	End Property

	Private _FirstUseDate As DateTime?
	<DataMember()>
	Public Property FirstUseDate As DateTime?
		Get
			Return _FirstUseDate
		End Get
		Set(ByVal value As DateTime?)
			_FirstUseDate = value
		End Set
	End Property

	Private _LastUseDate As DateTime?
	<DataMember()>
	Public Property LastUseDate As DateTime?
		Get
			Return _LastUseDate
		End Get
		Set(ByVal value As DateTime?)
			_LastUseDate = value
		End Set
	End Property

	Private _VendorTransactionDateTime As DateTime?
	<DataMember()>
	Public Property VendorTransactionDateTime As DateTime?
		Get
			Return _VendorTransactionDateTime
		End Get
		Set(ByVal value As DateTime?)
			_VendorTransactionDateTime = value
		End Set
	End Property

	Private _VendorCardTerminalId As String
	<DataMember()>
	Public Property VendorCardTerminalId As String
		Get
			Return _VendorCardTerminalId
		End Get
		Set(value As String)
			_VendorCardTerminalId = value
		End Set
	End Property

	Private _ForwardingInstitutionId As String
	<DataMember()>
	Public Property ForwardingInstitutionId As String
		Get
			Return _ForwardingInstitutionId
		End Get
		Set(value As String)
			_ForwardingInstitutionId = value
		End Set
	End Property

	Private _ReceivingInstitutionId As String
	<DataMember()>
	Public Property ReceivingInstitutionId As String
		Get
			Return _ReceivingInstitutionId
		End Get
		Set(value As String)
			_ReceivingInstitutionId = value
		End Set
	End Property

	Private _AcquiringInstitutionId As String
	<DataMember()>
	Public Property AcquiringInstitutionId As String
		Get
			Return _AcquiringInstitutionId
		End Get
		Set(value As String)
			_AcquiringInstitutionId = value
		End Set
	End Property

	Private _IsReconciled As Boolean
	<DataMember()>
	Public Property IsReconciled As Boolean
		Get
			Return _IsReconciled
		End Get
		Set(value As Boolean)
			_IsReconciled = value
		End Set
	End Property

	''' <summary>
	''' Has no DataMember attribute, unlike the members around it. ParticipationMonthID holds the
	''' month's key separately, and nothing here keeps the two in step.
	''' </summary>
	Private _ParticipationMonth As ParticipationMonth
	Public Property ParticipationMonth As ParticipationMonth
		Get
			Return _ParticipationMonth
		End Get
		Set(value As ParticipationMonth)
			_ParticipationMonth = value
		End Set
	End Property

	Private _NTEAvg As Nullable(Of Decimal)
	<DataMember()>
	Public Property NTEAvg As Nullable(Of Decimal)
		Get
			Return _NTEAvg
		End Get
		Set(value As Nullable(Of Decimal))
			_NTEAvg = value
		End Set
	End Property

	Private _NTEMax As Nullable(Of Decimal)
	<DataMember()>
	Public Property NTEMax As Nullable(Of Decimal)
		Get
			Return _NTEMax
		End Get
		Set(value As Nullable(Of Decimal))
			_NTEMax = value
		End Set
	End Property

	Private m_EBTRedemptionTransactionDetails As List(Of EBTRedemptionTransactionDetail)
	<DataMember()>
	Public Overridable Property EBTRedemptionTransactionDetails As List(Of EBTRedemptionTransactionDetail)
		Get
			' Created empty on first read when unset, so callers can add details without a null
			' check. Assigning Nothing is allowed; the next read replaces it with a new empty
			' list.
			If m_EBTRedemptionTransactionDetails Is Nothing Then m_EBTRedemptionTransactionDetails = New List(Of EBTRedemptionTransactionDetail)
			Return m_EBTRedemptionTransactionDetails
		End Get
		Set
			m_EBTRedemptionTransactionDetails = Value
		End Set
	End Property

	Private _VendorWicId As String
	<DataMember()>
	Public Property VendorWicId() As String
		Get
			Return _VendorWicId
		End Get
		Set(ByVal value As String)
			_VendorWicId = value
		End Set
	End Property

	ReadOnly Property VendorWicIdForDisplay() As String
		Get
			' Falls back to LoadVendorFields when VendorWicId is null, empty or whitespace. The
			' load writes through the VendorWicId setter, so afterwards the plain VendorWicId
			' property returns the loaded value too. If VendorID is 0 or less, or no vendor is
			' found, VendorWicId stays as it was and every read retries the load.
			If String.IsNullOrWhiteSpace(VendorWicId) Then LoadVendorFields()
			Return VendorWicId
		End Get
	End Property

	Private m_VendorName As String
	ReadOnly Property Vendorname() As String
		Get
			' Loads vendor fields whenever the cached name is blank, so a vendor whose name is
			' blank is fetched again on every read. When a vendor is found, this load also sets
			' VendorWicId from it.
			If String.IsNullOrWhiteSpace(m_VendorName) Then LoadVendorFields()
			Return m_VendorName
		End Get
	End Property

	Private m_PeerGroupName As String
	ReadOnly Property PeerGroupName() As String
		Get
			' Uses the same lazy pattern for the peer group. The cached text joins the group's ID
			' and name, so a group with ID 12 named North becomes "12 - North".
			If String.IsNullOrWhiteSpace(m_PeerGroupName) Then LoadPeerGroupFields()
			Return m_PeerGroupName
		End Get
	End Property

	''' <summary>
	''' An instance method that reads no instance state: the transaction ID comes from the argument,
	''' and the data service's pair (a transaction and a three-string tuple) is returned unchanged.
	''' </summary>
	Public Function GetEBTRedemptionTransactionDetails(EBTTransactionID As Integer) As Tuple(Of EBTRedemptionTransaction, Tuple(Of String, String, String))
		Dim ds As IFoodDataService = DataServicesFactory.GetFoodDataService()
		Return ds.GetEBTRedemptionTransactionDetails(EBTTransactionID)
	End Function

	''' <summary>
	''' Both dates are nullable and passed through as given, so any handling of an open-ended range
	''' rests with the data service.
	''' </summary>
	Public Shared Function GetAllEBTTransactionDetailsForClinicView(startdate As Nullable(Of DateTime),
																	enddate As Nullable(Of DateTime),
																	ClinicID As Integer) As List(Of JournalTransactionHistory)
		Dim ds As IFoodDataService = DataServicesFactory.GetFoodDataService()
		Return ds.GetAllEBTTransactionDetailsForClinicView(startdate, enddate, ClinicID)
	End Function

	Public Shared Function GetAllEBTTransactionDetailsForVendorView(critera As EBTTransactionByVendorSearchCriteria) As List(Of JournalTransactionHistory)
		Dim ds As IFoodDataService = DataServicesFactory.GetFoodDataService()
		Return ds.GetAllEBTTransactionDetailsForVendorView(critera)
	End Function


	''' <summary>
	''' Takes the same criteria type as the vendor view list above and returns the data service's
	''' count for it.
	''' </summary>
	Public Shared Function GetAllEBTTransactionCountForVendorView(critera As EBTTransactionByVendorSearchCriteria) As Integer
		Dim ds As IFoodDataService = DataServicesFactory.GetFoodDataService()
		Return ds.GetAllEBTTransactionCountForVendorView(critera)
	End Function

	''' <summary>
	''' Each result pairs a detail line with its parent transaction and a nullable decimal supplied
	''' by the data service.
	''' </summary>
	Public Shared Function SearchEBTRedemptionFoodItems(SearchCriteria As EBTRedemptionOverrideSearchCriteria) As List(Of Tuple(Of EBTRedemptionTransactionDetail, EBTRedemptionTransaction, Nullable(Of Decimal)))
		Dim ebtds As IFoodDataService = DataServicesFactory.GetFoodDataService()
		Return ebtds.SearchEBTRedemptionFoodItems(SearchCriteria)
	End Function

	Public Shared Function GetEBTRedemptionTransactionByID(EBTRedemptionTransactionID As Integer) As EBTRedemptionTransaction
		Dim ebtds As IFoodDataService = DataServicesFactory.GetFoodDataService()
		Return ebtds.GetEBTRedemptionTransactionByID(EBTRedemptionTransactionID)
	End Function

	''' <summary>
	''' This function and the two count functions below take the same state agency and participation
	''' month keys and return the data service's figure unchanged.
	''' </summary>
	Public Shared Function CalculateTotalRedemptionAmount(stateAgencyID As Integer, participationMonthID As Integer) As Decimal
		Dim fds As IFoodDataService = DataServicesFactory.GetFoodDataService()
		Return fds.CalculateTotalEbtRedemption(stateAgencyID, participationMonthID)
	End Function

	Public Shared Function CalculateTransactionCount(stateAgencyID As Integer, participationMonthID As Integer) As Integer
		Dim fds As IFoodDataService = DataServicesFactory.GetFoodDataService()
		Return fds.CalculateEbtTransactionCount(stateAgencyID, participationMonthID)
	End Function

	Public Shared Function CalculateFoodRedeemedCount(stateAgencyID As Integer, participationMonthID As Integer) As Integer
		Dim fds As IFoodDataService = DataServicesFactory.GetFoodDataService()
		Return fds.CalculateEbtFoodRedeemedCount(stateAgencyID, participationMonthID)
	End Function

	''' <summary>
	''' Returns the data service's dictionary of integer keys to decimal values for the given
	''' effective date, without changes.
	''' </summary>
	Public Shared Function GetAverageFoodPricesByCategory(effectiveDate As Date) As Dictionary(Of Integer, Decimal)
		Return DataServicesFactory.GetFoodDataService().GetAverageFoodPricesByCategory(effectiveDate)
	End Function

	Private Sub LoadVendorFields()
		' Zero or negative IDs skip the lookup entirely, leaving both cached vendor fields
		' untouched.
		If VendorID <= 0 Then Return

		' A Nothing result is tolerated: the fields stay unset, and the display properties try
		' again on their next read.
		Dim foundVendor As Vendor = Vendor.GetVendor(VendorID)
		If foundVendor IsNot Nothing Then
			Me.VendorWicId = foundVendor.WicId
			m_VendorName = foundVendor.Name
		End If
	End Sub

	Private Sub LoadPeerGroupFields()
		' Uses the same guard as the vendor load: there is no lookup for IDs of 0 or less, and a
		' missing group leaves m_PeerGroupName unset.
		If PeerGroupID <= 0 Then Return
		Dim _peerGroup As PeerGroup = PeerGroup.GetPeerGroup(PeerGroupID)
		If _peerGroup IsNot Nothing Then m_PeerGroupName = $"{_peerGroup.ID.ToString} - {_peerGroup.Name}"
	End Sub
End Class
