Imports Tormevo.Common

Partial Public NotInheritable Class VendorHighRiskAnalyzer

#Region "Food instrument scores"

    ''' <summary>
    ''' Per vendor, the largest share of one food instrument type's checks paid within one
    ''' quarter-dollar band (above 12.00 up to 12.25, above 12.25 up to 12.50 ...). For example,
    ''' 4 of a type's 10 checks paid from 12.30 to 12.50 give 0.4.
    ''' </summary>
    Private Shared Function CalculateHighPercentAtSamePriceScore(FoodInstruments As IQueryable(Of FoodInstrument)) As IDictionary(Of Integer?, Double?)
        Dim Checks = (From fi In FoodInstruments Where fi.PaidAmount IsNot Nothing Select fi.VendorID, fi.FoodInstrumentTypeID, fi.PaidAmount).ToList
        Dim Shares = From c In Checks
                     Group c By c.VendorID, c.FoodInstrumentTypeID Into TypeChecks = Group
                     From Band In TypeChecks.GroupBy(Function(m) Math.Ceiling(m.PaidAmount.Value * 4D))
                     Select VendorID, Share = Band.Count / TypeChecks.Count
        Return (From s In Shares
                Group s By s.VendorID Into g = Group
                Select VendorID, Part = CType(g.Max(Function(m) m.Share), Double?)).ToDictionary(Function(m) m.VendorID, Function(m) m.Part)
    End Function

    ''' <summary>
    ''' Per vendor, the mean relative standard deviation (StDevP / average) of the paid amounts of
    ''' each food instrument type, weighted by the type's number of checks. Amounts 8 and 12 of
    ''' one type give 2 / 10 = 0.2. Types whose average is 0 are skipped.
    ''' </summary>
    Private Shared Function CalculateHighVarianceInFormulaPriceScore(FoodInstruments As IQueryable(Of FoodInstrument)) As IDictionary(Of Integer?, Double?)
        Dim Checks = (From fi In FoodInstruments Where fi.PaidAmount IsNot Nothing Select fi.VendorID, fi.FoodInstrumentTypeID, fi.PaidAmount).ToList
        Dim Spreads = From c In Checks
                      Group CDbl(c.PaidAmount.Value) By c.VendorID, c.FoodInstrumentTypeID Into Amounts = Group
                      Let Mean = Amounts.Average()
                      Where Mean <> 0
                      Select VendorID, Part = Math.Sqrt(Amounts.Average(Function(a) (a - Mean) ^ 2)) / Mean * Amounts.Count, Weight = Amounts.Count
        Return (From s In Spreads
                Group s By s.VendorID Into g = Group
                Select VendorID, Part = CType(g.Sum(Function(m) m.Part) / g.Sum(Function(m) m.Weight), Double?)).ToDictionary(Function(m) m.VendorID, Function(m) m.Part)
    End Function

    ''' <summary>
    ''' Per vendor, the share of its checks paid above NTEValue: 12 of 40 checks above 50 give 0.3.
    ''' </summary>
    Private Shared Function CalculateHighPercentOfHighPricedChecksScore(FoodInstruments As IQueryable(Of FoodInstrument), NTEValue As Decimal?) As IDictionary(Of Integer?, Double?)
        Dim Checks = (From fi In FoodInstruments Select fi.VendorID, fi.PaidAmount).ToList
        Return (From c In Checks
                Group c By c.VendorID Into g = Group
                Select VendorID, Part = CType(g.Count(Function(m) If(m.PaidAmount > NTEValue, False)) / g.Count, Double?)).ToDictionary(Function(m) m.VendorID, Function(m) m.Part)
    End Function

    ''' <summary>
    ''' Per vendor, its paid total over the average paid total of the vendors in its peer group:
    ''' 135 against a peer-group average of 100 gives 1.35. Peer groups averaging 0 give no entry.
    ''' </summary>
    Private Shared Function CalculateHighVolumeOfWICBusinessScore(FoodInstruments As IQueryable(Of FoodInstrument)) As IDictionary(Of Integer?, Double?)
        Dim Totals = PeerGroupTotals(FoodInstruments)
        Dim PeerAverages = From t In Totals Group t By t.PeerGroupID Into Average = Average(t.Part)
        Return (From t In Totals
                Join p In PeerAverages On t.PeerGroupID Equals p.PeerGroupID
                Where p.Average <> 0
                Group t, p By t.VendorID Into g = Group
                Select VendorID, Part = g.Sum(Function(m) m.t.Part) / g.Sum(Function(m) m.p.Average)).ToDictionary(Function(m) m.VendorID, Function(m) m.Part)
    End Function

    ''' <summary>
    ''' Per vendor, the share of the vendors in its peer group whose paid total is higher than its
    ''' own, so the lowest of four vendors gives 0.75 and the highest 0.
    ''' </summary>
    Private Shared Function CalculateLowVolumeOfWICBusinessScore(FoodInstruments As IQueryable(Of FoodInstrument)) As IDictionary(Of Integer?, Double?)
        Dim Totals = PeerGroupTotals(FoodInstruments)
        Return (From t In Totals
                Group t By t.VendorID Into g = Group
                Select VendorID, Part = CType(g.Sum(Function(m) Totals.Where(Function(o) Object.Equals(o.PeerGroupID, m.PeerGroupID) AndAlso If(o.Part > m.Part, False)).Count) /
                                              g.Sum(Function(m) Totals.Where(Function(o) Object.Equals(o.PeerGroupID, m.PeerGroupID)).Count), Double?)).ToDictionary(Function(m) m.VendorID, Function(m) m.Part)
    End Function

    ''' <summary>
    ''' Each vendor's paid total (Part) within each peer group it redeemed in.
    ''' </summary>
    Private Shared Function PeerGroupTotals(FoodInstruments As IQueryable(Of FoodInstrument)) As List(Of FoodInstrumentSummary)
        Return (From fi In FoodInstruments
                Group fi By fi.PeerGroupID, fi.VendorID Into Total = Sum(fi.PaidAmount)).AsEnumerable.
                Select(Function(m) New FoodInstrumentSummary With {.PeerGroupID = m.PeerGroupID, .VendorID = m.VendorID, .Part = m.Total}).ToList
    End Function

    ''' <summary>
    ''' Per vendor, its out-of-area sales (the Part of its summary rows) over its paid total:
    ''' 25 of 100 gives 0.25.
    ''' </summary>
    Private Shared Function CalculateTotalSalesOutsideServiceAreaScore(FoodInstruments As IQueryable(Of FoodInstrument), FoodInstrumentOutOfAreaSales As IEnumerable(Of FoodInstrumentSummary)) As IDictionary(Of Integer?, Double?)
        Return ShareOfPaidTotal(FoodInstruments, FoodInstrumentOutOfAreaSales)
    End Function

    ''' <summary>
    ''' Per vendor, its high health-risk redemptions (the Part of its summary rows) over its paid
    ''' total: 27.50 of 100 gives 0.275.
    ''' </summary>
    Private Shared Function CalculateHighHealthRiskRedemptionScore(FoodInstruments As IQueryable(Of FoodInstrument), HighHealthRiskFoodInstruments As IEnumerable(Of FoodInstrumentSummary)) As IDictionary(Of Integer?, Double?)
        Return ShareOfPaidTotal(FoodInstruments, HighHealthRiskFoodInstruments)
    End Function

    ''' <summary>
    ''' The summed Part of each vendor's summary rows over the vendor's paid total. Vendors with
    ''' no paid total give no entry.
    ''' </summary>
    Private Shared Function ShareOfPaidTotal(FoodInstruments As IQueryable(Of FoodInstrument), Summary As IEnumerable(Of FoodInstrumentSummary)) As IDictionary(Of Integer?, Double?)
        Dim Totals = (From fi In FoodInstruments Group fi By fi.VendorID Into Total = Sum(fi.PaidAmount)).ToList
        Return (From s In Summary
                Group s By s.VendorID Into Part = Sum(s.Part)
                Join t In Totals On VendorID Equals t.VendorID
                Where t.Total <> 0
                Select VendorID, Share = Part / CDbl(t.Total)).ToDictionary(Function(m) m.VendorID, Function(m) m.Share)
    End Function

