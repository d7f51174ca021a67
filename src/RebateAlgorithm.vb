Imports Tormevo.Model.Lookup.AlgorithmPlaceholder

''' <summary>
''' Class used to perform calculations for vendor rebate calculation method. Rebate algorithms must be associated with
''' ctAlgorithmDomain = Rebate(2).
''' </summary>
Public Class RebateAlgorithm
	Inherits Algorithm

#Region "Properties"

	''' <summary>
	''' Gets or sets redeption amounts (if used in the algorithm)
	''' </summary>
	Private Property RedemptionAmounts As Dictionary(Of Integer, Decimal)

	''' <summary>
	''' Gets or sets vendor item prices (if used in the algorithm)
	''' </summary>
	Private Property VendorItemPrices As Dictionary(Of Integer, Decimal)

	''' <summary>
	''' Gets or sets peer group item prices (if used in the algorithm)
	''' </summary>
	Private Property PeerGroupItemPrices As Dictionary(Of Integer, Decimal)

	''' <summary>
	''' Gets or sets issued can counts (if used in the algorithm)
	''' </summary>
	Private Property IssuedCanCounts As Dictionary(Of Integer, Decimal)

	''' <summary>
	''' Gets or sets current rebate amount
	''' </summary>
	Private Property RebateAmount As Decimal

	''' <summary>
	''' Gets or sets current wholesale amount
	''' </summary>
	Private Property WholesaleAmount As Decimal?

	''' <summary>
	''' Gets or sets current food instrument ID
	''' </summary>
	Private Property CurrentFoodInstrumentID As Integer

#End Region

#Region "Constructors"

	Public Sub New(algorithmID As Integer)
		Dim a As Algorithm = Algorithm.GetByID(algorithmID)
		Me.ctAlgorithmDomainID = a.ctAlgorithmDomainID
		Me.Name = a.Name
		Me.AlgorithmDisplay = a.AlgorithmDisplay
		Me.AlgorithmStack = a.AlgorithmStack

		' Placeholder lookups made during PerformCalculation are routed here, so the rebate
		' fields must be filled before it runs.
		Me.PlaceholderEvaluator = New EvaluatePlaceholder(AddressOf Me.EvaluateRebatePlaceholder)
	End Sub

#End Region

#Region "Methods"

	''' <summary>
	''' Performs calculations based on given parameters, per instance of this algorithm. Returns a list of values for each given Food Instrument; list value will be Nothing if calculation could not, or should not be performed, i.e. return FI's REDEEMED output as 0 (zero)
	''' </summary>
	''' <param name="foodInstrumentIDs">List of Food Instrument IDs to calculate</param>
	''' <param name="foodSubcategoryId">ID of Food Subcatory - this value represents the default Food Subcategory ID associated to the Food Coupon ID (possible duplicate data)</param>
	''' <param name="rebateAmount">Rebate Amount</param>
	''' <param name="wholesaleAmount">Wholesale Amount</param>
	''' <returns>List of calculation values (Nullable integers) associated to Food Instruments</returns>
	Public Function Execute(foodInstrumentIDs As List(Of Integer), foodSubcategoryId As Integer, rebateAmount As Decimal, wholesaleAmount As Decimal?) As List(Of Integer?)
		Dim foodData As IFoodDataService = DataServicesFactory.GetFoodDataService()

		' Test if Redemption Amounts are needed for Rebate calculation
		If Me.PostfixInstructions.Where(Function(_Item) _Item.ctAlgorithmPlaceholderID.GetValueOrDefault = 1).Count > 0 Then
			Me.RedemptionAmounts = foodData.GetFoodInstrumentRedemptionAmountByIDs(foodInstrumentIDs)
		End If

		' Test if Issued Cans Count are needed for Rebate calculation
		If Me.PostfixInstructions.Where(Function(_Item) _Item.ctAlgorithmPlaceholderID.GetValueOrDefault = 52).Count > 0 Then
			Me.IssuedCanCounts = foodData.GetFoodInstrumentIssuedCanCountByIDs(foodInstrumentIDs, foodSubcategoryId)
		End If

		' Test if Vendor Item Prices are needed for Rebate calculation
		If Me.PostfixInstructions.Where(Function(_Item) _Item.ctAlgorithmPlaceholderID.GetValueOrDefault = 2).Count > 0 Then
			Me.VendorItemPrices = foodData.GetFormulaPriceSurveyByFoodInstrumentIDs(foodInstrumentIDs)
		End If

		' Test if Peer Group Item Prices are needed for Rebate calculation
		If Me.PostfixInstructions.Where(Function(_Item) _Item.ctAlgorithmPlaceholderID.GetValueOrDefault = 3).Count > 0 Then
			Me.PeerGroupItemPrices = foodData.GetFormulaPeerGroupPriceSurveyByFoodInstrumentIDs(foodInstrumentIDs)
		End If

		Me.RebateAmount = rebateAmount
		Me.WholesaleAmount = wholesaleAmount

		' The output has one entry per input ID, in the same order, and duplicate IDs are
		' calculated again.
		Dim output As New List(Of Integer?)(foodInstrumentIDs.Count)
		For Each foodInstrumentID As Integer In foodInstrumentIDs
			' The placeholder evaluator reads this field, so it must be set before
			' PerformCalculation for each instrument.
			Me.CurrentFoodInstrumentID = foodInstrumentID

			Try
				' Convert.ToInt32 rounds the decimal result to the nearest integer, with
				' halves going to the even number, so 2.5 gives 2 and 3.5 gives 4. A result
				' outside the Int32 range throws OverflowException, which is not caught here
				' and ends the whole call.
				output.Add(Convert.ToInt32(Me.PerformCalculation()))
			Catch x As NullReferenceException
				output.Add(Nothing)
			Catch ex As DivideByZeroException
				output.Add(Nothing)
			End Try
		Next

		Return output
	End Function

#End Region

#Region "Helper Methods"

	''' <summary>
	''' Given a placeholderID intended for Rebate algorithms, returns the value to be used in evaluating the algorithm. This saves us from having to
	''' specify NUMERIC values for placeholders in the algorithm definition, making it MUCH clearer what is going on in cases where students have
	''' to look at algorithms and understand them.
	''' </summary>
	''' <param name="placeholderID">ID of placeholder to evaluate</param>
	''' <returns>Numeric value corresponding to given placeholder ID, or zero if no value is available in the local cache</returns>
	Protected Function EvaluateRebatePlaceholder(placeholderID As Integer) As Nullable(Of Decimal)
		Select Case CType(placeholderID, Rebate)
			Case Rebate.FIRedemptionAmount
				' An instrument with no entry in the loaded data evaluates to zero rather than
				' failing.
				Return If(Me.RedemptionAmounts.ContainsKey(Me.CurrentFoodInstrumentID), Me.RedemptionAmounts(Me.CurrentFoodInstrumentID), 0D)
			Case Rebate.VendorItemPrice
				Return If(Me.VendorItemPrices.ContainsKey(Me.CurrentFoodInstrumentID), Me.VendorItemPrices(Me.CurrentFoodInstrumentID), 0D)
			Case Rebate.PeerGroupItemPrice
				Return If(Me.PeerGroupItemPrices.ContainsKey(Me.CurrentFoodInstrumentID), Me.PeerGroupItemPrices(Me.CurrentFoodInstrumentID), 0D)
			Case Rebate.IssuedCanCount
				Return If(Me.IssuedCanCounts.ContainsKey(Me.CurrentFoodInstrumentID), Me.IssuedCanCounts(Me.CurrentFoodInstrumentID), 0D)
			Case Rebate.ContractRebateAmount
				Return Me.RebateAmount
			Case Rebate.ContractWholesaleAmount
				' This is Nothing when the caller gave no wholesale amount.
				Return Me.WholesaleAmount
			Case Else
				' Execute does not catch this, so one unknown placeholder stops the whole
				' list.
				Throw New ArgumentException("Invalid rebate placeholder ID: " & placeholderID.ToString)
		End Select
	End Function

#End Region

End Class
