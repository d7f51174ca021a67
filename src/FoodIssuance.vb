Imports Tormevo.Model.Lookup

''' <summary>
''' Creates a Food Instrument
''' </summary>
''' <remarks></remarks>
Public Class FoodIssuance

    ''' <summary>
    ''' Walks the members in the order given and merges the quantities from their current
    ''' prescriptions into one list, mostly keyed by food subcategory. FDTU selects the
    ''' prescription, the infant's food age and which subcategories are active; LDTU selects the
    ''' participation month for alternates and is tested against the Cvb override window;
    ''' TheoreticalFDTU with LDTU only sets the proration day count. IsProration decides whether the
    ''' percentage is applied; when it is False the percentage is still looked up, but no path
    ''' applies it.
    ''' </summary>
    Private Shared Function GetFamilyFoodIssuanceAggregation(FoodIssuanceMembers As IList(Of FoodInstrumentIssuance), MonthIndex As Integer, FDTU As Date, LDTU As Date, IssueDate As Date, IsProration As Boolean, TheoreticalFDTU As Date) As IList(Of FoodIssuanceAggregation)
        Dim _FamilyFoodInstrumentAggregations As New List(Of FoodIssuanceAggregation)
        ' The value -1 means the rule has not been looked up yet, so the proration rule is fetched
        ' at most once per call, and only when some member passes the filter below; a family with
        ' no qualifying member never queries the data service for it.
        Dim _ProrationPercentage As Decimal = -1
        For Each _FoodInstrumentIssuance As FoodInstrumentIssuance In FoodIssuanceMembers
            ' A member is skipped only when
            ' IsMomOf6MonthOldThatGetsTooMuchFormulaForThemToReceiveFood is set and either
            ' ParticipantRelationshipBeginsInMonthX is -1 or MonthIndex has reached it. For
            ' example, with the flag set and a value of 3, months 0 to 2 still get food and month
            ' 3 onward does not. Because Or and And evaluate both sides, every property in this
            ' test is read even when the first part already decides it.
            If Not _FoodInstrumentIssuance.IsMomOf6MonthOldThatGetsTooMuchFormulaForThemToReceiveFood Or (Not _FoodInstrumentIssuance.ParticipantRelationshipBeginsInMonthX = -1 And MonthIndex < _FoodInstrumentIssuance.ParticipantRelationshipBeginsInMonthX) Then
                If _ProrationPercentage = -1 Then
                    ' The rule is chosen by the inclusive day count from TheoreticalFDTU to LDTU.
                    ' When no rule is found the percentage becomes 1, which the regular and
                    ' or-option paths skip entirely, while both formula paths still pass it
                    ' through ApplyProrationRules and so still round.
                    Dim rule As ProrationRule = GetProrationRule(TheoreticalFDTU, LDTU)
                    If rule IsNot Nothing Then
                        _ProrationPercentage = rule.ProrationPercentage
                    Else
                        _ProrationPercentage = 1
                    End If
                End If
                Dim _Infant As Child = Nothing
                Dim AgeInMonths As Integer
                If TypeOf _FoodInstrumentIssuance.Individual Is Child Then
                    Dim chld As Child = _FoodInstrumentIssuance.Individual
                    If chld.WicCategory = Model.WicCategory.I Then
                        _Infant = chld
                        ' FoodAgeInMonths is measured at FDTU, and the infant formula path later
                        ' keeps only the MonthFormula whose Month equals this value.
                        AgeInMonths = New Age(chld.DateOfBirth, FDTU).FoodAgeInMonths
                    End If
                End If
                ' A member with no prescription on FDTU contributes nothing and is not treated as
                ' an error.
                Dim _FoodPrescription As FoodPrescription = _FoodInstrumentIssuance.RetrieveFoodPrescription(FDTU)
                If _FoodPrescription IsNot Nothing Then
                    ' Lines with zero or negative quantity and lines whose subcategory is inactive
                    ' on FDTU are dropped here, so none of the paths below ever sees them.
                    Dim _FoodPrescriptionDetails As List(Of FoodPrescriptionDetail) = _FoodPrescription.GetFoodPrescriptionDetails().Where(Function(_FPD As FoodPrescriptionDetail) _FPD.Quantity > 0 And _FPD.FoodSubcategory.GetIsActive(FDTU)).ToList()
                    For Each _FpDetail As FoodPrescriptionDetail In _FoodPrescriptionDetails
                        With _FpDetail
                            ' The order of these tests fixes precedence: an or-option line never
                            ' reaches the formula paths even when its subcategory is formula, and
                            ' infant formula is tested before formula in general.
                            If _FpDetail.IsOrOptionSelected Then
                                UpdateFamilyIssuanceAggregationsForOrOptionSelection(_FamilyFoodInstrumentAggregations, .FoodSubcategory,
                                                                                     .Quantity,
                                                                                     IsProration, _ProrationPercentage)
                            ElseIf _Infant IsNot Nothing AndAlso .FoodSubcategory.IsFormula Then
                                ' Infant formula quantity comes from FormulaCalculation for the
                                ' infant's food age month, using the prescription's formula-given
                                ' amount, rather than from the line's Quantity directly.
                                UpdateFamilyIssuanceAggregationsForInfantFormula(_FamilyFoodInstrumentAggregations, _FpDetail,
                                                                                 IsProration, _ProrationPercentage,
                                                                                 _Infant, _Infant.ActiveCertification,
                                                                                 AgeInMonths, _FoodPrescription.FoodClassification.ctFormulaGivenAmountID, FDTU, IssueDate)
                            ' Formula for anyone who is not an infant is converted to whole cases
                            ' and appended as its own entry, never merged, carrying the line's
                            ' alternate funding source.
                            ElseIf .FoodSubcategory.IsFormula Then
                                'Clients with High Phen will receive a WIC FI (RFO) for formula.
                                'They may also receive a high phe CSFP FI.
                                'High Phen formulas are provided by the state and should not be calculated based on WIC formulas. 
                                'So we're adding to the family issuance aggregations for that benefit without MonthFormula calculations.
                                AddFormulaToFamilyIssuanceAggregations(_FamilyFoodInstrumentAggregations, FDTU, IssueDate, _FpDetail, IsProration, _ProrationPercentage)
                            Else
                                ' fsc starts as the prescribed subcategory and is swapped only
                                ' when an alternate is selected and the subcategory names an
                                ' AlternateSubcategory.
                                Dim fsc As FoodSubcategory = .FoodSubcategory
                                If .IsAlternateSelected Then
                                    If .FoodSubcategory.AlternateSubcategory IsNot Nothing Then
                                        ' Alternation follows the participation month containing
                                        ' LDTU: an even month number uses AlternateSubcategory and
                                        ' an odd one uses the ID returned by
                                        ' FoodPrescriptionDetail.ConvertFoodSubcategoryIDBack, so
                                        ' a month of 4 issues the alternate and a month of 5 the
                                        ' other subcategory.
                                        Dim ParticipationMonth As Integer = Tormevo.Model.ParticipationMonth.GetParticipationMonth(LDTU).Month
                                        If ParticipationMonth Mod 2 = 0 Then
                                            fsc = FoodSubcategory.GetFoodSubcategory(.FoodSubcategory.AlternateSubcategory)
                                        Else
                                            fsc = FoodSubcategory.GetFoodSubcategory(FoodPrescriptionDetail.ConvertFoodSubcategoryIDBack(.FoodSubcategory.ID))
                                        End If
                                    End If
                                End If
                                ' QtyIssued starts as the prescribed quantity and is replaced only
                                ' for cash value lines whose LDTU falls inside the configured
                                ' override window.
                                Dim QtyIssued As Decimal = _FpDetail.Quantity
                                ' The test uses fsc, so it is judged on the subcategory after any
                                ' alternate swap.
                                If fsc.IsFruitAndVegetablesCashValue Then
                                    ' MaxValue and MinValue make the window empty by default, so
                                    ' if reading the start date throws, the window test below
                                    ' fails and the prescribed quantity stands.
                                    Dim startDate As Date = Date.MaxValue
                                    Dim endDate As Date = Date.MinValue
                                    ' The category for the override comes from the individual's
                                    ' GetWICCategory, while the P branch below reads the pregnancy
                                    ' from the member's certification.
                                    Dim wicCategory As Model.WicCategory = _FoodInstrumentIssuance.Individual.GetWICCategory()
                                    ' Each override quantity defaults to the prescribed quantity,
                                    ' so if the setting reads stop part way the line keeps its own
                                    ' quantity rather than zero.
                                    Dim CvbQuantity As Decimal = _FpDetail.Quantity
                                    Dim MM8_Quantity As Decimal = _FpDetail.Quantity
                                    Dim MM9_Quantity As Decimal = _FpDetail.Quantity
                                    Dim MM10_Quantity As Decimal = _FpDetail.Quantity
                                    Dim MM11_Quantity As Decimal = _FpDetail.Quantity
                                    ' An absent setting reads as Nothing, which Convert turns into
                                    ' DateTime.MinValue or 0 without throwing; only a malformed
                                    ' value jumps to the empty Catch. After an exception the
                                    ' remaining settings and the category switch are skipped, so
                                    ' CvbQuantity keeps the prescribed quantity even when both
                                    ' dates were read and the window is open.
                                    Try
                                        startDate = Convert.ToDateTime(System.Configuration.ConfigurationManager.AppSettings("CvbOverrideStartDate"), My.Application.Culture)
                                        endDate = Convert.ToDateTime(System.Configuration.ConfigurationManager.AppSettings("CvbOverrideEndDate"), My.Application.Culture)
                                        MM8_Quantity = Convert.ToDecimal(System.Configuration.ConfigurationManager.AppSettings("CvbOverrideQuantity"))
                                        MM9_Quantity = Convert.ToDecimal(System.Configuration.ConfigurationManager.AppSettings("CvbOverrideQuantity2"))
                                        MM10_Quantity = Convert.ToDecimal(System.Configuration.ConfigurationManager.AppSettings("CvbOverrideQuantity3"))
                                        MM11_Quantity = Convert.ToDecimal(System.Configuration.ConfigurationManager.AppSettings("CvbOverrideQuantity4"))
                                        Select Case wicCategory
                                            Case Model.WicCategory.I
                                                If New List(Of Integer) From {29, 30}.Contains(_FoodPrescription.FoodClassificationID) Then
                                                    CvbQuantity = MM8_Quantity
                                                End If
                                            Case Model.WicCategory.C
                                                'set for end of 8 month when we deploy
                                                'For now will check dates below
                                                CvbQuantity = MM8_Quantity
                                            Case Model.WicCategory.P
                                                ' More than one infant or fetus on the
                                                ' certification's pregnancy selects the third
                                                ' quantity, otherwise the second; this reads
                                                ' Certification.Pregnancy, so P members are expected
                                                ' to have both set.
                                                If _FoodInstrumentIssuance.Certification.Pregnancy.InfantFetusCount > 1 Then
                                                    CvbQuantity = MM10_Quantity
                                                Else
                                                    CvbQuantity = MM9_Quantity
                                                End If
                                            Case Model.WicCategory.N
                                                CvbQuantity = MM9_Quantity
                                            Case Model.WicCategory.B
                                                ' For B, classification ID 7 takes the fourth
                                                ' quantity; otherwise the choice depends on whether
                                                ' any member of the whole family, not only this one,
                                                ' is within 6 months of birth at FDTU and has a
                                                ' prescription whose classification is in the listed
                                                ' IDs.
                                                If _FoodPrescription.FoodClassification.ID = 7 Then
                                                    CvbQuantity = MM11_Quantity
                                                Else
                                                    Dim ChildIDs As New List(Of Integer)
                                                    ChildIDs.AddRange(New Integer() {15, 19, 23, 16, 20, 24, 27, 28})
                                                    ' DateDiff with DateInterval.Month counts month
                                                    ' boundaries crossed rather than whole months, so a
                                                    ' birth on the 31st with an FDTU on the 1st of the
                                                    ' next month counts as 1, and a member born up to 6
                                                    ' boundaries back qualifies.
                                                    If FoodIssuanceMembers.Any(Function(x As FoodInstrumentIssuance) DateDiff(DateInterval.Month, x.Individual.DateOfBirth, FDTU) <= 6 AndAlso x.RetrieveFoodPrescription(FDTU) IsNot Nothing AndAlso ChildIDs.Contains(x.RetrieveFoodPrescription(FDTU).FoodClassificationID)) Then
                                                        CvbQuantity = MM9_Quantity
                                                    Else
                                                        CvbQuantity = MM10_Quantity
                                                    End If
                                                End If
                                        End Select
                                    Catch ex As Exception
                                    End Try
                                    ' The window is inclusive at both ends, so an LDTU equal to
                                    ' either configured date still gets the override quantity.
                                    If LDTU >= startDate AndAlso LDTU <= endDate Then
                                        QtyIssued = CvbQuantity
                                    End If
                                End If
                                ' Alternate, cash value and other non-formula lines merge into any
                                ' existing entry for the same final subcategory, so two members
                                ' prescribed the same subcategory yield one entry holding their
                                ' separately prorated quantities added together.
                                UpdateFamilyIssuanceAggregations(_FamilyFoodInstrumentAggregations, fsc, QtyIssued,
                                                                     IsProration, _ProrationPercentage)
                            End If
                        End With
                    Next
                End If
            End If
        Next
        ' Entries keep the order in which they were first created; formula entries can repeat a
        ' subcategory, since both formula paths always append.
        Return _FamilyFoodInstrumentAggregations
    End Function

    ''' <summary>
    ''' Finds the entry with this subcategory ID, whatever its or-option flag, and hands it to the
    ''' overload that prorates and merges. SingleOrDefault throws InvalidOperationException if two
    ''' entries already share that ID.
    ''' </summary>
    Private Shared Sub UpdateFamilyIssuanceAggregations(FoodIssuanceAggregations As IList(Of FoodIssuanceAggregation), FoodSubCategory As FoodSubcategory, Quantity As Decimal, IsProration As Boolean, ProrationPercentage As Decimal)
        Dim _ExistingFoodIssuanceAggregation As FoodIssuanceAggregation = FoodIssuanceAggregations.Where(Function(_Item As FoodIssuanceAggregation) _Item.FoodSubCategory.ID = FoodSubCategory.ID).SingleOrDefault()
        UpdateFamilyIssuanceAggregations(FoodIssuanceAggregations, FoodSubCategory, Quantity, IsProration,
                                        ProrationPercentage, _ExistingFoodIssuanceAggregation)
    End Sub

    ''' <summary>
    ''' Prorates the incoming quantity by itself and then either adds it to the given entry or
    ''' appends a new one. Because proration comes before the merge, each member's share is rounded
    ''' separately: two members with 3 units at 0.5 get ApplyProrationRules on 3 twice, not once on
    ''' 6. A percentage of exactly 1 skips rounding here.
    ''' </summary>
    Private Shared Sub UpdateFamilyIssuanceAggregations(FoodIssuanceAggregations As IList(Of FoodIssuanceAggregation), FoodSubCategory As FoodSubcategory, Quantity As Decimal, IsProration As Boolean, ProrationPercentage As Decimal, ExistingFoodIssuanceAggregaion As FoodIssuanceAggregation)
        If IsProration AndAlso FoodSubCategory.CanProrate And ProrationPercentage <> 1 Then
            Quantity = ApplyProrationRules(FoodSubCategory, Quantity, ProrationPercentage)
        End If

        If ExistingFoodIssuanceAggregaion IsNot Nothing Then
            ' The entry passed in is changed in place, so it has to be one held in
            ' FoodIssuanceAggregations for the added quantity to show up in the result.
            ExistingFoodIssuanceAggregaion.Quantity += Quantity
        Else
            FoodIssuanceAggregations.Add(New FoodIssuanceAggregation(FoodSubCategory, Quantity))
        End If
    End Sub

    ''' <summary>
    ''' To test conversion factor, we need to expose the below function as public.
    ''' </summary>
    ''' <param name="FoodSubCategory"></param>
    ''' <param name="Quantity"></param>
    ''' <param name="ProrationPercentage"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ApplyProrationRules(FoodSubCategory As FoodSubcategory, Quantity As Decimal, ProrationPercentage As Decimal) As Decimal
        ' division is the number of steps per whole unit that the result is rounded to; -1 means
        ' rounding to whole units instead.
        Dim division As Decimal = -1
        ' A fractional quantity on a subcategory that is neither milk nor formula is rounded in
        ' steps of its own fraction: 2.5 has a fraction of 0.5, giving division 2, so results land
        ' on halves. Decimal Mod keeps that fraction exact.
        If Quantity Mod 1 <> 0 And Not FoodSubCategory.IsMilk And Not FoodSubCategory.IsFormula Then
            division = 1 / (Quantity Mod 1)
        End If
        ' A minimum prorated quantity below one unit replaces any division set above, including
        ' for milk and formula: a minimum of 0.5 gives 2 steps per unit and 0.25 gives 4.
        If FoodSubCategory.MinimumProratedQuantity < 1 Then
            division = 1 / FoodSubCategory.MinimumProratedQuantity
        End If
        ' The percentage is applied before any rounding, so every branch below rounds the prorated
        ' amount.
        Quantity *= ProrationPercentage
        If division <> -1 Then
            ' Scaling by division turns steps into whole numbers for RoundUp and back afterwards.
            ' For Quantity 3, a minimum of 0.5 and a percentage of 0.5, the prorated 1.5 becomes
            ' 3, stays 3 if RoundUp leaves whole numbers unchanged, passes the scaled floor of 1
            ' and is returned as 1.5.
            Quantity = FoodSubcategory.RoundUp(Quantity * division)
            If Quantity < FoodSubCategory.MinimumProratedQuantity * division Then
                Quantity = FoodSubCategory.MinimumProratedQuantity * division
            End If
            Quantity = Quantity / division
        Else
            ' Whole-unit rounding uses RoundUp when the subcategory allows it, otherwise
            ' Math.Round, which on Decimal rounds halves to even: 2.4 and 2.5 both become 2 while
            ' 3.5 becomes 4.
            If FoodSubCategory.CanRoundUp Then
                Quantity = FoodSubcategory.RoundUp(Quantity)
            Else
                Quantity = Math.Round(Quantity)
            End If
            ' The minimum acts as a floor: with a minimum of 1 and CanRoundUp False, 4 units at
            ' 0.1 give 0.4, which rounds to 0 and is raised to 1.
            If Quantity < FoodSubCategory.MinimumProratedQuantity Then
                Quantity = FoodSubCategory.MinimumProratedQuantity
            End If
        End If

        Return Quantity
    End Function

    ''' <summary>
    ''' Bring the quantity up to the smallest potentially-valid benefit size.
    ''' If less than 0.01, round down to zero so that size is not issued.
    ''' </summary>
    ''' <param name="FoodSubCategory">The item for which to adjust the quantity.</param>
    ''' <param name="Quantity">The quantity for which to adjust.</param>
    ''' <param name="ProrationRule">The proration rule for the benefit period.</param>
    ''' <param name="FDTU">Beginning date of the theoretical proration period.</param>
    ''' <param name="IssueDate">Date when the benefit has been issued for a given period.</param>
    ''' <returns>The new benefit size that is valid.</returns>
    Public Shared Function AdjustForMinimumPackageSize(FoodSubCategory As FoodSubcategory, Quantity As Decimal, ProrationRule As ProrationRule, FDTU As Date, IssueDate As Date) As Decimal
        ' Quantities below 0.01 skip every adjustment and come back as 0.
        Dim retVal As Decimal = Quantity
        If retVal >= 0.01D Then
            ' ProrationRule is read only when the subcategory can prorate, so Nothing is tolerated
            ' only for subcategories that cannot; a percentage of 1 leaves the quantity unrounded
            ' at this step.
            If FoodSubCategory.CanProrate AndAlso ProrationRule.ProrationPercentage <> 1 Then
                retVal = ApplyProrationRules(FoodSubCategory, retVal, ProrationRule.ProrationPercentage)
            End If
            If FoodSubCategory.IsFormula Then
                ' The subcategory's default indexed value for FDTU and IssueDate is the case size
                ' formula is rounded up to, the same value AddFormulaToFamilyIssuanceAggregations
                ' divides by.
                Dim cases As Decimal = FoodSubCategory(FDTU, IssueDate)
                If cases >= 0.01D Then
                    ' Rounds up to whole cases: 20 units with a case size of 8 gives Ceiling(2.5)
                    ' = 3 cases and returns 24. A case size below 0.01 leaves the prorated
                    ' quantity as it is.
                    Dim can As Decimal = Math.Ceiling(retVal / cases)
                    retVal = can * cases
                End If
            End If
        End If
        ' The final check also covers a prorated result that fell below 0.01, returning 0 so that
        ' size is not issued.
        Return If(retVal < 0.01D, 0, retVal)
    End Function

    ''' <summary>
    ''' Works like UpdateFamilyIssuanceAggregations, except that only an entry already marked
    ''' IsOrOptionSelected with the same subcategory ID is merged into; without one, a new entry is
    ''' appended through the shared overload.
    ''' </summary>
    Private Shared Sub UpdateFamilyIssuanceAggregationsForOrOptionSelection(FoodIssuanceAggregations As IList(Of FoodIssuanceAggregation), FoodSubCategory As FoodSubcategory, Quantity As Decimal, IsProration As Boolean, ProrationPercentage As Decimal)
        Dim _ExistingFoodIssuanceAggregation As FoodIssuanceAggregation = FoodIssuanceAggregations.Where(Function(_Item As FoodIssuanceAggregation) _Item.FoodSubCategory.ID = FoodSubCategory.ID AndAlso _Item.IsOrOptionSelected).SingleOrDefault()
        UpdateFamilyIssuanceAggregations(FoodIssuanceAggregations, FoodSubCategory, Quantity, IsProration,
                                        ProrationPercentage, _ExistingFoodIssuanceAggregation)
    End Sub

    ''' <summary>
    ''' Adds a formula line as whole cases without the infant month calculation, and always as a new
    ''' entry, so two members with the same formula produce two entries.
    ''' </summary>
    Public Shared Sub AddFormulaToFamilyIssuanceAggregations(FoodIssuanceAggregations As IList(Of FoodIssuanceAggregation), FDTU As Date, IssueDate As Date, _FpDetail As FoodPrescriptionDetail, IsProration As Boolean, ProrationPercentage As Decimal)
        Dim fcQty As Decimal
        ' A zero case size gives zero cases instead of a division by zero, and the entry then
        ' carries a quantity of 0. The case size is read again below with the same dates.
        If _FpDetail.FoodSubcategory IsNot Nothing AndAlso _FpDetail.FoodSubcategory(FDTU, IssueDate) <> 0 Then
            fcQty = _FpDetail.Quantity / _FpDetail.FoodSubcategory(FDTU, IssueDate) 'Convert Quantity in units to Quantity in Cases
        Else
            fcQty = 0D
        End If

        Dim takeQty As Decimal
        ' Prorated formula passes through ApplyProrationRules in cases, even with a percentage of
        ' 1, so it is still rounded there; otherwise cases are rounded up, so 31 units at 8 per
        ' case is 3.875 cases and is taken as 4.
        If IsProration AndAlso _FpDetail.FoodSubcategory.CanProrate Then
            takeQty = ApplyProrationRules(_FpDetail.FoodSubcategory, fcQty, ProrationPercentage)
        Else
            takeQty = Math.Ceiling(fcQty)
        End If
        ' Cases are turned back into units, so the 31 units in the example above are issued as 32.
        Dim _ExistingFoodIssuanceAggregation As FoodIssuanceAggregation = New FoodIssuanceAggregation(_FpDetail.FoodSubcategory, takeQty * _FpDetail.FoodSubcategory(FDTU, IssueDate)) ' Convert benefits for formula from Cases to Units and add to FoodIssuanceAggregation object
        ' Copies the line's alternate funding source onto the new entry; the merging paths do not
        ' set it.
        _ExistingFoodIssuanceAggregation.AlternateFundingSourceID = _FpDetail.ctAlternateFundingSouceID
        FoodIssuanceAggregations.Add(_ExistingFoodIssuanceAggregation)
    End Sub

    ''' <summary>
    ''' Turns an infant's formula line into the can count that FormulaCalculation gives for the
    ''' infant's current food age month, converted to units with the case size for FDTS and
    ''' IssueDate. Like the other formula path it always appends a new entry, and it adds nothing
    ''' when no distribution matches the age.
    ''' </summary>
    Private Shared Sub UpdateFamilyIssuanceAggregationsForInfantFormula(FoodIssuanceAggregations As IList(Of FoodIssuanceAggregation), _FoodPrescriptionDetail As FoodPrescriptionDetail, IsProration As Boolean, ProrationPercentage As Decimal, Infant As Child, InfantsCertification As Certification, AgeInMonths As Integer, FormulaGivenAmount As Integer, FDTS As Date, IssueDate As Date)
        Dim FormulaCalculation As FormulaCalculation
        ' Takes the first active food age category whose LowValue to HighValue range, both
        ' inclusive, holds the age, the same rule as GetFoodAgeCategory; with no match
        ' FormulaCalculation is built without a category.
        Dim AgeCategory As Lookup.FoodAgeCategory = Configuration.Current.FoodAgeCategories.Where(Function(Age As Lookup.FoodAgeCategory) Age.IsActive And Age.LowValue <= AgeInMonths And Age.HighValue >= AgeInMonths).Select(Function(Age As Lookup.FoodAgeCategory) Age).FirstOrDefault
        If AgeCategory Is Nothing Then
            FormulaCalculation = New FormulaCalculation(Infant, InfantsCertification, _FoodPrescriptionDetail.FoodSubcategory, _FoodPrescriptionDetail.Quantity, FormulaGivenAmount, AgeInMonths)
        Else
            FormulaCalculation = New FormulaCalculation(Infant, InfantsCertification, _FoodPrescriptionDetail.FoodSubcategory, _FoodPrescriptionDetail.Quantity, FormulaGivenAmount, AgeInMonths, AgeCategory)
        End If
        Dim FormulaDistributions As IList(Of MonthFormula) = FormulaCalculation.FormulaDistributions()
        ' A missing or empty distribution list means no formula is issued for this line.
        If FormulaDistributions IsNot Nothing AndAlso FormulaDistributions.Count <> 0 Then
            ' Only the distribution for the exact age month counts; SingleOrDefault throws if
            ' FormulaDistributions holds two entries for that month.
            Dim MonthFormula As MonthFormula = FormulaDistributions.Where(Function(_Item As MonthFormula) _Item.Month = AgeInMonths).SingleOrDefault()
            If MonthFormula IsNot Nothing Then
                Dim takeCans As Decimal
                ' CalculatedCans is converted to Decimal before proration, and as on the other
                ' formula path a percentage of 1 still goes through ApplyProrationRules and its
                ' rounding.
                If IsProration AndAlso _FoodPrescriptionDetail.FoodSubcategory.CanProrate Then
                    takeCans = ApplyProrationRules(_FoodPrescriptionDetail.FoodSubcategory, New Decimal(MonthFormula.CalculatedCans), ProrationPercentage)
                Else
                    takeCans = MonthFormula.CalculatedCans
                End If
                ' takeCans is multiplied by the subcategory's default indexed value for FDTS and
                ' IssueDate, the value treated as a case size elsewhere, so the entry holds units.
                Dim _ExistingFoodIssuanceAggregation As FoodIssuanceAggregation = New FoodIssuanceAggregation(_FoodPrescriptionDetail.FoodSubcategory, takeCans * _FoodPrescriptionDetail.FoodSubcategory(FDTS, IssueDate))
                _ExistingFoodIssuanceAggregation.AlternateFundingSourceID = _FoodPrescriptionDetail.ctAlternateFundingSouceID
                FoodIssuanceAggregations.Add(_ExistingFoodIssuanceAggregation)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a member for regular WIC issuance. A member without a certification is kept but
    ''' marked IsEnable = False rather than dropped.
    ''' </summary>
    Private Shared Function InitializeFoodInstrumentIssuanceMember(Individual As Individual, Certification As Certification, IssuanceFrequency As Lookup.IssuanceFrequency) As FoodInstrumentIssuance
        Dim MemberFoodInstrument As FoodInstrumentIssuance = New FoodInstrumentIssuance()
        With MemberFoodInstrument
            .Individual = Individual
            .Certification = Certification
            If Certification Is Nothing Then
                .IsEnable = False
            Else
                ' When a temporary end date is set, it replaces EndDate on the member's
                ' certification before any issuance uses it.
                If (.Certification.TemporaryEndDate IsNot Nothing) Then
                    .Certification.EndDate = .Certification.TemporaryEndDate.Value
                End If
            End If
            .IssuanceFrequency = IssuanceFrequency
        End With
        Return MemberFoodInstrument
    End Function
    ''' <summary>
    ''' Builds a member for farmers market issuance holding only the individual and the category's
    ''' maximum benefit; Certification and IssuanceFrequency are left unset.
    ''' </summary>
    Private Shared Function InitializeFoodInstrumentIssuanceMember(Individual As Individual, MaximumBenefit As Decimal) As FoodInstrumentIssuance
        Dim MemberFoodInstrument As FoodInstrumentIssuance = New FoodInstrumentIssuance()
        With MemberFoodInstrument
            .Individual = Individual
            .MaximumBenefit = MaximumBenefit
        End With
        Return MemberFoodInstrument
    End Function

    ''' <summary>
    ''' Groups the benefits that need to be issued in EBT by foster child, and all other members together.
    ''' </summary>
    ''' <param name="LivingFamilyMembers">Complete list of eligible WIC Family Members living with the FoodInstrumentaion</param>
    ''' <param name="BenefitsThatNeedToBeIssuedtoEBT">List of WIC Benefits that need to be issued in EBT</param>
    ''' <returns>A list of Tuples</returns>
    Public Shared Function CreateFoodInstrumentsForEachFamilyAggregation(ByVal LivingFamilyMembers As List(Of Individual),
            ByVal BenefitsThatNeedToBeIssuedtoEBT As List(Of DelayedSignatureFoodInstrumentParticipation)) As List(Of Tuple(Of Individual, List(Of FoodInstrument)))
        Dim FamilyIssuanceAggregationList As New List(Of Tuple(Of Individual, List(Of FoodInstrument)))
        ' Distinct uses EntityEqualityComparer, so an instrument linked to several participations
        ' is listed once within a group.
        Dim ec As New EntityEqualityComparer

        ' Only members who appear in at least one benefit participation are grouped; living
        ' members with no benefit are ignored, and benefits for individuals not in
        ' LivingFamilyMembers are left out of every group.
        Dim FIIndividualIDList As IEnumerable(Of Integer) = (From _Item In BenefitsThatNeedToBeIssuedtoEBT Select _Item.DelayedSignatureParticipation.IndividualID).Distinct()
        Dim lstClientsInParticipation As List(Of Individual) = (From e In LivingFamilyMembers Where FIIndividualIDList.Contains(e.ID)).ToList()

        ' FindAll returns an empty list, never Nothing, when no client is a foster child.
        Dim lstEligibleFosters As List(Of Individual) = lstClientsInParticipation.FindAll(Function(e) e.IsFosterChild)
        If lstEligibleFosters IsNot Nothing AndAlso lstEligibleFosters.Count <> 0 Then
            For Each Foster As Individual In lstEligibleFosters
                ' Each foster child gets a tuple with that child's own distinct instruments, which
                ' the EBT issuance later sends under the child's ParticipantID.
                Dim newFoodInstruments = BenefitsThatNeedToBeIssuedtoEBT.Where(Function(_Item) _Item.DelayedSignatureParticipation.IndividualID = Foster.ID).Select(Function(_Item) _Item.FoodInstrument).Distinct(ec).ToList()
                FamilyIssuanceAggregationList.Add(New Tuple(Of Individual, List(Of FoodInstrument))(Foster, newFoodInstruments))
            Next
        End If

        ' The household group is added when there are no foster children or at least one client is
        ' not a foster child. If no client matched at all, this still adds a tuple with Nothing
        ' and an empty list.
        If ((lstEligibleFosters Is Nothing OrElse lstEligibleFosters.Count = 0) OrElse (lstClientsInParticipation.Count > lstEligibleFosters.Count)) Then
            Dim AssignToHOH As IEnumerable(Of Integer) = (From _Item In lstClientsInParticipation Where Not _Item.IsFosterChild).Select(Function(_Item) _Item.ID)
            ' Distinct works only within one group, so an instrument linked to both a foster child
            ' and another member appears in both groups.
            Dim newFoodInstruments = BenefitsThatNeedToBeIssuedtoEBT.Where(Function(_Item) AssignToHOH.Contains(_Item.DelayedSignatureParticipation.IndividualID)).Select(Function(_Item) _Item.FoodInstrument).Distinct(ec).ToList()
            ' Nothing as Item1 marks the household group, which
            ' IssueEBTBenefitsFirstCleaningUpAnyPreviousVoidErrorsForTheGivenFIs issues under
            ' FamilyWicId.
            FamilyIssuanceAggregationList.Add(New Tuple(Of Individual, List(Of FoodInstrument))(Nothing, newFoodInstruments))
        End If

        Return FamilyIssuanceAggregationList
    End Function

    ''' <summary>
    ''' Removes details for Food Instruments being replaced.
    ''' Issues EBT Food Instruments to family unit.
    ''' Saves changes to Food Instruments table.
    ''' </summary>
    ''' <param name="DisconnectedServerID"></param>
    ''' <param name="FamilyWicId"></param>
    ''' <param name="FamilyFoodInstruments"></param>
    ''' <param name="IsDisconnected"></param>
    ''' <param name="ClinicID">Optional.  When set, this probably represents the clinic of origination for this EBT call, and
    ''' it will be used when decrementing the benefits.  When not set (0 is default), use the active clinic.
    ''' </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IssueEBTBenefitsFirstCleaningUpAnyPreviousVoidErrorsForTheGivenFIs(DisconnectedServerID As Integer, FamilyWicId As String, FamilyFoodInstruments As List(Of Tuple(Of Individual, List(Of FoodInstrument))), IsDisconnected As Boolean, Optional ClinicID As Integer = 0) As FoodIssuanceReturnObject
        ' Results of every void and issue call are combined here, so the caller sees all external
        ' responses in one object.
        Dim ExternalSystemResults As New FoodIssuanceReturnObject
        Dim issueClinicID As Integer = 0
        ' A positive ClinicID is used as given; zero or a negative value falls back to
        ' Clinic.Current.
        If ClinicID > 0 Then
            issueClinicID = ClinicID
        Else
            issueClinicID = Clinic.Current.ID
        End If
        Dim issuedFIs As New List(Of FoodInstrument)
        Dim FIIDlist As List(Of Integer)
        Dim IDListWASB As New List(Of Integer)
        ' CleanUpFIIDlist collects every instrument in every group; IDListWASB collects those
        ' whose FoodInstrumentDetails is empty, so that collection must not be Nothing.
        Dim CleanUpFIIDlist As New List(Of Integer)
        For Each memberTuple In FamilyFoodInstruments
            CleanUpFIIDlist.AddRange(memberTuple.Item2.Select(Function(_FI) _FI.ID).ToList())
            IDListWASB.AddRange(memberTuple.Item2.Where(Function(_FI) _FI.FoodInstrumentDetails.Count = 0).Select(Function(_FI) _FI.ID).ToList())
        Next

        'error correction 16 don't worry about void code, just std benefit status
        If IDListWASB.Count > 0 Then
            ' Details for all empty instruments are fetched in one call and matched back by
            ' FoodInstrumentID, so each instrument gains only its own rows; an instrument with no
            ' rows returned stays empty.
            Dim foodInstrumentDetailsForError16 As List(Of FoodInstrumentDetail) = FoodInstrument.GetFoodInstrumentDetailsForMultipleFoodInstruments(IDListWASB)
            For Each memberTuple In FamilyFoodInstruments
                For Each foodInstrument As FoodInstrument In memberTuple.Item2
                    Dim foodInstrumentFixes = (From _d In foodInstrumentDetailsForError16 Where _d.FoodInstrumentID = foodInstrument.ID).ToList()
                    If foodInstrumentFixes.Count > 0 Then
                        foodInstrument.FoodInstrumentDetails.AddRange(foodInstrumentFixes)
                    End If
                Next
            Next
        End If

        ' Any instrument in this batch with a failed EBT void transaction on record is sent to
        ' VoidEBTFoodInstruments before issuing, with void reason 2, today's date and voidinWIC
        ' False.
        FIIDlist = EBTVoidTransaction.GetFoodInstrumentIDListWithFailedEBTVoidTransactions(CleanUpFIIDlist)

        Dim voidresponse As FoodIssuanceReturnObject
        If FIIDlist IsNot Nothing AndAlso FIIDlist.Count > 0 Then
            ' VoidEBTFoodInstruments always uses Clinic.Current, not issueClinicID.
            voidresponse = VoidEBTFoodInstruments(DisconnectedServerID, FIIDlist, 2, TormevoDate.Today.Date, False)
            ExternalSystemResults.Combine(voidresponse)
        End If

        For Each FamilyFITuple In FamilyFoodInstruments
            ' Each group is processed from its last instrument to its first; nothing is removed
            ' from the list, so this only sets the order of the external calls.
            For index As Integer = (FamilyFITuple.Item2.Count - 1) To 0 Step -1
                Dim FoodInstrument As FoodInstrument = FamilyFITuple.Item2(index)


                ' Runs before the issue call so the instrument is sent with its corrected unique
                ' issuance ID.
                FoodInstrument.CorrectErrorInUniqueIssuanceID(DisconnectedServerID)


                Dim result As FoodIssuanceReturnObject = New FoodIssuanceReturnObject
                ' A group with an individual belongs to a foster child and is issued under that
                ' child's ParticipantID; the household group with Nothing is issued under
                ' FamilyWicId.
                If FamilyFITuple.Item1 IsNot Nothing Then
                    result = FoodInstrument.IssueEBTFoodBenefitsForFosterChild(DisconnectedServerID, issueClinicID, FamilyFITuple.Item1.ParticipantID, FoodInstrument, FoodInstrumentTypeEnum.WICFoodInstrument)
                Else
                    result = FoodInstrument.IssueEBTFoodBenefitsByFamilyIdentifier(DisconnectedServerID, issueClinicID, FamilyWicId, FoodInstrument, FoodInstrumentTypeEnum.WICFoodInstrument)
                End If
                ExternalSystemResults.Combine(result)

                ' Only instruments the external system confirmed are marked Issued, have their
                ' details cleared and are saved; a failed one keeps its status and details, is not
                ' saved here, and the loop moves on to the next instrument.
                If result.IsSuccessfullyCommunicated Then
                    issuedFIs.Add(FoodInstrument)
                    FoodInstrument.ctFICreationStatusID = Lookup.FICreationStatusEnum.Issued                   '  FoodInstrument Creation Status - confirmed
                    ' Details are set to Nothing before Save, so Save receives the instrument
                    ' without its detail rows.
                    FoodInstrument.FoodInstrumentDetails = Nothing
                    FoodInstrument.Save(DisconnectedServerID, 0D)
                End If
            Next
        Next

        Return ExternalSystemResults
    End Function

    ''' <summary>
    ''' Passes the IDs to the food data service, which decides what counts as a previous EBT
    ''' issuance failure.
    ''' </summary>
    Public Shared Function DeterminePreviousEBTIssuanceFailures(FoodInstrumentIDList As List(Of Integer)) As List(Of Integer)
        Return DataServicesFactory.GetFoodDataService.DeterminePreviousEBTIssuanceFailures(FoodInstrumentIDList)
    End Function

    Public Shared Function GetEligibleFoodInstrumentIssuanceMembers(Family As Family) As IList(Of FoodInstrumentIssuance)
        Dim FoodInstrumentIssuanceMembers As New List(Of FoodInstrumentIssuance)
        ' First pass: every categorically eligible individual, including one without an active
        ' certification, who then becomes a disabled member.
        For Each _Individual As Individual In Family.AllIndividuals.Where(Function(_Item As Individual) _Item.IsCategorilyEligible)
            FoodInstrumentIssuanceMembers.Add(InitializeFoodInstrumentIssuanceMember(_Individual, _Individual.ActiveCertification, Family.IssuanceFrequency))
        Next
        ' Second pass: any individual not yet added who has an active certification. Individuals
        ' with neither are left out, and categorically eligible members come first in the list.
        For Each _Individual As Individual In Family.AllIndividuals
            If FoodInstrumentIssuanceMembers.Where(Function(_Item As FoodInstrumentIssuance) _Item.Individual.ID = _Individual.ID).Count() = 0 Then
                Dim _Certification As Certification = _Individual.ActiveCertification
                If _Certification IsNot Nothing Then
                    FoodInstrumentIssuanceMembers.Add(InitializeFoodInstrumentIssuanceMember(_Individual, _Certification, Family.IssuanceFrequency))
                End If
            End If
        Next
        Return FoodInstrumentIssuanceMembers
    End Function

    Public Shared Function GetEligibleFarmersMarketFoodInstrumentIssuanceMembers(Family As Family) As IList(Of FoodInstrumentIssuance)
        Dim FoodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        ' Eligibility rows are limited to the family's clinic and the current year; none means an
        ' empty result.
        Dim lstAllFarmersMarketCategoryEligibilities As IList(Of FarmersMarketCategoryEligibility) = FoodDataService.GetAllFarmersMarketCategoryEligibilitiesForCurrentYear(Family.ClinicID)
        Dim FoodInstrumentIssuanceMembers As New List(Of FoodInstrumentIssuance)
        'if there is no eligibility for this year, nothing is eligible.
        If lstAllFarmersMarketCategoryEligibilities IsNot Nothing AndAlso lstAllFarmersMarketCategoryEligibilities.Count <> 0 Then
            ' Only living individuals are checked here, unlike
            ' GetEligibleFoodInstrumentIssuanceMembers, which walks AllIndividuals.
            For Each _Individual As Individual In Family.LivingIndividuals
                Dim activeCert As Certification = _Individual.ActiveCertification


                'every participant has to have an active cert
                If activeCert IsNot Nothing AndAlso activeCert.IsOnWaitList = False AndAlso _Individual.FarmersMarketAgeCategory IsNot Nothing Then
                    'check if there is an eligible category for the individual
                    Dim currentFarmersMarketCategoryEligibility = (lstAllFarmersMarketCategoryEligibilities.Where(Function(_Item As FarmersMarketCategoryEligibility) _Item.IsEligible And _Item.MaximumBenefit > 0 And ((_Item.FarmersMarketAgeCategoryID = _Individual.FarmersMarketAgeCategory.ID And _Item.WICCategoryID = activeCert.ctWICCategoryID) Or (_Item.FarmersMarketAgeCategoryID = _Individual.FarmersMarketAgeCategory.ID And _Item.WICCategoryID = 5 And activeCert.ctWICCategoryID = 4)))).FirstOrDefault
                    ' If so, use the category max amount to create a family issuance aggregation member (i.e. Individual of family member and category max benefit customer will be able to use)
                    If currentFarmersMarketCategoryEligibility IsNot Nothing Then
                        ' The benefit is the MaximumBenefit of the first matching row: a row must
                        ' be eligible with a positive maximum, match the age category, and either
                        ' carry the certification's WIC category ID or be the row for ID 5 when
                        ' the certification's ID is 4.
                        FoodInstrumentIssuanceMembers.Add(InitializeFoodInstrumentIssuanceMember(_Individual, currentFarmersMarketCategoryEligibility.MaximumBenefit)) 'assign FarmersMarket eligibility to this person
                    End If
                End If
            Next
        End If
        Return FoodInstrumentIssuanceMembers
    End Function

    ''' <summary>
    ''' Will return the proration rule for the first month benefit prescription for the given family issuance day
    ''' </summary>
    ''' <param name="FamilyIssuanceDay"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFirstMonthBenefitProration(FamilyIssuanceDay As Integer) As ProrationRule
        Dim tFDtU As DateTime
        Dim tLDtU As DateTime
        Dim familyIssueday As New FamilyIssuanceDay(FamilyIssuanceDay)
        ' Derives the current month's first and last use dates from the family's issuance day.
        familyIssueday.DetermineCurrentMonthIssuanceDays(tFDtU, tLDtU)
        ' The day count includes both ends, as in GetProrationRule, and the rule is looked up by
        ' that count alone.
        Dim numberofDays As Long = DateAndTime.DateDiff(DateInterval.Day, tFDtU, tLDtU) + 1
        Dim FoodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return FoodDataService.GetProrationRule(numberofDays)
    End Function

    ''' <summary>
    ''' Returns the proration rule for the days from StartDate to EndDate, both inclusive;
    ''' GetFamilyFoodIssuanceAggregation treats a Nothing result as a percentage of 1.
    ''' </summary>
    Public Shared Function GetProrationRule(StartDate As Date, EndDate As Date) As ProrationRule
        ' From March 10 to March 31 DateDiff counts 21 days and adding 1 gives 22; equal dates
        ' give 1.
        Dim numberofDays As Long = DateAndTime.DateDiff(DateInterval.Day, StartDate, EndDate) + 1
        Dim FoodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return FoodDataService.GetProrationRule(numberofDays)
    End Function

    ''' <summary>
    ''' Will retrun a list of food issuance aggregations for a family
    ''' </summary>
    ''' <param name="FoodIssuanceMembers">Individuals who should be eligible of benefits</param>
    ''' <param name="MonthIndex">Index of food prescription within the issuance period</param>
    ''' <param name="FDTU">Beginning of the food prescription period for which to calcuate the family issuance aggregation</param>
    ''' <param name="LDTU">End of the food prescription period for which to calculate the family issuance aggregation</param>
    ''' <param name="IssueDate">Date when the benefit is issued for the given month</param>
    ''' <param name="TheoreticalFDTU">Used for proration - the date used to detrmine proration rule and dosage amounts.</param>
    ''' <returns>List of Food Issuance Aggregations</returns>
    ''' <remarks>Proration should only apply to the first month benefit aggregations</remarks>
    Public Shared Function GetFirstMonthFamilyFoodIssuanceAggregation(FoodIssuanceMembers As IList(Of FoodInstrumentIssuance), MonthIndex As Integer, FDTU As Date, LDTU As Date, IssueDate As Date, TheoreticalFDTU As Date) As IList(Of FoodIssuanceAggregation)
        ' TheoreticalFDTU only sets the proration day count; FDTU still picks prescriptions, ages
        ' and active subcategories.
        Return GetFamilyFoodIssuanceAggregation(FoodIssuanceMembers, MonthIndex, FDTU, LDTU, IssueDate, True, TheoreticalFDTU)
    End Function

    ''' <summary>
    ''' Will return a list of food issuance aggregations for a family
    ''' </summary>
    ''' <param name="FoodIssuanceMembers">Individuals who should be eligible of benefits</param>
    ''' <param name="MonthIndex">Index of food prescription within the issuance period</param>
    ''' <param name="FDTU">Beginning of the food prescription period for which to calcuate the family issuance aggregation</param>
    ''' <param name="LDTU">End of the food prescription period for which to calculate the family issuance aggregation</param>
    ''' <param name="IssueDate">Date when the benefit is issued for the given month</param>
    ''' <returns>List of Food Issuance Aggregations</returns>
    ''' <remarks></remarks>
    Public Shared Function GetNextMonthFamilyFoodIssuanceAggregation(FoodIssuanceMembers As IList(Of FoodInstrumentIssuance), MonthIndex As Integer, FDTU As Date, LDTU As Date, IssueDate As Date) As IList(Of FoodIssuanceAggregation)
        ' Passes FDTU as the theoretical date and turns proration off, so quantities stay as
        ' prescribed apart from formula conversion, alternate selection and the Cvb override.
        Return GetFamilyFoodIssuanceAggregation(FoodIssuanceMembers, MonthIndex, FDTU, LDTU, IssueDate, False, FDTU)
    End Function

    ''' <summary>
    ''' Searches manual instruments by serial number range through the data service.
    ''' </summary>
    Public Shared Function GetManualFoodInsrumentsSearchResults(startingSerialNumber As Decimal, endingSerialNumber As Decimal) As IList(Of FoodInstrument)
        Dim FoodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return FoodDataService.GetManualFoodInsrumentsSearchResults(startingSerialNumber, endingSerialNumber)
    End Function

    Public Shared Function GetStandardPackageTypes() As List(Of ManualTemplate)
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return foodDataService.GetStandardFoodPackageTypes()
    End Function

    Public Shared Function GetFoodInstrumentDetailsCount(foodInstrument As FoodInstrument) As Integer
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return foodDataService.GetFoodInstrumentDetailsCount(foodInstrument)
    End Function
    ''' <summary>
    ''' Passes the entry at index 1 of Configuration.Current.FICreationStatuses as the new status
    ''' for the serial range.
    ''' </summary>
    Public Shared Function UpdateFoodInstrumentFICreationStatustoPending(startingSerialNumber As Decimal, endingSerialNumber As Decimal) As Boolean
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return foodDataService.UpdateManualFoodInstrumentsFICreationStatus(startingSerialNumber, endingSerialNumber, Configuration.Current.FICreationStatuses(1))
    End Function

    Public Shared Function GetPendingFoodInstrumentsList(serialNumber As Decimal, startingSerialNumber As Decimal, endingSerialNumber As Decimal, printedDate As Date) As List(Of FoodInstrument)
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        ' The data service takes printedDate second, before the range bounds, unlike this method's
        ' parameter order.
        Return foodDataService.GetPendingFoodInstrumentsList(serialNumber, printedDate, startingSerialNumber, endingSerialNumber)
    End Function

    Public Shared Function GetPendingFoodInstrumentsListWithClinicID(serialNumber As Decimal, startingSerialNumber As Decimal, endingSerialNumber As Decimal, printedDate As Date, clinicID As Integer) As List(Of FoodInstrument)
        Dim FoodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        ' Same reordering as GetPendingFoodInstrumentsList, with clinicID passed last.
        Return FoodDataService.GetPendingFoodInstrumentsListWithClinicID(serialNumber, printedDate, startingSerialNumber, endingSerialNumber, clinicID)
    End Function

    Public Shared Function GetManualTemplateTypes() As List(Of ManualTemplate)
        Dim FoodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        ' Asks only for entries of type ManualFoodInstrumentType.ManualTemplate.
        Return FoodDataService.GetManualTemplateTypes(ManualFoodInstrumentType.ManualTemplate)
    End Function

    Public Shared Function GetManulTemplateDetailsList(ByVal manualTemplate As ManualTemplate) As List(Of ManualTemplateDetail)
        Dim FoodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return FoodDataService.GetManulTemplateDetailsList(manualTemplate)
    End Function
    Public Shared Function SaveorUpdateManualTemplateDetailsList(ByVal manualTemplateDetailsList As List(Of ManualTemplateDetail)) As List(Of ManualTemplateDetail)
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return foodDataService.SaveorUpdateManualTemplateDetailsList(manualTemplateDetailsList)
    End Function
    Public Shared Function SaveorUpdateFoodInstrumentDetailsList(ByVal foodInstrumentDetailsList As List(Of FoodInstrumentDetail)) As List(Of FoodInstrumentDetail)
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return foodDataService.SaveorUpdateFoodInstrumentDetailsList(foodInstrumentDetailsList)
    End Function

    Public Shared Function GetFoodInstrumentDetails(FoodInstrumentID As Integer) As List(Of FoodInstrumentDetail)
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return foodDataService.GetFoodInstrumentDetailsList(FoodInstrumentID)
    End Function

    ''' <summary>
    ''' Returns a list of quantities & proration counts translated to be in the current RFO as well as a benefit amount
    ''' in the current RFO, the conversion factor is that amount divided by sum of the given amounts times the given benefit
    ''' </summary>
    ''' <param name="GivenFIDetails">the food instrument detals to be translated</param>
    ''' <param name="OriginalFDTS">the first use date of the food instrument being translated from</param>
    ''' <param name="OriginalIssueDate">the issue date of the food instrument being translated from</param>
    ''' <param name="FinalFDTS">the first use date of the food instrument being translated to</param>
    ''' <param name="FinalIssueDate">the issue date of the food instrument being translated to</param>
    ''' <param name="AnyChanges"></param>
    ''' <returns>A list of FoodInstrumentDetails being the given parameter FoodInstrumentDetails objects converted to the RFO from FDTS and IssueDate</returns>
    ''' <remarks>appears to have the effect of performing the following:
    ''' translate the given food instrument detail list benefit quanties
    ''' to be in terms of the FDTS and Issue date </remarks>
    Public Shared Function TranslateFIDetailsToNewRFO(GivenFIDetails As List(Of FoodInstrumentDetail), OriginalFDTS As Date, OriginalIssueDate As Date, FinalFDTS As Date, FinalIssueDate As Date, ByRef AnyChanges As Boolean) As List(Of FoodInstrumentDetail)
        Dim FinalFIDetails As New List(Of FoodInstrumentDetail)
        ' AnyChanges is reset first, so it reports only this call's conversions.
        AnyChanges = False
        Dim FinalRFO As Decimal
        Dim OrigRFO As Decimal
        Dim FinalQuantity As Decimal
        ' Each result is a new FoodInstrumentDetail filled by CopyTo; only its Quantity is set
        ' here.
        For Each fiDetail In GivenFIDetails
            FinalQuantity = fiDetail.Quantity
            ' Only formula quantities are converted; every other detail keeps its quantity.
            If (fiDetail.FoodSubcategory.IsFormula) Then
                OrigRFO = fiDetail.FoodSubcategory.GetRFO(OriginalFDTS, OriginalIssueDate)
                FinalRFO = fiDetail.FoodSubcategory.GetRFO(FinalFDTS, FinalIssueDate)
                FinalQuantity = fiDetail.Quantity
                ' Converts only when the two RFO values differ and the original is not zero; an
                ' original of zero keeps the quantity as it is.
                If (OrigRFO <> FinalRFO And OrigRFO <> 0) Then
                    AnyChanges = True
                    ' Converts to cans under the original dates and multiplies by the final RFO:
                    ' if 32 units convert to 4 cans and the final RFO is 9, the new quantity is
                    ' 36.
                    FinalQuantity = fiDetail.FoodSubcategory.ConvertToCans(fiDetail.Quantity, OriginalFDTS, OriginalIssueDate) * FinalRFO
                End If
            End If
            Dim transformedFIDetail As New FoodInstrumentDetail
            fiDetail.CopyTo(transformedFIDetail)
            transformedFIDetail.Quantity = FinalQuantity
            FinalFIDetails.Add(transformedFIDetail)
        Next
        Return FinalFIDetails
    End Function

    Public Shared Function DeleteFoodInstrumentDetailsList(ByVal foodInstrumentDetailsList As List(Of FoodInstrumentDetail)) As Boolean
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return foodDataService.DeleteFoodInstrumentDetailsList(foodInstrumentDetailsList)
    End Function

    ''' <summary>
    ''' Gets the First and Last Use dates associated with the last Completed ParticipationMonth for the given family.
    ''' This is to be used by code that presents an upcoming month in the family's FoodInstrumentIsssuance process.
    ''' If no completed ParticipaionMonth exists, then the return values will be Nothing.
    ''' </summary>
    ''' <returns>Tuple(Nullable(Of DateTime), Nullable(Of DateTime))</returns>
    Public Shared Function GetLastCompletedParticipationMonthFirstLastUseDates(ByVal ParticipationMonthID As Integer, ByVal FamilyID As Integer) As Tuple(Of Nullable(Of Date), Nullable(Of Date))
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return foodDataService.GetLastCompletedParticipationMonthFirstLastUseDates(ParticipationMonthID, FamilyID)
    End Function

    ''' <summary>
    ''' Leaving ComplianceBuyOnly as Nothing passes Nothing through, leaving that filter to the data
    ''' service.
    ''' </summary>
    Public Shared Function GetFoodInstrumentsBySerialNumberRangeandFICreationStatus(ByVal startingSerialNumber As Decimal, ByVal endingSerialNumber As Decimal, fiCreationStatusID As Integer, Optional ComplianceBuyOnly As Boolean? = Nothing) As List(Of FoodInstrument)
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return foodDataService.GetFoodInstrumentsBySerialNumberRangeandFICreationStatus(startingSerialNumber, endingSerialNumber, fiCreationStatusID, ComplianceBuyOnly)
    End Function

    Public Shared Function GetManualTemplate(id As Integer) As ManualTemplate
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return foodDataService.GetManualTemplate(id)
    End Function

    Public Shared Function GetCurrentFoodInstrumentParticipations(FamilyID As Integer) As IList(Of Participation)
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return foodDataService.GetCurrentFoodInstrumentParticipations(FamilyID)
    End Function

    Public Shared Function SaveOrUpdateFoodInstrumentsList(foodInstrumentsList As List(Of FoodInstrument)) As Boolean
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return foodDataService.SaveorUpdateFoodInstrumentsList(foodInstrumentsList)
    End Function

    Public Shared Function GetFamilyIssuanceDays(FamilyID As Integer) As IList(Of FamilyIssuanceDay)
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return foodDataService.GetFamilyIssuanceDays(FamilyID)
    End Function

    Public Shared Function UpdateFoodInitialQuantities(FoodList As List(Of Tuple(Of Integer, Integer, Decimal))) As Boolean
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return foodDataService.UpdateFoodInitialQuantities(FoodList)
    End Function

    Public Shared Function GetFoodPrescriptionHistoryByIndividualID(ByVal IndividualID As Integer) As IList(Of FoodPrescription)
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return foodDataService.GetFoodPrescriptionHistoryByIndividualID(IndividualID)
    End Function

    Public Shared Function GetFoodAgeCategory(AgeInMonths As Integer) As Lookup.FoodAgeCategory
        Dim AllFoodAgeCategory As List(Of Lookup.FoodAgeCategory) = Configuration.Current.FoodAgeCategories
        ' Same selection as the infant formula path: the first active category whose inclusive
        ' range holds the age, or Nothing.
        Return AllFoodAgeCategory.Where(Function(_Item As Lookup.FoodAgeCategory) (_Item.IsActive AndAlso _Item.LowValue <= AgeInMonths AndAlso _Item.HighValue >= AgeInMonths)).FirstOrDefault
    End Function

    Public Shared Function GetFoodInstrumentVoid(FoodInstrumentID As Integer) As FoodInstrumentVoid
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return foodDataService.GetFoodInstrumentVoid(FoodInstrumentID)
    End Function

    Public Shared Function GetFoodInstrumentsinPrintingStatusforFamily(familyID As Integer) As List(Of FoodInstrument)
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        ' Uses creation status ID 1 for the lookup.
        Return foodDataService.GetFoodInstrumentsbyFamilyIDandFICreationStatus(familyID, 1)
    End Function

    Public Shared Function GetFoodInstrumentBySerialNumber(serialNumber As Integer) As FoodInstrument
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return foodDataService.GetFoodInstrumentBySerialNumber(serialNumber)
    End Function

    Public Shared Function GetProductbyFoodSubcategoryID(foodsubcategoryId As Integer) As Product
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return foodDataService.GetProductByFoodSubCategoryID(foodsubcategoryId)
    End Function

    Public Shared Function GetMostRecentEBTReplacementDate(FamilyID As Integer) As Date
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return foodDataService.GetMostRecentEBTReplacementDate(FamilyID)
    End Function

    Public Shared Function GetCurrentParticipationMonth() As ParticipationMonth
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return foodDataService.GetCurrentParticipationMonth
    End Function


    Public Shared Function GetFoodInstrumentParticipationforCurrentMonthbyFamilyId(familyId As Integer) As List(Of Participation)
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return foodDataService.GetFoodInstrumentParticipationforCurrentMonthbyFamilyId(familyId)
    End Function

    Public Shared Function GetFoodInstrumentParticipationforCurrentMonthbyFoodInstrumentId(foodInstrumentId As Integer) As List(Of Participation)
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return foodDataService.GetFoodInstrumentParticipationforCurrentMonthbyFoodInstrumentId(foodInstrumentId)
    End Function

    Public Shared Function InsertFoodInstrumentParticipations(foodInstrumentParticipationList As List(Of FoodInstrumentParticipation)) As List(Of Integer)
        Return DataServicesFactory.GetFoodDataService().InsertFoodInstrumentParticipations(foodInstrumentParticipationList)
    End Function

    Public Shared Function CalculateTotalFIRedemptionPaidAmount(ParticipationMonthID As Integer, StateAgencyID As Integer) As Decimal
        Return DataServicesFactory.GetFoodDataService().GetTotalFIRedemptionPaidAmount(ParticipationMonthID, StateAgencyID)
    End Function

    Public Shared Function GetMonthlyFIRedemptionPaidAmount(stateAgencyID As Integer) As Dictionary(Of DateTime, Decimal)
        Return DataServicesFactory.GetFoodDataService().GetMonthlyFIRedemptionPaidAmount(stateAgencyID)
    End Function

    Public Shared Function GetTotalFoodInstrumentsIssuedNotExpired(participationMonthID As Integer, stateAgencyID As Integer) As Integer
        Return DataServicesFactory.GetFoodDataService().GetTotalFoodInstrumentsIssuedNotExpired(participationMonthID, stateAgencyID)
    End Function

    Public Shared Function GetTotalFoodInstrumentsRedeemed(ParticipationMonthID As Integer, StateAgencyID As Integer) As Integer
        Return DataServicesFactory.GetFoodDataService().GetTotalFoodInstrumentsRedeemed(ParticipationMonthID, StateAgencyID)
    End Function

    Public Shared Function GetTotalFoodInstrumentsVoided(ParticipationMonthID As Integer, StateAgencyID As Integer) As Integer
        Return DataServicesFactory.GetFoodDataService().GetTotalFoodInstrumentsVoided(ParticipationMonthID, StateAgencyID)
    End Function

    Public Shared Function GetTotalFoodInstrumentsExpired(ParticipationMonthID As Integer, StateAgencyID As Integer) As Integer
        Return DataServicesFactory.GetFoodDataService().GetTotalFoodInstrumentsExpired(ParticipationMonthID, StateAgencyID)
    End Function

    Public Shared Function GetFoodInstrumentsbyFamilyIDandFICreationStatus(familyId As Integer, ficreationStatusId As Integer) As List(Of FoodInstrument)
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return foodDataService.GetFoodInstrumentsbyFamilyIDandFICreationStatus(familyId, ficreationStatusId)
    End Function

    Public Shared Function GetAllDelayedSignatureFoodInstruments() As List(Of FoodInstrument)
        Dim FoodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        ' Limited to instruments of the current clinic.
        Return FoodDataService.GetAllDelayedSignatureFoodInstruments(Clinic.Current.ID)
    End Function

    Public Shared Function GetDelayedSignatureFoodInstrumentsbyFamilyId(familyId As Integer) As List(Of FoodInstrument)
        Dim FoodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        ' Also limited to Clinic.Current.ID, besides the family.
        Return FoodDataService.GetDealyedSignatureFoodInstrumentsbyFamilyId(familyId, Clinic.Current.ID)
    End Function

    Public Shared Function CalculateEbtAllFoodIssuedCount(stateAgencyID As Integer, participationMonthID As Integer) As Integer
        Return DataServicesFactory.GetFoodDataService().CalculateEbtAllFoodIssuedCount(stateAgencyID, participationMonthID)
    End Function


    Public Shared Function GetRecordCount(filter As FISearchFilter) As Integer
        ' Count and page calls share FISearchFilter, so paging stays consistent with the count for
        ' the same filter.
        Return DataServicesFactory.GetFoodDataService.GetFICount(filter)
    End Function

    Public Shared Function GetPage(startRecord As Integer, recordCount As Integer, sortFields As List(Of SortDescription), filter As FISearchFilter) As List(Of FoodInstrumentSearchHelperClass)
        ' startRecord and recordCount select the page; sortFields are passed through in order.
        Return DataServicesFactory.GetFoodDataService.GetFISearchResultPage(startRecord, recordCount, sortFields, filter)
    End Function

    Public Shared Function GetPreviews(pageSize As Integer, recordCount As Integer, sortFields As List(Of SortDescription), filter As FISearchFilter) As Dictionary(Of Integer, String)
        Return DataServicesFactory.GetFoodDataService.GetFIDetailsPreviews(pageSize, recordCount, sortFields, filter)
    End Function
#Region "Farmers Market"
    Public Shared Function GetAllDelayedSignatureFarmersMarketFoodInstruments() As List(Of FarmersMarketFoodInstrument)
        Dim FoodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        ' Limited to the current clinic's delayed signature farmers market instruments.
        Return FoodDataService.GetAllDelayedSignatureFarmersMarketFoodInstruments(Clinic.Current.ID)
    End Function

    Public Shared Function IsClinicEligibleForFarmersMarketBenefits(ClinicID As Integer) As Boolean
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return foodDataService.IsClinicEligibleForFarmersMarketBenefits(ClinicID)
    End Function

    Public Shared Function DetermineIfClinicIsInAFarmersMarketSeason(ClinicID As Integer) As FarmersMarketSeason
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return foodDataService.DetermineIfClinicIsInAFarmersMarketSeason(ClinicID)
    End Function

    Public Shared Function GetCurrentFarmersMarketFoodInstrumentParticipations(FamilyID As Integer) As IList(Of FarmersMarketParticipation)
        Dim FoodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        ' Returns the family's current farmers market participations from the data service.
        Return FoodDataService.GetCurrentFarmersMarketFoodInstrumentParticipations(FamilyID)
    End Function

    Public Shared Function GetFarmersMarketStateEligibilityforCurrentYear() As FarmersMarketStateEligibility
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return foodDataService.GetFarmersMarketStateEligibilityforCurrentYear
    End Function

    Public Shared Function VoidSelectedFarmersMarketFoodInstruments(FarmersMarketFoodInstrumentList As List(Of Integer), VoidReason As Integer, VoidDate As DateTime, Optional KeepFMParticipationEntry As Boolean = False) As Boolean
        Dim FoodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        ' KeepFMParticipationEntry defaults to False and is passed through unchanged.
        Return FoodDataService.VoidFarmersMarketFoodInstruments(FarmersMarketFoodInstrumentList, VoidReason, VoidDate, KeepFMParticipationEntry)
    End Function

    Public Shared Function VoidSelectedFoodInstruments(DisconnectedServerID As Integer, FoodInstrumentList As List(Of Integer), VoidReason As Integer, VoidDate As DateTime) As Boolean
        Dim FoodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        ' Regular voiding returns only a Boolean, unlike VoidEBTFoodInstruments, which returns the
        ' external responses.
        Return FoodDataService.VoidFoodInstruments(DisconnectedServerID, FoodInstrumentList, VoidReason, VoidDate)
    End Function

    ''' <summary>
    ''' No errors reported by conversion tool for voiding FIs, but want to avoid creating them when not WIC
    ''' </summary>
    ''' <param name="DisconnectedServerID"></param>
    ''' <param name="FoodInstrumentList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ConversionVoidSelectedFoodInstruments(DisconnectedServerID As Integer, FoodInstrumentList As List(Of Integer)) As Boolean
        Dim FoodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        ' Goes through the separate ConversionVoidFoodInstruments data service call rather than
        ' VoidFoodInstruments.
        Return FoodDataService.ConversionVoidFoodInstruments(DisconnectedServerID, FoodInstrumentList)
    End Function


    Public Shared Function GetFarmersMarketFoodInstrumentVoid(FarmersMarketID As Integer) As FarmersMarketFoodInstrumentVoid
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService
        Return foodDataService.GetFarmersMarketFoodInstrumentVoid(FarmersMarketID)
    End Function

    Public Shared Function GetFarmersMarketFundsUsed(ClinicID As Integer, LocalAgencyID As Integer, StateAgencyID As Integer) As Decimal
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService
        Return foodDataService.GetFarmersMarketFundsUsed(ClinicID, LocalAgencyID, StateAgencyID)
    End Function

    Public Shared Function GetFarmersMarketFoodInstrumentsEBTByDateRange(FromDate As DateTime, ToDate As DateTime, CurrentFamilyID As String) As List(Of FarmersMarketFoodInstrument)
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService
        Return foodDataService.GetFarmersMarketFoodInstrumentsEBTByDateRange(FromDate, ToDate, CurrentFamilyID)
    End Function

    Public Shared Function GetFarmersMarketFoodInstrumentsEBTByFamilyID(FamilyID As String, CurrentFamilyID As String) As List(Of FarmersMarketFoodInstrument)
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService
        Return foodDataService.GetFarmersMarketFoodInstrumentsEBTByFamilyID(FamilyID, CurrentFamilyID)
    End Function

    Public Shared Function GetFarmersMarketFoodInstrumentsEBTByEBANumber(EBANumber As String, CurrentFamilyID As String) As List(Of FarmersMarketFoodInstrument)
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService
        Return foodDataService.GetFarmersMarketFoodInstrumentsEBTByEBANumber(EBANumber, CurrentFamilyID)
    End Function

    Public Shared Function GetFarmersMarketFoodInstrumentEBTBySerialNumber(SerialNumber As Decimal) As List(Of FarmersMarketFoodInstrument)
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService
        Return foodDataService.GetFarmersMarketFoodInstrumentEBTBySerialNumber(SerialNumber)
    End Function


    Public Shared Function GetFarmersMarketFoodInstrumentsEBTByIndividualID(IndividualID As String, CurrentFamilyID As String) As List(Of FarmersMarketFoodInstrument)
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService
        Return foodDataService.GetFarmersMarketFoodInstrumentsEBTByIndividualID(IndividualID, CurrentFamilyID)
    End Function

    Public Shared Function GetAllFarmersMarketFoodInstrumentsBySearchCriteria(FamilyID As Integer, SerialNumber As Long, StartingSerialNumber As Long, EndingSerialNumber As Long, StartingPrintedDate As Date?, EndingPrintedDate As Date?, CurrentFamilyID As String) As List(Of FarmersMarketFoodInstrument)
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService
        ' Search criteria are passed through as given; the date bounds may be Nothing.
        Return foodDataService.GetAllFarmersMarketFoodInstrumentsBySearchCriteria(FamilyID, SerialNumber, StartingSerialNumber, EndingSerialNumber, StartingPrintedDate, EndingPrintedDate, CurrentFamilyID)
    End Function