#End Region

#Region "Threshold and weight"

    ''' <summary>
    ''' Thresholds are whole-number percents, so a value (a fraction such as 0.25) is compared as
    ''' a percent (25). The check counts only while its Weight is above 0; a missing threshold or
    ''' value never reaches it.
    ''' </summary>
    Private Shared Function HasHighRisk(Value As Double?, Threshold As Decimal?, Weight As Decimal?) As Boolean
        Return Weight.GetValueOrDefault > 0 AndAlso If(100 * Value >= Threshold, False)
    End Function

    ''' <summary>
    ''' For the low-variance indicator, a joined vendor and value pair (an item with a Value
    ''' member) is at risk when its value as a percent is at or below the threshold (0.1 under
    ''' 12); the check counts only while its Weight is above 0.
    ''' </summary>
    Private Shared Function ThresholdTest(Item As Object, Threshold As Decimal?, Weight As Decimal?) As Boolean
        Return Weight.GetValueOrDefault > 0 AndAlso If(100 * Item.Value <= Threshold, False)
    End Function

    ''' <summary>
    ''' True when the value as a percent is above the threshold: 0.25 exceeds 20 but not 25.
    ''' </summary>
    Private Shared Function ExceedsThreshold(Value As Double?, Threshold As Decimal?) As Boolean
        Return If(100 * Value > Threshold, False)
    End Function

    Private Shared Function HighRiskScoreGreaterThanThreshold(Value As Double?, Threshold As Decimal?) As Boolean
        Return ExceedsThreshold(Value, Threshold)
    End Function

    ''' <summary>
    ''' The weighted high-risk score: the value as a rounded percent times Weight, so 0.25 with
    ''' weight 2 gives 50.
    ''' </summary>
    Private Shared Function HighRiskScoreGreaterThanThresholdValue(Value As Double?, Weight As Decimal?) As Decimal?
        Return SafeRound(100D * Value) * Weight
    End Function

    ''' <summary>
    ''' Adds the indicator's Weight to the vendor's total high-risk assessment.
    ''' </summary>
    Private Shared Sub ApplyWeight(Vendor As VendorToVendorRiskAnalysis, Weight As Decimal?)
        Vendor.TotalHighRiskAssessment += Weight.GetValueOrDefault
    End Sub

    ''' <summary>
    ''' Adds to the vendor's total the value as a percent, weighted as a percent and taken relative
    ''' to the threshold, as the volume scores are: 0.25 with weight 10 and threshold 50 gives
    ''' 25 × 10 × 0.01 / 50 = 0.05. A zero threshold leaves the weighted percent undivided.
    ''' </summary>
    Private Shared Sub RecalculatePercents(Vendor As VendorToVendorRiskAnalysis, Value As Double?, Threshold As Decimal?, Weight As Decimal?)
        Vendor.TotalHighRiskAssessment += SafeRound((100 * Value * Weight * 0.01).DivideUnless0(Threshold)).GetValueOrDefault
    End Sub

    Private Shared Sub CalculateHighHealthRiskRedemptionAmount(Value As Double?, ByRef ExceptionDetails As String, Description As String, ByRef Amount As Decimal?, ByRef Count As Integer, Weight As Decimal?)
        CalculateExceptionAmount(Value, ExceptionDetails, Description, Amount, Count, Weight)
    End Sub

    Private Shared Sub CalculateConsecutiveCheckNumbersAmount(Value As Double?, ByRef ExceptionDetails As String, Description As String, ByRef Amount As Decimal?, ByRef Count As Integer, Weight As Decimal?)
        CalculateExceptionAmount(Value, ExceptionDetails, Description, Amount, Count, Weight)
    End Sub

    ''' <summary>
    ''' The amount is the weighted score (0.275 with weight 2 gives 55), the vendor counts one
    ''' more exception, and its details name the kind of exception once.
    ''' </summary>
    Private Shared Sub CalculateExceptionAmount(Value As Double?, ByRef ExceptionDetails As String, Description As String, ByRef Amount As Decimal?, ByRef Count As Integer, Weight As Decimal?)
        Amount = HighRiskScoreGreaterThanThresholdValue(Value, Weight)
        Count += 1
        If String.IsNullOrEmpty(ExceptionDetails) Then
            ExceptionDetails = Description
        ElseIf Not ExceptionDetails.Split({", "}, StringSplitOptions.None).Contains(Description) Then
            ExceptionDetails &= ", " & Description
        End If
    End Sub

#End Region

#Region "Data loaders"

    ''' <summary>
    ''' The base set of vendors as empty analyses, narrowed by the filter's lists (a missing or
    ''' empty list leaves its field open) and StateID. Each vendor is taken with its latest
    ''' authorization status, its active operation and that operation's latest peer group
    ''' assignment.
    ''' </summary>
    Private Shared Function GetVendors(DataService As IDataService, Filter As VendorHighRiskAnalysisFilter) As List(Of VendorToVendorRiskAnalysis)
        Using db As New VendorContext(DataService)
            Dim Rows = (From v In db.Vendors
                        Let Status = (From a In db.VendorAuthorizations Where a.VendorID = v.ID Order By a.ApplicationDate Descending Select CType(a.VendorAuthorizationStatusID, Integer?)).FirstOrDefault
                        Let Op = (From o In db.VendorOperations Where o.VendorID = v.ID AndAlso o.IsActive Order By o.ID Descending).FirstOrDefault
                        Let Pga = (From a In db.PeerGroupAssignments Where a.VendorOperationID = Op.ID Order By a.AssignedDate Descending).FirstOrDefault
                        Select v.ID, v.Name, v.VendorStoreTypeID, Status, PeerGroupID = CType(Pga.PeerGroupID, Integer?), Pga.GeographicAreaID, Op.FormulaSupplierID,
                               States = From s In db.VendorOperationToStates Where s.VendorOperationID = Op.ID Select s.StateID).ToList
            Dim Wanted = Function(IDs As List(Of Integer), ID As Integer?) IDs Is Nothing OrElse IDs.Count = 0 OrElse (ID.HasValue AndAlso IDs.Contains(ID.Value))
            Return (From r In Rows
                    Where Not (Filter.ExcludeVendorStatusIDs IsNot Nothing AndAlso r.Status.HasValue AndAlso Filter.ExcludeVendorStatusIDs.Contains(r.Status.Value)) AndAlso
                          Wanted(Filter.PeerGroupIDs, r.PeerGroupID) AndAlso Wanted(Filter.GeographicAreaIDs, r.GeographicAreaID) AndAlso
                          Wanted(Filter.StoreTypeIDs, r.VendorStoreTypeID) AndAlso Wanted(Filter.FormulaSupplierIDs, r.FormulaSupplierID) AndAlso
                          (Not Filter.StateID.HasValue OrElse r.States.Contains(Filter.StateID.Value))
                    Select New VendorToVendorRiskAnalysis With {.VendorID = r.ID, .Name = r.Name, .PeerGroupID = r.PeerGroupID.GetValueOrDefault,
                        .GeographicAreaID = r.GeographicAreaID.GetValueOrDefault, .StoreTypeID = r.VendorStoreTypeID, .FormulaSupplierID = r.FormulaSupplierID.GetValueOrDefault}).ToList
        End Using
    End Function

    ''' <summary>
    ''' Flags in place, as GetHighRiskFlags does, the vendors with an investigation open at any
    ''' time in the range (opened by its end, not closed before its start), with their number.
    ''' </summary>
    Private Shared Function GetUnderInvestigationFlags(Vendors As List(Of VendorToVendorRiskAnalysis), DataService As IDataService, StartDate As Date?, EndDate As Date?) As List(Of VendorToVendorRiskAnalysis)
        Dim MinDate As Date = FixStartDate(StartDate)
        Dim MaxDate As Date = FixEndDate(EndDate)
        Using db As New VendorContext(DataService)
            Dim Counts = (From i In db.Investigations
                          Where i.OpenedDate <= MaxDate AndAlso (Not i.ClosedDate.HasValue OrElse MinDate <= i.ClosedDate)
                          Group i By i.VendorID Into Count()).ToDictionary(Function(m) m.VendorID, Function(m) m.Count)
            Vendors.Where(Function(v) Counts.ContainsKey(v.VendorID)).ToList.ForEach(Sub(v)
                                                                                         v.UnderInvestigation = True
                                                                                         v.NumberOfInvestigations = Counts(v.VendorID)
                                                                                     End Sub)
        End Using
        Return Vendors
    End Function

    ''' <summary>
    ''' The chosen food instrument types that exist, or every type when none is chosen.
    ''' </summary>
    Private Shared Function GetFoodInstrumentTypeIDs(dbo As FoodContext, FoodInstrumentTypeIDs As List(Of Integer)) As List(Of Integer)
        If FoodInstrumentTypeIDs Is Nothing OrElse FoodInstrumentTypeIDs.Count = 0 Then Return dbo.FoodInstrumentTypes.Select(Function(t) t.ID).ToList
        Return dbo.FoodInstrumentTypes.Where(Function(t) FoodInstrumentTypeIDs.Contains(t.ID)).Select(Function(t) t.ID).ToList
    End Function

    ''' <summary>
    ''' The food instruments of GetFoodInstruments that hold formula, a subcategory of food
    ''' category 21, 31 or 41. The query is deferred like theirs.
    ''' </summary>
    Private Shared Function GetFormulaFoodInstruments(dbo As FoodContext, StartDate As Date?, EndDate As Date?, FITypes As List(Of Integer)) As IQueryable(Of FoodInstrument)
        Dim FormulaCategoryCodes = {"21", "31", "41"}
        Return From fi In GetFoodInstruments(dbo, StartDate, EndDate, FITypes)
               Where dbo.FoodInstrumentDetails.Any(Function(d) d.FoodInstrumentID = fi.ID AndAlso FormulaCategoryCodes.Contains(d.FoodSubcategory.FoodCategory.CategoryCode.Trim()))
    End Function

    ''' <summary>
    ''' The vendor operations whose sales year lies in the years of the range, reaching back one
    ''' year as the yearly food instrument summaries do.
    ''' </summary>
    Private Shared Function GetVendorOperationsBySalesYear(DataService As IDataService, StartDate As Date?, EndDate As Date?) As IEnumerable(Of VendorOperation)
        Dim MinYear As Integer = FixStartDate(StartDate, True).Year
        Dim MaxYear As Integer = FixEndDate(EndDate, True).Year
        Using db As New VendorContext(DataService)
            Return (From o In db.VendorOperations.Where(Function(o) o.SalesYear IsNot Nothing).AsEnumerable
                    Where MinYear <= Val(o.SalesYear) AndAlso Val(o.SalesYear) <= MaxYear).ToList
        End Using
    End Function

    ''' <summary>
    ''' One row per vendor and month with its paid total in Part and its checks in Weight.
    ''' YearQuarter is the year plus a quarter step (May 2023 gives 2023.25), so the quarter
    ''' before is 0.25 less.
    ''' </summary>
    Private Shared Function GetInappropriateVolumeChange(dbo As FoodContext, StartDate As Date?, EndDate As Date?, FITypes As List(Of Integer)) As IEnumerable(Of FoodInstrumentSummary)
        Return (From fi In GetFoodInstruments(dbo, StartDate, EndDate, FITypes)
                Group fi By fi.VendorID, fi.PaidDate.Value.Year, fi.PaidDate.Value.Month Into Part = Sum(fi.PaidAmount), Weight = Count()).AsEnumerable.
                Select(Function(m) New FoodInstrumentSummary With {.VendorID = m.VendorID, .Year = m.Year, .Quarter = (m.Month + 2) \ 3,
                    .YearQuarter = m.Year + ((m.Month + 2) \ 3 - 1) / 4, .Part = m.Part, .Weight = m.Weight}).ToList
    End Function

    ''' <summary>
    ''' Complaints about a vendor made by a participant (a family or an individual) whose
    ''' incident lies in the range; Part counts them per vendor.
    ''' </summary>
    Private Shared Function GetVendorComplaints(DataService As IDataService, StartDate As Date?, EndDate As Date?) As IEnumerable(Of FoodInstrumentSummary)
        Dim MinDate As Date = FixStartDate(StartDate)
        Dim MaxDate As Date = FixEndDate(EndDate)
        Using db As New VendorContext(DataService)
            Return (From c In db.CustomerServiceIssues
                    Where MinDate <= c.IncidentDate AndAlso c.IncidentDate <= MaxDate AndAlso c.CustomerServiceIssueComplainee.VendorID IsNot Nothing AndAlso
                          (c.CustomerServiceIssueComplainer.FamilyID IsNot Nothing OrElse c.CustomerServiceIssueComplainer.IndividualID IsNot Nothing)
                    Group c By c.CustomerServiceIssueComplainee.VendorID Into Count()
                    Select New FoodInstrumentSummary With {.VendorID = VendorID, .Part = Count}).ToList
        End Using
    End Function

    ''' <summary>
    ''' One row (Weight 1) for each food instrument of GetFoodInstruments issued from a manual
    ''' template.
    ''' </summary>
    Private Shared Function GetManualFoodInstrumentsSummary(dbo As FoodContext, StartDate As Date?, EndDate As Date?, FITypes As List(Of Integer)) As IEnumerable(Of FoodInstrumentSummary)
        Return (From fi In GetFoodInstruments(dbo, StartDate, EndDate, FITypes)
                Where fi.ManualTemplateID IsNot Nothing
                Select New FoodInstrumentSummary With {.VendorID = fi.VendorID, .Weight = 1}).ToList
    End Function

    ''' <summary>
    ''' Reconciliation exceptions dated in the range on food instruments of the given types;
    ''' Weight counts them per vendor.
    ''' </summary>
    Private Shared Function GetExceptionChecksSummary(DataService As IDataService, StartDate As Date?, EndDate As Date?, FITypes As List(Of Integer)) As IEnumerable(Of FoodInstrumentSummary)
        Dim MinDate As Date = FixStartDate(StartDate)
        Dim MaxDate As Date = FixEndDate(EndDate)
        Using db As New VendorContext(DataService)
            Return (From e In db.FoodInstrumentReconciliationExceptions
                    Join fi In db.FoodInstruments On e.FoodInstrumentID Equals CType(fi.ID, Integer?)
                    Where MinDate <= e.ExceptionDate AndAlso e.ExceptionDate <= MaxDate AndAlso fi.VendorID IsNot Nothing AndAlso FITypes.Contains(fi.FoodInstrumentTypeID)
                    Group fi By fi.VendorID Into Count()
                    Select New FoodInstrumentSummary With {.VendorID = VendorID, .Weight = Count}).ToList
        End Using
    End Function

    ''' <summary>
    ''' Assessed violations dated in the range and not overturned that carry a sanction (a fine,
    ''' sanction points or a disqualification); Weight counts them per vendor.
    ''' </summary>
    Private Shared Function GetVendorsWithSanctions(DataService As IDataService, StartDate As Date?, EndDate As Date?) As IEnumerable(Of FoodInstrumentSummary)
        Dim MinDate As Date = FixStartDate(StartDate)
        Dim MaxDate As Date = FixEndDate(EndDate)
        Using db As New VendorContext(DataService)
            Return (From vv In db.VendorViolations
                    Where MinDate <= vv.Date AndAlso vv.Date <= MaxDate AndAlso vv.IsAssessed AndAlso Not If(vv.Overturned, False) AndAlso
                          (vv.Fine > 0 OrElse vv.SanctionPoints > 0 OrElse vv.DisqualificationPeriod > 0 OrElse If(vv.PermanentDisqualification, False))
                    Group vv By vv.VendorID Into Count()
                    Select New FoodInstrumentSummary With {.VendorID = VendorID, .Weight = Count}).ToList
        End Using
    End Function

    ''' <summary>
    ''' Violations recorded through an investigation, dated in the range and not overturned;
    ''' Weight counts them per vendor.
    ''' </summary>
    Private Shared Function GetViolationSummary(DataService As IDataService, StartDate As Date?, EndDate As Date?) As IEnumerable(Of FoodInstrumentSummary)
        Dim MinDate As Date = FixStartDate(StartDate)
        Dim MaxDate As Date = FixEndDate(EndDate)
        Using db As New VendorContext(DataService)
            Return (From vv In db.VendorViolations
                    Where MinDate <= vv.Date AndAlso vv.Date <= MaxDate AndAlso vv.InvestigationID IsNot Nothing AndAlso Not If(vv.Overturned, False)
                    Group vv By vv.VendorID Into Count()
                    Select New FoodInstrumentSummary With {.VendorID = VendorID, .Weight = Count}).ToList
        End Using
    End Function

    ''' <summary>
    ''' Vendors tied to other vendors with a violation on or before EndDate (not overturned): by a
    ''' shared physical address for an association, by a shared owner otherwise. Weight counts the
    ''' violating vendors tied to each vendor.
    ''' </summary>
    Private Shared Function GetVendorParentViolationSummary(DataService As IDataService, EndDate As Date?, isAssociation As Boolean) As IEnumerable(Of FoodInstrumentSummary)
        Dim MaxDate As Date = FixEndDate(EndDate)
        Using db As New VendorContext(DataService)
            Dim Violators = From vv In db.VendorViolations Where vv.Date <= MaxDate AndAlso Not If(vv.Overturned, False) Select vv.VendorID
            Dim Links = If(isAssociation,
                           db.VendorToPhysicalAddresses.Join(db.VendorToPhysicalAddresses, Function(a) a.AddressID, Function(b) b.AddressID, Function(a, b) New With {a.VendorID, .OtherID = b.VendorID}),
                           db.VendorToVendorOwners.Join(db.VendorToVendorOwners, Function(a) a.VendorOwnerID, Function(b) b.VendorOwnerID, Function(a, b) New With {a.VendorID, .OtherID = b.VendorID}))
            Return (From l In Links
                    Where l.OtherID <> l.VendorID AndAlso Violators.Contains(l.OtherID)
                    Select l.VendorID, l.OtherID Distinct
                    Group By VendorID Into Count()
                    Select New FoodInstrumentSummary With {.VendorID = VendorID, .Weight = Count}).ToList
        End Using
    End Function

    ''' <summary>
    ''' Inventory surveys completed on or before EndDate with an item short of its requirement;
    ''' Weight counts them per vendor.
    ''' </summary>
    Private Shared Function GetOccurencesWithInsufficientInventory(DataService As IDataService, EndDate As Date?) As IEnumerable(Of FoodInstrumentSummary)
        Dim MaxDate As Date = FixEndDate(EndDate)
        Using db As New VendorContext(DataService)
            Return (From s In db.InventorySurveys
                    Where s.CompletedDate <= MaxDate AndAlso db.InventorySurveyDetails.Any(Function(d) d.InventorySurveyID = s.ID AndAlso Not d.MeetRequirement)
                    Group s By s.VendorID Into Count()
                    Select New FoodInstrumentSummary With {.VendorID = VendorID, .Weight = Count}).ToList
        End Using
    End Function

    ''' <summary>
    ''' Vendors whose first authorization took effect in the range, with Weight 1.
    ''' </summary>
    Private Shared Function GetNewVendors(DataService As IDataService, StartDate As Date?, EndDate As Date?) As IEnumerable(Of FoodInstrumentSummary)
        Dim MinDate As Date = FixStartDate(StartDate)
        Dim MaxDate As Date = FixEndDate(EndDate)
        Using db As New VendorContext(DataService)
            Return (From a In db.VendorAuthorizations
                    Where a.EffectiveDate IsNot Nothing
                    Group a By a.VendorID Into FirstEffectiveDate = Min(a.EffectiveDate)
                    Where MinDate <= FirstEffectiveDate AndAlso FirstEffectiveDate <= MaxDate
                    Select New FoodInstrumentSummary With {.VendorID = VendorID, .Weight = 1}).ToList
        End Using
    End Function

    ''' <summary>
    ''' Monitoring visits in the range with an applicable observation that was not met; Weight
    ''' counts them per vendor.
    ''' </summary>
    Private Shared Function GetMonitoringVisitIssues(DataService As IDataService, StartDate As Date?, EndDate As Date?) As IEnumerable(Of FoodInstrumentSummary)
        Dim MinDate As Date = FixStartDate(StartDate)
        Dim MaxDate As Date = FixEndDate(EndDate)
        Using db As New VendorContext(DataService)
            Return (From mv In db.MonitoringVisits
                    Where mv.VendorID IsNot Nothing AndAlso MinDate <= mv.DateOfVisit AndAlso mv.DateOfVisit <= MaxDate AndAlso
                          db.MonitoringVisitObservations.Any(Function(o) o.MonitoringVisitID = mv.ID AndAlso Not o.IsNA AndAlso Not o.IsObserved)
                    Group mv By mv.VendorID Into Count()
                    Select New FoodInstrumentSummary With {.VendorID = VendorID, .Weight = Count}).ToList
        End Using
    End Function

    ''' <summary>
    ''' Per vendor, the share of its surveyed items priced above its peer group's average price
    ''' for the same UPC, over the price surveys dated in the range. Vendors with no such item
    ''' are left out.
    ''' </summary>
    Private Shared Function GetHighShelfPricesInPeerGroups(DataService As IDataService, StartDate As Date?, EndDate As Date?) As IEnumerable(Of FoodInstrumentSummary)
        Dim MinDate As Date = FixStartDate(StartDate)
        Dim MaxDate As Date = FixEndDate(EndDate)
        Using db As New VendorContext(DataService)
            Dim Prices = (From ps In db.PriceSurveys
                          Join pu In db.PriceSurveyUpcs On ps.ID Equals pu.PriceSurveyID
                          Where MinDate <= ps.SurveyDate AndAlso ps.SurveyDate <= MaxDate AndAlso Not pu.IsExcluded
                          Select ps.VendorID, ps.VendorPeerGroupId, pu.UpcID, pu.SurveyPrice).ToList
            Dim PeerAverages = From p In Prices Group p By p.VendorPeerGroupId, p.UpcID Into Average = Average(p.SurveyPrice)
            Return (From p In Prices
                    Join a In PeerAverages On p.VendorPeerGroupId Equals a.VendorPeerGroupId And p.UpcID Equals a.UpcID
                    Group p, a By p.VendorID Into g = Group
                    Let Part = g.Count(Function(m) m.p.SurveyPrice > m.a.Average) / g.Count
                    Where Part > 0
                    Select New FoodInstrumentSummary With {.VendorID = VendorID, .Part = Part}).ToList
        End Using
    End Function

