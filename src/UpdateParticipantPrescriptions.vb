' Recomputes a family's food benefits when participants' prescriptions have changed since the
' benefits were issued, or when a benefit split is requested. The constructor loads the
' prescriptions behind the issued benefits and the current ones, prorates both when a use period
' is given, and checks whether any individual's prescription ID differs. If none differs and no
' split is requested, the current benefits pass through unchanged. Otherwise family balances are
' built from the current benefits, each changed individual's new prescription is deducted from
' individual and family balances, and what could actually be deducted becomes the new benefit
' list. Milk substitutes are scaled into milk-equivalent units by Adjust before deduction and back
' by Normalize afterwards, so the two must stay paired.
Partial Public Class UpdateParticipantPrescriptions
    Inherits ModelBase

    ''' <summary>
    ''' Built from the caller's benefits one item at a time. It feeds the family and individual
    ''' balance computations, and it is the result when nothing needs rebuilding.
    ''' </summary>
    Private m_CurrentBenefits As List(Of FoodIssuanceAggregation)
    Private m_Individuals As List(Of Individual)
    ''' <summary>
    ''' Date of the issued benefits. It selects the original prescriptions, is paired with every
    ''' individual for balance lookups, and its month decides whether alternate subcategories are
    ''' considered.
    ''' </summary>
    Private m_OriginalPrescriptionDate As Date
    Private m_IsEBT As Boolean
    ''' <summary>
    ''' When True, benefits are rebuilt even if no prescription ID changed, and leftover family
    ''' balances are not added back to the result.
    ''' </summary>
    Private m_ForBenefitSplit As Boolean
    Private m_OriginalPrescriptions As List(Of FoodPrescription)
    Private m_NewPrescriptions As List(Of FoodPrescription)
    ''' <summary>
    ''' All work happens here; callers read the outcome from UpdatedFoodBenefits. Proration runs
    ''' only when both use dates are supplied.
    ''' </summary>
    Public Sub New(ByVal CurrentBenefits As List(Of FoodIssuanceAggregation), ByVal Individuals As List(Of Individual), ByVal OriginalPrescriptionDate As Date, ByVal IsEBT As Boolean, ByVal FirstUseDate As Date?, ByVal LastUseDate As Date?, ByVal ForBenefitSplit As Boolean, ByVal ForOriginalPrescriptionOnly As Boolean)
        m_CurrentBenefits = CurrentBenefits.Select(Function(b) New FoodIssuanceAggregation(b)).ToList
        m_Individuals = Individuals.ToList
        m_OriginalPrescriptionDate = OriginalPrescriptionDate
        m_IsEBT = IsEBT
        m_ForBenefitSplit = ForBenefitSplit

        Dim IndividualIDs As List(Of Integer) = (From _Item In m_Individuals Select _Item.ID).ToList
        ' Prescriptions that were used for the benefits issued on the original date, one lookup
        ' per individual ID.
        m_OriginalPrescriptions = FoodPrescription.GetFoodPrescriptionsUsedForTheBenefitsIssued(IndividualIDs, m_OriginalPrescriptionDate)
        If ForOriginalPrescriptionOnly Then
            ' Uses the same call and arguments as the original list, so any rebuild then normally
            ' rests on ForBenefitSplit.
            m_NewPrescriptions = FoodPrescription.GetFoodPrescriptionsUsedForTheBenefitsIssued(IndividualIDs, m_OriginalPrescriptionDate)
        Else
            ' Otherwise the new list holds the prescriptions in effect today.
            m_NewPrescriptions = FoodPrescription.GetFoodPrescriptions(IndividualIDs, TormevoDate.Today)
        End If

        If FirstUseDate.HasValue AndAlso LastUseDate.HasValue Then
            ' Runs before the null check below, which is safe because ProrateFoodPrescriptions
            ' exits early when either list is Nothing.
            ProrateFoodPrescriptions(FirstUseDate.Value, LastUseDate.Value)
        End If
        ' If either prescription list could not be loaded, the current benefits are returned
        ' unchanged.
        If ((m_NewPrescriptions Is Nothing) OrElse (m_OriginalPrescriptions Is Nothing)) Then
            UpdatedFoodBenefits = m_CurrentBenefits
            Exit Sub
        End If

        ' Find out if a prescription changed between the original one and the updated one.
        Dim IndividualIDsToProcess As New List(Of Integer)
        For Each individual_loopVariable As Individual In m_Individuals
            Dim individual = individual_loopVariable
            Dim oldRx = m_OriginalPrescriptions.Find(Function(e) e.IndividualID = individual.ID)
            Dim newRx = m_NewPrescriptions.Find(Function(e) e.IndividualID = individual.ID)
            ' An individual missing from either list is never counted as changed.
            If ((Not oldRx Is Nothing) AndAlso (Not newRx Is Nothing)) Then
                ' A change means a different prescription record ID, not different contents.
                If oldRx.ID <> newRx.ID Then
                    m_IsRxUpdated = True
                    IndividualIDsToProcess.Add(individual.ID)
                End If
            End If
        Next individual_loopVariable

        If ((m_IsRxUpdated) OrElse (m_ForBenefitSplit)) Then
            ' Puts changed individuals first and the rest after, each group keeping its original
            ' order. For A, B and C with only C changed, the order becomes C, A, B.
            ' UpdateFoodBenefits walks this order, so changed individuals draw on the shared
            ' family balances first.
            m_Individuals = (From i In m_Individuals
                             Order By IndividualIDsToProcess.Contains(i.ID) Descending, m_Individuals.IndexOf(i)
                             Select i).ToList

            ' Must run before UpdateFoodBenefits, because every deduction reads and reduces
            ' FamilyBalances.
            UpdateCurrentBalances(m_CurrentBenefits)
            UpdateFoodBenefits()
        Else
            UpdatedFoodBenefits = m_CurrentBenefits
        End If
    End Sub

    ''' <summary>
    ''' Prorates both the original and new prescription for each individual, editing their details
    ''' in place, so later ID comparisons are unaffected but quantities are.
    ''' </summary>
    Public Sub ProrateFoodPrescriptions(FirstUseDate As Date, LastUseDate As Date)
        If m_Individuals Is Nothing OrElse m_OriginalPrescriptions Is Nothing OrElse m_NewPrescriptions Is Nothing Then
            Exit Sub
        End If

        ' One proration rule for the whole use period is shared by every individual.
        Dim rule = FoodIssuance.GetProrationRule(FirstUseDate, LastUseDate)

        For Each individual As Individual In m_Individuals
            Dim oldRx = m_OriginalPrescriptions.Find(Function(e) e.IndividualID = individual.ID)
            Dim newRx = m_NewPrescriptions.Find(Function(e) e.IndividualID = individual.ID)

            ProrateFoodPrescription(oldRx, rule, FirstUseDate)
            ProrateFoodPrescription(newRx, rule, FirstUseDate)
        Next
    End Sub

    ''' <summary>
    ''' Changes detail quantities in place. Nothing happens when the prescription or the rule is
    ''' missing.
    ''' </summary>
    Public Sub ProrateFoodPrescription(ByVal prescription As FoodPrescription, ByVal rule As ProrationRule, FirstUseDate As Date)
        If ((prescription Is Nothing) OrElse (rule Is Nothing)) Then
            Exit Sub
        End If

        ' If a detail is prorated to an amount less than the threshold (0.01), set the amount to zero
        For Each detail As FoodPrescriptionDetail In prescription.GetFoodPrescriptionDetails
            ' A quantity such as 0.004 becomes 0. Only amounts of at least 0.01 that have a
            ' subcategory are adjusted to package size using the rule, the first use date and the
            ' current time.
            If (Convert.ToDouble(detail.Quantity) < 0.01) Then
                detail.Quantity = 0
            ElseIf detail.FoodSubcategory IsNot Nothing Then
                detail.Quantity = FoodIssuance.AdjustForMinimumPackageSize(detail.FoodSubcategory, detail.Quantity, rule, FirstUseDate, TormevoDateTime.Now)
            End If
        Next
    End Sub
#Region " Variables "

    ' Begin Boilerplate
    Private m_UpdatedFoodBenefits As New List(Of FoodIssuanceAggregation)
    Private m_IsRxUpdated As Boolean = False
#End Region
#Region " Properties "
    ' Begin Boilerplate
    Public Property UpdatedFoodBenefits As List(Of FoodIssuanceAggregation)
        Get
            ' Never returns Nothing; an unset list is replaced by an empty one on first read.
            If (m_UpdatedFoodBenefits Is Nothing) Then m_UpdatedFoodBenefits = New List(Of FoodIssuanceAggregation)()
            Return m_UpdatedFoodBenefits
        End Get
        Set(value As List(Of FoodIssuanceAggregation))
            m_UpdatedFoodBenefits = value
        End Set
    End Property
    ''' <summary>
    ''' True when at least one individual's original and new prescription IDs differed.
    ''' </summary>
    Public ReadOnly Property IsRxUpdated As Boolean
        Get
            Return m_IsRxUpdated
        End Get
    End Property
