' Scores vendors on four risk factors: associations with known violators, ownerships with known
' violators, occurrences with insufficient inventory, and being a new vendor. Each public method
' follows the same steps on one score property. It clears that score on every vendor. It turns the
' summaries into a VendorID-to-Weight lookup through its private overload and joins that lookup to
' the vendors. It stores the unweighted value, then replaces it with a weighted value for vendors
' at or above the threshold. The four factors share no state, so they can be called in any order,
' each writing only its own property.
Partial Public NotInheritable Class VendorHighRiskAnalyzer

#Region "AssociationsWithKnownViolatorsScore"

    ''' <summary>
    ''' Nothing or an empty list is returned as given and the summaries are never read. Otherwise
    ''' every vendor ends with one of three values: Zero if it has no summary, SafeRound of its
    ''' summary value if that value is below Threshold, or the value times Weight rounded to one
    ''' decimal place.
    ''' </summary>
    Public Shared Function CalculateAssociationsWithKnownViolatorsScore(Vendors As List(Of VendorToVendorRiskAnalysis), Threshold As Decimal?, Weight As Decimal?,
                                                           AssociationsWithKnownViolators As IEnumerable(Of FoodInstrumentSummary)) As List(Of VendorToVendorRiskAnalysis)
        If Vendors IsNot Nothing AndAlso Vendors.Count > 0 Then
            ' The reset comes first so that a vendor missing from this run's summaries cannot keep
            ' a score from an earlier call.
            Vendors.ForEach(Sub(m) m.AssociationsWithKnownViolatorsScore = Zero)

            ' The lookup is built with ToDictionary, so two summaries with the same VendorID make
            ' this call throw instead of one silently replacing the other.
            Dim scoreByVendor = CalculateAssociationsWithKnownViolatorsScore(AssociationsWithKnownViolators)
            ' An inner join, so only vendors whose VendorID appears in the lookup are paired; the
            ' rest keep the Zero set above.
            Dim vendorScores =
                (From v In Vendors
                 Join s In scoreByVendor
                 On v.VendorID Equals s.Key
                 Select New With {.Vendor = v, .Value = s.Value}).ToList()

            ' Every matched vendor first gets its raw value through SafeRound, which is what stays
            ' for vendors that fall below Threshold.
            vendorScores.ForEach(Sub(m) m.Vendor.AssociationsWithKnownViolatorsScore = SafeRound(CType(m.Value, Decimal?)))

            ' only flag vendors with risk analysis score greater than or equal to Threshold
            Dim vendorsFound = vendorScores.Where(Function(fi) fi.Value >= Threshold).ToList()

            ' The weighted score overwrites the raw one. For example, a value of 3.0 with Weight
            ' 1.25 gives 3.75, and rounding away from zero to one decimal gives 3.8. A value of
            ' 1.5 with Threshold 2 skips this step and keeps the SafeRound result.
            vendorsFound.ForEach(Sub(m)
                                     m.Vendor.AssociationsWithKnownViolatorsScore = Math.Round(CDec(m.Value) * CDec(Weight), 1, MidpointRounding.AwayFromZero)
                                 End Sub)
        End If

        ' The same list that was passed in is returned, with this score now set on its vendors.
        Return Vendors
    End Function

    ''' <summary>
    ''' Keys are the summaries' VendorID and values their Weight, one entry per summary.
    ''' </summary>
    Private Shared Function CalculateAssociationsWithKnownViolatorsScore(AssociationsWithKnownViolators As IEnumerable(Of FoodInstrumentSummary)) As IDictionary(Of Integer?, Double?)
        Return AssociationsWithKnownViolators.ToDictionary(Function(m) m.VendorID, Function(m) m.Weight)
    End Function

#End Region

#Region "OwnershipsWithKnownViolatorsScore"

    ''' <summary>
    ''' Same steps as the associations score, written to OwnershipsWithKnownViolatorsScore.
    ''' </summary>
    Public Shared Function CalculateOwnershipsWithKnownViolatorsScore(Vendors As List(Of VendorToVendorRiskAnalysis), Threshold As Decimal?, Weight As Decimal?,
                                                           OwnershipsWithKnownViolators As IEnumerable(Of FoodInstrumentSummary)) As List(Of VendorToVendorRiskAnalysis)
        If Vendors IsNot Nothing AndAlso Vendors.Count > 0 Then
            Vendors.ForEach(Sub(m) m.OwnershipsWithKnownViolatorsScore = Zero)

            Dim scoreByVendor = CalculateOwnershipsWithKnownViolatorsScore(OwnershipsWithKnownViolators)
            Dim vendorScores =
                (From v In Vendors
                 Join s In scoreByVendor
                 On v.VendorID Equals s.Key
                 Select New With {.Vendor = v, .Value = s.Value}).ToList()

            vendorScores.ForEach(Sub(m) m.Vendor.OwnershipsWithKnownViolatorsScore = SafeRound(CType(m.Value, Decimal?)))

            ' only flag vendors with risk analysis score greater than or equal to Threshold
            Dim vendorsFound = vendorScores.Where(Function(fi) fi.Value >= Threshold).ToList()

            vendorsFound.ForEach(Sub(m)
                                     m.Vendor.OwnershipsWithKnownViolatorsScore = Math.Round(CDec(m.Value) * CDec(Weight), 1, MidpointRounding.AwayFromZero)
                                 End Sub)
        End If

        Return Vendors
    End Function

    ''' <summary>
    ''' Duplicate VendorIDs in the ownership summaries make this throw, as with the other lookups.
    ''' </summary>
    Private Shared Function CalculateOwnershipsWithKnownViolatorsScore(OwnershipsWithKnownViolators As IEnumerable(Of FoodInstrumentSummary)) As IDictionary(Of Integer?, Double?)
        Return OwnershipsWithKnownViolators.ToDictionary(Function(m) m.VendorID, Function(m) m.Weight)
    End Function

#End Region

#Region "OccurencesWithInsufficientInventoryScore"

    ''' <summary>
    ''' Same steps again, for OccurencesWithInsufficientInventoryScore; vendors with no inventory
    ''' summary end at Zero.
    ''' </summary>
    Public Shared Function CalculateOccurencesWithInsufficientInventoryScore(Vendors As List(Of VendorToVendorRiskAnalysis), Threshold As Decimal?, Weight As Decimal?,
                                                           OccurencesWithInsufficientInventory As IEnumerable(Of FoodInstrumentSummary)) As List(Of VendorToVendorRiskAnalysis)
        If Vendors IsNot Nothing AndAlso Vendors.Count > 0 Then
            Vendors.ForEach(Sub(m) m.OccurencesWithInsufficientInventoryScore = Zero)

            Dim scoreByVendor = CalculateOccurencesWithInsufficientInventoryScore(OccurencesWithInsufficientInventory)
            Dim vendorScores =
                (From v In Vendors
                 Join s In scoreByVendor
                 On v.VendorID Equals s.Key
                 Select New With {.Vendor = v, .Value = s.Value}).ToList()

            vendorScores.ForEach(Sub(m) m.Vendor.OccurencesWithInsufficientInventoryScore = SafeRound(CType(m.Value, Decimal?)))

            ' only flag vendors with risk analysis score greater than or equal to Threshold
            Dim vendorsFound = vendorScores.Where(Function(fi) fi.Value >= Threshold).ToList()

            vendorsFound.ForEach(Sub(m)
                                     m.Vendor.OccurencesWithInsufficientInventoryScore = Math.Round(CDec(m.Value) * CDec(Weight), 1, MidpointRounding.AwayFromZero)
                                 End Sub)
        End If

        Return Vendors
    End Function

    ''' <summary>
    ''' Each summary's Weight becomes the raw value that the caller compares with Threshold.
    ''' </summary>
    Private Shared Function CalculateOccurencesWithInsufficientInventoryScore(OccurencesWithInsufficientInventory As IEnumerable(Of FoodInstrumentSummary)) As IDictionary(Of Integer?, Double?)
        Return OccurencesWithInsufficientInventory.ToDictionary(Function(m) m.VendorID, Function(m) m.Weight)
    End Function

