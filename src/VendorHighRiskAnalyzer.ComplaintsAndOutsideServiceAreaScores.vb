' Scores vendors on three risk measures: complaints from multiple participants, the count of sales
' outside the service area, and total sales outside it. Each public method first zeroes its score
' on every vendor, then builds a lookup of raw values keyed by vendor ID. It joins the vendors to
' that lookup, stores the rounded value, and multiplies by Weight only the scores that reach
' Threshold. Vendors with no lookup entry keep zero, and the same list is changed in place and
' returned.
Partial Public NotInheritable Class VendorHighRiskAnalyzer

#Region "MultipleParticipantComplaints"
    Public Shared Function CalculateMultipleParticipantComplaintsScore(Vendors As List(Of VendorToVendorRiskAnalysis), Threshold As Decimal?, Weight As Decimal?, Complaints As IEnumerable(Of FoodInstrumentSummary)) As List(Of VendorToVendorRiskAnalysis)
        If Vendors IsNot Nothing AndAlso Vendors.Count > 0 Then
            Vendors.ForEach(Sub(m)
                                ' Resetting first means a vendor absent from the lookup ends with
                                ' 0, not a score left over from an earlier call.
                                m.MultipleParticipantComplaintsScore = 0
                            End Sub)

            Dim complaintsLookup = CalculateMultipleParticipantComplaintsScore(Complaints)

            ' This is an inner join, so only vendors whose ID is a lookup key get a value. Because
            ' dictionary keys are unique, each vendor matches at most once.
            Dim rslt = (From v In Vendors
                        Join c In complaintsLookup
                        On v.VendorID Equals c.Key
                        Select New With {.Vendor = v, .Value = c.Value}).ToList

            rslt.ForEach(Sub(m)
                             m.Vendor.MultipleParticipantComplaintsScore = SafeRound(m.Value)
                         End Sub)

            ' When Threshold is Nothing, no vendor is weighted. The comparison uses the already
            ' rounded score.
            Dim AboveThreshold = rslt.Where(Function(m) Threshold.HasValue AndAlso m.Vendor.MultipleParticipantComplaintsScore >= Threshold).ToList

            AboveThreshold.ForEach(Sub(m)
                                       m.Vendor.MultipleParticipantComplaintsScore = m.Vendor.MultipleParticipantComplaintsScore * Weight
                                   End Sub)
        End If

        Return Vendors
    End Function

    Private Shared Function CalculateMultipleParticipantComplaintsScore(Complaints As IEnumerable(Of FoodInstrumentSummary)) As IDictionary(Of Integer?, Double?)
        ' ToDictionary throws if two summaries share a VendorID, so Complaints must hold exactly
        ' one row per vendor. Its Part is used as the raw score unchanged.
        Return Complaints.ToDictionary(Function(m) m.VendorID,
                                       Function(m) m.Part)
    End Function
#End Region


#Region "CountOfSalesOutsideServiceAreaScore"
    Public Shared Function CalculateCountOfSalesOutsideServiceAreaScore(Vendors As List(Of VendorToVendorRiskAnalysis), Threshold As Decimal?, Weight As Decimal?, FoodInstrumentOutOfAreaSales As IEnumerable(Of FoodInstrumentSummary)) As List(Of VendorToVendorRiskAnalysis)
        If Vendors IsNot Nothing AndAlso Vendors.Count > 0 Then
            Vendors.ForEach(Sub(m)
                                m.CountOfSalesOutsideServiceAreaScore = 0
                            End Sub)

            Dim outOfAreaSalesLookup = CalculateCountOfSalesOutsideServiceAreaScore(FoodInstrumentOutOfAreaSales)

            Dim rslt = (From v In Vendors
                        Join f In outOfAreaSalesLookup
                        On v.VendorID Equals f.Key
                        Select New With {.Vendor = v, .Value = f.Value}).ToList

            rslt.ForEach(Sub(m)
                             m.Vendor.CountOfSalesOutsideServiceAreaScore = SafeRound(m.Value)
                         End Sub)

            ' For example, with Threshold 3 and Weight 2, a rounded score of 4 becomes 8, while a
            ' score of 2 stays 2.
            Dim AboveThreshold = rslt.Where(Function(m) Threshold.HasValue AndAlso m.Vendor.CountOfSalesOutsideServiceAreaScore >= Threshold).ToList

            AboveThreshold.ForEach(Sub(m)
                                       m.Vendor.CountOfSalesOutsideServiceAreaScore = m.Vendor.CountOfSalesOutsideServiceAreaScore * Weight
                                   End Sub)
        End If

        Return Vendors
    End Function

    Private Shared Function CalculateCountOfSalesOutsideServiceAreaScore(FoodInstrumentOutOfAreaSales As IEnumerable(Of FoodInstrumentSummary)) As IDictionary(Of Integer?, Double?)
        ' Unlike the complaints lookup, several rows per vendor are allowed here. Their Weight
        ' values are summed, so rows weighing 1, 1 and 2 for one vendor give Part 4.
        Return (From fi In FoodInstrumentOutOfAreaSales
                Group fi By fi.VendorID Into Part = Sum(fi.Weight)).ToDictionary(Function(m) m.VendorID,
                                                                                 Function(m) m.Part)
    End Function
#End Region

#Region "TotalSalesOutsideServiceAreaScore"
    Public Shared Function CalculateTotalSalesOutsideServiceAreaScore(Vendors As List(Of VendorToVendorRiskAnalysis), Threshold As Decimal?, Weight As Decimal?, FoodInstruments As IQueryable(Of FoodInstrument), FoodInstrumentOutOfAreaSales As IEnumerable(Of FoodInstrumentSummary)) As List(Of VendorToVendorRiskAnalysis)
        If Vendors IsNot Nothing AndAlso Vendors.Count > 0 Then
            Vendors.ForEach(Sub(m)
                                m.TotalSalesOutsideServiceAreaScore = 0
                            End Sub)

            Dim totalSalesOutOfAreaLookup = CalculateTotalSalesOutsideServiceAreaScore(FoodInstruments, FoodInstrumentOutOfAreaSales)

            Dim rslt = (From v In Vendors
                        Join f In totalSalesOutOfAreaLookup
                        On v.VendorID Equals f.Key
                        Select New With {.Vendor = v, .Value = f.Value}).ToList

            rslt.ForEach(Sub(m)
                             ' The lookup value is scaled by 100 before rounding, so a value of
                             ' 0.125 becomes 12.5.
                             m.Vendor.TotalSalesOutsideServiceAreaScore = SafeRound(Convert.ToDouble(100D) * m.Value)
                         End Sub)

            Dim AboveThreshold = rslt.Where(Function(m) Threshold.HasValue AndAlso m.Vendor.TotalSalesOutsideServiceAreaScore >= Threshold).ToList

            AboveThreshold.ForEach(Sub(m)
                                       ' Only the vendors that reached Threshold get this
                                       ' multiplication. All others keep their unweighted, rounded
                                       ' score.
                                       m.Vendor.TotalSalesOutsideServiceAreaScore = m.Vendor.TotalSalesOutsideServiceAreaScore * Weight
                                   End Sub)
        End If

        Return Vendors
    End Function
#End Region
End Class