#End Region

#Region "Current Balances"
    ''' <summary>
    ''' Family Group Current Balance
    ''' </summary>
    Public Property FamilyBalances As List(Of FoodIssuanceAggregation)

    ''' <summary>
    '''  Individual Balances
    ''' </summary>
    Public Property IndividualBalances As List(Of FoodIssuanceAggregation)

#End Region

#Region "Check Item Type"
    'Flags
    Private Function IsCheese(item As FoodIssuanceAggregation) As Boolean
        ' These category tests return False for a Nothing item. They drive the benefit sort order
        ' and the choice of substitute balances.
        Return (item IsNot Nothing AndAlso item.FoodSubCategory.IsCheese)
    End Function

    Private Function IsTofu(item As FoodIssuanceAggregation) As Boolean
        Return (item IsNot Nothing AndAlso item.FoodSubCategory.IsTofu)
    End Function

    Private Function IsFormula(item As FoodIssuanceAggregation) As Boolean
        Return (item IsNot Nothing AndAlso item.FoodSubCategory.IsFormula)
    End Function

    Private Function IsMilk(item As FoodIssuanceAggregation) As Boolean
        Return (item IsNot Nothing AndAlso item.FoodSubCategory.IsMilk)
    End Function

    Private Function IsMilkSubstitute(item As FoodIssuanceAggregation) As Boolean
        ' A positive substitution rate is required, which keeps Normalize from dividing by zero.
        Return (item IsNot Nothing AndAlso
                item.FoodSubCategory.CanSubstituteForMilk AndAlso
                item.FoodSubCategory.MilkSubstitutionRate > 0)
    End Function
