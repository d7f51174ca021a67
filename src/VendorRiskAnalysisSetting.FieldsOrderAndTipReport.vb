' Holds one vendor risk analysis configuration. For each risk indicator it keeps an on/off flag,
' an optional threshold and weight, and an integer position. It also keeps an overall score
' threshold and a minimum audit percentage. The DataMember-marked properties are the stored
' settings. The private read-only properties near the end build tip report lookup data on first
' read and cache it for the life of the instance: column and calculation lists fetched from
' TIPReport, and a fixed map from each order property's name to a default position.
Imports System.Runtime.Serialization

Partial Public Class VendorRiskAnalysisSetting
    Inherits ModelBase

#Region "Fields"

    ''' <summary>
    ''' Indicator settings follow a four-part pattern: an Active flag, a nullable Threshold and
    ''' Weight, and an Order integer kept in the Ordering region. Because Threshold and Weight are
    ''' nullable, either can be left unset as Nothing, which is different from a stored zero.
    ''' </summary>
    <DataMember()>
    Public Overridable Property HighShelfPricesInPeerGroupActive As Boolean

    <DataMember()>
    Public Overridable Property HighShelfPricesInPeerGroupThreshold As Nullable(Of Decimal)

    <DataMember()>
    Public Overridable Property HighShelfPricesInPeerGroupWeight As Nullable(Of Decimal)


    ''' <summary>
    ''' Same Active/Threshold/Weight trio as the shelf-price indicator; its position is held in
    ''' MissedTrainingOrder below.
    ''' </summary>
    <DataMember()>
    Public Overridable Property MissedTrainingActive As Boolean

    <DataMember()>
    Public Overridable Property MissedTrainingThreshold As Nullable(Of Decimal)

    <DataMember()>
    Public Overridable Property MissedTrainingWeight As Nullable(Of Decimal)

    ''' <summary>
    ''' Applies to the combined score rather than to one indicator, so it has no Active flag or
    ''' Weight; its position is TotalRiskOrder.
    ''' </summary>
    <DataMember()>
    Public Overridable Property TotalRiskScoreThreshold As Nullable(Of Decimal)

    ''' <summary>
    ''' A plain Decimal, unlike the thresholds, so an instance that never sets it holds 0 rather
    ''' than Nothing.
    ''' </summary>
    <DataMember()>
    Public Overridable Property MinimumPercentOfAudits As Decimal

#Region "Ordering"


    ''' <summary>
    ''' Each Order property name here also appears, spelled the same, as a string key in
    ''' TipReportOrderColumns. Renaming one of these properties means renaming the matching key too,
    ''' or the two fall out of step.
    ''' </summary>
    <DataMember()>
    Public Overridable Property LowVarianceInPriceOrder As Integer

    <DataMember()>
    Public Overridable Property LowVarianceComparedToMaxPriceOrder As Integer

    <DataMember()>
    Public Overridable Property HighPercentAtSamePriceOrder As Integer

    <DataMember()>
    Public Overridable Property HighVarianceInOrderPriceOrder As Integer

    <DataMember()>
    Public Overridable Property HighAverageinPeerGroupOrder As Integer

    <DataMember()>
    Public Overridable Property HighAverageComparedToMAROrder As Integer

    <DataMember()>
    Public Overridable Property RedeemedPriceHigherThanListPriceOrder As Integer

    <DataMember()>
    Public Overridable Property HighPercentOfHighPricedChecksOrder As Integer

    <DataMember()>
    Public Overridable Property HighVolumeOfWICBusinessOrder As Integer

    <DataMember()>
    Public Overridable Property LowVolumeOfWICBusinessOrder As Integer

    <DataMember()>
    Public Overridable Property VolumeOfWICBusinessOrder As Integer

    <DataMember()>
    Public Overridable Property InappropriateVolumeChangeOrder As Integer

    <DataMember()>
    Public Overridable Property HighIncreaseInVolumeOverTimeOrder As Integer

    <DataMember()>
    Public Overridable Property HighPercentOfGeographicAreasWICBusinessOrder As Integer

    <DataMember()>
    Public Overridable Property HighWICToTotalSalesRatioOrder As Integer

    <DataMember()>
    Public Overridable Property HighWICToSNAPRatioOrder As Integer

    <DataMember()>
    Public Overridable Property HighWICPlusSNAPToTotalSalesRatioOrder As Integer

    <DataMember()>
    Public Overridable Property MultipleParticipantComplaintsOrder As Integer

    <DataMember()>
    Public Overridable Property CountOfSalesOutsideServiceAreaOrder As Integer

    <DataMember()>
    Public Overridable Property TotalSalesOutsideServiceAreaOrder As Integer

    <DataMember()>
    Public Overridable Property HighHealthRiskRedemptionOrder As Integer

    <DataMember()>
    Public Overridable Property ConsecutiveCheckNumbersOrder As Integer

    <DataMember()>
    Public Overridable Property ExcessiveNumberOfCheckErrosOrder As Integer

    <DataMember()>
    Public Overridable Property RecordedInvestigationsOrder As Integer

    <DataMember()>
    Public Overridable Property NewVendorOrder As Integer

    <DataMember()>
    Public Overridable Property MonitorVisitIssuesOrder As Integer

    <DataMember()>
    Public Overridable Property VendorWithSanctionsOrder As Integer

    <DataMember()>
    Public Overridable Property HighShelfPricesInPeerGroupOrder As Integer

    <DataMember()>
    Public Overridable Property MissedTrainingOrder As Integer

    ''' <summary>
    ''' Gets default position 35, the last one, in TipReportOrderColumns.
    ''' </summary>
    <DataMember()>
    Public Overridable Property TotalRiskOrder As Integer

#End Region

    ''' <summary>
    ''' These indicator groups use the same Active/Order/Threshold/Weight pattern but keep the Order
    ''' property beside the other three. They are not Overridable, so a derived class cannot
    ''' override them as it can the properties above.
    ''' </summary>
    <DataMember()>
    Public Property HighPercentOfManualFoodInstrumentsActive As Boolean

    <DataMember()>
    Public Property HighPercentOfManualFoodInstrumentsOrder As Integer

    <DataMember()>
    Public Property HighPercentOfManualFoodInstrumentsThreshold As Nullable(Of Decimal)

    <DataMember()>
    Public Property HighPercentOfManualFoodInstrumentsWeight As Nullable(Of Decimal)

    <DataMember()>
    Public Property AssociationsWithKnownViolatorsActive As Boolean

    <DataMember()>
    Public Property AssociationsWithKnownViolatorsOrder As Integer

    <DataMember()>
    Public Property AssociationsWithKnownViolatorsThreshold As Nullable(Of Decimal)

    <DataMember()>
    Public Property AssociationsWithKnownViolatorsWeight As Nullable(Of Decimal)

    <DataMember()>
    Public Property OwnershipsWithKnownViolatorsActive As Boolean

    <DataMember()>
    Public Property OwnershipsWithKnownViolatorsOrder As Integer

    <DataMember()>
    Public Property OwnershipsWithKnownViolatorsThreshold As Nullable(Of Decimal)

    <DataMember()>
    Public Property OwnershipsWithKnownViolatorsWeight As Nullable(Of Decimal)

    <DataMember()>
    Public Property OccurencesWithInsufficientInventoryActive As Boolean

    <DataMember()>
    Public Property OccurencesWithInsufficientInventoryOrder As Integer

    <DataMember()>
    Public Property OccurencesWithInsufficientInventoryThreshold As Nullable(Of Decimal)

    <DataMember()>
    Public Property OccurencesWithInsufficientInventoryWeight As Nullable(Of Decimal)

    <DataMember()>
    Public Property RandomlySelectedActive As Boolean

    <DataMember()>
    Public Property RandomlySelectedOrder As Integer

    <DataMember()>
    Public Property RandomlySelectedThreshold As Nullable(Of Decimal)

    <DataMember()>
    Public Property RandomlySelectedWeight As Nullable(Of Decimal)

