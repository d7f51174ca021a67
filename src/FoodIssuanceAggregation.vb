' Represents an amount of one food subcategory, tagged with an OR-option flag and an optional
' alternate funding source, and provides shared helpers that build and sum such amounts.
' GetIndividualsBenefitBalance takes current benefit rows and splits each one step by step across
' the matching prescription details of individuals. It keeps only the shares of selected
' individuals and totals them per subcategory, OR flag and funding source. Both AggregateBenefits
' overloads sum by that same key. CreateFoodIssuanceAggregations copies instrument details in
' display order, and the remaining shared functions pass their arguments straight to the food data
' service.
Imports System.ServiceModel
Imports System.Runtime.Serialization
Imports TormevoModel = Tormevo.Model
Imports System.Linq.Expressions
Imports System.Xml.Serialization
Imports Tormevo.Framework.Logging
Imports Tormevo.Common.WebServices

<DataContract()>
Partial Public Class FoodIssuanceAggregation

	''' <summary>
	''' Starts at One and changes only through the five-argument constructor or the copy
	''' constructor. The allocation step in GetIndividualsBenefitBalance uses its own local factor
	''' and does not read this field.
	''' </summary>
	Public m_ConversionFactor As Decimal = System.Decimal.One
#Region " Fields And Properties "
	Private m_Quantity As Decimal
	Private m_IsOrOptionSelected As Boolean
	Private m_UoM As String
	<DataMember()>
	Public Overridable Property Quantity() As Decimal
		Get
			Return m_Quantity
		End Get
		Set(ByVal value As Decimal)
			m_Quantity = value
		End Set
	End Property

	''' <summary>
	''' The subcategory formats the quantity for the given dates, so m_FoodSubCategory must be set
	''' before this is read.
	''' </summary>
	Public ReadOnly Property QuantityString(ByVal [AsOfDate] As Date, ByVal [IssueDate] As Date) As String
		Get
			Return m_FoodSubCategory.GetQuantityStringbyCategoryCode(m_Quantity, [AsOfDate], [IssueDate])
		End Get
	End Property

	<DataMember()>
	Public Property UoM() As String
		Get
			' A Nothing or empty unit is filled once from the subcategory and stored in the field.
			' After that, changing the subcategory does not change the unit.
			If m_UoM Is Nothing OrElse m_UoM.Length = 0 Then
				m_UoM = m_FoodSubCategory.GetUnitOfMeasureByCategoryCode
			End If
			Return m_UoM
		End Get
		Set(ByVal value As String)
			m_UoM = value
		End Set
	End Property

	Private m_FoodSubCategory As FoodSubcategory
	<DataMember()>
	Public Property FoodSubCategory() As FoodSubcategory
		Get
			Return m_FoodSubCategory
		End Get
		Set(value As FoodSubcategory)
			m_FoodSubCategory = value
		End Set
	End Property
	Public ReadOnly Property FoodCategoryDescription() As String
		Get
			' Needs both the subcategory and its FoodCategory to be non-null.
			Return m_FoodSubCategory.FoodCategory.Description
		End Get
	End Property
	Public ReadOnly Property FoodSubCategoryDescription() As String
		Get
			' The OR flag decides whether the description also names the optional subcategory.
			If Me.IsOrOptionSelected Then
				Return m_FoodSubCategory.DescriptionWithOptionalFoodSubcategory
			Else
				Return m_FoodSubCategory.Description
			End If
		End Get
	End Property
	<DataMember()>
	Public Property IsOrOptionSelected() As Boolean
		Get
			Return m_IsOrOptionSelected
		End Get
		Set(value As Boolean)
			m_IsOrOptionSelected = value
		End Set
	End Property
	''' <summary>
	''' Nothing means no alternate funding source. The allocation query treats Nothing as matching
	''' only Nothing.
	''' </summary>
	<DataMember()>
	Public Property AlternateFundingSourceID() As Integer?
#End Region
	Public ReadOnly Property QuantityString() As String
		Get
			' Uses today's date as the as-of date and the current time as the issue date.
			Return Me.QuantityString(TormevoDate.Today, TormevoDateTime.Now)
		End Get
	End Property

	Public Sub New(ByVal FoodSubCategory As FoodSubcategory, ByVal Quantity As Decimal)
		Me.m_FoodSubCategory = FoodSubCategory
		Me.m_Quantity = Quantity
	End Sub

	Public Sub New(ByVal FoodSubCategory As FoodSubcategory, ByVal Quantity As Decimal, ByVal IsOrOptionSelected As Boolean)

		Me.New(FoodSubCategory, Quantity)
		Me.m_IsOrOptionSelected = IsOrOptionSelected
	End Sub
	Public Sub New(ByVal FoodSubCategory As FoodSubcategory, ByVal Quantity As Decimal, ByVal IsOrOptionSelected As Boolean, ByVal AlternateFundingSourceID As Integer?)

		Me.New(FoodSubCategory, Quantity, IsOrOptionSelected)
		Me.AlternateFundingSourceID = AlternateFundingSourceID
	End Sub

	Sub New(ByVal FoodSubCategoryID As Integer, ByVal Quantity As Decimal, ByVal IsOrOptionSelected As Boolean, ByVal AlternateFundingSourceID As Integer?)
		' Resolves the subcategory from Cache by ID before chaining, so the cache must already
		' hold that ID.
		Me.New(Cache.RetrieveFromList(Of FoodSubcategory)(0, FoodSubCategoryID), Quantity, IsOrOptionSelected, AlternateFundingSourceID)
	End Sub

	''' <summary>
	''' AlternateFundingSourceID is not set here, so it stays Nothing.
	''' </summary>
	Public Sub New(ByVal FoodSubCategory As FoodSubcategory, ByVal Quantity As Decimal, ByVal UoM As String, ByVal IsOrOptionSelected As Boolean, ByVal ConversionFactor As Decimal)
		Me.New(FoodSubCategory, Quantity)
		Me.m_UoM = UoM
		Me.m_IsOrOptionSelected = IsOrOptionSelected
		Me.m_ConversionFactor = ConversionFactor
	End Sub

	''' <summary>
	''' A Nothing source leaves every field at its default, with ConversionFactor 1. Reading
	''' source.UoM goes through its getter, which may fill the source's unit from its subcategory.
	''' </summary>
	Public Sub New(ByVal source As FoodIssuanceAggregation)
		If source IsNot Nothing Then
			Me.m_FoodSubCategory = source.FoodSubCategory
			Me.m_Quantity = source.Quantity
			Me.m_UoM = source.UoM
			Me.m_IsOrOptionSelected = source.IsOrOptionSelected
			Me.m_ConversionFactor = source.m_ConversionFactor
			Me.AlternateFundingSourceID = source.AlternateFundingSourceID
		End If
	End Sub

	Public Sub New()

	End Sub

	''' <summary>
	''' Adds the owning IndividualID, so a benefit share can be tracked per person while it is being
	''' allocated.
	''' </summary>
	Public Class ParticipantBenefitBalance
		Inherits FoodIssuanceAggregation
		Public Property IndividualID As Integer
		Public Sub New(IndividualID As Integer, FoodSubCategory As FoodSubcategory, Quantity As Decimal, IsOrOptionSelected As Boolean, AlternateFundingSourceID As Integer?)
			MyBase.New(FoodSubCategory, Quantity, IsOrOptionSelected, AlternateFundingSourceID)
			Me.IndividualID = IndividualID
		End Sub
	End Class
	''' <summary>
	''' Returns the selected individuals' shares of CurrentBenefits, summed per subcategory, OR flag
	''' and funding source. If no prescriptions or no FDTU entries can be found, it returns an empty
	''' list.
	''' </summary>
	Public Shared Function GetIndividualsBenefitBalance(ByVal CurrentBenefits As List(Of FoodIssuanceAggregation), ByVal Individuals As List(Of Individual), ByVal SelectedIndividualIDList As List(Of Integer), ByVal IndPrescriptions As List(Of FoodPrescription), ByVal FDTUList As List(Of Tuple(Of Integer, Date))) As List(Of FoodIssuanceAggregation)
		Dim ReturnValue As New List(Of FoodIssuanceAggregation)
		Dim SelectedIndividuals As New List(Of Individual)
		SelectedIndividuals.AddRange(Individuals)
		' SelectedIndividuals holds every entry of Individuals, not only the selected ones. The
		' comparer's order sets the row order of the join below, and so decides who receives units
		' first in each round.
		SelectedIndividuals.Sort(New IndividualComparerForFoodIssuance)
		Dim SelectedIndividualIDs = (From _Item In SelectedIndividuals Select _Item.ID).ToList
		Dim FoodPrescriptions As List(Of FoodPrescription)
		' An empty or Nothing argument makes the method load the current participation month's
		' prescriptions for all sorted IDs.
		If IndPrescriptions IsNot Nothing AndAlso IndPrescriptions.Count <> 0 Then
			FoodPrescriptions = IndPrescriptions
		Else
			FoodPrescriptions = FoodPrescription.GetCurrentParticipationMonthFoodPrescriptions(SelectedIndividualIDs)
		End If
		' Only Item1, the individual ID, is used, as a join key. Someone with no FDTU entry gets
		' no share.
		If FDTUList Is Nothing OrElse FDTUList.Count = 0 Then
			FDTUList = FoodInstrument.GetCurrentParticipationMonthFDTUList(SelectedIndividualIDs)
		End If
		' Both lists must be non-empty, otherwise ReturnValue is returned empty.
		If FoodPrescriptions IsNot Nothing AndAlso FoodPrescriptions.Count <> 0 AndAlso FDTUList IsNot Nothing AndAlso FDTUList.Count <> 0 Then
			For Each _FP In FoodPrescriptions
				For Each _FPDetail In _FP.GetFoodPrescriptionDetails
					' Saves each detail's Quantity so it can be written back after allocation.
					_FPDetail.TempQuantity = _FPDetail.Quantity
				Next
			Next

			Dim AllFoodPrescriptions = New List(Of FoodPrescriptionDetail)
			For Each _FP In FoodPrescriptions
				' Only details with a positive quantity take part in the allocation.
				AllFoodPrescriptions.AddRange(_FP.GetFoodPrescriptionDetails.Where(Function(_Item) _Item.Quantity > 0))
			Next

			Dim AggregatedCurrentEBTBalance = New List(Of FoodIssuanceAggregation.ParticipantBenefitBalance)
			'Allocate Curent EBT balance(if present)
			For Each bft In CurrentBenefits
				' The query keeps the individual, FDTU, prescription and detail rows whose
				' subcategory matches the benefit. A match is either direct or through the
				' detail's alternate subcategory when the alternate is selected. The OR flag and
				' funding source must also match, with both Nothing or equal. An individual with
				' two FDTU entries produces each of their detail rows twice.
				Dim Benefit = bft
				'Get the required FPDetail
				Dim FPDetailList = (From _IndividualID In SelectedIndividualIDs
									Join _Ind In Individuals On _IndividualID Equals _Ind.ID
									Join _FDTU In FDTUList On _IndividualID Equals _FDTU.Item1
									Join _FP In FoodPrescriptions On _IndividualID Equals _FP.IndividualID
									Join _FPDetail In AllFoodPrescriptions On _FP.ID Equals _FPDetail.FoodPrescriptionID
									Select _IndividualID, _Ind, _FDTU, _FP, _FPDetail
									Where (Benefit.FoodSubCategory.ID = _FPDetail.FoodSubcategoryID OrElse _FPDetail.IsAlternateSelected AndAlso _FPDetail.FoodSubcategory.AlternateSubcategory = Benefit.FoodSubCategory.ID) AndAlso
										Benefit.IsOrOptionSelected = _FPDetail.IsOrOptionSelected AndAlso
										((Benefit.AlternateFundingSourceID Is Nothing AndAlso _FPDetail.ctAlternateFundingSouceID Is Nothing) OrElse (Benefit.AlternateFundingSourceID IsNot Nothing AndAlso Benefit.AlternateFundingSourceID = _FPDetail.ctAlternateFundingSouceID))).ToList


				If FPDetailList.Count > 0 Then
					' Counts the distinct individuals with a matching row. The while loop uses
					' this count to decide when everyone has reached their limit.
					Dim Individuals_By_Index = (From e In FPDetailList Select e._IndividualID).Distinct.ToList
					Dim SelectedIndividualIDsWithEBTBalance = New List(Of Integer)()
					Dim BenefitQuantity As Decimal = Benefit.Quantity()
					Dim AggregatedSelectedEBTBalance = New List(Of FoodIssuanceAggregation.ParticipantBenefitBalance)

					' Every selected ID starts at zero, even one with no matching detail. Those
					' IDs stay at zero.
					For Each id In SelectedIndividualIDList ' Add all Selected IndividualIDs to Avoid Infinite Loop
						AggregatedSelectedEBTBalance.Add(New FoodIssuanceAggregation.ParticipantBenefitBalance(id, Benefit.FoodSubCategory, 0, Benefit.IsOrOptionSelected, Benefit.AlternateFundingSourceID))
					Next

					Dim AggregatedNewEBTBalance = New List(Of FoodIssuanceAggregation.ParticipantBenefitBalance)
					' An ID repeats once per matching row. The lookup below takes only the first
					' entry for that ID.
					Dim IndividualList = (From _ind In FPDetailList Where Not SelectedIndividualIDList.Contains(_ind._IndividualID) Select _ind._IndividualID).ToList

					For Each ind In IndividualList 'Add All Non Selected individualIDs
						AggregatedNewEBTBalance.Add(New FoodIssuanceAggregation.ParticipantBenefitBalance(ind, Benefit.FoodSubCategory, 0, Benefit.IsOrOptionSelected, Benefit.AlternateFundingSourceID))
					Next

					'Use Lowest amount div by Number of participants to split units evenly
					Dim conversionFactor As Decimal = 1

					' The step size is 0.5 or 0.25 for milk depending on MinimumProratedQuantity,
					' the subcategory's RFO for formula, and 1 for anything else.
					If Benefit.FoodSubCategory.IsMilk Then
						If Benefit.FoodSubCategory.MinimumProratedQuantity = 0.5D Then
							conversionFactor = 0.5D  ' for half gallon and powdered milk
						Else
							conversionFactor = 0.25D  ' quart for all other milk products
						End If
					ElseIf Benefit.FoodSubCategory.IsFormula() Then
						conversionFactor = Benefit.FoodSubCategory.GetRFO(TormevoDate.Today, TormevoDate.Today) ' get the RFO
					End If

					' Deals one step per row per round, until the benefit runs out or every
					' matched individual is full. For example, with 3 units, a step of 1, selected
					' A and non-selected B, and a detail of 2 each: round one leaves A=1, B=1 and
					' 1 unit over; round two gives A=2 and stops. A keeps 2.
					While BenefitQuantity > 0
						For index = 0 To FPDetailList.Count - 1
							'Get FPDetail
							Dim fpDetailEntry = FPDetailList(index)
							'Check to see if FPDetail field has a value and is greater than the value of the corresponding FPD in the SelectedList
							Dim SelectedParticipant = AggregatedSelectedEBTBalance.Where(Function(_Q) _Q.IndividualID = fpDetailEntry._IndividualID).FirstOrDefault
							If SelectedParticipant IsNot Nothing Then
								' The comparison is between this detail's quantity and the
								' individual's running total for the whole benefit, not a
								' per-detail total.
								If (fpDetailEntry._FPDetail.Quantity > SelectedParticipant.Quantity) Then
									If BenefitQuantity - conversionFactor >= 0 Then
										SelectedParticipant.Quantity += conversionFactor
										BenefitQuantity -= conversionFactor
									Else
										' A remainder smaller than one step is discarded. For
										' example, 0.1 left with a step of 0.25 goes to nobody.
										BenefitQuantity = 0
									End If
								Else
									' An individual is marked full as soon as any one of their
									' rows reaches its limit.
									If Not SelectedIndividualIDsWithEBTBalance.Contains(fpDetailEntry._IndividualID) Then
										SelectedIndividualIDsWithEBTBalance.Add(fpDetailEntry._IndividualID)
									End If
								End If
							Else
								Dim NewParticipant = AggregatedNewEBTBalance.Where(Function(_O) _O.IndividualID = fpDetailEntry._IndividualID).FirstOrDefault
								If NewParticipant Is Nothing Then
									' Every non-selected row should have an entry from the list
									' built above. If none is found, the method stops with an
									' exception instead of looping.
									Throw New System.Exception("Avoid Infinite Loop, for some reason couldn't match to a Participant.")
								End If
								If fpDetailEntry._FPDetail.Quantity > NewParticipant.Quantity Then

									If BenefitQuantity - conversionFactor >= 0 Then
										NewParticipant.Quantity += conversionFactor
										BenefitQuantity -= conversionFactor
									Else
										BenefitQuantity = 0
									End If
								Else
									If Not SelectedIndividualIDsWithEBTBalance.Contains(fpDetailEntry._IndividualID) Then
										SelectedIndividualIDsWithEBTBalance.Add(fpDetailEntry._IndividualID)
									End If
								End If
							End If
							' Leaves the round as soon as the benefit is used up, so rows later in
							' the order receive nothing more.
							If BenefitQuantity <= 0 Then Exit For
						Next
						' Ends the rounds once every distinct matched individual is full. Any
						' benefit still left is not assigned to anyone.
						If Individuals_By_Index.Count = SelectedIndividualIDsWithEBTBalance.Count Then Exit While
					End While
					' Only selected individuals' shares are kept. Non-selected shares only reduce
					' how much was available to hand out.
					AggregatedCurrentEBTBalance.AddRange(AggregatedSelectedEBTBalance)
				End If

			Next
			For Each _FP In FoodPrescriptions
				For Each _FPDetail In _FP.GetFoodPrescriptionDetails
					' Writes back the quantities saved before allocation.
					_FPDetail.Quantity = _FPDetail.TempQuantity
				Next
			Next

			' Keeps only the balance entries whose IndividualID appears in
			' SelectedIndividualIDList.
			Dim AggregatedNotSelectedIndBalance = (From _IndBalance In AggregatedCurrentEBTBalance Join _SelectedIndID In SelectedIndividualIDList On _IndBalance.IndividualID Equals _SelectedIndID Select _IndBalance).ToList
			' Sums the shares by subcategory ID, OR flag and funding source.
			Dim AggregatedIssuanceAggregation = (From _Balance In AggregatedNotSelectedIndBalance
												 Group _Balance By _Balance.FoodSubCategory.ID,
												 _Balance.IsOrOptionSelected,
												 _Balance.AlternateFundingSourceID Into BalanceGroup = Group
													Select _AggregatedSubcategory = New With {.FoodSubcategoryID = ID, .IsOrOptionSelected = IsOrOptionSelected, .AlternateFundingSourceID = AlternateFundingSourceID, .Quantity = BalanceGroup.Sum(Function(e) e.Quantity)})
			' The group join matches on subcategory ID alone, only to take a FoodSubcategory
			' object from the first balance with that ID.
			Dim AggregatedResults = (From _Aggregation In AggregatedIssuanceAggregation
									 Group Join _Subcategory In AggregatedNotSelectedIndBalance On _Aggregation.FoodSubcategoryID Equals _Subcategory.FoodSubCategory.ID Into FoodSubcategoryGroup = Group
									 From _Subcategory In FoodSubcategoryGroup.Take(1)
									 Select _Aggregation, _Subcategory)

			For Each SubcategoryAggregates In AggregatedResults
				' Groups that total zero, such as selected people who got nothing, are left out of
				' the result.
				If SubcategoryAggregates._Aggregation.Quantity <> 0 Then
					ReturnValue.Add(New FoodIssuanceAggregation(SubcategoryAggregates._Subcategory.FoodSubCategory,
																SubcategoryAggregates._Aggregation.Quantity,
																SubcategoryAggregates._Aggregation.IsOrOptionSelected,
																SubcategoryAggregates._Aggregation.AlternateFundingSourceID))
				End If
			Next
		End If
		Return ReturnValue
	End Function

	''' <summary>
	''' The food data service does the lookup; nothing is computed here.
	''' </summary>
	Public Shared Function GetEBTCurrentMonthBenefitBalance(ByVal FamilyID As Integer, ByVal FamilyWICID As String) As List(Of FoodIssuanceAggregation)
		Return DataServicesFactory.GetFoodDataService.GetEBTCurrentMonthBenefitBalance(FamilyID, FamilyWICID)
	End Function
	''' <summary>
	''' Passes the foster individual and participant ID straight to the food data service.
	''' </summary>
	Public Shared Function GetFosterChildEBTCurrentMonthBenefitBalance(ByVal FosterIndividualID As Integer, ByVal ParticipantID As String) As List(Of FoodIssuanceAggregation)
		Return DataServicesFactory.GetFoodDataService.GetFosterChildEBTCurrentMonthBenefitBalance(FosterIndividualID, ParticipantID)
	End Function
	''' <summary>
	''' <para>Transfers the Specified FoodIssuance Aggregations between two Families for the Specified Month.</para>
	''' </summary>
	''' <returns>
	''' <para>On Success: EBTRequestResponsePair is empty, OR contains a collection of delete and issuance requests </para>
	''' <para>On Failure: Exception is thrown</para>
	''' </returns>
	Public Shared Function TransferBenefits(ByVal DisconnectedServerID As Integer, ByVal CurrentFamilyID As Integer, ByVal ReceivingFamilyID As Integer,
						 ByVal SelectedClinicID As Integer, ByVal CurrentFamilyFirstUseDate As Date, ByVal CurrentFamilyLastUseDate As Date,
						 ByVal NewFirstUseDate As Date, ByVal NewLastUseDate As Date, ByVal GapFirstUseDate As Date, ByVal GapLastUseDate As Date,
						 ByVal BenefitsTransferring As List(Of FoodIssuanceAggregation), ByVal GAPBenefits As List(Of FoodIssuanceAggregation),
						 ByVal SelectedIndividualParticipations As List(Of Participation)) As List(Of EBTRequestResponsePair(Of EBTAdjustBenefitsRequest))
		' Forwards all arguments unchanged to the food data service and returns its request and
		' response pairs.
		Return DataServicesFactory.GetFoodDataService.TransferBenefits(DisconnectedServerID, CurrentFamilyID,
																	   ReceivingFamilyID, SelectedClinicID,
																	   CurrentFamilyFirstUseDate, CurrentFamilyLastUseDate, NewFirstUseDate,
																	   NewLastUseDate, GapFirstUseDate, GapLastUseDate, BenefitsTransferring, GAPBenefits, SelectedIndividualParticipations)
	End Function

	''' <summary>
	''' Merges rows that share a subcategory ID, OR flag and funding source. For example, rows for
	''' subcategory 5 with quantities 2 and 3, OR false and no funding source become one row of 5. A
	''' row for subcategory 5 with OR true stays separate. An empty list gives an empty result.
	''' </summary>
	Public Shared Function AggregateBenefits(ByVal List As List(Of FoodIssuanceAggregation)) As List(Of FoodIssuanceAggregation)

		' The group join picks the FoodSubcategory object of the first input row with the same ID,
		' and groups that total zero are dropped below.
		Dim AggregatedResults = From _AggregatedSubcategory In (From _Item In List
													  Group _Item By _Item.FoodSubCategory.ID,
													  _Item.IsOrOptionSelected, _Item.AlternateFundingSourceID Into FoodBenefitGroup = Group
													  Select New With {.FoodSubcategoryID = ID, .IsOrOptionSelected = IsOrOptionSelected, .AlternateFundingSourceID = AlternateFundingSourceID, .Quantity = FoodBenefitGroup.Sum(Function(e) e.Quantity)})
								Group Join _Subcategory In List On _AggregatedSubcategory.FoodSubcategoryID Equals _Subcategory.FoodSubCategory.ID Into SubcategoryGroup = Group
								From _Subcategory In SubcategoryGroup.Take(1)
								Select _AggregatedSubcategory, _Subcategory.FoodSubCategory

		Dim ReturnValue As New List(Of FoodIssuanceAggregation)
		For Each SubcategoryAggregates In AggregatedResults
			If SubcategoryAggregates._AggregatedSubcategory.Quantity <> 0 Then
				ReturnValue.Add(New FoodIssuanceAggregation(SubcategoryAggregates.FoodSubCategory,
															SubcategoryAggregates._AggregatedSubcategory.Quantity,
															SubcategoryAggregates._AggregatedSubcategory.IsOrOptionSelected,
															SubcategoryAggregates._AggregatedSubcategory.AlternateFundingSourceID))
			End If
		Next
		Return ReturnValue
	End Function

	''' <summary>
	''' Works like the other overload but reads prescription details, whose OR flag is nullable. A
	''' group with a non-zero total and a Nothing flag throws when .Value is read.
	''' </summary>
	Public Shared Function AggregateBenefits(ByVal List As List(Of FoodPrescriptionDetail)) As List(Of FoodIssuanceAggregation)
		Dim AggregatedResults = From _AggregatedSubcategory In (From _Item In List
													  Group _Item By _Item.FoodSubcategory.ID,
													  _Item.IsOrOptionSelected, _Item.ctAlternateFundingSouceID Into FoodBenefitGroup = Group
													  Select New With {.FoodSubcategoryID = ID, .IsOrOptionSelected = IsOrOptionSelected, .AlternateFundingSourceID = ctAlternateFundingSouceID, .Quantity = FoodBenefitGroup.Sum(Function(e) e.Quantity)})
								Group Join _Subcategory In List On _AggregatedSubcategory.FoodSubcategoryID Equals _Subcategory.FoodSubcategory.ID Into SubcategoryGroup = Group
								From _Subcategory In SubcategoryGroup.Take(1)
								Select _AggregatedSubcategory, _Subcategory.FoodSubcategory

		Dim ReturnValue As New List(Of FoodIssuanceAggregation)
		For Each SubcategoryAggregates In AggregatedResults
			If SubcategoryAggregates._AggregatedSubcategory.Quantity <> 0 Then
				ReturnValue.Add(New FoodIssuanceAggregation(SubcategoryAggregates.FoodSubcategory,
															SubcategoryAggregates._AggregatedSubcategory.Quantity,
															SubcategoryAggregates._AggregatedSubcategory.IsOrOptionSelected.Value,
															SubcategoryAggregates._AggregatedSubcategory.AlternateFundingSourceID))
			End If
		Next
		Return ReturnValue
	End Function

	Public Shared Function CreateFoodIssuanceAggregations(ByVal FI As FoodInstrument) As List(Of FoodIssuanceAggregation)
		Dim ReturnValue As New List(Of FoodIssuanceAggregation)

		' Rows are sorted by the subcategory's DisplayOrder and copied one for one, without
		' merging or zero filtering. Each detail's IsOrOptionSelected must have a value.
		Dim DisplayOrderLists = (From _f In FI.FoodInstrumentDetails Order By _f.FoodSubcategory.DisplayOrder Select _f)
		For Each f In DisplayOrderLists
			ReturnValue.Add(New FoodIssuanceAggregation(f.FoodSubcategory, f.Quantity, f.IsOrOptionSelected.Value, f.AlternateFundingSourceID))
		Next
		Return ReturnValue
	End Function

End Class