#End Region

    ''' <summary>
    ''' Used for formula deductions. It is True only when the individual has an original
    ''' prescription that lists no formula at all, and False when no original prescription exists.
    ''' </summary>
    Private Function IsNewFormula(IndividualID As Integer, item As FoodIssuanceAggregation) As Boolean
        ' Return True if the individual's original prescription doesn't contain any formula.
        Dim rxOriginal = m_OriginalPrescriptions.FirstOrDefault(Function(e) e.IndividualID = IndividualID)
        If (item IsNot Nothing AndAlso rxOriginal IsNot Nothing) Then
            Return (Not rxOriginal.GetFoodPrescriptionDetails.Any(Function(fpd) fpd.FoodSubcategory.IsFormula))
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Restricts formula substitution to formulas the individual was originally prescribed; an
    ''' individual with no original prescription gets an empty list.
    ''' </summary>
    Private Function GetExistingFormulaSubcategoryIDs(IndividualID As Integer) As List(Of Integer)
        ' Return formula subcategory IDs for individual's original prescription
        Dim rxOriginal = m_OriginalPrescriptions.FirstOrDefault(Function(e) e.IndividualID = IndividualID)
        If (rxOriginal IsNot Nothing) Then
            Return (From fpd In rxOriginal.GetFoodPrescriptionDetails Where fpd.FoodSubcategory.IsFormula Select fpd.FoodSubcategoryID).ToList
        Else
            Return New List(Of Integer)
        End If
    End Function
