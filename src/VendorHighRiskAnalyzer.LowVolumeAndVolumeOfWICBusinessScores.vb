Imports Tormevo.Model.EntityExtensions
Imports System.Data.Entity

Partial Public NotInheritable Class VendorHighRiskAnalyzer

    ''' <summary>
    ''' Calculates low volume of WIC business risk score for each Vendor.  That is
    ''' LowVolumeOfWICBusinessScore = 100 * Low Volume Business Percent (as defined below).
    ''' </summary>
    ''' <param name="Vendors">Existing list of Vendor entities</param>
    ''' <param name="Threshold">Value to be used for the low volume business threshold</param>
    ''' <param name="Weight">Value to be used for the low volume business risk weight</param>
    ''' <param name="FoodInstruments">Collection of Food Instruments used to analyze risk.</param>
    ''' <returns>Returns the passed in list of Vendors with LowVolumeOfWICBusinessScore 
    ''' assigned to those Vendor entities that current sell WIC eligible items.
    ''' </returns>
    Public Shared Function CalculateLowVolumeOfWICBusinessScore( _
        Vendors As List(Of VendorToVendorRiskAnalysis), _
        ByVal Threshold As Nullable(Of Decimal), _
        ByVal Weight As Nullable(Of Decimal), _
        ByVal FoodInstruments As IQueryable(Of FoodInstrument) _
    ) As List(Of VendorToVendorRiskAnalysis)

        ' A Nothing or empty list comes back as passed, and no query runs.
        If Vendors IsNot Nothing AndAlso Vendors.Count > 0 Then
            ' Every vendor starts at zero, so vendors with no matching redemption data end with a
            ' score of zero.
            Vendors.ForEach(Sub(m) m.LowVolumeOfWICBusinessScore = VendorHighRiskAnalyzer.Zero)
            Dim LowVolumeDictionary = CalculateLowVolumeOfWICBusinessScore(FoodInstruments)
            ' The inner join skips vendors missing from the dictionary, so they keep the zero set
            ' above.
            Dim LowVolumePercents = _
                    (From v In Vendors Join d In LowVolumeDictionary On v.VendorID Equals d.Key _
                     Select New With {.Vendor = v, .Value = d.Value}).ToList
            ' Scales the fraction to a percent, e.g. 0.25 becomes 25.
            LowVolumePercents.ForEach(Sub(m) m.Vendor.LowVolumeOfWICBusinessScore = SafeRound(CType(100D * m.Value, Nullable(Of Decimal))))
            Vendors.Where(Function(m) m.LowVolumeOfWICBusinessScore.HasValue).ToList.ForEach(
                Sub(m)
                    ' Unlike the volume score, every vendor is weighted here, including those left
                    ' at zero. For example, 25 * 10 * 0.01 / 50 = 0.05. A Nothing Weight or
                    ' Threshold makes the score Nothing.
                    m.LowVolumeOfWICBusinessScore = (m.LowVolumeOfWICBusinessScore * Weight * 0.01) / Threshold
                End Sub)
        End If
        ' return the vendors.
        Return Vendors
    End Function

    ''' <summary>
    ''' Calculates volume of WIC business risk score for each Vendor.  That is 
    ''' VolumeOfWICBusinessScore = 100 * Volume Business Percent (as defined below).
    ''' </summary>
    ''' <remarks>
    ''' For a given care plan, the volume percentage is based on the number of food instruments
    ''' that are not active for the care plan year (open food instrument) plus the count of 
    ''' food instruments for the previous care plan year (assumed to be closed/inactive).  This
    ''' is to account for the case of a purchase in the month prior to the beginning of the 
    ''' current care plan year.  In this case, the purchase would not count if we required the
    ''' food instrument issue date to fall within the current care plan year.  For volume of business
    ''' the vendorId, state agencies id, issue date year (last three digits) is used.
    ''' </remarks>
    ''' <param name="Vendors">Existing list of Vendor entities</param>
    ''' <param name="Threshold">Value to be used for the volume of business threshold</param>
    ''' <param name="Weight">Value to be used for the volume of business risk weight</param>
    ''' <param name="FoodInstrumentYears">Results from a query of Food Instruments year over which to do the analysis.
    ''' For each food instruments: vendor id, state agencies id, year of issue (last three digits), status</param>
    ''' <returns>Returns the passed in list of Vendors with VolumeOfWICBusinessScore 
    ''' assigned to those Vendor entities that currently sell WIC eligible items.
    ''' </returns>
    Public Shared Function CalculateVolumeOfWICBusinessScore( _
        Vendors As List(Of VendorToVendorRiskAnalysis), _
        ByVal Threshold As Nullable(Of Decimal), _
        ByVal Weight As Nullable(Of Decimal), _
        ByVal FoodInstrumentYears As IEnumerable(Of FoodInstrumentSummary) _
    ) As List(Of VendorToVendorRiskAnalysis)
        If Vendors IsNot Nothing AndAlso Vendors.Count > 0 Then
            ' Vendors with no redemption data keep this default of 100, and it is never weighted.
            Vendors.ForEach(Sub(m) m.VolumeOfWICBusinessScore = 100D)
            Dim VolumeDictionary = CalculateVolumeOfWICBusinessScore(FoodInstrumentYears)
            Dim VolumePercents = _
                (From v In Vendors Join d In VolumeDictionary On v.VendorID Equals d.Key _
                 Select New With {.Vendor = v, .Value = d.Value}).ToList
            VolumePercents.ForEach(Sub(m) m.Vendor.VolumeOfWICBusinessScore = SafeRound(CType(100D * m.Value, Nullable(Of Decimal))))
            ' Only vendors below the threshold are weighted. Those at or above it keep the
            ' unweighted percent. The test scales the fraction by 100 before comparing.
            VolumePercents.Where(Function(m) m.Value.HasValue AndAlso 100D * m.Value < Threshold).ToList.ForEach(
                Sub(m)
                    ' For example, 40 * 10 * 0.01 / 50 = 0.08.
                    m.Vendor.VolumeOfWICBusinessScore = ((m.Vendor.VolumeOfWICBusinessScore.Value * Weight * 0.01) / Threshold)
                End Sub)
        End If
        ' The same list instance is returned, with its items updated in place.
        Return Vendors
    End Function

End Class
