' Holds one configuration record for vendor risk analysis. The record has an optional
' EffectiveDate/EndDate window. For each named risk indicator it also has a Boolean Active switch,
' a nullable Threshold and a nullable Decimal Weight. The class only carries data and computes
' nothing, so whatever reads these settings decides how a threshold is compared and how weights
' combine. It derives from ModelBase and is marked as a data contract with every property a data
' member, so the whole record is serialized. All properties are Overridable, which lets a runtime
' subclass, such as an Entity Framework proxy, intercept reads and writes.
Imports System.Data.Entity
Imports System.Data.Entity.Infrastructure
Imports System.Data.SqlClient
Imports System.Runtime.Serialization

#Region "Generated Code"

''' <summary>
''' The DataContractSerializer writes only members tagged DataMember, and every property here
''' carries the tag. Serialized member names come from the property names, so renaming a property
''' changes the names that existing consumers of the serialized data expect.
''' </summary>
<DataContract()>
Public Class VendorRiskAnalysisSetting
    Inherits ModelBase

    ''' <summary>
    ''' Both ends of the window are nullable, and nothing in this class checks that EndDate falls
    ''' after EffectiveDate. A record with either date left as Nothing is still a valid instance
    ''' here.
    ''' </summary>
    <DataMember()>
    Public Overridable Property EffectiveDate As Nullable(Of DateTime)
    <DataMember()>
    Public Overridable Property EndDate As Nullable(Of DateTime)
    ''' <summary>
    ''' Each indicator follows the same Active, Threshold and Weight triple. A new instance starts
    ''' with Active as False and both numbers as Nothing, because Boolean defaults to False and
    ''' Nullable values default to Nothing. When adding an indicator, add all three members with the
    ''' same prefix to match the existing pattern.
    ''' </summary>
    <DataMember()>
    Public Overridable Property LowVarianceInPriceActive As Boolean
    ''' <summary>
    ''' This Threshold is an Integer, so a value such as 12.5 cannot be stored, while the Weight
    ''' below is Decimal and keeps fractional values.
    ''' </summary>
    <DataMember()>
    Public Overridable Property LowVarianceInPriceThreshold As Nullable(Of Integer)
    <DataMember()>
    Public Overridable Property LowVarianceInPriceWeight As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property LowVarianceComparedToMaxPriceActive As Boolean
    <DataMember()>
    Public Overridable Property LowVarianceComparedToMaxPriceThreshold As Nullable(Of Integer)
    <DataMember()>
    Public Overridable Property LowVarianceComparedToMaxPriceWeight As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property HighPercentAtSamePriceActive As Boolean
    <DataMember()>
    Public Overridable Property HighPercentAtSamePriceThreshold As Nullable(Of Integer)
    <DataMember()>
    Public Overridable Property HighPercentAtSamePriceWeight As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property HighVarianceInFormulaPriceActive As Boolean
    <DataMember()>
    Public Overridable Property HighVarianceInFormulaPriceThreshold As Nullable(Of Integer)
    <DataMember()>
    Public Overridable Property HighVarianceInFormulaPriceWeight As Nullable(Of Decimal)
    ''' <summary>
    ''' The HighAverageinPeerGroup prefix uses a lowercase "in" in all three member names, so any
    ''' code that maps or serializes by name must match it exactly.
    ''' </summary>
    <DataMember()>
    Public Overridable Property HighAverageinPeerGroupActive As Boolean
    <DataMember()>
    Public Overridable Property HighAverageinPeerGroupThreshold As Nullable(Of Integer)
    <DataMember()>
    Public Overridable Property HighAverageinPeerGroupWeight As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property HighAverageComparedToMARActive As Boolean
    ''' <summary>
    ''' Unlike the neighbouring price indicators, this threshold is a nullable Decimal rather than
    ''' an Integer, so code reading it must not assume a whole number.
    ''' </summary>
    <DataMember()>
    Public Overridable Property HighAverageComparedToMARThreshold As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property HighAverageComparedToMARWeight As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property RedeemedPriceHigherThanListPriceActive As Boolean
    <DataMember()>
    Public Overridable Property RedeemedPriceHigherThanListPriceThreshold As Nullable(Of Integer)
    <DataMember()>
    Public Overridable Property RedeemedPriceHigherThanListPriceWeight As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property HighPercentOfHighPricedChecksActive As Boolean
    <DataMember()>
    Public Overridable Property HighPercentOfHighPricedChecksThreshold As Nullable(Of Integer)
    <DataMember()>
    Public Overridable Property HighPercentOfHighPricedChecksWeight As Nullable(Of Decimal)

    ''' <summary>
    ''' The indicators from here through HighWICPlusSNAPToTotalSalesRatio keep Integer thresholds,
    ''' the same shape as most of the price group above.
    ''' </summary>
    <DataMember()>
    Public Overridable Property HighVolumeOfWICBusinessActive As Boolean
    <DataMember()>
    Public Overridable Property HighVolumeOfWICBusinessThreshold As Nullable(Of Integer)
    <DataMember()>
    Public Overridable Property HighVolumeOfWICBusinessWeight As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property LowVolumeOfWICBusinessActive As Boolean
    <DataMember()>
    Public Overridable Property LowVolumeOfWICBusinessThreshold As Nullable(Of Integer)
    <DataMember()>
    Public Overridable Property LowVolumeOfWICBusinessWeight As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property VolumeOfWICBusinessActive As Boolean
    <DataMember()>
    Public Overridable Property VolumeOfWICBusinessThreshold As Nullable(Of Integer)
    <DataMember()>
    Public Overridable Property VolumeOfWICBusinessWeight As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property InappropriateVolumeChangeActive As Boolean
    <DataMember()>
    Public Overridable Property InappropriateVolumeChangeThreshold As Nullable(Of Integer)
    <DataMember()>
    Public Overridable Property InappropriateVolumeChangeWeight As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property HighIncreaseInVolumeOverTimeActive As Boolean
    <DataMember()>
    Public Overridable Property HighIncreaseInVolumeOverTimeThreshold As Nullable(Of Integer)
    <DataMember()>
    Public Overridable Property HighIncreaseInVolumeOverTimeWeight As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property HighPercentOfGeographicAreasWICBusinessActive As Boolean
    <DataMember()>
    Public Overridable Property HighPercentOfGeographicAreasWICBusinessThreshold As Nullable(Of Integer)
    <DataMember()>
    Public Overridable Property HighPercentOfGeographicAreasWICBusinessWeight As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property HighWICToTotalSalesRatioActive As Boolean
    <DataMember()>
    Public Overridable Property HighWICToTotalSalesRatioThreshold As Nullable(Of Integer)
    <DataMember()>
    Public Overridable Property HighWICToTotalSalesRatioWeight As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property HighWICToSNAPRatioActive As Boolean
    <DataMember()>
    Public Overridable Property HighWICToSNAPRatioThreshold As Nullable(Of Integer)
    <DataMember()>
    Public Overridable Property HighWICToSNAPRatioWeight As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property HighWICPlusSNAPToTotalSalesRatioActive As Boolean
    <DataMember()>
    Public Overridable Property HighWICPlusSNAPToTotalSalesRatioThreshold As Nullable(Of Integer)
    <DataMember()>
    Public Overridable Property HighWICPlusSNAPToTotalSalesRatioWeight As Nullable(Of Decimal)

    ''' <summary>
    ''' From here to the end of the class every threshold is a nullable Decimal. This group can
    ''' therefore hold fractional thresholds, such as 2.5, that the Integer-threshold indicators
    ''' above cannot.
    ''' </summary>
    <DataMember()>
    Public Overridable Property MultipleParticipantComplaintsActive As Boolean
    <DataMember()>
    Public Overridable Property MultipleParticipantComplaintsThreshold As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property MultipleParticipantComplaintsWeight As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property CountOfSalesOutsideServiceAreaActive As Boolean
    <DataMember()>
    Public Overridable Property CountOfSalesOutsideServiceAreaThreshold As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property CountOfSalesOutsideServiceAreaWeight As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property TotalSalesOutsideServiceAreaActive As Boolean
    <DataMember()>
    Public Overridable Property TotalSalesOutsideServiceAreaThreshold As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property TotalSalesOutsideServiceAreaWeight As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property HighHealthRiskRedemptionActive As Boolean
    <DataMember()>
    Public Overridable Property HighHealthRiskRedemptionThreshold As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property HighHealthRiskRedemptionWeight As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property ConsecutiveCheckNumbersActive As Boolean
    <DataMember()>
    Public Overridable Property ConsecutiveCheckNumbersThreshold As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property ConsecutiveCheckNumbersWeight As Nullable(Of Decimal)
    ''' <summary>
    ''' The ExcessiveNumberOfCheckErros prefix is shared by all three members. Changing it alters
    ''' the serialized member names and any mapping that relies on property names.
    ''' </summary>
    <DataMember()>
    Public Overridable Property ExcessiveNumberOfCheckErrosActive As Boolean
    <DataMember()>
    Public Overridable Property ExcessiveNumberOfCheckErrosThreshold As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property ExcessiveNumberOfCheckErrosWeight As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property RecordedInvestigationsActive As Boolean
    <DataMember()>
    Public Overridable Property RecordedInvestigationsThreshold As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property RecordedInvestigationsWeight As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property NewVendorActive As Boolean
    <DataMember()>
    Public Overridable Property NewVendorThreshold As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property NewVendorWeight As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property MonitorVisitIssuesActive As Boolean
    <DataMember()>
    Public Overridable Property MonitorVisitIssuesThreshold As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property MonitorVisitIssuesWeight As Nullable(Of Decimal)
    ''' <summary>
    ''' As with every indicator, the Threshold and Weight are independent of the Active flag.
    ''' Setting a weight does not switch the indicator on, and clearing Active does not clear the
    ''' numbers.
    ''' </summary>
    <DataMember()>
    Public Overridable Property VendorWithSanctionsActive As Boolean
    <DataMember()>
    Public Overridable Property VendorWithSanctionsThreshold As Nullable(Of Decimal)
    <DataMember()>
    Public Overridable Property VendorWithSanctionsWeight As Nullable(Of Decimal)
End Class
#End Region