#Region " New Pkg Size "
    Private Function CreateAdjustedAggregate(FoodSubCategoryID As Integer, Quantity As Decimal) As FoodIssuanceAggregation

        ' Builds a fresh aggregate for the subcategory and puts milk substitutes into
        ' milk-equivalent units.
        Return Adjust(New FoodIssuanceAggregation(FoodSubcategory.GetFoodSubcategory(FoodSubCategoryID), Quantity)) '  moved all code to Adjust()

    End Function

    ''' <summary>
    ''' Changes the item in place and returns the same object, so calls whose return value is
    ''' ignored still take effect. A substitute of quantity 2 with rate 1.5 becomes 3. Milk itself
    ''' is never scaled, and applying Adjust twice would scale twice.
    ''' </summary>
    Private Function Adjust(item As FoodIssuanceAggregation) As FoodIssuanceAggregation
        Dim newitem As FoodIssuanceAggregation = item
        If newitem IsNot Nothing AndAlso IsMilk(newitem) = False AndAlso IsMilkSubstitute(newitem) Then
            newitem.Quantity *= newitem.FoodSubCategory.MilkSubstitutionRate
        End If
        Return newitem
    End Function

    Private Function Normalize(item As FoodIssuanceAggregation) As FoodIssuanceAggregation
        Dim newitem As FoodIssuanceAggregation = item
        If newitem IsNot Nothing AndAlso IsMilk(newitem) = False AndAlso IsMilkSubstitute(newitem) Then
            ' Reverses Adjust and rounds to two decimals away from zero. For example, 3 at rate
            ' 1.5 gives 2.00, and 1 at rate 3 gives 0.33, so a round trip can lose a fraction.
            newitem.Quantity = Math.Round((newitem.Quantity / newitem.FoodSubCategory.MilkSubstitutionRate), 2, MidpointRounding.AwayFromZero)
        End If
        Return newitem
    End Function

#End Region

#Region "Update Current Balance "

    ''' <summary>
    ''' Set Family Group current balances from Original Benefit and Original Rx
    ''' </summary>
    ''' <param name="Benefits"></param>
    Private Sub UpdateCurrentBalances(ByVal Benefits As List(Of FoodIssuanceAggregation))
        ' A Nothing benefit list yields empty family balances. Each benefit is rebuilt through
        ' CreateAdjustedAggregate, so family balances are in milk-equivalent units.
        Dim NewBenefits As List(Of FoodIssuanceAggregation) =
            (From benefit In If(Benefits, New List(Of FoodIssuanceAggregation))
             Select CreateAdjustedAggregate(benefit.FoodSubCategory.ID, benefit.Quantity)).ToList

        ' Merges entries by subcategory. Two entries for one subcategory of 2 and 3 become a
        ' single entry of 5.
        FamilyBalances = (From item In NewBenefits
                          Group By ID = item.FoodSubCategory.ID
                          Into Group
                          Select New FoodIssuanceAggregation(FoodSubcategory.GetFoodSubcategory(ID),
                                                             Group.Sum(Function(g) g.Quantity))).ToList
    End Sub

    ''' <summary>
    ''' Caps deductions: a family balance can be reduced only as far as the current individual's own
    ''' balance for that subcategory. With no individual balances or no match, the amount is 0.
    ''' </summary>
    Private Function GetCurrentAmount(FoodSubCategoryID As Integer) As Decimal
        Dim Q As Decimal = (From b In (If(IndividualBalances, New List(Of FoodIssuanceAggregation)))
                            Where b.FoodSubCategory.ID = FoodSubCategoryID
                            Select b.Quantity).Sum
        Dim Total As New FoodIssuanceAggregation(FoodSubcategory.GetFoodSubcategory(FoodSubCategoryID), Q)
        Return Total.Quantity
    End Function

    ''' <summary>
    ''' Spreads the deduction over matching entries in list order and never takes an entry below
    ''' zero. Entries of 2 and 5 reduced by 4 become 0 and 3. Any part no entry can cover is not
    ''' recorded.
    ''' </summary>
    Private Sub DeductQuantityFromBalances(FoodSubCategoryID As Integer, Quantity As Decimal, balances As List(Of FoodIssuanceAggregation))
        Dim Total As Decimal = Quantity
        For Each b In (If(balances, New List(Of FoodIssuanceAggregation)))
            If b.FoodSubCategory.ID = FoodSubCategoryID Then
                Dim dq As Decimal = Math.Min(b.Quantity, Total)
                If dq > 0 Then
                    b.Quantity -= dq
                    Total -= dq
                End If
            End If
        Next
    End Sub