#End Region

#Region "Instance grading and bulk analyses"

    ''' <summary>
    ''' The vendors one analyzer instance grades, the MAR set each vendor's checks fall in and the
    ''' checks counted per set. The Grade methods read these and write the vendors' scores.
    ''' </summary>
    Private Property VendorToVendorRiskAnalysisCollection As New List(Of VendorToVendorRiskAnalysis)
    Private Property PeerGroupSetCollection As New List(Of PeerGroupSet)
    Private Property CountBySetCollection As New List(Of CountBySet)

    ''' <summary>
    ''' A vendor's place in a MAR set.
    ''' </summary>
    Private Class PeerGroupSet
        Public Property SetID As Integer
        Public Property VendorID As Integer?
    End Class

    ''' <summary>
    ''' The checks of one MAR set: how many there are (Count) and how many were priced against the
    ''' MAR (MAR_Count), their average price and the MAR amount, and the kind of items.
    ''' </summary>
    Private Class CountBySet
        Public Property SetID As Integer
        Public Property Count As Integer
        Public Property MAR_Count As Integer
        Public Property AveragePrice As Double?
        Public Property MAR_Amount As Double?
        Public Property IsFruitVeg As Boolean
        Public Property IsHousePriced As Boolean
    End Class

    ''' <summary>
    ''' Per vendor, how far its average price lies from the average of all sets' average prices,
    ''' relative to that average: 9 against 10 gives 0.1, so a low value means prices close to the
    ''' peers'.
    ''' </summary>
    Private Function GradeForLowVarianceInVendorMARPeerGroup() As Dictionary(Of Integer?, Double?)
        Dim PeerAverage As Double = If(CountBySetCollection.Average(Function(c) c.AveragePrice), 0)
        Return (From ps In PeerGroupSetCollection
                Join c In CountBySetCollection On ps.SetID Equals c.SetID
                Where c.AveragePrice.HasValue AndAlso PeerAverage <> 0
                Group c By ps.VendorID Into g = Group
                Select VendorID, Part = CType(g.Average(Function(m) Math.Abs(m.AveragePrice.Value - PeerAverage)) / PeerAverage, Double?)).ToDictionary(Function(m) m.VendorID, Function(m) m.Part)
    End Function

    ''' <summary>
    ''' Per vendor, how far below the MAR amount its average price lies, relative to the MAR
    ''' amount: 9 against 10 gives 0.1. Sets without a positive MAR amount are skipped.
    ''' </summary>
    Private Function GradeForLowVarianceInMARRange() As Dictionary(Of Integer?, Double?)
        Return (From ps In PeerGroupSetCollection
                Join c In CountBySetCollection On ps.SetID Equals c.SetID
                Where c.MAR_Amount > 0
                Group c By ps.VendorID Into g = Group
                Select VendorID, Part = g.Average(Function(m) (m.MAR_Amount - m.AveragePrice) / m.MAR_Amount)).ToDictionary(Function(m) m.VendorID, Function(m) m.Part)
    End Function

    ''' <summary>
    ''' Per vendor, the share of its house-priced (value-for-money) checks whose average price is
    ''' the MAR amount. Vendors without house-priced checks get no entry.
    ''' </summary>
    Private Function GradeForValueForMoneyAtSamePrice() As Dictionary(Of Integer?, Double?)
        Return (From ps In PeerGroupSetCollection
                Join c In CountBySetCollection On ps.SetID Equals c.SetID
                Where c.IsHousePriced
                Group c By ps.VendorID Into g = Group
                Where g.Sum(Function(m) m.Count) > 0
                Select VendorID, Part = CType(g.Where(Function(m) If(m.AveragePrice = m.MAR_Amount, False)).Sum(Function(m) m.Count) / g.Sum(Function(m) m.Count), Double?)).ToDictionary(Function(m) m.VendorID, Function(m) m.Part)
    End Function

    ''' <summary>
    ''' Per vendor, the share of its checks in sets whose average price is above the MAR amount:
    ''' 30 of 120 checks gives 0.25.
    ''' </summary>
    Private Function GradeForFoodInstrumentsWithHighAveragePrice() As Dictionary(Of Integer?, Double?)
        Return (From ps In PeerGroupSetCollection
                Join c In CountBySetCollection On ps.SetID Equals c.SetID
                Group c By ps.VendorID Into g = Group
                Where g.Sum(Function(m) m.Count) > 0
                Select VendorID, Part = CType(g.Where(Function(m) If(m.AveragePrice > m.MAR_Amount, False)).Sum(Function(m) m.Count) / g.Sum(Function(m) m.Count), Double?)).ToDictionary(Function(m) m.VendorID, Function(m) m.Part)
    End Function

    ''' <summary>
    ''' Per vendor, the share of its checks priced against the listed MAR (MAR_Count) that lie in
    ''' sets whose average price is above the listed amount.
    ''' </summary>
    Private Function GradeForFoodInstrumentPricesHigherThanListedPriceInWIC() As Dictionary(Of Integer?, Double?)
        Return (From ps In PeerGroupSetCollection
                Join c In CountBySetCollection On ps.SetID Equals c.SetID
                Group c By ps.VendorID Into g = Group
                Where g.Sum(Function(m) m.MAR_Count) > 0
                Select VendorID, Part = CType(g.Where(Function(m) If(m.AveragePrice > m.MAR_Amount, False)).Sum(Function(m) m.MAR_Count) / g.Sum(Function(m) m.MAR_Count), Double?)).ToDictionary(Function(m) m.VendorID, Function(m) m.Part)
    End Function

    ''' <summary>
    ''' The context and the yearly food instrument summaries that PerformRiskAnalysesForAllVendors
    ''' reads. Nothing calls that method, so nothing sets them yet.
    ''' </summary>
    Private Shared Property DbContext As VendorContext
    Private Shared Property DataSource As FoodInstrumentSummarySource

    ''' <summary>
    ''' The food instruments of one analysis, read as the yearly summaries of GetFoodInstrumentYears.
    ''' </summary>
    Private NotInheritable Class FoodInstrumentSummarySource
        Private ReadOnly m_Context As FoodContext
        Private ReadOnly m_StartDate As Date?
        Private ReadOnly m_EndDate As Date?
        Private ReadOnly m_FITypes As List(Of Integer)

        Public Sub New(Context As FoodContext, StartDate As Date?, EndDate As Date?, FITypes As List(Of Integer))
            m_Context = Context
            m_StartDate = StartDate
            m_EndDate = EndDate
            m_FITypes = FITypes
        End Sub

        Public Function GetFoodInstrumentSummaries() As IEnumerable(Of FoodInstrumentSummary)
            Return GetFoodInstrumentYears(m_Context, m_StartDate, m_EndDate, m_FITypes)
        End Function
    End Class

#End Region

End Class
