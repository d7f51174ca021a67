Imports System.Runtime.Serialization
Imports Tormevo.Framework

Partial Public Class VendorRiskAnalysisSetting
    Inherits ModelBase

#Region "Vendor Observation Navigation"

    ''' <summary>
    ''' Like every field in this region, this is a String that starts as Nothing, so the getter
    ''' returns Nothing rather than an empty string until a setter has run.
    ''' </summary>
    Private _MultipleParticipantComplaintsCode As String
    ''' <summary>
    ''' These Code properties cover the observation indicators, from MultipleParticipantComplaints
    ''' through TotalHighRiskAssessment, eighteen in all. Each one has a Name and a ToolTip property
    ''' with the same prefix further down. The price and volume indicators, starting at
    ''' LowVarianceInPrice, have Name and ToolTip properties only, with no Code. Every getter
    ''' returns the stored value and every setter stores it as given. There is no validation,
    ''' trimming or change notification, so Nothing and empty strings are kept unchanged. None of
    ''' the properties in this region carries DataMember, so under the DataContract on this class
    ''' the properties themselves are not members of the contract.
    ''' </summary>
    Public Property MultipleParticipantComplaintsCode() As String
        Get
            ' Returns the field directly with no side effects, so repeated reads from binding or
            ' display code cannot change the object.
            Return _MultipleParticipantComplaintsCode
        End Get
        Set(Value As String)
            ' .NET strings are immutable, so storing the reference is enough: a later assignment
            ' to the caller's variable does not change what this property returns.
            _MultipleParticipantComplaintsCode = Value
        End Set
    End Property
    ''' <summary>
    ''' The Code properties run in the same order as catalogue IDs 18 to 35 in
    ''' PopulateDefaultValues, from MultipleParticipantComplaints at 18 to TotalHighRiskAssessment
    ''' at 35. This one lines up with ID 19 and CountOfSalesOutsideServiceAreaOrder. Keep that order
    ''' when inserting an indicator, because the Name and ToolTip groups follow it too.
    ''' </summary>
    Private _CountOfSalesOutsideServiceAreaCode As String
    Public Property CountOfSalesOutsideServiceAreaCode() As String
        Get
            Return _CountOfSalesOutsideServiceAreaCode
        End Get
        Set(Value As String)
            _CountOfSalesOutsideServiceAreaCode = Value
        End Set
    End Property
    Private _TotalSalesOutsideServiceAreaCode As String
    Public Property TotalSalesOutsideServiceAreaCode() As String
        Get
            Return _TotalSalesOutsideServiceAreaCode
        End Get
        Set(Value As String)
            _TotalSalesOutsideServiceAreaCode = Value
        End Set
    End Property
    Private _HighHealthRiskRedemptionCode As String
    Public Property HighHealthRiskRedemptionCode() As String
        Get
            Return _HighHealthRiskRedemptionCode
        End Get
        Set(Value As String)
            _HighHealthRiskRedemptionCode = Value
        End Set
    End Property
    Private _ConsecutiveCheckNumbersCode As String
    Public Property ConsecutiveCheckNumbersCode() As String
        Get
            Return _ConsecutiveCheckNumbersCode
        End Get
        Set(Value As String)
            _ConsecutiveCheckNumbersCode = Value
        End Set
    End Property
    Private _HighPercentOfManualFoodInstrumentsCode As String
    Public Property HighPercentOfManualFoodInstrumentsCode() As String
        Get
            Return _HighPercentOfManualFoodInstrumentsCode
        End Get
        Set(Value As String)
            _HighPercentOfManualFoodInstrumentsCode = Value
        End Set
    End Property
    ''' <summary>
    ''' The prefix here is ExcessiveNumberOfCheckErrors, but the order, threshold and weight
    ''' properties filled from catalogue ID 24 use ExcessiveNumberOfCheckErros. A text search on one
    ''' spelling does not find the other.
    ''' </summary>
    Private _ExcessiveNumberOfCheckErrorsCode As String
    Public Property ExcessiveNumberOfCheckErrorsCode() As String
        Get
            Return _ExcessiveNumberOfCheckErrorsCode
        End Get
        Set(Value As String)
            _ExcessiveNumberOfCheckErrorsCode = Value
        End Set
    End Property
    Private _VendorWithSanctionsCode As String
    Public Property VendorWithSanctionsCode() As String
        Get
            Return _VendorWithSanctionsCode
        End Get
        Set(Value As String)
            _VendorWithSanctionsCode = Value
        End Set
    End Property
    Private _RecordedInvestigationsCode As String
    Public Property RecordedInvestigationsCode() As String
        Get
            Return _RecordedInvestigationsCode
        End Get
        Set(Value As String)
            _RecordedInvestigationsCode = Value
        End Set
    End Property
    Private _AssociationsWithKnownViolatorsCode As String
    Public Property AssociationsWithKnownViolatorsCode() As String
        Get
            Return _AssociationsWithKnownViolatorsCode
        End Get
        Set(Value As String)
            _AssociationsWithKnownViolatorsCode = Value
        End Set
    End Property
    Private _OwnershipsWithKnownViolatorsCode As String
    Public Property OwnershipsWithKnownViolatorsCode() As String
        Get
            Return _OwnershipsWithKnownViolatorsCode
        End Get
        Set(Value As String)
            _OwnershipsWithKnownViolatorsCode = Value
        End Set
    End Property
    ''' <summary>
    ''' Occurences is spelled the same way here and in the properties filled from catalogue ID 29.
    ''' One search finds the Code, Name, ToolTip, Order, Threshold and Weight members together.
    ''' </summary>
    Private _OccurencesWithInsufficientInventoryCode As String
    Public Property OccurencesWithInsufficientInventoryCode() As String
        Get
            Return _OccurencesWithInsufficientInventoryCode
        End Get
        Set(Value As String)
            _OccurencesWithInsufficientInventoryCode = Value
        End Set
    End Property
    Private _NewVendorCode As String
    Public Property NewVendorCode() As String
        Get
            Return _NewVendorCode
        End Get
        Set(Value As String)
            _NewVendorCode = Value
        End Set
    End Property
    Private _RandomlySelectedCode As String
    Public Property RandomlySelectedCode() As String
        Get
            Return _RandomlySelectedCode
        End Get
        Set(Value As String)
            _RandomlySelectedCode = Value
        End Set
    End Property
    ''' <summary>
    ''' The prefix here is MonitoringVisitIssues. The properties filled from catalogue ID 32 are
    ''' named MonitorVisitIssuesOrder, MonitorVisitIssuesThreshold and MonitorVisitIssuesWeight, so
    ''' a search on this prefix does not reach them.
    ''' </summary>
    Private _MonitoringVisitIssuesCode As String
    Public Property MonitoringVisitIssuesCode() As String
        Get
            Return _MonitoringVisitIssuesCode
        End Get
        Set(Value As String)
            _MonitoringVisitIssuesCode = Value
        End Set
    End Property
    Private _HighShelfPricesInPeerGroupCode As String
    Public Property HighShelfPricesInPeerGroupCode() As String
        Get
            Return _HighShelfPricesInPeerGroupCode
        End Get
        Set(Value As String)
            _HighShelfPricesInPeerGroupCode = Value
        End Set
    End Property
    Private _MissedTrainingCode As String
    Public Property MissedTrainingCode() As String
        Get
            Return _MissedTrainingCode
        End Get
        Set(Value As String)
            _MissedTrainingCode = Value
        End Set
    End Property
    ''' <summary>
    ''' Lines up with catalogue ID 35, whose block fills TotalRiskOrder and TotalRiskScoreThreshold.
    ''' No settings property shares the TotalHighRiskAssessment prefix used by the Code, Name and
    ''' ToolTip members.
    ''' </summary>
    Private _TotalHighRiskAssessmentCode As String
    Public Property TotalHighRiskAssessmentCode() As String
        Get
            Return _TotalHighRiskAssessmentCode
        End Get
        Set(Value As String)
            _TotalHighRiskAssessmentCode = Value
        End Set
    End Property

    ''' <summary>
    ''' The price and volume names run in the same order as catalogue IDs 1 to 17 in
    ''' PopulateDefaultValues, so this property lines up with ID 1 and LowVarianceInPriceOrder.
    ''' </summary>
    Private _LowVarianceInPriceName As String
    ''' <summary>
    ''' Display names for the seventeen price and volume indicators. Each has a ToolTip counterpart
    ''' with the same prefix, in the same order, in the group that starts at
    ''' LowVarianceInPriceToolTip. None has a Code property.
    ''' </summary>
    Public Property LowVarianceInPriceName() As String
        Get
            Return _LowVarianceInPriceName
        End Get
        Set(value As String)
            _LowVarianceInPriceName = value
        End Set
    End Property
    ''' <summary>
    ''' The prefix here is LowVarianceComparedToMaximum, and the properties filled from catalogue ID
    ''' 2 use LowVarianceComparedToMaxPrice. VendorRiskAnalysisFindings names it
    ''' LowVarianceComparedToMaximumScore with value 2, which matches its second place here.
    ''' </summary>
    Private _LowVarianceComparedToMaximumName As String
    Public Property LowVarianceComparedToMaximumName() As String
        Get
            Return _LowVarianceComparedToMaximumName
        End Get
        Set(value As String)
            _LowVarianceComparedToMaximumName = value
        End Set
    End Property
    ''' <summary>
    ''' VendorRiskAnalysisFindings gives HighPercentAtSamePriceScore the value 3, which agrees with
    ''' this property's place as the third name in the group.
    ''' </summary>
    Private _HighPercentAtSamePriceName As String
    Public Property HighPercentAtSamePriceName() As String
        Get
            Return _HighPercentAtSamePriceName
        End Get
        Set(value As String)
            _HighPercentAtSamePriceName = value
        End Set
    End Property
    ''' <summary>
    ''' VendorRiskAnalysisFindings gives this indicator value 1, yet it is the fourth name here,
    ''' after LowVarianceInPrice, so enum values cannot be taken from the position in this list. For
    ''' catalogue ID 4, the order property is HighVarianceInOrderPriceOrder, while the threshold and
    ''' weight keep the HighVarianceInFormulaPrice prefix.
    ''' </summary>
    Private _HighVarianceInFormulaPriceName As String
    Public Property HighVarianceInFormulaPriceName() As String
        Get
            Return _HighVarianceInFormulaPriceName
        End Get
        Set(value As String)
            _HighVarianceInFormulaPriceName = value
        End Set
    End Property
    ''' <summary>
    ''' The prefix here is HighAveragePriceInPeerGroup. Catalogue ID 5 fills
    ''' HighAverageinPeerGroupOrder, Threshold and Weight, which lack the word Price.
    ''' </summary>
    Private _HighAveragePriceInPeerGroupName As String
    Public Property HighAveragePriceInPeerGroupName() As String
        Get
            Return _HighAveragePriceInPeerGroupName
        End Get
        Set(value As String)
            _HighAveragePriceInPeerGroupName = value
        End Set
    End Property
    ''' <summary>
    ''' The prefix here is HighAveragePriceComparedToMAR. Catalogue ID 6 fills
    ''' HighAverageComparedToMAROrder, Threshold and Weight.
    ''' </summary>
    Private _HighAveragePriceComparedToMARName As String
    Public Property HighAveragePriceComparedToMARName() As String
        Get
            Return _HighAveragePriceComparedToMARName
        End Get
        Set(value As String)
            _HighAveragePriceComparedToMARName = value
        End Set
    End Property
    Private _RedeemedPriceHigherThanListPriceName As String
    Public Property RedeemedPriceHigherThanListPriceName() As String
        Get
            Return _RedeemedPriceHigherThanListPriceName
        End Get
        Set(value As String)
            _RedeemedPriceHigherThanListPriceName = value
        End Set
    End Property
    ''' <summary>
    ''' Visual Basic identifiers ignore case, so the lowercase c in checks makes no difference to
    ''' compiled code and still sits beside HighPercentOfHighPricedChecksOrder from catalogue ID 8.
    ''' Reflection differs: Type.GetProperty with a name string, as FixColumnOrder uses, matches
    ''' case exactly.
    ''' </summary>
    Private _HighPercentOfHighPricedchecksName As String
    Public Property HighPercentOfHighPricedchecksName() As String
        Get
            Return _HighPercentOfHighPricedchecksName
        End Get
        Set(value As String)
            _HighPercentOfHighPricedchecksName = value
        End Set
    End Property
    Private _HighVolumeOfWICBusinessName As String
    Public Property HighVolumeOfWICBusinessName() As String
        Get
            Return _HighVolumeOfWICBusinessName
        End Get
        Set(value As String)
            _HighVolumeOfWICBusinessName = value
        End Set
    End Property
    ''' <summary>
    ''' HighVolumeOfWICBusiness, LowVolumeOfWICBusiness and VolumeOfWICBusiness keep the same
    ''' prefixes here as in the properties filled from catalogue IDs 9, 10 and 11.
    ''' </summary>
    Private _LowVolumeOfWICBusinessName As String
    Public Property LowVolumeOfWICBusinessName() As String
        Get
            Return _LowVolumeOfWICBusinessName
        End Get
        Set(value As String)
            _LowVolumeOfWICBusinessName = value
        End Set
    End Property
    Private _VolumeOfWICBusinessName As String
    Public Property VolumeOfWICBusinessName() As String
        Get
            Return _VolumeOfWICBusinessName
        End Get
        Set(value As String)
            _VolumeOfWICBusinessName = value
        End Set
    End Property
    ''' <summary>
    ''' InappropiateVolumeChange is the prefix here and on
    ''' VendorToVendorRiskAnalysis.InappropiateVolumeChangeScore, which
    ''' CalculateInappropriateVolumeChangeScore fills. Catalogue ID 12 fills
    ''' InappropriateVolumeChangeOrder, Threshold and Weight with the other spelling.
    ''' </summary>
    Private _InappropiateVolumeChangeName As String
    Public Property InappropiateVolumeChangeName() As String
        Get
            Return _InappropiateVolumeChangeName
        End Get
        Set(value As String)
            _InappropiateVolumeChangeName = value
        End Set
    End Property
    Private _HighIncreaseInVolumeOverTimeName As String
    Public Property HighIncreaseInVolumeOverTimeName() As String
        Get
            Return _HighIncreaseInVolumeOverTimeName
        End Get
        Set(value As String)
            _HighIncreaseInVolumeOverTimeName = value
        End Set
    End Property
    ''' <summary>
    ''' The prefix here uses the singular Area. Catalogue ID 14 fills
    ''' HighPercentOfGeographicAreasWICBusinessOrder, Threshold and Weight with Areas.
    ''' </summary>
    Private _HighPercentOfGeographicAreaWICBusinessName As String
    Public Property HighPercentOfGeographicAreaWICBusinessName() As String
        Get
            Return _HighPercentOfGeographicAreaWICBusinessName
        End Get
        Set(value As String)
            _HighPercentOfGeographicAreaWICBusinessName = value
        End Set
    End Property
    Private _HighWICToTotalSalesRatioName As String
    Public Property HighWICToTotalSalesRatioName() As String
        Get
            Return _HighWICToTotalSalesRatioName
        End Get
        Set(value As String)
            _HighWICToTotalSalesRatioName = value
        End Set
    End Property
    ''' <summary>
    ''' HighWICToSNAPRatio has the same prefix as the properties filled from catalogue ID 16. The
    ''' other two ratio names, HighWICToTotalSalesRatio and HighWICPlusSNAPToTotalSalesRatio, line
    ''' up with IDs 15 and 17 in the same way.
    ''' </summary>
    Private _HighWICToSNAPRatioName As String
    Public Property HighWICToSNAPRatioName() As String
        Get
            Return _HighWICToSNAPRatioName
        End Get
        Set(value As String)
            _HighWICToSNAPRatioName = value
        End Set
    End Property
    ''' <summary>
    ''' Last of the seventeen price and volume names, lined up with catalogue ID 17. The observation
    ''' names start at the next field.
    ''' </summary>
    Private _HighWICPlusSNAPToTotalSalesRatioName As String
    Public Property HighWICPlusSNAPToTotalSalesRatioName() As String
        Get
            Return _HighWICPlusSNAPToTotalSalesRatioName
        End Get
        Set(value As String)
            _HighWICPlusSNAPToTotalSalesRatioName = value
        End Set
    End Property

    Private _MultipleParticipantComplaintsName As String
    ''' <summary>
    ''' Display names for the eighteen observation indicators. They are in the same order as the
    ''' Code group above and the ToolTip group that starts at MultipleParticipantComplaintsToolTip.
    ''' An indicator added here needs its Code and ToolTip counterparts as well to keep the three
    ''' groups aligned.
    ''' </summary>
    Public Property MultipleParticipantComplaintsName() As String
        Get
            Return _MultipleParticipantComplaintsName
        End Get
        Set(Value As String)
            _MultipleParticipantComplaintsName = Value
        End Set
    End Property
    Private _CountOfSalesOutsideServiceAreaName As String
    Public Property CountOfSalesOutsideServiceAreaName() As String
        Get
            Return _CountOfSalesOutsideServiceAreaName
        End Get
        Set(Value As String)
            _CountOfSalesOutsideServiceAreaName = Value
        End Set
    End Property
    Private _TotalSalesOutsideServiceAreaName As String
    Public Property TotalSalesOutsideServiceAreaName() As String
        Get
            Return _TotalSalesOutsideServiceAreaName
        End Get
        Set(Value As String)
            _TotalSalesOutsideServiceAreaName = Value
        End Set
    End Property
    Private _HighHealthRiskRedemptionName As String
    Public Property HighHealthRiskRedemptionName() As String
        Get
            Return _HighHealthRiskRedemptionName
        End Get
        Set(Value As String)
            _HighHealthRiskRedemptionName = Value
        End Set
    End Property
    Private _ConsecutiveCheckNumbersName As String
    Public Property ConsecutiveCheckNumbersName() As String
        Get
            Return _ConsecutiveCheckNumbersName
        End Get
        Set(Value As String)
            _ConsecutiveCheckNumbersName = Value
        End Set
    End Property
    Private _HighPercentOfManualFoodInstrumentsName As String
    Public Property HighPercentOfManualFoodInstrumentsName() As String
        Get
            Return _HighPercentOfManualFoodInstrumentsName
        End Get
        Set(Value As String)
            _HighPercentOfManualFoodInstrumentsName = Value
        End Set
    End Property
    Private _ExcessiveNumberOfCheckErrorsName As String
    Public Property ExcessiveNumberOfCheckErrorsName() As String
        Get
            Return _ExcessiveNumberOfCheckErrorsName
        End Get
        Set(Value As String)
            _ExcessiveNumberOfCheckErrorsName = Value
        End Set
    End Property
    Private _VendorWithSanctionsName As String
    Public Property VendorWithSanctionsName() As String
        Get
            Return _VendorWithSanctionsName
        End Get
        Set(Value As String)
            _VendorWithSanctionsName = Value
        End Set
    End Property
    Private _RecordedInvestigationsName As String
    Public Property RecordedInvestigationsName() As String
        Get
            Return _RecordedInvestigationsName
        End Get
        Set(Value As String)
            _RecordedInvestigationsName = Value
        End Set
    End Property
    Private _AssociationsWithKnownViolatorsName As String
    Public Property AssociationsWithKnownViolatorsName() As String
        Get
            Return _AssociationsWithKnownViolatorsName
        End Get
        Set(Value As String)
            _AssociationsWithKnownViolatorsName = Value
        End Set
    End Property
    Private _OwnershipsWithKnownViolatorsName As String
    Public Property OwnershipsWithKnownViolatorsName() As String
        Get
            Return _OwnershipsWithKnownViolatorsName
        End Get
        Set(Value As String)
            _OwnershipsWithKnownViolatorsName = Value
        End Set
    End Property
    Private _OccurencesWithInsufficientInventoryName As String
    Public Property OccurencesWithInsufficientInventoryName() As String
        Get
            Return _OccurencesWithInsufficientInventoryName
        End Get
        Set(Value As String)
            _OccurencesWithInsufficientInventoryName = Value
        End Set
    End Property
    ''' <summary>
    ''' NewVendor matches NewVendorOrder, NewVendorThreshold and NewVendorWeight from catalogue ID
    ''' 30. PopulateDefaultValues never writes this Name string, so it keeps whatever was last
    ''' assigned.
    ''' </summary>
    Private _NewVendorName As String
    Public Property NewVendorName() As String
        Get
            Return _NewVendorName
        End Get
        Set(Value As String)
            _NewVendorName = Value
        End Set
    End Property
    Private _RandomlySelectedName As String
    Public Property RandomlySelectedName() As String
        Get
            Return _RandomlySelectedName
        End Get
        Set(Value As String)
            _RandomlySelectedName = Value
        End Set
    End Property
    Private _MonitoringVisitIssuesName As String
    Public Property MonitoringVisitIssuesName() As String
        Get
            Return _MonitoringVisitIssuesName
        End Get
        Set(Value As String)
            _MonitoringVisitIssuesName = Value
        End Set
    End Property
    ''' <summary>
    ''' HighShelfPricesInPeerGroup is an observation indicator lined up with catalogue ID 33. It is
    ''' separate from HighAveragePriceInPeerGroupName in the price group at ID 5, though both names
    ''' mention the peer group.
    ''' </summary>
    Private _HighShelfPricesInPeerGroupName As String
    Public Property HighShelfPricesInPeerGroupName() As String
        Get
            Return _HighShelfPricesInPeerGroupName
        End Get
        Set(Value As String)
            _HighShelfPricesInPeerGroupName = Value
        End Set
    End Property
    Private _MissedTrainingName As String
    Public Property MissedTrainingName() As String
        Get
            Return _MissedTrainingName
        End Get
        Set(Value As String)
            _MissedTrainingName = Value
        End Set
    End Property
    Private _TotalHighRiskAssessmentName As String
    Public Property TotalHighRiskAssessmentName() As String
        Get
            Return _TotalHighRiskAssessmentName
        End Get
        Set(Value As String)
            ' Like every setter in the region, this one only stores the value. Nothing here
            ' updates the matching Code or ToolTip property, so callers set the three separately.
            _TotalHighRiskAssessmentName = Value
        End Set
    End Property

    ''' <summary>
    ''' The price and volume ToolTips keep the Name group's order. The ToolTip and the Name at the
    ''' same position line up with the same catalogue ID, which here is ID 1.
    ''' </summary>
    Private _LowVarianceInPriceToolTip As String
    ''' <summary>
    ''' Tooltip text for the price and volume indicators, paired by prefix with the Name group that
    ''' starts at LowVarianceInPriceName. For example, HighWICToSNAPRatioToolTip goes with
    ''' HighWICToSNAPRatioName.
    ''' </summary>
    Public Property LowVarianceInPriceToolTip() As String
        Get
            Return _LowVarianceInPriceToolTip
        End Get
        Set(value As String)
            _LowVarianceInPriceToolTip = value
        End Set
    End Property
    Private _LowVarianceComparedToMaximumToolTip As String
    Public Property LowVarianceComparedToMaximumToolTip() As String
        Get
            Return _LowVarianceComparedToMaximumToolTip
        End Get
        Set(value As String)
            _LowVarianceComparedToMaximumToolTip = value
        End Set
    End Property
    Private _HighPercentAtSamePriceToolTip As String
    Public Property HighPercentAtSamePriceToolTip() As String
        Get
            Return _HighPercentAtSamePriceToolTip
        End Get
        Set(value As String)
            _HighPercentAtSamePriceToolTip = value
        End Set
    End Property
    Private _HighVarianceInFormulaPriceToolTip As String
    Public Property HighVarianceInFormulaPriceToolTip() As String
        Get
            Return _HighVarianceInFormulaPriceToolTip
        End Get
        Set(value As String)
            _HighVarianceInFormulaPriceToolTip = value
        End Set
    End Property
    ''' <summary>
    ''' Paired with HighAveragePriceInPeerGroupName. Both use the word Price, which the ID 5
    ''' settings properties leave out.
    ''' </summary>
    Private _HighAveragePriceInPeerGroupToolTip As String
    Public Property HighAveragePriceInPeerGroupToolTip() As String
        Get
            Return _HighAveragePriceInPeerGroupToolTip
        End Get
        Set(value As String)
            _HighAveragePriceInPeerGroupToolTip = value
        End Set
    End Property
    Private _HighAveragePriceComparedToMARToolTip As String
    Public Property HighAveragePriceComparedToMARToolTip() As String
        Get
            Return _HighAveragePriceComparedToMARToolTip
        End Get
        Set(value As String)
            _HighAveragePriceComparedToMARToolTip = value
        End Set
    End Property
    Private _RedeemedPriceHigherThanListPriceToolTip As String
    Public Property RedeemedPriceHigherThanListPriceToolTip() As String
        Get
            Return _RedeemedPriceHigherThanListPriceToolTip
        End Get
        Set(value As String)
            _RedeemedPriceHigherThanListPriceToolTip = value
        End Set
    End Property
    ''' <summary>
    ''' Keeps the same lowercase c as the matching Name property, so the pair differ only in suffix.
    ''' </summary>
    Private _HighPercentOfHighPricedchecksToolTip As String
    Public Property HighPercentOfHighPricedchecksToolTip() As String
        Get
            Return _HighPercentOfHighPricedchecksToolTip
        End Get
        Set(value As String)
            _HighPercentOfHighPricedchecksToolTip = value
        End Set
    End Property
    Private _HighVolumeOfWICBusinessToolTip As String
    Public Property HighVolumeOfWICBusinessToolTip() As String
        Get
            Return _HighVolumeOfWICBusinessToolTip
        End Get
        Set(value As String)
            _HighVolumeOfWICBusinessToolTip = value
        End Set
    End Property
    Private _LowVolumeOfWICBusinessToolTip As String
    Public Property LowVolumeOfWICBusinessToolTip() As String
        Get
            Return _LowVolumeOfWICBusinessToolTip
        End Get
        Set(value As String)
            _LowVolumeOfWICBusinessToolTip = value
        End Set
    End Property
    Private _VolumeOfWICBusinessToolTip As String
    Public Property VolumeOfWICBusinessToolTip() As String
        Get
            Return _VolumeOfWICBusinessToolTip
        End Get
        Set(value As String)
            _VolumeOfWICBusinessToolTip = value
        End Set
    End Property
    ''' <summary>
    ''' Same InappropiateVolumeChange spelling as the matching Name property. Renaming one without
    ''' the other breaks the shared prefix the pairing relies on.
    ''' </summary>
    Private _InappropiateVolumeChangeToolTip As String
    Public Property InappropiateVolumeChangeToolTip() As String
        Get
            Return _InappropiateVolumeChangeToolTip
        End Get
        Set(value As String)
            _InappropiateVolumeChangeToolTip = value
        End Set
    End Property
    Private _HighIncreaseInVolumeOverTimeToolTip As String
    Public Property HighIncreaseInVolumeOverTimeToolTip() As String
        Get
            Return _HighIncreaseInVolumeOverTimeToolTip
        End Get
        Set(value As String)
            _HighIncreaseInVolumeOverTimeToolTip = value
        End Set
    End Property
    ''' <summary>
    ''' Uses the singular Area, as the matching Name property does.
    ''' </summary>
    Private _HighPercentOfGeographicAreaWICBusinessToolTip As String
    Public Property HighPercentOfGeographicAreaWICBusinessToolTip() As String
        Get
            Return _HighPercentOfGeographicAreaWICBusinessToolTip
        End Get
        Set(value As String)
            _HighPercentOfGeographicAreaWICBusinessToolTip = value
        End Set
    End Property
    Private _HighWICToTotalSalesRatioToolTip As String
    Public Property HighWICToTotalSalesRatioToolTip() As String
        Get
            Return _HighWICToTotalSalesRatioToolTip
        End Get
        Set(value As String)
            _HighWICToTotalSalesRatioToolTip = value
        End Set
    End Property
    Private _HighWICToSNAPRatioToolTip As String
    Public Property HighWICToSNAPRatioToolTip() As String
        Get
            Return _HighWICToSNAPRatioToolTip
        End Get
        Set(value As String)
            _HighWICToSNAPRatioToolTip = value
        End Set
    End Property
    Private _HighWICPlusSNAPToTotalSalesRatioToolTip As String
    Public Property HighWICPlusSNAPToTotalSalesRatioToolTip() As String
        Get
            Return _HighWICPlusSNAPToTotalSalesRatioToolTip
        End Get
        Set(value As String)
            _HighWICPlusSNAPToTotalSalesRatioToolTip = value
        End Set
    End Property

    ''' <summary>
    ''' The observation ToolTips start here, in the Code group's order, lined up with catalogue ID
    ''' 18.
    ''' </summary>
    Private _MultipleParticipantComplaintsToolTip As String
    ''' <summary>
    ''' Tooltip text for the observation indicators. Together with the Code and Name groups, each
    ''' indicator is one prefix shared by three properties. For example, MissedTraining has
    ''' MissedTrainingCode, MissedTrainingName and MissedTrainingToolTip.
    ''' </summary>
    Public Property MultipleParticipantComplaintsToolTip() As String
        Get
            Return _MultipleParticipantComplaintsToolTip
        End Get
        Set(Value As String)
            ' The setter parameter is Value here and value in the price and volume groups. Visual
            ' Basic identifiers ignore case, so the two spellings behave the same.
            _MultipleParticipantComplaintsToolTip = Value
        End Set
    End Property
    Private _CountOfSalesOutsideServiceAreaToolTip As String
    Public Property CountOfSalesOutsideServiceAreaToolTip() As String
        Get
            Return _CountOfSalesOutsideServiceAreaToolTip
        End Get
        Set(Value As String)
            _CountOfSalesOutsideServiceAreaToolTip = Value
        End Set
    End Property
    Private _TotalSalesOutsideServiceAreaToolTip As String
    Public Property TotalSalesOutsideServiceAreaToolTip() As String
        Get
            Return _TotalSalesOutsideServiceAreaToolTip
        End Get
        Set(Value As String)
            _TotalSalesOutsideServiceAreaToolTip = Value
        End Set
    End Property
    Private _HighHealthRiskRedemptionToolTip As String
    Public Property HighHealthRiskRedemptionToolTip() As String
        Get
            Return _HighHealthRiskRedemptionToolTip
        End Get
        Set(Value As String)
            _HighHealthRiskRedemptionToolTip = Value
        End Set
    End Property
    Private _ConsecutiveCheckNumbersToolTip As String
    Public Property ConsecutiveCheckNumbersToolTip() As String
        Get
            Return _ConsecutiveCheckNumbersToolTip
        End Get
        Set(Value As String)
            _ConsecutiveCheckNumbersToolTip = Value
        End Set
    End Property
    Private _HighPercentOfManualFoodInstrumentsToolTip As String
    ''' <summary>
    ''' HighPercentOfManualFoodInstruments has the same prefix as the ID 23 settings properties, so
    ''' one search finds all six members.
    ''' </summary>
    Public Property HighPercentOfManualFoodInstrumentsToolTip() As String
        Get
            Return _HighPercentOfManualFoodInstrumentsToolTip
        End Get
        Set(Value As String)
            _HighPercentOfManualFoodInstrumentsToolTip = Value
        End Set
    End Property
    Private _ExcessiveNumberOfCheckErrorsToolTip As String
    Public Property ExcessiveNumberOfCheckErrorsToolTip() As String
        Get
            Return _ExcessiveNumberOfCheckErrorsToolTip
        End Get
        Set(Value As String)
            _ExcessiveNumberOfCheckErrorsToolTip = Value
        End Set
    End Property
    ''' <summary>
    ''' VendorWithSanctions uses one prefix across Code, Name, ToolTip and the ID 25 settings
    ''' properties.
    ''' </summary>
    Private _VendorWithSanctionsToolTip As String
    Public Property VendorWithSanctionsToolTip() As String
        Get
            Return _VendorWithSanctionsToolTip
        End Get
        Set(Value As String)
            _VendorWithSanctionsToolTip = Value
        End Set
    End Property
    Private _RecordedInvestigationsToolTip As String
    Public Property RecordedInvestigationsToolTip() As String
        Get
            Return _RecordedInvestigationsToolTip
        End Get
        Set(Value As String)
            _RecordedInvestigationsToolTip = Value
        End Set
    End Property
    Private _AssociationsWithKnownViolatorsToolTip As String
    Public Property AssociationsWithKnownViolatorsToolTip() As String
        Get
            Return _AssociationsWithKnownViolatorsToolTip
        End Get
        Set(Value As String)
            _AssociationsWithKnownViolatorsToolTip = Value
        End Set
    End Property
    Private _OwnershipsWithKnownViolatorsToolTip As String
    Public Property OwnershipsWithKnownViolatorsToolTip() As String
        Get
            Return _OwnershipsWithKnownViolatorsToolTip
        End Get
        Set(Value As String)
            _OwnershipsWithKnownViolatorsToolTip = Value
        End Set
    End Property
    Private _OccurencesWithInsufficientInventoryToolTip As String
    Public Property OccurencesWithInsufficientInventoryToolTip() As String
        Get
            Return _OccurencesWithInsufficientInventoryToolTip
        End Get
        Set(Value As String)
            _OccurencesWithInsufficientInventoryToolTip = Value
        End Set
    End Property
    Private _NewVendorToolTip As String
    Public Property NewVendorToolTip() As String
        Get
            Return _NewVendorToolTip
        End Get
        Set(Value As String)
            _NewVendorToolTip = Value
        End Set
    End Property
    Private _RandomlySelectedToolTip As String
    Public Property RandomlySelectedToolTip() As String
        Get
            Return _RandomlySelectedToolTip
        End Get
        Set(Value As String)
            _RandomlySelectedToolTip = Value
        End Set
    End Property
    ''' <summary>
    ''' MonitoringVisitIssues, as on the Code and Name properties. All three observation strings
    ''' share that prefix, even though the ID 32 settings do not.
    ''' </summary>
    Private _MonitoringVisitIssuesToolTip As String
    Public Property MonitoringVisitIssuesToolTip() As String
        Get
            Return _MonitoringVisitIssuesToolTip
        End Get
        Set(Value As String)
            _MonitoringVisitIssuesToolTip = Value
        End Set
    End Property
    Private _HighShelfPricesInPeerGroupToolTip As String
    Public Property HighShelfPricesInPeerGroupToolTip() As String
        Get
            Return _HighShelfPricesInPeerGroupToolTip
        End Get
        Set(Value As String)
            _HighShelfPricesInPeerGroupToolTip = Value
        End Set
    End Property
    Private _MissedTrainingToolTip As String
    Public Property MissedTrainingToolTip() As String
        Get
            Return _MissedTrainingToolTip
        End Get
        Set(Value As String)
            _MissedTrainingToolTip = Value
        End Set
    End Property
    ''' <summary>
    ''' Closes the region. ToolTip, Name and Code are separate fields, so a blank ToolTip does not
    ''' imply a blank Name or Code; each is Nothing or set on its own.
    ''' </summary>
    Private _TotalHighRiskAssessmentToolTip As String
    Public Property TotalHighRiskAssessmentToolTip() As String
        Get
            Return _TotalHighRiskAssessmentToolTip
        End Get
        Set(Value As String)
            _TotalHighRiskAssessmentToolTip = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Keeps each VendorRiskAnalysis's back-reference to its setting in step with a collection of
    ''' analyses on this setting. The signature matches NotifyCollectionChangedEventHandler, and
    ''' sender is not read. Every entry in NewItems and OldItems must be a VendorRiskAnalysis, or
    ''' the conversion to the loop variable throws InvalidCastException.
    ''' </summary>
    Private Sub FixupVendorRiskAnalysis(sender As Object, e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
        ' Declared once, with its type, for both loops. For Each converts each Object read from
        ' the non-generic NewItems and OldItems lists to VendorRiskAnalysis.
        Dim item As VendorRiskAnalysis

        ' NewItems is Nothing for Remove and Reset actions, so this block does nothing for those.
        If Not e.NewItems Is Nothing Then
            ' An analysis that already points at another setting is moved to this one. An analysis
            ' that already points here is given the same reference again, so a repeated Add
            ' notification leaves it unchanged.
            For Each item In e.NewItems
                ' Assigning the reference here means an analysis added to the collection points at
                ' this setting without the caller setting it separately.
                item.VendorRiskAnalysisSetting = Me
            Next
        End If

        ' OldItems is Nothing for Add and Reset actions. A Reset, such as the one an
        ' ObservableCollection raises on Clear, carries no items, so nothing is detached for it
        ' here.
        If Not e.OldItems Is Nothing Then
            ' A Replace notification fills both NewItems and OldItems. The replacement is attached
            ' by the block above, and the replaced analysis is detached here if it still points at
            ' this setting.
            For Each item In e.OldItems

                ' The identity check skips an analysis that already points at a different setting,
                ' so removing it from this collection does not undo that newer link. Only an
                ' analysis still pointing at this instance is cleared to Nothing.
                If item.VendorRiskAnalysisSetting Is Me Then
                    ' This method removes nothing from any collection; it only clears the
                    ' analysis's reference back to the setting.
                    item.VendorRiskAnalysisSetting = Nothing
                End If
            Next
        End If

    End Sub

#Region "Saving"
    ''' <summary>
    ''' Every call sends this record to the data service as an insert. Save does not look at the
    ''' current ID first. Only the ID of the returned record is copied onto this instance, and any
    ''' other value on the returned object is not applied here. If the service returns Nothing,
    ''' reading its ID throws NullReferenceException.
    ''' </summary>
    Public Sub Save()
        ' The vendor data service is obtained through DataServicesFactory on each call instead of
        ' being held on the instance. The whole object, Me, is passed to the insert.
        Dim riskAnalysisSetting As VendorRiskAnalysisSetting = DataServicesFactory.GetVendorDataservice.InsertRiskAnalysisSetting(Me)
        ' Overwrites any ID already set. For example, if this instance holds ID 7 and the service
        ' returns a record with ID 12, Me.ID becomes 12.
        Me.ID = riskAnalysisSetting.ID
    End Sub
#End Region

#Region "Get Data"

    ''' <summary>
    ''' Reads no state from this instance and does not change it. The caller gets whatever object
    ''' the data service returns, and nothing from it is copied into Me.
    ''' </summary>
    Public Function GetCurrentRiskAnalysisSetting() As VendorRiskAnalysisSetting
        ' An instance method that uses nothing from Me, so the caller needs some
        ' VendorRiskAnalysisSetting, even a blank one, to call it. Calling it through a variable
        ' that is Nothing throws NullReferenceException.
        Return DataServicesFactory.GetVendorDataservice.GetCurrentRiskAnalysisSetting()
    End Function

    ''' <summary>
    ''' _ID is passed through as given and is separate from Me.ID. Looking up another setting by
    ''' number leaves this instance's ID and values unchanged.
    ''' </summary>
    Public Function GetRiskAnalysisSettingByID(ByVal _ID As Integer) As VendorRiskAnalysisSetting
        ' _ID is a plain Integer, so 0 or a negative number reaches the service unchanged. Nothing
        ' here checks the range or handles a Nothing result; either goes straight back to the
        ' caller.
        Return DataServicesFactory.GetVendorDataservice.GetRiskAnalysisSettingByID(_ID)
    End Function

#End Region

End Class
