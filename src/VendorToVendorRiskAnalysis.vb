' Holds one vendor's row in a risk analysis: raw figures for that vendor, a nullable score for
' each risk check, and results written back after analysis, all serialized as data members. Three
' key and navigation pairs link it to a Vendor, a VendorRiskAnalysis and an optional
' Investigation. Setting a navigation object moves this row between the parents'
' VendorToVendorRiskAnalysis collections and copies the parent's ID into the key. Setting a key
' that disagrees with a loaded parent clears that parent. The _settingFK flag tells the
' Investigation fixup whether it is running from inside a key setter.
Imports System.Runtime.Serialization
''' <summary>
''' With DataContract on the class, only members marked DataMember take part in data contract
''' serialization, so a new property needs that attribute to travel with the object.
''' </summary>
<DataContract()> _
Public Class VendorToVendorRiskAnalysis : Inherits ModelBase
#Region "Constructors"
''' <summary>
''' True only while one of the three key setters is running; FixupInvestigation reads it so that
''' clearing Investigation from inside a key setter does not also reset InvestigationID.
''' </summary>
Private _settingFK As Boolean

''' <summary>
''' Starts with _settingFK False, so a later direct assignment of Investigation = Nothing does clear
''' InvestigationID.
''' </summary>
Public Sub New()
	MyBase.New()
	_settingFK = False

	
End Sub

#End Region
#Region "Foreign Keys"

	Private _VendorID as Integer 
	
	<DataMember()> _ 
	Public Overridable Property VendorID as Integer
		Get
			Return _VendorID
		End Get
		Set(value as Integer)
			' Finally resets the flag even if clearing Vendor throws, so a failed assignment
			' cannot leave it True and stop a later direct clear of Investigation from resetting
			' InvestigationID.
			Try
			
				_settingFK = True
				If Not Object.Equals(_VendorID, value) Then		
					' Example: with Vendor loaded as ID 12, setting VendorID to 15 sets Vendor to
					' Nothing, which removes this row from vendor 12's collection; VendorID then
					' holds 15 and Vendor stays Nothing until a caller assigns one. Setting
					' VendorID to its current value skips all of this.
					If Not Me.Vendor Is Nothing AndAlso Not Object.Equals(Me.Vendor.ID, value) Then
						Me.Vendor = Nothing
					End If
					
					_VendorID = value
				End If
				
			Finally
				_settingFK = False
			End Try
		End Set
	End Property	

	Private _VendorRiskAnalysisID as Integer 
	
	<DataMember()> _ 
	Public Overridable Property VendorRiskAnalysisID as Integer
		Get
			Return _VendorRiskAnalysisID
		End Get
		Set(value as Integer)
			Try
			
				_settingFK = True
				If Not Object.Equals(_VendorRiskAnalysisID, value) Then		
					' Same rule as VendorID: a loaded VendorRiskAnalysis whose ID differs from the
					' new key is dropped first, which detaches this row from its collection.
					If Not Me.VendorRiskAnalysis Is Nothing AndAlso Not Object.Equals(Me.VendorRiskAnalysis.ID, value) Then
						Me.VendorRiskAnalysis = Nothing
					End If
					
					_VendorRiskAnalysisID = value
				End If
				
			Finally
				_settingFK = False
			End Try
		End Set
	End Property	

	Private _InvestigationID as Integer? 
	
	<DataMember()> _ 
	Public Overridable Property InvestigationID as Integer?
		Get
			Return _InvestigationID
		End Get
		Set(value as Integer?)
			Try
			
				_settingFK = True
				' Object.Equals boxes both nullable values, so Nothing compared with Nothing
				' counts as equal and changes nothing, while Nothing compared with 3 counts as a
				' change.
				If Not Object.Equals(_InvestigationID, value) Then		
					' Assigning Nothing while an Investigation with an ID is loaded also clears
					' Investigation; the fixup then leaves the key alone because _settingFK is
					' True, and the new value is stored just after.
					If Not Me.Investigation Is Nothing AndAlso Not Object.Equals(Me.Investigation.ID, value) Then
						Me.Investigation = Nothing
					End If
					
					_InvestigationID = value
				End If
				
			Finally
				_settingFK = False
			End Try
		End Set
	End Property	