#End Region

#Region "NewVendorScore"

    ''' <summary>
    ''' Same steps, for NewVendorScore; a vendor absent from NewVendors ends with Zero.
    ''' </summary>
    Public Shared Function CalculateNewVendorsScore(Vendors As List(Of VendorToVendorRiskAnalysis), Threshold As Decimal?, Weight As Decimal?,
                                                           NewVendors As IEnumerable(Of FoodInstrumentSummary)) As List(Of VendorToVendorRiskAnalysis)
        If Vendors IsNot Nothing AndAlso Vendors.Count > 0 Then
            Vendors.ForEach(Sub(m) m.NewVendorScore = Zero)

            Dim scoreByVendor = CalculateNewVendorsScore(NewVendors)

            Dim vendorScores =
                (From v In Vendors
                 Join s In scoreByVendor
                 On v.VendorID Equals s.Key
                 Select New With {.Vendor = v, .Value = s.Value}).ToList()

            vendorScores.ForEach(Sub(m) m.Vendor.NewVendorScore = SafeRound(CType(m.Value, Decimal?)))

            ' only flag vendors with risk analysis score greater than or equal to Threshold
            Dim vendorsFound = vendorScores.Where(Function(fi) fi.Value >= Threshold).ToList()

            vendorsFound.ForEach(Sub(m)
                                     ' Only vendors whose raw value reached Threshold get the
                                     ' weighted, one-decimal score here.
                                     m.Vendor.NewVendorScore = Math.Round(CDec(m.Value) * CDec(Weight), 1, MidpointRounding.AwayFromZero)
                                 End Sub)
        End If

        Return Vendors
    End Function

    ''' <summary>
    ''' The lookup is built from NewVendors on every call; nothing is cached between calls.
    ''' </summary>
    Private Shared Function CalculateNewVendorsScore(NewVendors As IEnumerable(Of FoodInstrumentSummary)) As IDictionary(Of Integer?, Double?)
        Return NewVendors.ToDictionary(Function(m) m.VendorID, Function(m) m.Weight)
    End Function

#End Region

End Class