#End Region

    ''' <summary>
    ''' On return, item.Quantity holds only the amount that could be drawn from balances, in normal
    ''' units. Items below 0.01 are left untouched.
    ''' </summary>
    Private Sub DeductQuantity(IndividualID As Integer, item As FoodIssuanceAggregation, oldItem As FoodIssuanceAggregation)

#Region "Filtered List"
        If item IsNot Nothing AndAlso Convert.ToDouble(item.Quantity) >= 0.01 Then

            ' Converts the item in place, so remain starts in the same milk-equivalent units as
            ' the balances.
            Adjust(item)
            Dim remain As Decimal = item.Quantity
            Dim actualDeduct As Decimal = 0
            ' First pass takes from the same subcategory, limited by the family balance, the
            ' remaining need and the individual's balance. With a need of 4, a family balance of 3
            ' and an individual balance of 2, it deducts 2 and leaves 2.
            For Each aggr As FoodIssuanceAggregation In FamilyBalances
                If aggr.FoodSubCategory.ID = item.FoodSubCategory.ID Then
                    actualDeduct = Math.Min(Math.Min(aggr.Quantity, remain), GetCurrentAmount(aggr.FoodSubCategory.ID))
                    DeductQuantityFromBalances(aggr.FoodSubCategory.ID, actualDeduct, FamilyBalances)
                    DeductQuantityFromBalances(aggr.FoodSubCategory.ID, actualDeduct, IndividualBalances)
                    remain -= actualDeduct
                    Exit For
                End If
            Next
            Dim groupToDeduct As Decimal = 0
            Dim FilteredList As New List(Of FoodIssuanceAggregation)
            If remain > 0 Then
                ' Second pass covers the rest from related balances, smallest first, so small
                ' balances are used up before larger ones.
                If IsMilk(item) OrElse IsMilkSubstitute(item) Then
                    If IsCheese(item) AndAlso oldItem IsNot Nothing Then
                        ' For cheese with an earlier amount, the rest is capped at the increase.
                        ' For example, an item of 6 with an old 4 and 3 remaining is limited to 2.
                        remain = Math.Min(remain, item.Quantity - oldItem.Quantity)
                    End If
                    ' Milk and milk substitutes can draw on any milk or substitute balance,
                    ' because all are in milk-equivalent units after Adjust.
                    FilteredList = (From b As FoodIssuanceAggregation In FamilyBalances
                                    Where b.Quantity > 0 AndAlso (IsMilk(b) OrElse IsMilkSubstitute(b))
                                    Order By b.Quantity Ascending
                                    Select b).ToList
                ElseIf IsFormula(item) Then
                    If IsNewFormula(IndividualID, item) Then
                        ' Formula that is new to the individual is granted in full without
                        ' reducing any balance, and the filtered list stays empty.
                        groupToDeduct = remain
                    Else
                        Dim FormulaSub As List(Of Integer) = GetExistingFormulaSubcategoryIDs(IndividualID)
                        FilteredList = (From b In FamilyBalances
                                        Where b.Quantity > 0 AndAlso FormulaSub.Contains(b.FoodSubCategory.ID)
                                        Order By b.Quantity Ascending
                                        Select b).ToList
                    End If
                Else
                    ' Other foods may draw from balances in the same food category and unit of
                    ' measure; a missing unit compares as the default value.
                    FilteredList = (From b In FamilyBalances
                                    Where b.Quantity > 0 AndAlso b.FoodSubCategory.FoodCategoryID = item.FoodSubCategory.FoodCategoryID AndAlso
                                          b.FoodSubCategory.ctUnitOfMeasureID.GetValueOrDefault = item.FoodSubCategory.ctUnitOfMeasureID.GetValueOrDefault
                                    Order By b.Quantity Ascending Select b).ToList
                End If

                For Each aggr As FoodIssuanceAggregation In FilteredList
                    If remain > 0 Then
                        ' Kept apart from actualDeduct, the same-subcategory deduction the item adds below.
                        Dim groupDeduct As Decimal = Math.Min(Math.Min(aggr.Quantity, remain), GetCurrentAmount(aggr.FoodSubCategory.ID))
                        DeductQuantityFromBalances(aggr.FoodSubCategory.ID, groupDeduct, FamilyBalances)
                        DeductQuantityFromBalances(aggr.FoodSubCategory.ID, groupDeduct, IndividualBalances)
                        remain -= groupDeduct
                        ' Sums the amounts taken from related balances, separate from the
                        ' same-subcategory amount.
                        groupToDeduct += groupDeduct
                    End If
                Next
            End If

            ' Any part of the need that no balance covered is dropped from the item.
            item.Quantity = actualDeduct + groupToDeduct

            ' Returns the item to normal units before the caller checks and keeps it.
            Normalize(item)
        End If
