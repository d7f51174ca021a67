' Fills a VendorRiskAnalysisSetting's per-indicator display order, threshold and weight properties
' from the default values held by the entries in TipReportColumnCalculations.
' PopulateDefaultValues looks up each entry by a fixed numeric ID from 1 through 35 and copies its
' DefaultDisplayOrder, DefaultThreshold and DefaultWeight into one matching group of properties. A
' group is left untouched when its ID is absent. Thresholds for IDs 1 to 5 and 7 to 17 pass
' through NullableExtensions.SafeCastToType(Of Integer?) first, while ID 6 and IDs 18 onward are
' assigned directly. After all lookups have been applied, FixColumnOrder runs once.
Imports System.Runtime.Serialization

Partial Public Class VendorRiskAnalysisSetting : Inherits ModelBase
    ''' <summary>
    ''' Only the properties whose ID is found are overwritten, so values already present for a
    ''' missing ID survive the call. TipReportColumnCalculations must not be Nothing, because
    ''' FirstOrDefault throws ArgumentNullException on a Nothing source. An empty collection makes
    ''' every lookup return Nothing, so no property is assigned before FixColumnOrder runs.
    ''' </summary>
    Public Sub PopulateDefaultValues()
        ' The With target is evaluated once, so every .FirstOrDefault below works on the same
        ' collection instance. Each call scans from the start and stops at the first element with
        ' a matching ID, which means the method makes 35 separate scans. A duplicate ID later in
        ' the collection is never reached.
        With TipReportColumnCalculations
            ' Reused for every lookup, and each FirstOrDefault overwrites it, so each If tests
            ' only the result of the lookup directly above it.
            Dim cal As Lookup.TipReportColumnCalculation
            ' ID 1 feeds the LowVarianceInPrice group. For example, an entry with ID 1,
            ' DefaultDisplayOrder 3, DefaultThreshold 10 and DefaultWeight 2 sets
            ' LowVarianceInPriceOrder to 3, sets LowVarianceInPriceWeight to 2, and sets
            ' LowVarianceInPriceThreshold to the result of converting 10 through SafeCastToType.
            cal = .FirstOrDefault(Function(c) c.ID = 1)
            ' A missing ID skips the block silently, so the three properties keep their prior
            ' values rather than being cleared.
            If cal IsNot Nothing Then
                LowVarianceInPriceOrder = cal.DefaultDisplayOrder
                ' The threshold goes through NullableExtensions.SafeCastToType with Integer? as
                ' its type argument. The same conversion is applied to IDs 1 to 5 and 7 to 17.
                LowVarianceInPriceThreshold = NullableExtensions.SafeCastToType(Of Integer?)(cal.DefaultThreshold)
                ' Display orders and weights are copied as they are in every block; only
                ' thresholds are ever converted.
                LowVarianceInPriceWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 2)
            If cal IsNot Nothing Then
                LowVarianceComparedToMaxPriceOrder = cal.DefaultDisplayOrder
                LowVarianceComparedToMaxPriceThreshold = NullableExtensions.SafeCastToType(Of Integer?)(cal.DefaultThreshold)
                LowVarianceComparedToMaxPriceWeight = cal.DefaultWeight
            End If

            ' Suppose the collection held two entries with ID 3, with weights 2 and then 5.
            ' HighPercentAtSamePriceWeight would become 2, because FirstOrDefault returns the
            ' first match in collection order.
            cal = .FirstOrDefault(Function(c) c.ID = 3)
            If cal IsNot Nothing Then
                HighPercentAtSamePriceOrder = cal.DefaultDisplayOrder
                HighPercentAtSamePriceThreshold = NullableExtensions.SafeCastToType(Of Integer?)(cal.DefaultThreshold)
                HighPercentAtSamePriceWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 4)
            If cal IsNot Nothing Then
                HighVarianceInOrderPriceOrder = cal.DefaultDisplayOrder
                HighVarianceInFormulaPriceThreshold = NullableExtensions.SafeCastToType(Of Integer?)(cal.DefaultThreshold)
                HighVarianceInFormulaPriceWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 5)
            If cal IsNot Nothing Then
                HighAverageinPeerGroupOrder = cal.DefaultDisplayOrder
                HighAverageinPeerGroupThreshold = NullableExtensions.SafeCastToType(Of Integer?)(cal.DefaultThreshold)
                HighAverageinPeerGroupWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 6)
            If cal IsNot Nothing Then
                HighAverageComparedToMAROrder = cal.DefaultDisplayOrder
                ' ID 6 is the only entry below ID 18 whose threshold is assigned straight from
                ' DefaultThreshold, without the SafeCastToType conversion.
                HighAverageComparedToMARThreshold = cal.DefaultThreshold
                HighAverageComparedToMARWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 7)
            If cal IsNot Nothing Then
                RedeemedPriceHigherThanListPriceOrder = cal.DefaultDisplayOrder
                RedeemedPriceHigherThanListPriceThreshold = NullableExtensions.SafeCastToType(Of Integer?)(cal.DefaultThreshold)
                RedeemedPriceHigherThanListPriceWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 8)
            If cal IsNot Nothing Then
                HighPercentOfHighPricedChecksOrder = cal.DefaultDisplayOrder
                HighPercentOfHighPricedChecksThreshold = NullableExtensions.SafeCastToType(Of Integer?)(cal.DefaultThreshold)
                HighPercentOfHighPricedChecksWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 9)
            If cal IsNot Nothing Then
                HighVolumeOfWICBusinessOrder = cal.DefaultDisplayOrder
                HighVolumeOfWICBusinessThreshold = NullableExtensions.SafeCastToType(Of Integer?)(cal.DefaultThreshold)
                HighVolumeOfWICBusinessWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 10)
            If cal IsNot Nothing Then
                LowVolumeOfWICBusinessOrder = cal.DefaultDisplayOrder
                LowVolumeOfWICBusinessThreshold = NullableExtensions.SafeCastToType(Of Integer?)(cal.DefaultThreshold)
                LowVolumeOfWICBusinessWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 11)
            If cal IsNot Nothing Then
                VolumeOfWICBusinessOrder = cal.DefaultDisplayOrder
                VolumeOfWICBusinessThreshold = NullableExtensions.SafeCastToType(Of Integer?)(cal.DefaultThreshold)
                VolumeOfWICBusinessWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 12)
            If cal IsNot Nothing Then
                InappropriateVolumeChangeOrder = cal.DefaultDisplayOrder
                InappropriateVolumeChangeThreshold = NullableExtensions.SafeCastToType(Of Integer?)(cal.DefaultThreshold)
                InappropriateVolumeChangeWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 13)
            If cal IsNot Nothing Then
                HighIncreaseInVolumeOverTimeOrder = cal.DefaultDisplayOrder
                HighIncreaseInVolumeOverTimeThreshold = NullableExtensions.SafeCastToType(Of Integer?)(cal.DefaultThreshold)
                HighIncreaseInVolumeOverTimeWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 14)
            If cal IsNot Nothing Then
                HighPercentOfGeographicAreasWICBusinessOrder = cal.DefaultDisplayOrder
                HighPercentOfGeographicAreasWICBusinessThreshold = NullableExtensions.SafeCastToType(Of Integer?)(cal.DefaultThreshold)
                HighPercentOfGeographicAreasWICBusinessWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 15)
            If cal IsNot Nothing Then
                HighWICToTotalSalesRatioOrder = cal.DefaultDisplayOrder
                HighWICToTotalSalesRatioThreshold = NullableExtensions.SafeCastToType(Of Integer?)(cal.DefaultThreshold)
                HighWICToTotalSalesRatioWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 16)
            If cal IsNot Nothing Then
                HighWICToSNAPRatioOrder = cal.DefaultDisplayOrder
                HighWICToSNAPRatioThreshold = NullableExtensions.SafeCastToType(Of Integer?)(cal.DefaultThreshold)
                HighWICToSNAPRatioWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 17)
            If cal IsNot Nothing Then
                HighWICPlusSNAPToTotalSalesRatioOrder = cal.DefaultDisplayOrder
                HighWICPlusSNAPToTotalSalesRatioThreshold = NullableExtensions.SafeCastToType(Of Integer?)(cal.DefaultThreshold)
                HighWICPlusSNAPToTotalSalesRatioWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 18)
            If cal IsNot Nothing Then
                MultipleParticipantComplaintsOrder = cal.DefaultDisplayOrder
                ' From ID 18 through ID 35, every threshold is copied directly from
                ' DefaultThreshold with no conversion.
                MultipleParticipantComplaintsThreshold = cal.DefaultThreshold
                MultipleParticipantComplaintsWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 19)
            If cal IsNot Nothing Then
                CountOfSalesOutsideServiceAreaOrder = cal.DefaultDisplayOrder
                CountOfSalesOutsideServiceAreaThreshold = cal.DefaultThreshold
                CountOfSalesOutsideServiceAreaWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 20)
            If cal IsNot Nothing Then
                TotalSalesOutsideServiceAreaOrder = cal.DefaultDisplayOrder
                TotalSalesOutsideServiceAreaThreshold = cal.DefaultThreshold
                TotalSalesOutsideServiceAreaWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 21)
            If cal IsNot Nothing Then
                HighHealthRiskRedemptionOrder = cal.DefaultDisplayOrder
                HighHealthRiskRedemptionThreshold = cal.DefaultThreshold
                HighHealthRiskRedemptionWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 22)
            If cal IsNot Nothing Then
                ConsecutiveCheckNumbersOrder = cal.DefaultDisplayOrder
                ConsecutiveCheckNumbersThreshold = cal.DefaultThreshold
                ConsecutiveCheckNumbersWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 23)
            If cal IsNot Nothing Then
                HighPercentOfManualFoodInstrumentsOrder = cal.DefaultDisplayOrder
                HighPercentOfManualFoodInstrumentsThreshold = cal.DefaultThreshold
                HighPercentOfManualFoodInstrumentsWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 24)
            If cal IsNot Nothing Then
                ExcessiveNumberOfCheckErrosOrder = cal.DefaultDisplayOrder
                ExcessiveNumberOfCheckErrosThreshold = cal.DefaultThreshold
                ExcessiveNumberOfCheckErrosWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 25)
            If cal IsNot Nothing Then
                VendorWithSanctionsOrder = cal.DefaultDisplayOrder
                VendorWithSanctionsThreshold = cal.DefaultThreshold
                VendorWithSanctionsWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 26)
            If cal IsNot Nothing Then
                RecordedInvestigationsOrder = cal.DefaultDisplayOrder
                RecordedInvestigationsThreshold = cal.DefaultThreshold
                RecordedInvestigationsWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 27)
            If cal IsNot Nothing Then
                AssociationsWithKnownViolatorsOrder = cal.DefaultDisplayOrder
                AssociationsWithKnownViolatorsThreshold = cal.DefaultThreshold
                AssociationsWithKnownViolatorsWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 28)
            If cal IsNot Nothing Then
                OwnershipsWithKnownViolatorsOrder = cal.DefaultDisplayOrder
                OwnershipsWithKnownViolatorsThreshold = cal.DefaultThreshold
                OwnershipsWithKnownViolatorsWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 29)
            If cal IsNot Nothing Then
                OccurencesWithInsufficientInventoryOrder = cal.DefaultDisplayOrder
                OccurencesWithInsufficientInventoryThreshold = cal.DefaultThreshold
                OccurencesWithInsufficientInventoryWeight = cal.DefaultWeight
            End If

            ' IDs 30 and 31 use the same direct copy. If either entry is missing, the NewVendor or
            ' RandomlySelected properties keep their earlier values.
            cal = .FirstOrDefault(Function(c) c.ID = 30)
            If cal IsNot Nothing Then
                NewVendorOrder = cal.DefaultDisplayOrder
                NewVendorThreshold = cal.DefaultThreshold
                NewVendorWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 31)
            If cal IsNot Nothing Then
                RandomlySelectedOrder = cal.DefaultDisplayOrder
                RandomlySelectedThreshold = cal.DefaultThreshold
                RandomlySelectedWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 32)
            If cal IsNot Nothing Then
                MonitorVisitIssuesOrder = cal.DefaultDisplayOrder
                MonitorVisitIssuesThreshold = cal.DefaultThreshold
                MonitorVisitIssuesWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 33)
            If cal IsNot Nothing Then
                HighShelfPricesInPeerGroupOrder = cal.DefaultDisplayOrder
                HighShelfPricesInPeerGroupThreshold = cal.DefaultThreshold
                HighShelfPricesInPeerGroupWeight = cal.DefaultWeight
            End If

            cal = .FirstOrDefault(Function(c) c.ID = 34)
            If cal IsNot Nothing Then
                MissedTrainingOrder = cal.DefaultDisplayOrder
                MissedTrainingThreshold = cal.DefaultThreshold
                MissedTrainingWeight = cal.DefaultWeight
            End If

            ' ID 35 is the last lookup and copies only two values: the display order into
            ' TotalRiskOrder and the threshold into TotalRiskScoreThreshold. No weight is assigned
            ' for this entry.
            cal = .FirstOrDefault(Function(c) c.ID = 35)
            If cal IsNot Nothing Then
                TotalRiskOrder = cal.DefaultDisplayOrder
                TotalRiskScoreThreshold = cal.DefaultThreshold
            End If
        End With

        ' Called once, after the With block has closed. It therefore runs against the display
        ' orders as left by all 35 lookups, including any kept from before because their ID was
        ' missing.
        FixColumnOrder()
    End Sub
End Class