#End Region


#Region "Delayed Signature"
    Public Shared Sub SaveDelayedSignatureIssuanceForReplacement(ByVal FoodInstruments As List(Of FoodInstrument), ExistingParticipationIDs As List(Of Integer), isDisconnected As Boolean)
        ' isDisconnected is passed through to the data service together with the existing
        ' participation IDs.
        DataServicesFactory.GetFoodDataService.SaveDelayedSignatureIssuanceForReplacement(FoodInstruments, ExistingParticipationIDs, isDisconnected)
    End Sub

    Public Shared Sub SaveReplacementIssuanceParticipation(ByVal FoodInstrumentIDs As List(Of Integer))
        ' Records replacement issuance participation for the given instrument IDs.
        DataServicesFactory.GetFoodDataService.SaveReplacementIssuanceParticipation(FoodInstrumentIDs)
    End Sub
#End Region

    Public Shared Function GetAllFoodClassifications() As List(Of FoodClassification)
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return foodDataService.GetAllFoodClassifications()
    End Function

    Public Shared Function GetFoodClassificationByID(foodClassificationId As Integer) As FoodClassification
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return foodDataService.GetFoodClassificationByID(foodClassificationId)
    End Function

    Public Shared Function VoidEBTFoodInstruments(DisconnectedServerID As Integer, foodInstrumentIds As List(Of Integer), voidReasonId As Integer, voidDate As DateTime, voidinWIC As Boolean) As FoodIssuanceReturnObject
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        ' Uses Clinic.Current.ID, not a clinic chosen by the caller.
        Return foodDataService.VoidEBTFoodInstruments(DisconnectedServerID, Clinic.Current.ID, foodInstrumentIds, voidReasonId, voidDate, voidinWIC)
    End Function

    Public Shared Function VoidEBTFoodInstruments2(DisconnectedServerID As Integer, foodInstrumentIds As List(Of Integer), voidReasonId As Integer, voidDate As DateTime, voidinWIC As Boolean) As String
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        ' Same call as VoidEBTFoodInstruments, with the result reduced below to a single error
        ' code string.
        Dim retval As FoodIssuanceReturnObject = foodDataService.VoidEBTFoodInstruments(DisconnectedServerID, Clinic.Current.ID, foodInstrumentIds, voidReasonId, voidDate, voidinWIC)


        'for conversion
        Dim result = "0000"
        ' With no result or no responses the string stays "0000".
        If retval IsNot Nothing Then
            If retval.EBTResponses IsNot Nothing Then
                If retval.EBTResponses.Count > 0 Then
                    ' Responses for which IsUnrecoverableFailure is True sort first because True
                    ' orders above False when descending, and ties keep list order, so the code
                    ' returned is the first unrecoverable failure's, or the first response's if
                    ' none is unrecoverable.
                    Dim orderedList = (From r In retval.EBTResponses Order By r.IsUnrecoverableFailure() Descending, retval.EBTResponses.IndexOf(r)).Select(Function(r) r.Response.ErrorCode).FirstOrDefault
                    result = orderedList
                End If

            End If

        End If

        Return result
    End Function

    Public Shared Function VoidFMEBTFoodInstruments(DisconnectedServerID As Integer, foodInstrumentIds As List(Of Integer), voidReasonId As Integer, voidDate As DateTime, voidinWIC As Boolean) As FoodIssuanceReturnObject
        Dim foodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
        ' Farmers market EBT voiding, also tied to Clinic.Current.ID.
        Return foodDataService.VoidFMEBTFoodInstruments(DisconnectedServerID, Clinic.Current.ID, foodInstrumentIds, voidReasonId, voidDate, voidinWIC)
    End Function

End Class