#End Region
    End Sub

    ''' <summary>
    ''' An alternate is used only when the original date falls in an even month (month 4 yes, month
    ''' 3 no), the detail has the alternate selected, the subcategory allows alternates and names
    ''' one, and the original prescription lists the same subcategory.
    ''' </summary>
    Private Function UseAlternateFoodSubCategory(IndividualID As Integer, detail As FoodPrescriptionDetail) As Boolean
        Dim usingAlternateSubcategory As Boolean? = False
        If (m_OriginalPrescriptionDate.Month Mod 2 = 0) Then
            usingAlternateSubcategory = detail.IsAlternateSelected
        End If

        Dim canAlternate As Boolean? = False
        ' An unset IsAlternateSelected makes this condition Nothing, which counts as not selected.
        If (usingAlternateSubcategory AndAlso detail.FoodSubcategory.CanAlter) Then
            canAlternate = usingAlternateSubcategory
        End If

        If ((canAlternate.GetValueOrDefault) AndAlso
            (detail.FoodSubcategory.AlternateSubcategory.HasValue) AndAlso
            (canAlternate.HasValue)) Then
            Dim originalRx As FoodPrescription = m_OriginalPrescriptions.Where(Function(_Item) _Item.IndividualID = IndividualID).FirstOrDefault
            Dim FoodPrescriptionDetails = originalRx.GetFoodPrescriptionDetails
            Return FoodPrescriptionDetails.Any(Function(fpd) fpd.FoodSubcategoryID = detail.FoodSubcategoryID)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Gives the subcategory the benefit is actually issued under, so a new item can match balances
    ''' held under the alternate.
    ''' </summary>
    Private Function GetActualFoodSubCategoryID(IndividualID As Integer, detail As FoodPrescriptionDetail) As Integer
        If UseAlternateFoodSubCategory(IndividualID, detail) Then
            Return detail.FoodSubcategory.AlternateSubcategory.Value
        Else
            Return detail.FoodSubcategoryID
        End If
    End Function

    ''' <summary>
    ''' Turns each detail of the new prescription into an item under its actual subcategory, keeping
    ''' the or-option flag and funding source.
    ''' </summary>
    Private Function CreateFoodIssuanceAggregations(newRx As FoodPrescription) As List(Of FoodIssuanceAggregation)
        Dim Benefits As New List(Of FoodIssuanceAggregation)
        If newRx IsNot Nothing Then
            Dim FoodPrescriptionDetails = newRx.GetFoodPrescriptionDetails
            For Each newPrescriptionDetail As FoodPrescriptionDetail In FoodPrescriptionDetails
                Benefits.Add(New FoodIssuanceAggregation(GetActualFoodSubCategoryID(newRx.IndividualID, newPrescriptionDetail),
                                                         newPrescriptionDetail.Quantity,
                                                         newPrescriptionDetail.IsOrOptionSelected.GetValueOrDefault,
                                                         newPrescriptionDetail.ctAlternateFundingSouceID))
            Next
            ' Orders the items cheese first, then milk substitutes, tofu, milk and formula, then
            ' everything else, with smaller quantities first among equals. Cheese and substitutes
            ' therefore claim the shared milk balances before plain milk does.
            Benefits = (From i In Benefits
                        Order By
                            IsCheese(i) Descending,
                            IsMilkSubstitute(i) Descending,
                            IsTofu(i) Descending,
                            IsMilk(i) Descending,
                            IsFormula(i) Descending,
                            i.Quantity
                        Select i).ToList

        End If
        Return Benefits
    End Function


    Private Sub UpdateFoodBenefits()
        Dim NewFoodBenefits As New List(Of FoodIssuanceAggregation)

        ' Pairs every individual with the original date for the balance lookup.
        Dim IndividualBenefitsFromRX =
            (From _Item In m_Individuals
             Select New System.Tuple(Of Integer, Date)(_Item.ID, m_OriginalPrescriptionDate)).ToList

        For index As Integer = 0 To m_Individuals.Count - 1
            Dim individual As Individual = m_Individuals(index)
            Dim originalRx As FoodPrescription = m_OriginalPrescriptions.Where(Function(_Item) _Item.IndividualID = individual.ID).FirstOrDefault
            Dim newRx As FoodPrescription = m_NewPrescriptions.Where(Function(_Item) _Item.IndividualID = individual.ID).FirstOrDefault

            ' An individual with no original prescription contributes nothing new, and no family
            ' balance is drawn for them.
            If (originalRx Is Nothing) Then
                Continue For
            End If
            ' originalRx cannot be Nothing if newRx is not Nothing
            ' newRx can be Nothing if the individual is not able to receive a benefit.

            Dim IndividualIDs As New List(Of Integer)
            IndividualIDs.Add(individual.ID)

            ' Replaced for each individual, so GetCurrentAmount caps deductions at that person's
            ' own balance.
            IndividualBalances = FoodIssuanceAggregation.GetIndividualsBenefitBalance(m_CurrentBenefits, m_Individuals, IndividualIDs, m_OriginalPrescriptions, IndividualBenefitsFromRX)

            If (IndividualBalances Is Nothing) OrElse (IndividualBalances.Count = 0) Then
                Continue For
            End If

            For Each aggr As FoodIssuanceAggregation In IndividualBalances
                ' Puts individual balances into milk-equivalent units so they match the family
                ' balances.
                Adjust(aggr)
            Next aggr


            ' Only individuals whose prescription changed, or all individuals during a split, get
            ' new items; others keep their share through the leftover family balances.
            If (Not newRx Is Nothing) AndAlso
                ((originalRx.ID <> newRx.ID) OrElse m_ForBenefitSplit) Then
                ' Also, Rx has been changed here but supplied NewBenefits from individualRxDetails

                Dim NewIssuanceAggregationList = CreateFoodIssuanceAggregations(newRx)
                For Each issuanceAggregation As FoodIssuanceAggregation In NewIssuanceAggregationList

                    Dim OldItem As FoodIssuanceAggregation = Nothing
                    If originalRx IsNot Nothing Then
                        ' The old detail is matched by the new item's subcategory ID and then
                        ' adjusted, so the cheese cap compares like units.
                        Dim oldRxDetail As FoodPrescriptionDetail =
                            (From originalPrescriptionDetail In originalRx.GetFoodPrescriptionDetails
                             Where originalPrescriptionDetail.FoodSubcategoryID = issuanceAggregation.FoodSubCategory.ID).FirstOrDefault
                        If (oldRxDetail IsNot Nothing) Then
                            OldItem = New FoodIssuanceAggregation(GetActualFoodSubCategoryID(newRx.IndividualID, oldRxDetail), oldRxDetail.Quantity, oldRxDetail.IsOrOptionSelected.GetValueOrDefault, oldRxDetail.ctAlternateFundingSouceID)
                            Adjust(OldItem)
                        End If
                    End If

                    ' Deduct Quantity from Balance
                    DeductQuantity(individual.ID, issuanceAggregation, OldItem)
                    ' Items that drew nothing from any balance are not added.
                    If issuanceAggregation.Quantity > 0 Then
                        NewFoodBenefits.Add(issuanceAggregation)
                    End If

                Next
            End If

        Next
        ' Whatever remains after all deductions is converted back to normal units and, except in a
        ' split, placed ahead of the new items so unclaimed benefits are kept.
        For Each fb As FoodIssuanceAggregation In FamilyBalances
            Normalize(fb)
            If (Not m_ForBenefitSplit) AndAlso (fb.Quantity > 0) Then
                NewFoodBenefits.Insert(0, fb)
            End If
        Next

        ' The combined list of leftovers and new items goes through AggregateBenefits and becomes
        ' the result.
        NewFoodBenefits = FoodIssuanceAggregation.AggregateBenefits(NewFoodBenefits)
        UpdatedFoodBenefits = NewFoodBenefits
    End Sub
End Class