#End Region

#Region "Collections"

    ''' <summary>
    ''' Has no DataMember attribute, and nothing here creates it, so it stays Nothing until
    ''' something assigns it.
    ''' </summary>
    Public Overridable Property VendorRiskAnalysis As ICollection(Of VendorRiskAnalysis)

#End Region

#Region "TipReport"

    ''' <summary>
    ''' Backing field for the column list; Nothing means it has not been fetched yet.
    ''' </summary>
    Private m_TipReportColumns As List(Of Lookup.TipReportColumn)
    Private ReadOnly Property TipReportColumns As List(Of Lookup.TipReportColumn)

        Get
            If m_TipReportColumns Is Nothing Then
                ' Runs only on the first read. Later reads return the same list object, so any
                ' change a caller makes to it is seen by every later read on this instance.
                m_TipReportColumns = TIPReport.GetTipReportColumns(True)
            End If
            Return m_TipReportColumns
        End Get

    End Property


    Private m_TipReportColumnCalculations As List(Of Lookup.TipReportColumnCalculation)
    Private ReadOnly Property TipReportColumnCalculations As List(Of Lookup.TipReportColumnCalculation)

        Get
            If m_TipReportColumnCalculations Is Nothing Then


                ' Same load-once pattern as TipReportColumns, and it passes True to TIPReport in
                ' the same way.
                m_TipReportColumnCalculations = TIPReport.GetTipReportColumnCalculations(True)
            End If
            Return m_TipReportColumnCalculations
        End Get

    End Property


    Private m_TipReportOrderColumns As Dictionary(Of String, Integer)
    ''' <summary>
    ''' Maps each Order property name to its default report position, numbered 1 through 35 with no
    ''' gaps or repeats. This sequence differs from declaration order above: for example
    ''' HighPercentOfManualFoodInstrumentsOrder, declared among the later groups, gets 23, between
    ''' ConsecutiveCheckNumbersOrder (22) and ExcessiveNumberOfCheckErrosOrder (24).
    ''' </summary>
    Private ReadOnly Property TipReportOrderColumns As Dictionary(Of String, Integer)

        Get

            If m_TipReportOrderColumns Is Nothing Then
                ' Uses the default comparer, so lookups are case-sensitive. Each key must match
                ' its property name exactly, including spellings such as "Averagein" and
                ' "Occurences".
                m_TipReportOrderColumns = New Dictionary(Of String, Integer)

                ' Dictionary.Add throws ArgumentException on a duplicate key, so every key must be
                ' unique. Values are not checked, so whoever edits this list must keep the
                ' positions unique; the next free one is 36.
                m_TipReportOrderColumns.Add("LowVarianceInPriceOrder", 1)
                m_TipReportOrderColumns.Add("LowVarianceComparedToMaxPriceOrder", 2)
                m_TipReportOrderColumns.Add("HighPercentAtSamePriceOrder", 3)
                m_TipReportOrderColumns.Add("HighVarianceInOrderPriceOrder", 4)
                m_TipReportOrderColumns.Add("HighAverageinPeerGroupOrder", 5)
                m_TipReportOrderColumns.Add("HighAverageComparedToMAROrder", 6)
                m_TipReportOrderColumns.Add("RedeemedPriceHigherThanListPriceOrder", 7)
                m_TipReportOrderColumns.Add("HighPercentOfHighPricedChecksOrder", 8)
                m_TipReportOrderColumns.Add("HighVolumeOfWICBusinessOrder", 9)
                m_TipReportOrderColumns.Add("LowVolumeOfWICBusinessOrder", 10)
                m_TipReportOrderColumns.Add("VolumeOfWICBusinessOrder", 11)
                m_TipReportOrderColumns.Add("InappropriateVolumeChangeOrder", 12)
                m_TipReportOrderColumns.Add("HighIncreaseInVolumeOverTimeOrder", 13)
                m_TipReportOrderColumns.Add("HighPercentOfGeographicAreasWICBusinessOrder", 14)
                m_TipReportOrderColumns.Add("HighWICToTotalSalesRatioOrder", 15)
                m_TipReportOrderColumns.Add("HighWICToSNAPRatioOrder", 16)
                m_TipReportOrderColumns.Add("HighWICPlusSNAPToTotalSalesRatioOrder", 17)
                m_TipReportOrderColumns.Add("MultipleParticipantComplaintsOrder", 18)
                m_TipReportOrderColumns.Add("CountOfSalesOutsideServiceAreaOrder", 19)
                m_TipReportOrderColumns.Add("TotalSalesOutsideServiceAreaOrder", 20)
                m_TipReportOrderColumns.Add("HighHealthRiskRedemptionOrder", 21)
                m_TipReportOrderColumns.Add("ConsecutiveCheckNumbersOrder", 22)
                ' Placed by position rather than by where the property is declared, which is why
                ' it sits between the check-number entries.
                m_TipReportOrderColumns.Add("HighPercentOfManualFoodInstrumentsOrder", 23)
                m_TipReportOrderColumns.Add("ExcessiveNumberOfCheckErrosOrder", 24)
                m_TipReportOrderColumns.Add("VendorWithSanctionsOrder", 25)
                m_TipReportOrderColumns.Add("RecordedInvestigationsOrder", 26)
                m_TipReportOrderColumns.Add("AssociationsWithKnownViolatorsOrder", 27)
                m_TipReportOrderColumns.Add("OwnershipsWithKnownViolatorsOrder", 28)
                m_TipReportOrderColumns.Add("OccurencesWithInsufficientInventoryOrder", 29)
                m_TipReportOrderColumns.Add("NewVendorOrder", 30)
                m_TipReportOrderColumns.Add("RandomlySelectedOrder", 31)
                m_TipReportOrderColumns.Add("MonitorVisitIssuesOrder", 32)
                m_TipReportOrderColumns.Add("HighShelfPricesInPeerGroupOrder", 33)
                m_TipReportOrderColumns.Add("MissedTrainingOrder", 34)
                ' Takes the last slot, 35, after every single-indicator entry.
                m_TipReportOrderColumns.Add("TotalRiskOrder", 35)
            End If

            ' Returns the cached dictionary itself rather than a copy, so a caller that changes it
            ' changes it for every later read on this instance.
            Return m_TipReportOrderColumns
        End Get

    End Property


#Region "Calculation Codes"

    ''' <summary>
    ''' Unlike the settings above, these strings have no DataMember attribute and no Active or Order
    ''' counterparts. The seventeen of them line up with positions 1 to 17 in TipReportOrderColumns,
    ''' though some names differ from the order names: for example HighVarianceInFormulaPriceCode
    ''' pairs with HighVarianceInOrderPriceOrder.
    ''' </summary>
    Public Property LowVarianceInPriceCode As String

    Public Property LowVarianceComparedToMaximumCode As String

    Public Property HighPercentAtSamePriceCode As String

    Public Property HighVarianceInFormulaPriceCode As String

    Public Property HighAveragePriceInPeerGroupCode As String

    Public Property HighAveragePriceComparedToMARCode As String

    Public Property RedeemedPriceHigherThanListPriceCode As String

    Public Property HighPercentOfHighPricedchecksCode As String

    Public Property HighVolumeOfWICBusinessCode As String

    Public Property LowVolumeOfWICBusinessCode As String

    Public Property VolumeOfWICBusinessCode As String

    Public Property InappropiateVolumeChangeCode As String

    Public Property HighIncreaseInVolumeOverTimeCode As String

    Public Property HighPercentOfGeographicAreaWICBusinessCode As String

    Public Property HighWICToTotalSalesRatioCode As String

    Public Property HighWICToSNAPRatioCode As String

    ''' <summary>
    ''' Last of the codes; it pairs with HighWICPlusSNAPToTotalSalesRatioOrder at position 17, and
    ''' indicators from position 18 onward have no code property here.
    ''' </summary>
    Public Property HighWICPlusSNAPToTotalSalesRatioCode As String

#End Region

#End Region


End Class