#End Region

#Region "Data"
		
	''' <summary>
	''' The Data region holds plain stored values with no validation, no key fixup and no
	''' recalculation; setting one never changes another.
	''' </summary>
	Private _Name As String
	<DataMember()> _
	Public Property Name() As String
		Get
			Return _Name
		End Get
		Set(ByVal value As String)
			_Name = value
		End Set
	End Property

	''' <summary>
	''' Investigate, UnderInvestigation and NumberOfInvestigations are independent of
	''' InvestigationID and Investigation; none of these setters touches the others.
	''' </summary>
	Private m_Investigate As Boolean
	<DataMember()> _
	Public Property Investigate() As Boolean
		Get
			Return m_Investigate
		End Get
		Set(ByVal value As Boolean)
			m_Investigate = value
		End Set
	End Property

	''' <summary>
	''' PeerGroupID, GeographicAreaID, StoreTypeID and FormulaSupplierID are plain integers with no
	''' navigation object or fixup behind them, unlike the keys in the Foreign Keys region.
	''' </summary>
	Private _PeerGroupID As Integer
	<DataMember()> _
	Public Property PeerGroupID() As Integer
		Get
			Return _PeerGroupID
		End Get
		Set(ByVal value As Integer)
			_PeerGroupID = value
		End Set
	End Property

	Private _GeographicAreaID As Integer
	<DataMember()> _
	Public Property GeographicAreaID() As Integer
		Get
			Return _GeographicAreaID
		End Get
		Set(ByVal value As Integer)
			_GeographicAreaID = value
		End Set
	End Property

	Private _StoreTypeID As Integer
	<DataMember()> _
	Public Property StoreTypeID() As Integer
		Get
			Return _StoreTypeID
		End Get
		Set(ByVal value As Integer)
			_StoreTypeID = value
		End Set
	End Property

	Private _FormulaSupplierID As Integer
	<DataMember()> _
	Public Property FormulaSupplierID() As Integer
		Get
			Return _FormulaSupplierID
		End Get
		Set(ByVal value As Integer)
			_FormulaSupplierID = value
		End Set
	End Property

	''' <summary>
	''' The amount and average figures here are Double while the scores further down are Decimal;
	''' assigning a Double to a Decimal property is a narrowing conversion in Visual Basic.
	''' </summary>
	Private _PresentmentAverage As Double
	<DataMember()> _
	Public Property PresentmentAverage() As Double
		Get
			Return _PresentmentAverage
		End Get
		Set(ByVal value As Double)
			_PresentmentAverage = value
		End Set
	End Property

	Private _FormulaPresentmentAverage As Double
	<DataMember()> _
	Public Property FormulaPresentmentAverage() As Double
		Get
			Return _FormulaPresentmentAverage
		End Get
		Set(ByVal value As Double)
			_FormulaPresentmentAverage = value
		End Set
	End Property

	Private _UnderInvestigation As Boolean
	<DataMember()> _
	Public Property UnderInvestigation() As Boolean
		Get
			Return _UnderInvestigation
		End Get
		Set(ByVal value As Boolean)
			_UnderInvestigation = value
		End Set
	End Property

	Private _NumberOfInvestigations As Integer
	<DataMember()> _
	Public Property NumberOfInvestigations() As Integer
		Get
			Return _NumberOfInvestigations
		End Get
		Set(ByVal value As Integer)
			_NumberOfInvestigations = value
		End Set
	End Property

	Private _HighRiskFlag As Boolean
	<DataMember()> _
	Public Property HighRiskFlag() As Boolean
		Get
			Return _HighRiskFlag
		End Get
		Set(ByVal value As Boolean)
			_HighRiskFlag = value
		End Set
	End Property

	Private _TotalSales As Double
	<DataMember()> _
	Public Property TotalSales() As Double
		Get
			Return _TotalSales
		End Get
		Set(ByVal value As Double)
			_TotalSales = value
		End Set
	End Property

	Private _PaidAverage As Double
	<DataMember()> _
	Public Property PaidAverage() As Double
		Get
			Return _PaidAverage
		End Get
		Set(ByVal value As Double)
			_PaidAverage = value
		End Set
	End Property

	Private _AnnualizedWICSales As Double
	<DataMember()> _
	Public Property AnnualizedWICSales() As Double
		Get
			Return _AnnualizedWICSales
		End Get
		Set(ByVal value As Double)
			_AnnualizedWICSales = value
		End Set
	End Property

	Private _PaidTotal As Double
	<DataMember()> _
	Public Property PaidTotal() As Double
		Get
			Return _PaidTotal
		End Get
		Set(ByVal value As Double)
			_PaidTotal = value
		End Set
	End Property

	Private _ConsecutiveChecks As Integer
	<DataMember()> _
	Public Property ConsecutiveChecks() As Integer
		Get
			Return _ConsecutiveChecks
		End Get
		Set(ByVal value As Integer)
			_ConsecutiveChecks = value
		End Set
	End Property

	''' <summary>
	''' Nullable, unlike the other Double figures, so Nothing can be stored as distinct from 0.
	''' </summary>
	Private _IncreaseInWICSales As Double?
	<DataMember()> _
	Public Property IncreaseInWICSales() As Double?
		Get
			Return _IncreaseInWICSales
		End Get
		Set(ByVal value As Double?)
			_IncreaseInWICSales = value
		End Set
	End Property

	Private _ShelfPrices As Double
	<DataMember()> _
	Public Property ShelfPrices() As Double
		Get
			Return _ShelfPrices
		End Get
		Set(ByVal value As Double)
			_ShelfPrices = value
		End Set
	End Property

	''' <summary>
	''' Non-nullable, so it reads 0 on a new instance, while every per-check score below is Decimal?
	''' and reads Nothing until set.
	''' </summary>
	Private _TotalHighRiskAssessment As Decimal
	<DataMember()> _
	Public Overridable Property TotalHighRiskAssessment As Decimal
		Get
			Return _TotalHighRiskAssessment
		End Get
		Set(value As Decimal)
			_TotalHighRiskAssessment = value
		End Set
	End Property

	''' <summary>
	''' Nothing in this class sums the scores into TotalHighRiskAssessment or HighRiskScore; each
	''' holds exactly what a caller assigns, and Nothing stays distinct from a score of 0.
	''' </summary>
	Private _LowVarianceInPriceScore As Decimal?
	<DataMember()> _
	Public Overridable Property LowVarianceInPriceScore As Decimal?
		Get
			Return _LowVarianceInPriceScore
		End Get
		Set(value As Decimal?)
			_LowVarianceInPriceScore = value
		End Set
	End Property

	Private _LowVarianceComparedToMaximumScore As Decimal?
	<DataMember()> _
	Public Overridable Property LowVarianceComparedToMaximumScore As Decimal?
		Get
			Return _LowVarianceComparedToMaximumScore
		End Get
		Set(value As Decimal?)
			_LowVarianceComparedToMaximumScore = value
		End Set
	End Property

	Private _HighPercentAtSamePriceScore As Decimal?
	<DataMember()> _
	Public Overridable Property HighPercentAtSamePriceScore As Decimal?
		Get
			Return _HighPercentAtSamePriceScore
		End Get
		Set(value As Decimal?)
			_HighPercentAtSamePriceScore = value
		End Set
	End Property

	Private _HighVarianceInFormulaPriceScore As Decimal?
	<DataMember()> _
	Public Overridable Property HighVarianceInFormulaPriceScore As Decimal?
		Get
			Return _HighVarianceInFormulaPriceScore
		End Get
		Set(value As Decimal?)
			_HighVarianceInFormulaPriceScore = value
		End Set
	End Property

	Private _HighAveragePriceInPeerGroupScore As Decimal?
	<DataMember()> _
	Public Overridable Property HighAveragePriceInPeerGroupScore As Decimal?
		Get
			Return _HighAveragePriceInPeerGroupScore
		End Get
		Set(value As Decimal?)
			_HighAveragePriceInPeerGroupScore = value
		End Set
	End Property

	Private _HighAveragePriceComparedToMARScore As Decimal?
	<DataMember()> _
	Public Overridable Property HighAveragePriceComparedToMARScore As Decimal?
		Get
			Return _HighAveragePriceComparedToMARScore
		End Get
		Set(value As Decimal?)
			_HighAveragePriceComparedToMARScore = value
		End Set
	End Property

	Private _RedeemedPriceHigherThanListPriceScore As Decimal?
	<DataMember()> _
	Public Overridable Property RedeemedPriceHigherThanListPriceScore As Decimal?
		Get
			Return _RedeemedPriceHigherThanListPriceScore
		End Get
		Set(value As Decimal?)
			_RedeemedPriceHigherThanListPriceScore = value
		End Set
	End Property

	Private _HighPercentOfHighPricedChecksScore As Decimal?
	<DataMember()> _
	Public Overridable Property HighPercentOfHighPricedChecksScore As Decimal?
		Get
			Return _HighPercentOfHighPricedChecksScore
		End Get
		Set(value As Decimal?)
			_HighPercentOfHighPricedChecksScore = value
		End Set
	End Property

	Private _HighVolumeOfWICBusinessScore As Decimal?
	<DataMember()> _
	Public Overridable Property HighVolumeOfWICBusinessScore As Decimal?
		Get
			Return _HighVolumeOfWICBusinessScore
		End Get
		Set(value As Decimal?)
			_HighVolumeOfWICBusinessScore = value
		End Set
	End Property

	Private _LowVolumeOfWICBusinessScore As Decimal?
	<DataMember()> _
	Public Overridable Property LowVolumeOfWICBusinessScore As Decimal?
		Get
			Return _LowVolumeOfWICBusinessScore
		End Get
		Set(value As Decimal?)
			_LowVolumeOfWICBusinessScore = value
		End Set
	End Property

	Private _VolumeOfWICBusinessScore As Decimal?
	<DataMember()> _
	Public Overridable Property VolumeOfWICBusinessScore As Decimal?
		Get
			Return _VolumeOfWICBusinessScore
		End Get
		Set(value As Decimal?)
			_VolumeOfWICBusinessScore = value
		End Set
	End Property

	Private _InappropiateVolumeChangeScore As Decimal?
	<DataMember()> _
	Public Overridable Property InappropiateVolumeChangeScore As Decimal?
		Get
			Return _InappropiateVolumeChangeScore
		End Get
		Set(value As Decimal?)
			_InappropiateVolumeChangeScore = value
		End Set
	End Property

	Private _HighIncreaseInVolumeOverTimeScore As Decimal?
	<DataMember()> _
	Public Overridable Property HighIncreaseInVolumeOverTimeScore As Decimal?
		Get
			Return _HighIncreaseInVolumeOverTimeScore
		End Get
		Set(value As Decimal?)
			_HighIncreaseInVolumeOverTimeScore = value
		End Set
	End Property

	Private _HighPercentOfGeographicAreaWICBusinessScore As Decimal?
	<DataMember()> _
	Public Overridable Property HighPercentOfGeographicAreaWICBusinessScore As Decimal?
		Get
			Return _HighPercentOfGeographicAreaWICBusinessScore
		End Get
		Set(value As Decimal?)
			_HighPercentOfGeographicAreaWICBusinessScore = value
		End Set
	End Property

	Private _HighWICToTotalSalesRatioScore As Decimal?
	<DataMember()> _
	Public Overridable Property HighWICToTotalSalesRatioScore As Decimal?
		Get
			Return _HighWICToTotalSalesRatioScore
		End Get
		Set(value As Decimal?)
			_HighWICToTotalSalesRatioScore = value
		End Set
	End Property

	Private _HighWICToSNAPRatioScore As Decimal?
	<DataMember()> _
	Public Overridable Property HighWICToSNAPRatioScore As Decimal?
		Get
			Return _HighWICToSNAPRatioScore
		End Get
		Set(value As Decimal?)
			_HighWICToSNAPRatioScore = value
		End Set
	End Property

	Private _HighWICPlusSNAPToTotalSalesRatioScore As Decimal?
	<DataMember()> _
	Public Overridable Property HighWICPlusSNAPToTotalSalesRatioScore As Decimal?
		Get
			Return _HighWICPlusSNAPToTotalSalesRatioScore
		End Get
		Set(value As Decimal?)
			_HighWICPlusSNAPToTotalSalesRatioScore = value
		End Set
	End Property

	Private _MultipleParticipantComplaintsScore As Decimal?
	<DataMember()> _
	Public Overridable Property MultipleParticipantComplaintsScore As Decimal?
		Get
			Return _MultipleParticipantComplaintsScore
		End Get
		Set(value As Decimal?)
			_MultipleParticipantComplaintsScore = value
		End Set
	End Property

	Private _CountOfSalesOutsideServiceAreaScore As Decimal?
	<DataMember()> _
	Public Overridable Property CountOfSalesOutsideServiceAreaScore As Decimal?
		Get
			Return _CountOfSalesOutsideServiceAreaScore
		End Get
		Set(value As Decimal?)
			_CountOfSalesOutsideServiceAreaScore = value
		End Set
	End Property

	Private _TotalSalesOutsideServiceAreaScore As Decimal?
	<DataMember()> _
	Public Overridable Property TotalSalesOutsideServiceAreaScore As Decimal?
		Get
			Return _TotalSalesOutsideServiceAreaScore
		End Get
		Set(value As Decimal?)
			_TotalSalesOutsideServiceAreaScore = value
		End Set
	End Property

	Private _HighHealthRiskRedemptionScore As Decimal?
	<DataMember()> _
	Public Overridable Property HighHealthRiskRedemptionScore As Decimal?
		Get
			Return _HighHealthRiskRedemptionScore
		End Get
		Set(value As Decimal?)
			_HighHealthRiskRedemptionScore = value
		End Set
	End Property

	Private _ConsecutiveCheckNumbersScore As Decimal?
	<DataMember()> _
	Public Overridable Property ConsecutiveCheckNumbersScore As Decimal?
		Get
			Return _ConsecutiveCheckNumbersScore
		End Get
		Set(value As Decimal?)
			_ConsecutiveCheckNumbersScore = value
		End Set
	End Property

	Private _ExcessiveNumberOfCheckErrorsScore As Decimal?
	<DataMember()> _
	Public Overridable Property ExcessiveNumberOfCheckErrorsScore As Decimal?
		Get
			Return _ExcessiveNumberOfCheckErrorsScore
		End Get
		Set(value As Decimal?)
			_ExcessiveNumberOfCheckErrorsScore = value
		End Set
	End Property

	Private _RecordedInvestigationsScore As Decimal?
	<DataMember()> _
	Public Overridable Property RecordedInvestigationsScore As Decimal?
		Get
			Return _RecordedInvestigationsScore
		End Get
		Set(value As Decimal?)
			_RecordedInvestigationsScore = value
		End Set
	End Property

	Private _NewVendorScore As Decimal?
	<DataMember()> _
	Public Overridable Property NewVendorScore As Decimal?
		Get
			Return _NewVendorScore
		End Get
		Set(value As Decimal?)
			_NewVendorScore = value
		End Set
	End Property

	Private _MonitoringVisitIssuesScore As Decimal?
	<DataMember()> _
	Public Overridable Property MonitoringVisitIssuesScore As Decimal?
		Get
			Return _MonitoringVisitIssuesScore
		End Get
		Set(value As Decimal?)
			_MonitoringVisitIssuesScore = value
		End Set
	End Property

	Private _VendorWithSanctionsScore As Decimal?
	<DataMember()> _
	Public Overridable Property VendorWithSanctionsScore As Decimal?
		Get
			Return _VendorWithSanctionsScore
		End Get
		Set(value As Decimal?)
			_VendorWithSanctionsScore = value
		End Set
	End Property

	Private _HighShelfPricesInPeerGroupScore As Decimal?
	<DataMember()> _
	Public Overridable Property HighShelfPricesInPeerGroupScore As Decimal?
		Get
			Return _HighShelfPricesInPeerGroupScore
		End Get
		Set(value As Decimal?)
			_HighShelfPricesInPeerGroupScore = value
		End Set
	End Property

	Private _MissedTrainingScore As Decimal?
	<DataMember()> _
	Public Overridable Property MissedTrainingScore As Decimal?
		Get
			Return _MissedTrainingScore
		End Get
		Set(value As Decimal?)
			_MissedTrainingScore = value
		End Set
	End Property

	''' <summary>
	''' From here to the end of the region the score properties are not Overridable, so a derived
	''' class cannot override them as it can the ones above.
	''' </summary>
	Private _HighPercentOfManualFoodInstrumentsScore As Decimal?
	<DataMember()> _
	Public Property HighPercentOfManualFoodInstrumentsScore As Decimal?
		Get
			Return _HighPercentOfManualFoodInstrumentsScore
		End Get
		Set(value As Decimal?)
			_HighPercentOfManualFoodInstrumentsScore = value
		End Set
	End Property

	Private _AssociationsWithKnownViolatorsScore As Decimal?
	<DataMember()> _
	Public Property AssociationsWithKnownViolatorsScore As Decimal?
		Get
			Return _AssociationsWithKnownViolatorsScore
		End Get
		Set(value As Decimal?)
			_AssociationsWithKnownViolatorsScore = value
		End Set
	End Property

	Private _OwnershipsWithKnownViolatorsScore As Decimal?
	<DataMember()> _
	Public Property OwnershipsWithKnownViolatorsScore As Decimal?
		Get
			Return _OwnershipsWithKnownViolatorsScore
		End Get
		Set(value As Decimal?)
			_OwnershipsWithKnownViolatorsScore = value
		End Set
	End Property

	Private _OccurencesWithInsufficientInventoryScore As Decimal?
	<DataMember()> _
	Public Property OccurencesWithInsufficientInventoryScore As Decimal?
		Get
			Return _OccurencesWithInsufficientInventoryScore
		End Get
		Set(value As Decimal?)
			_OccurencesWithInsufficientInventoryScore = value
		End Set
	End Property

	Private _RandomlySelectedScore As Decimal?
	<DataMember()> _
	Public Property RandomlySelectedScore As Decimal?
		Get
			Return _RandomlySelectedScore
		End Get
		Set(value As Decimal?)
			_RandomlySelectedScore = value
		End Set
	End Property


#End Region

#Region "Custom Properites"

#End Region

#Region "Navigations"

	''' <summary>
	''' Each navigation setter below compares with Is, so reassigning the same instance is a no-op,
	''' while a different instance, even one with the same ID, runs the fixup.
	''' </summary>
	Private _Investigation As Investigation
	<DataMember()> _
	Public Overridable Property Investigation As Investigation
		Get
			Return _Investigation
		End Get
		Set(ByVal value As Investigation)

			If Not (_Investigation Is value) Then
				' The old value is captured before the field is overwritten so the fixup can
				' detach this row from that parent's collection.
				Dim previousValue As Investigation = Me._Investigation
				_Investigation = value
				FixupInvestigation(previousValue)
			End If

		End Set
	End Property

	Private _Vendor As Vendor
	<DataMember()> _
	Public Overridable Property Vendor As Vendor
		Get
			Return _Vendor
		End Get
		Set(ByVal value As Vendor)

			If Not (_Vendor Is value) Then
				Dim previousValue As Vendor = Me._Vendor
				_Vendor = value
				FixupVendor(previousValue)
			End If

		End Set
	End Property

	Private _VendorRiskAnalysis As VendorRiskAnalysis
	<DataMember()> _
	Public Overridable Property VendorRiskAnalysis As VendorRiskAnalysis
		Get
			Return _VendorRiskAnalysis
		End Get
		Set(ByVal value As VendorRiskAnalysis)

			If Not (_VendorRiskAnalysis Is value) Then
				Dim previousValue As VendorRiskAnalysis = Me._VendorRiskAnalysis
				_VendorRiskAnalysis = value
				FixupVendorRiskAnalysi(previousValue)
			End If

		End Set
	End Property

#End Region

#Region "Association Fixup"

	''' <summary>
	''' Moves this row from the old Investigation's VendorToVendorRiskAnalysis collection to the new
	''' one's, then aligns InvestigationID with the new object's ID.
	''' </summary>
	Private Sub FixupInvestigation(previousValue As Investigation)


		' Remove is attempted only when the old parent still lists this row; if the row is already
		' gone from that collection, this step is skipped.
		If Not previousValue Is Nothing AndAlso previousValue.VendorToVendorRiskAnalysis.Contains(Me) Then
			previousValue.VendorToVendorRiskAnalysis.Remove(Me)
		End If

		If Not Me.Investigation Is Nothing Then
			' The Contains guard keeps the collection free of a second entry for this row when the
			' fixup runs again for the same parent.
			If Not Me.Investigation.VendorToVendorRiskAnalysis.Contains(Me) Then
				Me.Investigation.VendorToVendorRiskAnalysis.Add(Me)
			End If

			' This nested InvestigationID set does not clear Investigation, since the loaded
			' object's ID now equals the value being stored.
			If Not Object.Equals(InvestigationID, Me.Investigation.ID) Then
				InvestigationID = Me.Investigation.ID
			End If

		ElseIf Not _settingFK Then
			' Reached when Investigation is now Nothing and no key setter is running, so a direct
			' Investigation = Nothing also clears the key, e.g. InvestigationID 7 becomes Nothing;
			' from inside a key setter the key is left for that setter to store.
			InvestigationID = Nothing
		End If

	End Sub

	''' <summary>
	''' Same moves as FixupInvestigation for the Vendor side, but with no branch for Nothing:
	''' VendorID is a plain Integer, so clearing Vendor leaves, e.g., VendorID 12 in place.
	''' </summary>
	Private Sub FixupVendor(previousValue As Vendor)


		If Not previousValue Is Nothing AndAlso previousValue.VendorToVendorRiskAnalysis.Contains(Me) Then
			previousValue.VendorToVendorRiskAnalysis.Remove(Me)
		End If

		If Not Me.Vendor Is Nothing Then
			If Not Me.Vendor.VendorToVendorRiskAnalysis.Contains(Me) Then
				Me.Vendor.VendorToVendorRiskAnalysis.Add(Me)
			End If

			If Not Object.Equals(VendorID, Me.Vendor.ID) Then
				' The VendorID setter here finds Vendor.ID equal to the new value, so it keeps
				' Vendor loaded.
				VendorID = Me.Vendor.ID
			End If

		End If

	End Sub

	''' <summary>
	''' Same pattern for VendorRiskAnalysis; clearing it likewise leaves VendorRiskAnalysisID
	''' unchanged.
	''' </summary>
	Private Sub FixupVendorRiskAnalysi(previousValue As VendorRiskAnalysis)


		If Not previousValue Is Nothing AndAlso previousValue.VendorToVendorRiskAnalysis.Contains(Me) Then
			previousValue.VendorToVendorRiskAnalysis.Remove(Me)
		End If

		If Not Me.VendorRiskAnalysis Is Nothing Then
			If Not Me.VendorRiskAnalysis.VendorToVendorRiskAnalysis.Contains(Me) Then
				Me.VendorRiskAnalysis.VendorToVendorRiskAnalysis.Add(Me)
			End If

			If Not Object.Equals(VendorRiskAnalysisID, Me.VendorRiskAnalysis.ID) Then
				VendorRiskAnalysisID = Me.VendorRiskAnalysis.ID
			End If

		End If

	End Sub

#End Region

#Region "Analysis Results"

	''' <summary>
	''' Results the individual analyses of VendorHighRiskAnalyzer set on the vendor: flags for a
	''' check whose value passed its threshold, the weighted scores, and the amounts and counts
	''' behind a finding.
	''' </summary>
	<DataMember()> Public Property Score As Decimal?
	''' <summary>
	''' HighRiskScore is nullable, so Nothing stays distinct from 0, whereas IsHighRisk and the
	''' flags below default to False on a new instance.
	''' </summary>
	<DataMember()> Public Property HighRiskScore As Decimal?
	<DataMember()> Public Property IsHighRisk As Boolean
	<DataMember()> Public Property WIC_Flag As Boolean
	<DataMember()> Public Property HighWICToTotalSalesRatioScoreFlag As Boolean
	<DataMember()> Public Property HighShelfPricesInPeerGroups As Boolean
	''' <summary>
	''' These are auto-implemented, so they have no custom setter logic or fixup; they are
	''' serialized because each carries DataMember.
	''' </summary>
	<DataMember()> Public Property ExceptionDetails As String
	<DataMember()> Public Property HealthAmount As Decimal?
	<DataMember()> Public Property ConsecutiveCheckNumbersAmount As Decimal?
	''' <summary>
	''' RedemptionCount is a non-nullable Integer, so an unset count reads 0 and cannot be told
	''' apart from a real count of zero.
	''' </summary>
	<DataMember()> Public Property RedemptionCount As Integer

#End Region

End Class
