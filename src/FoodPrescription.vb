' Models one food prescription for an individual: header fields, a list of detail lines, and a
' food classification that is either looked up by ID or computed from the individual,
' certification and formula amount. Most related data comes through DataServicesFactory and is
' cached in private fields on first read, so whether a field was set or read first changes what
' later calls return. A default prescription is built from the classification's template and
' compared with the actual details to spot quantities beyond the defaults. Shared predicates test
' mother and infant pairs against WicCategory, certification, formula amount and a six-month age
' threshold. Saving converts alternate and or-option subcategory IDs to base IDs, writes through
' the data service, then restores IDs and subcategories from the save result.
Imports System.Runtime.Serialization

''' <summary>
''' Only DataMember properties are part of the contract, so details, the Individual object and
''' cached lookups are not carried; after deserialization the Individual getter reloads from
''' IndividualID.
''' </summary>
<DataContract>
Public Class FoodPrescription
	Inherits ModelBase

	''' <summary>
	''' Setting Individual also copies its ID into IndividualID, so the lazy getters can find the
	''' person again; a Nothing argument throws inside that setter.
	''' </summary>
	Public Sub New(ByVal Individual As Individual)
		Me.Individual = Individual
		Initialize()
	End Sub

	''' <summary>
	''' The chained constructor has already run Initialize once; the second call repeats the same
	''' lookup, which depends on today's date and not on PrescriptionDate.
	''' </summary>
	Public Sub New(ByVal Individual As Individual, ByVal PrescriptionDate As DateTime)
		Me.New(Individual)
		Me.PrescriptionDate = PrescriptionDate
		Initialize()
	End Sub

	''' <summary>
	''' A nonzero formula amount or age category supplied here is held until the FoodClassification
	''' getter computes a classification; zero means not supplied.
	''' </summary>
	Public Sub New(ByVal Individual As Individual, ByVal PrescriptionDate As DateTime, ByVal InfantFormulaGivenAmount As Integer, ByVal AgeCategoryID As Integer)
		Me.New(Individual)
		Me.PrescriptionDate = PrescriptionDate
		m_InfantFormulaGivenAmount = InfantFormulaGivenAmount
		m_AgeCategoryGiven = AgeCategoryID
		Initialize()
	End Sub

	''' <summary>
	''' Initialize is not run, so medicalDocumentation stays Nothing and Individual must be reached
	''' through IndividualID or set later.
	''' </summary>
	Public Sub New()
		' Nothing for now
	End Sub

	Private Sub Initialize()
		' Takes the first active medical documentation for the individual as of today, or Nothing
		' when there is none.
		m_MedicalDocumentation = DataServicesFactory.GetFoodDataService().GetActiveMedicalDocumentations(Me.Individual.ID, TormevoDate.Today.Date).AsEnumerable().FirstOrDefault()
	End Sub

#Region "Properties"

	<DataMember> Public Overridable Property PrescriptionDate As DateTime
	<DataMember> Public Overridable Property IndividualID As Integer

	<DataMember>
	Public Overridable Property FoodClassificationID As Integer
		Get
			Return m_FoodClassificationID
		End Get
		Set(ByVal value As Integer)
			m_FoodClassificationID = value
		End Set
	End Property

	<DataMember>
	Public Property IsExpiredMedicalDocumentation As Boolean
		Get
			Return m_IsExpiredMedicalDocumentation
		End Get
		Set(ByVal value As Boolean)
			m_IsExpiredMedicalDocumentation = value
		End Set
	End Property

	<DataMember> Public Property HasNoMaxQuantitySet As Boolean

	Public Property Individual As Individual
		Get
			' Loads on demand from IndividualID; an ID of 0 means no individual, and the getter
			' then returns Nothing without calling the data service.
			If ((m_Individual Is Nothing) AndAlso (Me.IndividualID <> 0)) Then
				m_Individual = DataServicesFactory.GetFamilyDataservice().GetIndividual(Me.IndividualID)
			End If
			Return m_Individual
		End Get
		Set(ByVal value As Individual)
			m_Individual = value
			Me.IndividualID = value.ID
		End Set
	End Property
	Private m_Individual As Individual

	Public ReadOnly Property IndividualsCertification As Certification
		Get
			' Reads the backing field, not the Individual property, so it never triggers the lazy
			' load; until Individual has been set or read this returns Nothing and tries again on
			' the next call.
			If (m_IndividualsCertification Is Nothing) Then
				If (m_Individual IsNot Nothing) Then
					m_IndividualsCertification = m_Individual.ActiveCertification
				End If
			End If
			Return m_IndividualsCertification
		End Get
	End Property
	Private m_IndividualsCertification As Certification

	Public Function GetFoodPrescriptionDetails() As List(Of FoodPrescriptionDetail)
		' A prescription with ID 0 has not been saved, so it starts with an empty list instead of
		' querying; either way the list is cached and later calls return the same instance.
		If (m_FoodPrescriptionDetails Is Nothing) Then
			If (Me.ID = 0) Then
				m_FoodPrescriptionDetails = New List(Of FoodPrescriptionDetail)
			Else
				m_FoodPrescriptionDetails = DataServicesFactory.GetFoodDataService().GetFoodPrescriptionDetailsForPrescription(Me.ID).ToList()
			End If
		End If
		Return m_FoodPrescriptionDetails
	End Function

	Public Sub SetFoodPrescriptionDetails(ByVal Details As List(Of FoodPrescriptionDetail))
		' Replaces the cached list outright, so GetFoodPrescriptionDetails will not query the
		' store afterwards.
		m_FoodPrescriptionDetails = Details
	End Sub

	Public ReadOnly Property DyadIndividual As Individual
		Get
			' Only a found parent is cached; when the lookup returns Nothing it runs again on
			' every read. Individuals that are not children always get Nothing.
			If m_DyadIndividual Is Nothing Then
				If Me.Individual.IsChild Then
					m_DyadIndividual = GetDyadParent(CType(Me.Individual, Child))
				End If
			End If
			Return m_DyadIndividual
		End Get
	End Property

	Public Property medicalDocumentation As MedicalDocumentation
		Get
			Return m_MedicalDocumentation
		End Get
		Set(ByVal value As MedicalDocumentation)
			m_MedicalDocumentation = value
		End Set
	End Property

	Public Property FoodClassification As FoodClassification
		Get
			' With no cached object and no ID, the classification is computed; a prescription
			' dated before today uses the calculation without date or formula amount. Example:
			' date today and formula amount 3 gives the four-argument calculation, amount 0 the
			' three-argument one.
			If (m_FoodClassification Is Nothing) Then
				If (m_FoodClassificationID = 0) Then
					Dim c As FoodClassificationCalculation

					If (Me.PrescriptionDate >= Today) Then
						If (m_InfantFormulaGivenAmount = 0) Then
							c = New FoodClassificationCalculation(Me.Individual, IndividualsCertification, Me.PrescriptionDate)
						Else
							c = New FoodClassificationCalculation(Me.Individual, IndividualsCertification, Me.PrescriptionDate, m_InfantFormulaGivenAmount)
						End If
					Else
						c = New FoodClassificationCalculation(Me.Individual, IndividualsCertification)
					End If
					If (m_AgeCategoryGiven <> 0) Then
						c.OverrideAgeCategoryID = m_AgeCategoryGiven
					End If
					m_FoodClassification = c.GetFoodClassification()
				Else
					m_FoodClassification = DataServicesFactory.GetFoodDataService().GetFoodClassificationByID(m_FoodClassificationID)
				End If
				' Writing the computed ID back means later code that reads FoodClassificationID or
				' m_FoodClassificationID sees the same classification without recomputing.
				If m_FoodClassification IsNot Nothing Then
					Me.FoodClassificationID = m_FoodClassification.ID
				End If
			End If
			Return m_FoodClassification
		End Get
		Set(ByVal value As FoodClassification)
			m_FoodClassification = value
			' Assigning Nothing clears the cached object but keeps the old ID, so the next read
			' reloads by that ID.
			If (m_FoodClassification IsNot Nothing) Then
				m_FoodClassificationID = m_FoodClassification.ID
			End If
		End Set
	End Property

	Public Sub ClearDefaultPrescription()
		' Call this after the classification or individual changes so GetDefaultFoodPrescription
		' rebuilds its cached list.
		m_DefaultRx = Nothing
	End Sub

	''' <summary>
	''' Copies header fields and makes new detail objects carrying only the listed fields; the
	''' detail IDs and cached lookups are not copied. The details must already be loaded or set,
	''' because the loop reads the field directly and a Nothing list throws.
	''' </summary>
	Public Sub CreateCopy(ByRef CopyTo As FoodPrescription)

		Dim LocalFoodPrescriptionDetails As New List(Of FoodPrescriptionDetail)
		CopyTo.ID = Me.ID
		CopyTo.IndividualID = Me.IndividualID
		CopyTo.FoodClassificationID = m_FoodClassificationID
		CopyTo.PrescriptionDate = Me.PrescriptionDate
		CopyTo.CreatedByAppUserID = Me.CreatedByAppUserID
		CopyTo.CreatedDate = Me.CreatedDate
		CopyTo.LastModifiedByAppUserID = Me.LastModifiedByAppUserID
		CopyTo.LastModifiedDate = Me.LastModifiedDate

		For Each fpd As FoodPrescriptionDetail In m_FoodPrescriptionDetails
			Dim CpFPD As New FoodPrescriptionDetail()
			With CpFPD
				.FoodPrescriptionID = fpd.FoodPrescriptionID
				.FoodSubcategoryID = fpd.FoodSubcategoryID
				.Quantity = fpd.Quantity
				.IsAlternateSelected = fpd.IsAlternateSelected
				.IsOrOptionSelected = fpd.IsOrOptionSelected
				.IsHalfQuantitySelected = fpd.IsHalfQuantitySelected
				.ctAlternateFundingSouceID = fpd.ctAlternateFundingSouceID
			End With
			LocalFoodPrescriptionDetails.Add(CpFPD)

		Next

		CopyTo.SetFoodPrescriptionDetails(LocalFoodPrescriptionDetails)

	End Sub

	''' <summary>
	''' An uncertified mother or a category C child returns False at once. A fully formula fed
	''' infant makes this True when the mother's prescription has no positive quantity and her
	''' category is B, and False when she is category P; otherwise an infant of six months or more
	''' on either formula amount returns True.
	''' </summary>
	Public Shared Function IsFullyFormulaFedInfantSuchThatMotherReceivesNoFood(ByVal mother As Woman, ByVal infant As Child, ByVal AsOfThisDate As Date, ByVal MotherFoodPrescription As FoodPrescription, ByVal InfantFoodPrescription As FoodPrescription) As Boolean
		If (mother.IsCertifiedAsOfThisDate(AsOfThisDate) = False) Then
			Return False
		End If
		If (infant.WicCategory = WicCategory.C) Then
			Return False
		End If
		If (InfantFoodPrescription IsNot Nothing) Then
			If (InfantFoodPrescription.FoodClassification.ctFormulaGivenAmountID = FormulaGivenAmountEnum.FullyFormulaFed) Then	'5 formula amount given more than 2.5 quantity
				If (MotherFoodPrescription IsNot Nothing) Then
					If ((MotherFoodPrescription.IsFoodPrescriptionEstablished() = False) AndAlso (MotherFoodPrescription.FoodClassification.ctWicCategoryID = WicCategory.B)) Then
						Return True
					End If
					If (MotherFoodPrescription.FoodClassification.ctWicCategoryID = WicCategory.P) Then
						Return False
					End If
				End If
			End If
			' Example: born Jan 15 and checked on Jul 15, AddMonths(6) equals the check date, so
			' the infant counts as six months old. Each FoodClassification read here may compute
			' or load the classification the first time.
			If ((InfantFoodPrescription.FoodClassification.ctFormulaGivenAmountID = FormulaGivenAmountEnum.PartiallyBreastfedMoreThan50) Or (InfantFoodPrescription.FoodClassification.ctFormulaGivenAmountID = FormulaGivenAmountEnum.FullyFormulaFed)) Then	'4 formula amount given 2 or less quantity
				If (infant.DateOfBirth.AddMonths(6) <= AsOfThisDate) Then
					Return True
				End If
			End If
		End If
		Return False
	End Function

	''' <summary>
	''' After the certification and category C checks, an infant of six months or more with either
	''' formula amount yields True unless the mother's prescription is classified as category P; a
	''' missing mother prescription also yields True.
	''' </summary>
	Public Shared Function IsMomOf6MonthOldThatGetsTooMuchFormulaForThemToReceiveFood(ByVal mother As Woman, ByVal infant As Child, ByVal AsOfThisDate As Date, ByVal MotherFoodPrescription As FoodPrescription, ByVal InfantFoodPrescription As FoodPrescription) As Boolean
		If (mother.IsCertifiedAsOfThisDate(AsOfThisDate) = False) Then
			Return False
		End If
		If (infant.WicCategory = WicCategory.C) Then
			Return False
		End If
		If (InfantFoodPrescription IsNot Nothing) Then
			If ((InfantFoodPrescription.FoodClassification.ctFormulaGivenAmountID = FormulaGivenAmountEnum.PartiallyBreastfedMoreThan50) Or (InfantFoodPrescription.FoodClassification.ctFormulaGivenAmountID = FormulaGivenAmountEnum.FullyFormulaFed)) Then
				If (infant.DateOfBirth.AddMonths(6) <= AsOfThisDate) Then
					If ((MotherFoodPrescription IsNot Nothing) AndAlso (MotherFoodPrescription.FoodClassification.ctWicCategoryID = WicCategory.P)) Then
						Return False
					End If
					Return True
				End If
			End If
		End If
		Return False
	End Function

	''' <summary>
	''' Requires a certification in category B with a pregnancy that has a delivery date; True only
	''' when the mother's own prescription is fully formula fed and at least six months have passed
	''' since delivery.
	''' </summary>
	Public Shared Function IsMom6MonthsPostPartumPrescribedFFFPackage(ByVal Mom As Individual, ByVal AsOfThisDate As Date, ByVal MomsFoodPrescription As FoodPrescription, ByVal MomsCertification As Certification) As Boolean
		If (MomsCertification Is Nothing) Then
			Return False
		End If
		If (Mom.IsCertifiedAsOfThisDate(AsOfThisDate) = False) Then
			Return False
		End If
		If (MomsCertification.ctWICCategoryID <> WicCategory.B) Then			  'B
			Return False
		End If
		Dim deliveryDate As Date
		If ((MomsCertification.Pregnancy IsNot Nothing) AndAlso (MomsCertification.Pregnancy.DeliveryDate.HasValue)) Then
			deliveryDate = MomsCertification.Pregnancy.DeliveryDate.Value
		Else
			Return False
		End If
		If (MomsFoodPrescription IsNot Nothing) Then
			If ((MomsFoodPrescription.FoodClassification.ctFormulaGivenAmountID = FormulaGivenAmountEnum.FullyFormulaFed) AndAlso (deliveryDate.AddMonths(6) <= AsOfThisDate)) Then	 '5 formula amount given more than 2.5 quantity
				Return True
			End If
		End If
		Return False
	End Function

	''' <summary>
	''' Both the person's current category and the certification's category must be B. True only for
	''' the partially breastfed more than 50 classification at six months or more after delivery.
	''' </summary>
	Public Shared Function IsMomOf6MonthOldAndIsPrescribedTooMuchFood(ByVal mother As Individual, ByVal AsOfThisDate As Date, ByVal MotherFoodPrescription As FoodPrescription, ByVal MotherCertification As Certification) As Boolean
		If (MotherFoodPrescription Is Nothing) Then
			Return False
		End If
		If (MotherCertification Is Nothing) Then
			Return False
		End If
		If (mother.GetWICCategory() <> WicCategory.B) Then
			Return False
		End If
		If (mother.IsCertifiedAsOfThisDate(AsOfThisDate) = False) Then
			Return False
		End If
		If (MotherCertification.ctWICCategoryID <> WicCategory.B) Then			   'B
			Return False
		End If
		Dim deliveryDate As Date
		If ((MotherCertification.Pregnancy IsNot Nothing) AndAlso (MotherCertification.Pregnancy.DeliveryDate.HasValue)) Then
			deliveryDate = MotherCertification.Pregnancy.DeliveryDate.Value
		Else
			Return False
		End If
		If (MotherFoodPrescription IsNot Nothing) Then
			If ((MotherFoodPrescription.FoodClassification.ctFormulaGivenAmountID = FormulaGivenAmountEnum.PartiallyBreastfedMoreThan50) AndAlso (deliveryDate.AddMonths(6) <= AsOfThisDate)) Then	'4 formula amount given 2 or less quantity
				Return True
			End If
		End If
		Return False
	End Function

	''' <summary>
	''' Returns True when the certified, non category C child has no prescription or one with no
	''' positive quantity; details that were never loaded count as not established.
	''' </summary>
	Public Shared Function IsFullyBreastFedInfantWhoReceivesNoPackageButIsStillConsideredAParticipant(ByVal infant As Child, ByVal AsOfThisDate As Date, ByVal InfantFoodPrescription As FoodPrescription) As Boolean
		If (infant.IsCertifiedAsOfThisDate(AsOfThisDate) = False) Then
			Return False
		End If
		If (infant.WicCategory = WicCategory.C) Then
			Return False
		End If
		If (InfantFoodPrescription Is Nothing) Then
			Return True
		End If
		Return (Not InfantFoodPrescription.IsFoodPrescriptionEstablished())
	End Function

	''' <summary>
	''' Returns Nothing for a missing woman, otherwise every child in her family, which may be an
	''' empty array.
	''' </summary>
	Public Shared Function GetChildren(ByVal woman As Woman) As Child()
		Dim kids As New List(Of Child)
		If (woman Is Nothing) Then
			Return Nothing
		End If
		For Each i As Individual In woman.Family.AllIndividuals
			If (i.IsChild) Then
				kids.Add(CType(i, Child))
			End If
		Next
		Return kids.ToArray()
	End Function

	''' <summary>
	''' Only infants (category I) have a dyad parent: the first woman in family order whose category
	''' is B or P, else Nothing.
	''' </summary>
	Public Shared Function GetDyadParent(ByVal infant As Child) As Woman
		If (infant.WicCategory = WicCategory.I) Then
			For Each i As Individual In infant.Family.AllIndividuals
				If (i.IsWoman) Then
					If ((i.GetWICCategory() = WicCategory.B) Or (i.GetWICCategory() = WicCategory.P)) Then
						Return CType(i, Woman)
					End If
				End If
			Next
		End If
		Return Nothing
	End Function

	Public Sub AddFoodPrescriptionDetail(ByVal FoodPrescriptionDetail As FoodPrescriptionDetail)
		' Creates an empty list instead of loading saved details, so adding before the first
		' GetFoodPrescriptionDetails call on a saved prescription hides the stored lines from
		' later reads.
		If (m_FoodPrescriptionDetails Is Nothing) Then
			m_FoodPrescriptionDetails = New List(Of FoodPrescriptionDetail)
		End If
		m_FoodPrescriptionDetails.Add(FoodPrescriptionDetail)
	End Sub

	Public Sub RemoveFoodPrescriptionDetail(ByVal FoodPrescriptionDetail As FoodPrescriptionDetail)
		If (FoodPrescriptionDetail IsNot Nothing) Then
			If (m_FoodPrescriptionDetails IsNot Nothing) Then
				' Matching uses the list's equality test and removes the first match only.
				If (m_FoodPrescriptionDetails.Contains(FoodPrescriptionDetail)) Then
					m_FoodPrescriptionDetails.Remove(FoodPrescriptionDetail)
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Uses the Classification (weight class) for the individual and builds a prescription list based on the predefined default Prescription
	''' </summary>
	Public Function GetDefaultFoodPrescription() As IList(Of Food)

		' The list is cached; when no classification resolves, nothing is cached and Nothing is
		' returned.
		If (m_DefaultRx Is Nothing) Then
			Dim fc As FoodClassification = Me.FoodClassification
			If (fc IsNot Nothing) Then

				Dim list As List(Of Food) = Food.GetDefaultFoodPrescription(fc.ID)

				m_DefaultRx = New List(Of Food)
				For Each item In list
					' Cloning means the formula quantity set below lands on the copies, not on the
					' items returned by Food.GetDefaultFoodPrescription.
					m_DefaultRx.Add(CType(item.Clone(), Food))
				Next
				If (Me.Individual.IsChild AndAlso Me.Individual.GetWICCategory = WicCategory.I) Then
					Dim NewFormulaItem As Food = (From _food As Food In m_DefaultRx Where _food.GetFoodSubcategory().IsFormula() Select _food).FirstOrDefault()
					If (NewFormulaItem IsNot Nothing) Then
						' Uses the certification field, which is filled only once
						' IndividualsCertification has been read.
						Dim calc As New FoodClassificationCalculation(Me.Individual, m_IndividualsCertification, Me.PrescriptionDate)
						If (fc.ctFormulaGivenAmountID = FormulaGivenAmountEnum.FullyFormulaFed) Then 'the infant gets more than 2.5 cans
							NewFormulaItem.InitialQuantity = CType(calc.DetermineNumberOfOuncesOfFormulaAMonthBasedOnAmountReportedOnMostRecentBFContact(Me.Individual.ID, False), Decimal)
							' The suggested amount is capped at the item's maximum; example: 10
							' ounces suggested with a maximum of 9 gives 9.
							If (NewFormulaItem.InitialQuantity > NewFormulaItem.MaximumQuantity) Then
								NewFormulaItem.InitialQuantity = NewFormulaItem.MaximumQuantity
							End If
						Else
							If (SystemConfiguration.Current.IsSuggestDefaultFormulaAmount) Then
								NewFormulaItem.InitialQuantity = CType(calc.DetermineNumberOfOuncesOfFormulaAMonthBasedOnAmountReportedOnMostRecentBFContact(Me.Individual.ID, False), Decimal)
								If (NewFormulaItem.InitialQuantity > NewFormulaItem.MaximumQuantity) Then
									NewFormulaItem.InitialQuantity = NewFormulaItem.MaximumQuantity
								End If
							Else
								' When suggestion is turned off in configuration, a non fully
								' formula fed infant starts with zero formula.
								NewFormulaItem.InitialQuantity = 0D
							End If
						End If
					End If
				End If
			End If
		End If

		Return m_DefaultRx

	End Function

	Public Function HasMedicalFoods() As Boolean

		Dim result As Boolean = False
		Dim defaultPrescriptionList As IList(Of Food) = GetDefaultFoodPrescription()
		Dim foodPrescriptionDetailList As List(Of FoodPrescriptionDetail) = GetFoodPrescriptionDetails()

		' A different line count alone means the prescription departs from the defaults. Otherwise
		' a detail whose subcategory is absent from the defaults, or whose quantity exceeds that
		' default item's maximum, returns True; example: quantity 12 against maximum 9.
		If (defaultPrescriptionList.Count <> foodPrescriptionDetailList.Count) Then
			result = True
		Else

			For Each d As FoodPrescriptionDetail In foodPrescriptionDetailList
				Dim prescribedItem As Food = (From _Item As Food In defaultPrescriptionList
											  Where _Item.FoodSubcategoryID = d.FoodSubcategoryID
											  Select _Item).FirstOrDefault()

				If (prescribedItem Is Nothing OrElse d.Quantity > prescribedItem.MaximumQuantity) Then
					result = True
					Exit For
				End If
			Next

		End If

		Return result

	End Function

	Public Function GetMaximumFormulaAmountAllowed() As Integer
		Dim FoodPackageList As List(Of FoodPrescriptionDetail)
		Dim quantity As Decimal = 0D

		' Only formula lines count; each is matched to the classification's food by subcategory
		' using the ID field, which is 0 until a classification was resolved or set.
		FoodPackageList = (From _fpd As FoodPrescriptionDetail In Me.GetFoodPrescriptionDetails() Where _fpd.FoodSubcategory.IsFormula() Select _fpd).ToList()

		Dim f_list As List(Of Food) = Food.GetFoodsByFoodClassificationID(m_FoodClassificationID)

		For Each fpd As FoodPrescriptionDetail In FoodPackageList

			Dim f As Food = (From _Item As Food In f_list Where _Item.FoodSubcategoryID = fpd.FoodSubcategoryID).FirstOrDefault()
			If (f IsNot Nothing) Then
				' A line above the normal maximum takes the medical documentation quantity as its
				' limit; example: quantity 10, maximum 8, documentation quantity 12 gives 12. A
				' missing documentation quantity compares as not greater and is skipped.
				If (fpd.Quantity > f.MaximumQuantity) Then
					If (f.MedicalDocumentationQuantity > quantity) Then
						quantity = f.MedicalDocumentationQuantity.Value
					End If
				Else
					If (f.MaximumQuantity > quantity) Then
						quantity = f.MaximumQuantity
					End If
				End If
			End If

		Next
		' The largest limit wins; with no formula lines the result is 0. Convert.ToInt32 rounds
		' half to even.
		Return (Convert.ToInt32(quantity))
	End Function

	Public Function GetFoodAgeCategoryIDForInfant() As Integer
		If (Me.Individual IsNot Nothing) AndAlso (Me.Individual.IsChild) AndAlso (Me.Individual.GetWICCategory() = WicCategory.I) Then
			' Formatting the birth date as a short date and parsing it back drops the time of day;
			' the age is measured to PrescriptionDate, not today.
			Dim fa As New Age(CType(Me.Individual.DateOfBirth.ToString("d"), Date), Me.PrescriptionDate)
			Dim FoodAgeInMonths As Integer = fa.FoodAgeInMonths
			Dim fac As Lookup.FoodAgeCategory = FoodIssuance.GetFoodAgeCategory(FoodAgeInMonths)
			Return fac.ID
		Else
			Return 0
		End If
	End Function

	Public Sub RecalculateFoodClassificationForInfants(ByVal FoodAgeCategoryID As Integer, ByVal FoodSubcategoryID As Integer)
		If (Me.Individual.IsChild AndAlso CType(Me.Individual, Child).WicCategory = WicCategory.I) Then
			Dim c As New FoodClassificationCalculation(Me.Individual, m_IndividualsCertification)
			' CInt rounds half to even, so 2.5 formula units become 2 before the formula amount is
			' chosen.
			Dim CurrentQuantityOfFormulaTotal As Integer = CInt(Me.TotalQtyPrescribedForFormula())
			Dim SelectedFormulaGivenAmount As Integer
			' With -1 no individual or subcategory is passed to the calculation.
			If (FoodSubcategoryID = -1) Then	 'Adding in a way to ignore FoodSubcategoryID for recalculation
				SelectedFormulaGivenAmount = c.DetermineFormulaGivenAmountBasedOn(CurrentQuantityOfFormulaTotal, FoodAgeCategoryID, Nothing, -1)
			Else
				SelectedFormulaGivenAmount = c.DetermineFormulaGivenAmountBasedOn(CurrentQuantityOfFormulaTotal, FoodAgeCategoryID, Me.Individual, FoodSubcategoryID)
			End If
			' Keeps the current category and food age category and swaps only the formula amount;
			' when no such classification exists the current one stays. The cached default
			' prescription is not cleared here.
			Dim fc As FoodClassification = DataServicesFactory.GetFoodDataService().GetFoodClassification(Me.FoodClassification.ctWicCategoryID, Me.FoodClassification.ctFoodAgeCategoryID, SelectedFormulaGivenAmount, False)
			If (fc IsNot Nothing) Then
				Me.FoodClassification = fc
			End If
		End If
	End Sub

	Public Sub SavePrescriptionToDatabase()
		'Check for Special Prescriptions
		If (m_FoodPrescriptionDetails IsNot Nothing) Then
			For Each fpd In m_FoodPrescriptionDetails
				' Alternate and or-option choices are recognised from the subcategory ID, flagged,
				' and converted back to the base ID before saving, so the saved lines use base
				' IDs.
				fpd.IsAlternateSelected = FoodPrescriptionDetail.IsAlternateOptionUtilized(fpd.FoodSubcategory.ID)
				fpd.IsOrOptionSelected = FoodPrescriptionDetail.IsOrOptionUtilized(fpd.FoodSubcategory.ID)
				If (fpd.IsAlternateSelected = True) OrElse (fpd.IsOrOptionSelected = True) Then
					fpd.FoodSubcategory.ID = FoodPrescriptionDetail.ConvertFoodSubcategoryIDBack(fpd.FoodSubcategory.ID)
					fpd.FoodSubcategoryID = fpd.FoodSubcategory.ID
				End If
			Next
		End If
		Dim Result As FoodPrescriptionSaveResultObject = DataServicesFactory.GetFoodDataService().SaveFoodPrescription(Me, m_FoodPrescriptionDetails)
		' The save result supplies the prescription ID, which may be new for a first save.
		Me.ID = Result.PrescriptionID

		'Reset the ID on the details for new food prescription objects
		If (m_FoodPrescriptionDetails IsNot Nothing) Then
			For Each fsd In m_FoodPrescriptionDetails
				Dim detailSubcategoryID As Integer = fsd.FoodSubcategoryID
				' Detail IDs are matched by the base subcategory ID sent to the save; no match
				' gives 0, and two lines with the same subcategory get the same ID.
				fsd.ID = (From _D As FoodPrescriptionDetailSaveResultObject In Result.Details Where _D.SubcategoryID = detailSubcategoryID Select _D.DetailID).FirstOrDefault()
				fsd.FoodPrescriptionID = Result.PrescriptionID

				'Change the fsd.Food.FoodSubcategoryID back to the subcategory, Go through The Food Category Items, Find the Subcategory ID whatever it is, whatever BrowseItems Option box it
				'falls. Also pay attention to the Alternates
				If (fsd.IsAlternateSelected = True) OrElse (fsd.IsOrOptionSelected = True) Then
					Dim SubcategoryID As Integer
					If (fsd.IsAlternateSelected = True) Then
						SubcategoryID = FoodPrescriptionDetail.DetermineCorrectedFoodSubcategoryIDBasedOnAlternate(detailSubcategoryID)
					Else
						SubcategoryID = FoodPrescriptionDetail.DetermineCorrectedFoodSubcategoryIDBasedOnOrOption(detailSubcategoryID)
					End If
					Dim FoundInFood As IList(Of FoodSubcategory) = fsd.FoodSubcategory.FoodCategory.FoodSubcategories
					Dim newSubcategory As FoodSubcategory = (From _fs As FoodSubcategory In FoundInFood Where _fs.ID = SubcategoryID).FirstOrDefault()
					If (newSubcategory IsNot Nothing) Then
						fsd.FoodSubcategory = newSubcategory
						fsd.FoodSubcategoryID = newSubcategory.ID
						fsd.FoodSubcategory.ID = newSubcategory.ID
					End If
				End If
			Next
		End If
	End Sub

	Public Shared Function CanSubstituteForMilk(ByVal FoodSubCategory As FoodSubcategory) As Boolean
		' True for category codes 51 or 52, or when the subcategory itself allows milk
		' substitution.
		If (Not FoodSubCategory.FoodCategory.CategoryCode.Equals("51")) AndAlso (Not FoodSubCategory.FoodCategory.CategoryCode.Equals("52")) AndAlso Not FoodSubCategory.CanSubstituteForMilk Then
			Return False
		End If
		Return True
	End Function

	Public Shared Function CanSubstituteForEggs(ByVal FoodSubCategory As FoodSubcategory) As Boolean
		' Eggs always qualify; other subcategories qualify only through their own flag.
		If Not FoodSubCategory.IsEgg() Then
			If Not FoodSubCategory.CanSubstituteForEgg Then Return False
		End If
		Return True
	End Function

	Public Shared Function CanSubstituteForCash(ByVal FoodSubCategory As FoodSubcategory) As Boolean
		' Juice always qualifies; other subcategories qualify only through their own flag.
		If Not FoodSubCategory.IsJuice() Then
			If Not FoodSubCategory.CanSubstituteForCash Then Return False
		End If
		Return True
	End Function

	Public Shared Function DeleteFoodPrescriptions(ByVal List As IList(Of Integer)) As Boolean
		Return DataServicesFactory.GetFoodDataService().DeleteFoodPrescriptions(List)
	End Function

#End Region

#Region "Shared Methods"

	Public Shared Function GetFoodPrescription(ByVal IndividualID As Integer, ByVal AsOfThisDate As DateTime) As FoodPrescription

		Dim result As FoodPrescription = DataServicesFactory.GetFoodDataService().GetFoodPrescriptionByFDTU(IndividualID, AsOfThisDate)
		Return result

	End Function

	Public Function IsFoodPrescriptionEstablished() As Boolean
		If (m_FoodPrescriptionDetails Is Nothing) Then
			Return False
		Else
			' True only when the loaded details hold at least one line above zero; unloaded
			' details give False.
			Return (Aggregate fpd In m_FoodPrescriptionDetails Where fpd.Quantity > 0D Into Count()) > 0
		End If
	End Function

	Public Shared Function DetermineMilkQuantityForDefaultPrescription(ByVal FoodClassificationID As Integer) As Decimal
		' When the default list is empty the function falls through and returns 0.
		Dim DefaultFoodPrescriptionList = Food.GetDefaultFoodPrescription(FoodClassificationID)
		If (DefaultFoodPrescriptionList.Count <> 0) Then
			Dim Food As Food = (From _Item In DefaultFoodPrescriptionList Where _Item.FoodSubcategoryID <> 0 AndAlso _Item.GetFoodSubcategory().IsMilk()).FirstOrDefault()
			Dim AmountOfMilkPrescribed As Decimal = 0D
			If (Food IsNot Nothing) Then
				AmountOfMilkPrescribed = (From _Item In DefaultFoodPrescriptionList
										  Where (_Item.FoodSubcategoryID <> 0 AndAlso (_Item.GetFoodSubcategory().IsMilk()))
										  Select _Item.InitialQuantity).Sum()
			End If
			' Substitutes add their quantity times the milk rate; example: 16 milk plus 1
			' substitute at rate 3 gives 19.
			Dim SustitueMilk As Decimal = (From _Item In DefaultFoodPrescriptionList Where _Item.GetFoodSubcategory().CanSubstituteForMilk And _Item.GetFoodSubcategory().IsMilk() = False
										   Select (_Item.InitialQuantity * _Item.GetFoodSubcategory().MilkSubstitutionRate)).Sum()
			Return (SustitueMilk + AmountOfMilkPrescribed)
		End If
	End Function

	Public Shared Function DetermineEggQuantityForDefaultPrescription(ByVal FoodClassificationID As Integer) As Decimal
		Dim DefaultFoodPrescriptionList = Food.GetDefaultFoodPrescription(FoodClassificationID)
		If (DefaultFoodPrescriptionList.Count <> 0) Then
			Dim Food As Food = (From _Item In DefaultFoodPrescriptionList Where _Item.FoodSubcategoryID <> 0 AndAlso _Item.GetFoodSubcategory().IsEgg()).FirstOrDefault()
			Dim AmountOfEggsPrescribed As Decimal = 0D
			If (Food IsNot Nothing) Then
				AmountOfEggsPrescribed = (From _Item In DefaultFoodPrescriptionList
										  Where (_Item.FoodSubcategoryID <> 0 AndAlso (_Item.GetFoodSubcategory().IsEgg()))
										  Select _Item.InitialQuantity).Sum()
			End If
			' Egg substitutes are weighted by their egg rate and added to the egg quantity, as for
			' milk.
			Dim SustitueEggs As Decimal = (From _Item In DefaultFoodPrescriptionList Where _Item.GetFoodSubcategory().CanSubstituteForEgg And _Item.GetFoodSubcategory().IsEgg() = False
										   Select (_Item.InitialQuantity * _Item.GetFoodSubcategory().EggSubstitutionRate)).Sum()
			Return (SustitueEggs + AmountOfEggsPrescribed)
		End If
	End Function

	Public Shared Function DetermineJuiceQuantityForDefaultPrescription(ByVal FoodClassificationID As Integer) As Decimal
		Dim DefaultFoodPrescriptionList = Food.GetDefaultFoodPrescription(FoodClassificationID)
		' Juice is summed without substitutes; an empty default list returns 0.
		If (DefaultFoodPrescriptionList.Count <> 0) Then
			Dim Food As Food = (From _Item In DefaultFoodPrescriptionList Where _Item.FoodSubcategoryID <> 0 AndAlso _Item.GetFoodSubcategory().IsJuice()).FirstOrDefault()

			Dim AmountOfJuicePrescribed As Decimal = 0D
			If (Food IsNot Nothing) Then
				AmountOfJuicePrescribed = (From _Item In DefaultFoodPrescriptionList Where _Item.FoodSubcategoryID <> 0 AndAlso _Item.GetFoodSubcategory().IsJuice() Select _Item.InitialQuantity).Sum()
			End If
			Return AmountOfJuicePrescribed
		End If
	End Function

	Public Shared Function DetermineCashValueQuantityForDefaultPrescription(ByVal FoodClassificationID As Integer) As Decimal
		Dim DefaultFoodPrescriptionList = Food.GetDefaultFoodPrescription(FoodClassificationID)
		' Cash value items are summed as prescribed; an empty default list returns 0.
		If (DefaultFoodPrescriptionList.Count <> 0) Then
			Dim Food As Food = (From _Item In DefaultFoodPrescriptionList Where _Item.FoodSubcategoryID <> 0 AndAlso _Item.GetFoodSubcategory().IsFruitAndVegetablesCashValue()).FirstOrDefault()
			Dim AmountOfCashValuePrescribed As Decimal = 0D
			If (Food IsNot Nothing) Then
				AmountOfCashValuePrescribed = (From _Item In DefaultFoodPrescriptionList Where _Item.FoodSubcategoryID <> 0 AndAlso _Item.GetFoodSubcategory().IsFruitAndVegetablesCashValue() Select _Item.InitialQuantity).Sum()
			End If
			Return AmountOfCashValuePrescribed
		End If
	End Function

	Public Shared Function GetFoodPrescriptions(ByVal IndividualIDs As List(Of Integer), ByVal AsOfThisDate As DateTime) As List(Of FoodPrescription)
		Dim Result As List(Of FoodPrescription) = DataServicesFactory.GetFoodDataService().GetFoodPrescriptionsByIndividualIDs(IndividualIDs, AsOfThisDate)
		Return Result
	End Function

	Public Shared Function GetFoodPrescriptionsUsedForTheBenefitsIssued(ByVal IndividualIDs As List(Of Integer), ByVal AsOfThisDate As DateTime) As List(Of FoodPrescription)

		Dim Result As List(Of FoodPrescription) = DataServicesFactory.GetFoodDataService().GetFoodPrescriptionsUsedForTheBenefitsIssued(IndividualIDs, AsOfThisDate)
		Return Result

	End Function

	Public Shared Function GetFoodPrescriptions(ByVal IndividualIDs As List(Of Integer), ByVal FDTUList As List(Of DateTime)) As List(Of Tuple(Of DateTime, FoodPrescription))
		Dim Result As New List(Of Tuple(Of DateTime, FoodPrescription))
		Dim RetVal = DataServicesFactory.GetFoodDataService.GetIndividualFoodPrescriptionsByFDTU(IndividualIDs, FDTUList)
		' Each returned detail list is attached to its prescription, so GetFoodPrescriptionDetails
		' will not query again for it.
		For Each rv As Tuple(Of DateTime, FoodPrescription, List(Of FoodPrescriptionDetail)) In RetVal
			Dim fpd As DateTime = rv.Item1
			Dim fp As FoodPrescription = rv.Item2
			fp.SetFoodPrescriptionDetails(rv.Item3)
			Result.Add(New Tuple(Of DateTime, FoodPrescription)(fpd, fp))
		Next
		Return Result
	End Function

	Public Shared Function GetCurrentParticipationMonthFoodPrescriptions(ByVal IndividualIDList As List(Of Integer)) As List(Of FoodPrescription)
		Return DataServicesFactory.GetFoodDataService().GetCurrentParticipationMonthFoodPrescriptions(IndividualIDList)
	End Function

#End Region

	''' <summary>
	''' Sums all quantities whose subcategory belongs to the given food category, loading details if
	''' needed.
	''' </summary>
	Public Function TotalQtyPrescribed(ByVal ForFoodCategoryID As Integer) As Decimal
		Dim Sum As Decimal = 0D
		For Each fpd As FoodPrescriptionDetail In Me.GetFoodPrescriptionDetails
			If (fpd.FoodSubcategory.FoodCategoryID = ForFoodCategoryID) Then
				Sum += fpd.Quantity
			End If
		Next
		Return Sum
	End Function

	Public Function TotalQtyPrescribedForFormula() As Decimal
		Dim Sum As Decimal = 0D
		For Each fpd As FoodPrescriptionDetail In Me.GetFoodPrescriptionDetails
			If (fpd.FoodSubcategory.IsFormula()) Then
				Sum += fpd.Quantity
			End If
		Next
		Return Sum
	End Function

	Public Function IsOnlyOneFormulaPrescribed() As Boolean
		Dim NumFormulas As Integer = 0
		For Each fpd As FoodPrescriptionDetail In Me.GetFoodPrescriptionDetails
			' Only formula lines with a positive quantity count; zero or several give False.
			If fpd.FoodSubcategory.IsFormula And fpd.Quantity > 0D Then
				NumFormulas += 1
			End If
		Next
		Return (NumFormulas = 1)
	End Function

	''' <summary>
	''' Works on the passed list, not this prescription's details, and returns the first formula
	''' line regardless of quantity, or 0.
	''' </summary>
	Public Function ReturnOnlyFormulaPrescribedSubcategoryID(ByVal FIDetails As List(Of FoodPrescriptionDetail)) As Integer
		ReturnOnlyFormulaPrescribedSubcategoryID = 0
		For Each fpd In FIDetails
			If (fpd.FoodSubcategory.IsFormula()) Then
				Return fpd.FoodSubcategoryID
			End If
		Next
		Return 0
	End Function

#Region "Member Variables"

	Private m_IsExpiredMedicalDocumentation As Boolean = False
	''' <summary>
	''' Cached default list from GetDefaultFoodPrescription; cleared only by
	''' ClearDefaultPrescription.
	''' </summary>
	Private m_DefaultRx As List(Of Food)
	Private m_FoodClassificationID As Integer
	Private m_FoodClassification As FoodClassification
	Private m_MedicalDocumentation As MedicalDocumentation
	Private m_FoodPrescriptionDetails As List(Of FoodPrescriptionDetail)
	Private m_DyadIndividual As Individual
	''' <summary>
	''' This and m_AgeCategoryGiven are set only by the four-argument constructor and read only when
	''' a classification is computed.
	''' </summary>
	Private m_InfantFormulaGivenAmount As Integer
	Private m_AgeCategoryGiven As Integer

#End Region

End Class
