' Scores vendors by the Part value of their FoodInstrumentSummary rows. The public function zeroes
' every vendor's score, turns the summaries into a VendorID-to-Part lookup, joins that lookup to
' the vendors, and stores 100 times Part, rounded, as each matched vendor's score. Vendors whose
' percentage meets the threshold are then flagged and weighted.
Option Strict On
Option Explicit On

Partial Public NotInheritable Class VendorHighRiskAnalyzer
#Region "Risk Analyzer Weights and Thresholds"

    ''' <summary>
    ''' Converts the fractional Part into the percentage scale used for scores and thresholds.
    ''' </summary>
    Const OneHundred As Decimal = 100D

    Const PriceGroupingCoefficient As Decimal = 4D
    Const HighPricedCheckNTE As Decimal = 50D

#End Region

#Region "High Shelf Prices Analyzer"
    'Vendor Risk Scoring: CAF High Shelf Prices of Eligible Items in Peer Groups
    Public Shared Function CalculateHighShelfPricesInPeerGroupsScore(Vendors As List(Of VendorToVendorRiskAnalysis), Threshold As Decimal?, Weight As Decimal?, HighShelfPricesInPeerGroups As IEnumerable(Of FoodInstrumentSummary)) As List(Of VendorToVendorRiskAnalysis)
        If Vendors IsNot Nothing AndAlso Vendors.Count > 0 Then
            ' Vendors with no summary row keep this Zero, because the join below skips them.
            Vendors.ForEach(Sub(m) m.HighShelfPricesInPeerGroupScore = Zero)
            Dim HighShelfPricesInPeerGroupsByVendor = CalculateHighShelfPricesInPeerGroupsScore(HighShelfPricesInPeerGroups)
            Dim VendorAndValues = (From v In Vendors
                                   Join d In HighShelfPricesInPeerGroupsByVendor
                                   On v.VendorID Equals d.Key
                                   Select Vendor = v, d.Value).ToList

            ' For example, a Part of 0.37 gives 37 before SafeRound is applied.
            VendorAndValues.ForEach(Sub(m) m.Vendor.HighShelfPricesInPeerGroupScore = SafeRound(CType(OneHundred * m.Value, Decimal?)))
            ' With no threshold, no vendor is flagged. With a threshold of 25, a Part of 0.25
            ' qualifies.
            Dim VendorsWithHighShelfPricesInPeerGroups = (From m In VendorAndValues
                                                          Where m.Value.HasValue AndAlso Threshold.HasValue AndAlso CDec(OneHundred * m.Value.Value) >= Threshold.Value).ToList
            VendorsWithHighShelfPricesInPeerGroups.ForEach(Sub(m) m.Vendor.HighShelfPricesInPeerGroups = True)
            ' ApplyWeight runs once per flagged vendor, after its flag is set.
            VendorsWithHighShelfPricesInPeerGroups.ForEach(Sub(m) ApplyWeight(m.Vendor, Weight))
        End If
        Return Vendors
    End Function
    Private Shared Function CalculateHighShelfPricesInPeerGroupsScore(HighShelfPricesInPeerGroups As IEnumerable(Of FoodInstrumentSummary)) As IDictionary(Of Int32?, Double?)
        ' Duplicate VendorIDs make ToDictionary throw, as does a null VendorID key.
        Return (From m In HighShelfPricesInPeerGroups
                Select m).ToDictionary(Function(m) m.VendorID, Function(m) m.Part)
    End Function

#End Region

    ''' <summary>
    ''' Only VendorID and Part are read by the scoring above.
    ''' </summary>
    Public Class FoodInstrumentSummary
        Public Property Year As Double?
        Public Property Quarter As Double?
        Public Property YearQuarter As Double?
        Public Property PeerGroupID As Int32?
        Public Property VendorID As Int32?
        Public Property CountyID As Int32?
        Public Property FoodInstrumentTypeID As Int32?
        Public Property Part As Double?
        Public Property PartAverage As Double?
        Public Property PartStDevP As Double?
        Public Property Weight As Double?
        Public Property WeightAverage As Double?
        Public Property WeightStDevP As Double?
    End Class

End Class
