' Represents one price survey item for data binding. It stores raw per-unit values and derives
' package-level prices as unit value × unit count × package size, rounded to four places. Writing
' a package-level price divides back into the stored unit value. Changes to any factor re-run
' validation and raise change notifications for the derived properties. Two conversion operators
' map to and from the PriceSurveyUpc entity, resolving the UPC, food subcategory and food category
' through shared caches. Validation checks the adjusted survey price against the required flag,
' the adjusted NTE price and a 999.99 ceiling.
Imports System.Runtime.Serialization

Public Class PriceSurveyItemVM
	Inherits ModelBaseWithBindingNotification

	Public Sub New()
	End Sub

#Region " Public Properties"
#Region " PriceSurvey "
	<DataMember()>
	Public Property PriceSurveyID As Integer?
		Get
			Return m_PriceSurveyID
		End Get
		Set(value As Integer?)
			' Object.Equals compares the boxed nullable values, so Nothing equals Nothing and
			' reassigning the same value raises no notification; every stored property below
			' follows this pattern.
			If Not Object.Equals(m_PriceSurveyID, value) Then
				m_PriceSurveyID = value
				RaisePropertyChanged("PriceSurveyID")
			End If
		End Set
	End Property
	Private m_PriceSurveyID As Integer?
#End Region
#Region " UPC "

	<DataMember>
	Public Property UpcID As Integer?
		Get
			Return m_UpcID
		End Get
		Set(value As Integer?)
			If Not Object.Equals(m_UpcID, value) Then
				m_UpcID = value
				RaisePropertyChanged("UpcID")
			End If
		End Set
	End Property
	Private m_UpcID As Integer?

	<DataMember()>
	Public Property UnitPrice As Decimal?
		Get
			Return m_UnitPrice
		End Get
		Set(value As Decimal?)
			If Not Object.Equals(m_UnitPrice, value) Then
				m_UnitPrice = value
				' Validation runs on the new value before notification, so listeners re-reading
				' AdjustedSurveyPrice also see its current validation errors.
				Validate("AdjustedSurveyPrice")
				RaisePropertyChanged("UnitPrice", "AdjustedSurveyPrice", UpcCode)
			End If
		End Set
	End Property
	Private m_UnitPrice As Decimal?

	<DataMember()>
	Public Property UnitCount As Decimal?
		Get
			Return m_UnitCount
		End Get
		Set(value As Decimal?)
			If Not Object.Equals(m_UnitCount, value) Then
				m_UnitCount = value
				Validate("AdjustedSurveyPrice")
				' Unit count is a factor in every derived amount, so all four dependent properties
				' are re-announced along with it.
				RaisePropertyChanged("UnitCount", "AdjustedSurveyPrice", UpcCode, "AdjustedNTEPrice", "AbsoluteNTEPrice", "AdjustedPackageSize")
			End If
		End Set
	End Property
	Private m_UnitCount As Decimal?

	<DataMember()>
	Public Property IsExcluded As Boolean?
		Get
			Return m_IsExcluded
		End Get
		Set(value As Boolean?)
			If Not Object.Equals(m_IsExcluded, value) Then
				m_IsExcluded = value
				RaisePropertyChanged("IsExcluded")
			End If
		End Set
	End Property
	Private m_IsExcluded As Boolean?

	<DataMember()>
	Public Property NTEUnitPrice As Decimal?
		Get
			Return m_NTEUnitPrice
		End Get
		Set(value As Decimal?)
			If Not Object.Equals(m_NTEUnitPrice, value) Then
				m_NTEUnitPrice = value
				' Re-validates because the over-NTE rule in OnValidate compares against
				' AdjustedNTEPrice, which this value feeds.
				Validate("AdjustedSurveyPrice")
				RaisePropertyChanged("NTEUnitPrice", "AdjustedNTEPrice", "AbsoluteNTEPrice")
			End If
		End Set
	End Property
	Private m_NTEUnitPrice As Decimal?

	<DataMember()>
	Public Property UpcCode As String
		Get
			Return m_UpcCode
		End Get
		Set(value As String)
			If Not Object.Equals(m_UpcCode, value) Then
				m_UpcCode = value
				RaisePropertyChanged("UpcCode")
			End If
		End Set
	End Property
	Private m_UpcCode As String

	<DataMember()>
	Public Property UpcDescription As String
		Get
			Return m_UpcDescription
		End Get
		Set(value As String)
			If Not Object.Equals(m_UpcDescription, value) Then
				m_UpcDescription = value
				RaisePropertyChanged("UpcDescription")
			End If
		End Set
	End Property
	Private m_UpcDescription As String

	<DataMember()>
	Public Property PackageSize As Decimal?
		Get
			Return m_PackageSize
		End Get
		Set(value As Decimal?)
			If Not Object.Equals(m_PackageSize, value) Then
				m_PackageSize = value
				' Package size feeds the same derived amounts as UnitCount, so it re-validates and
				' raises the same set of notifications.
				Validate("AdjustedSurveyPrice")
				RaisePropertyChanged("PackageSize", "AdjustedSurveyPrice", UpcCode, "AdjustedNTEPrice", "AbsoluteNTEPrice", "AdjustedPackageSize")
			End If
		End Set
	End Property
	Private m_PackageSize As Decimal?
#End Region
#Region " Unit Of Measure"
	Public Property AdjustedPackageSize As Decimal?
		Get
			Dim adjustedSize As Decimal? = Nothing
			' The first three branches multiply UnitCount by PackageSize. They apply when exactly
			' one of the two unit-of-measure IDs is non-empty, or when both are equal, which
			' includes both being Nothing. Only two different IDs fall to the last branch, which
			' yields PackageSize alone. Example: UnitCount 2 and PackageSize 12 give 24 in the
			' first three cases and 12 in the last.
			If BaseUnitOfMeasureID.IsNotEmpty AndAlso AlternateUnitOfMeasureID.IsEmpty Then
				adjustedSize = CalculateAdjustedAmount(1D, UnitCount, PackageSize)
			ElseIf BaseUnitOfMeasureID.IsEmpty AndAlso AlternateUnitOfMeasureID.IsNotEmpty Then
				adjustedSize = CalculateAdjustedAmount(1D, UnitCount, PackageSize)
			ElseIf Object.Equals(BaseUnitOfMeasureID, AlternateUnitOfMeasureID) Then
				adjustedSize = CalculateAdjustedAmount(1D, UnitCount, PackageSize)
			Else
				adjustedSize = CalculateAdjustedAmount(1D, 1D, PackageSize)
			End If
			Return adjustedSize
		End Get
		Set(value As Decimal?)

		End Set
	End Property


	''' <summary>
	''' Package-level survey price. Example: UnitPrice 1.25, UnitCount 2 and PackageSize 3 give 7.5.
	''' </summary>
	Public Property AdjustedSurveyPrice As Decimal?
		Get
			Return CalculateAdjustedAmount(UnitPrice, UnitCount, PackageSize)
		End Get
		Set(value As Decimal?)
			' Compares against the current computed value, so re-entering the displayed amount
			' leaves UnitPrice untouched. Otherwise the setter writes through UnitPrice, whose own
			' setter does the validation and notification. Example: writing 6.00 with UnitCount 2
			' and PackageSize 3 stores UnitPrice 1.00.
			If Not Object.Equals(AdjustedSurveyPrice, value) Then
				UnitPrice = CalculateUnitAmount(value, UnitCount, PackageSize)
			End If
		End Set
	End Property

	''' <summary>
	''' Same write-through as AdjustedSurveyPrice, applied to NTEUnitPrice. Because NTEUnitPrice's
	''' setter does not announce this property, notification comes from that setter's own list.
	''' </summary>
	Public Property AdjustedNTEPrice As Decimal?
		Get
			Return CalculateAdjustedAmount(NTEUnitPrice, UnitCount, PackageSize)
		End Get
		Set(value As Decimal?)
			If Not Object.Equals(AdjustedNTEPrice, value) Then
				NTEUnitPrice = CalculateUnitAmount(value, UnitCount, PackageSize)
			End If
		End Set

	End Property
#End Region
#Region " Lookups "
#Region " Food Subcategory "
	<DataMember()>
	Public Property FoodSubCategoryID As Integer?
		Get
			Return m_FoodSubCategoryID
		End Get
		Set(value As Integer?)
			If Not Object.Equals(m_FoodSubCategoryID, value) Then
				m_FoodSubCategoryID = value
				RaisePropertyChanged("FoodSubCategoryID")
			End If
		End Set
	End Property
	Private m_FoodSubCategoryID As Integer?

	<DataMember()>
	Public Property FoodSubCategoryCode As String
		Get
			Return m_FoodSubCategoryCode
		End Get
		Set(value As String)
			If Not Object.Equals(m_FoodSubCategoryCode, value) Then
				m_FoodSubCategoryCode = value
				RaisePropertyChanged("FoodSubCategoryCode")
			End If
		End Set
	End Property
	Private m_FoodSubCategoryCode As String

	<DataMember()>
	Public Property FoodSubCategoryDescription As String
		Get
			Return m_FoodSubCategoryDescription
		End Get
		Set(value As String)
			If Not Object.Equals(m_FoodSubCategoryDescription, value) Then
				m_FoodSubCategoryDescription = value
				RaisePropertyChanged("FoodSubCategoryDescription")
			End If
		End Set
	End Property
	Private m_FoodSubCategoryDescription As String
#End Region
#Region " Food Category "
	<DataMember()>
	Public Property FoodCategoryID As Integer?
		Get
			Return m_FoodCategoryID
		End Get
		Set(value As Integer?)
			If Not Object.Equals(m_FoodCategoryID, value) Then
				m_FoodCategoryID = value
				RaisePropertyChanged("FoodCategoryID")
			End If
		End Set
	End Property
	Private m_FoodCategoryID As Integer?

	<DataMember()>
	Public Property FoodCategoryCode As String
		Get
			Return m_FoodCategoryCode
		End Get
		Set(value As String)
			If Not Object.Equals(m_FoodCategoryCode, value) Then
				m_FoodCategoryCode = value
				RaisePropertyChanged("FoodCategoryCode")
			End If
		End Set
	End Property
	Private m_FoodCategoryCode As String

	<DataMember()>
	Public Property FoodCategoryDescription As String
		Get
			Return m_FoodCategoryDescription
		End Get
		Set(value As String)
			If Not Object.Equals(m_FoodCategoryDescription, value) Then
				m_FoodCategoryDescription = value
				RaisePropertyChanged("FoodCategoryDescription")
			End If
		End Set
	End Property
	Private m_FoodCategoryDescription As String
#End Region
#Region " Unit of measure "
	<DataMember()>
	Public Property BaseUnitOfMeasureID As Integer?
		Get
			Return m_BaseUnitOfMeasureID
		End Get
		Set(value As Integer?)
			If Not Object.Equals(m_BaseUnitOfMeasureID, value) Then
				m_BaseUnitOfMeasureID = value
				RaisePropertyChanged("BaseUnitOfMeasureID")
			End If
		End Set
	End Property
	Private m_BaseUnitOfMeasureID As Integer?

	<DataMember()>
	Public Property AlternateUnitOfMeasureID As Integer?
		Get
			Return m_AlternateUnitOfMeasureID
		End Get
		Set(value As Integer?)
			If Not Object.Equals(m_AlternateUnitOfMeasureID, value) Then
				m_AlternateUnitOfMeasureID = value
				RaisePropertyChanged("AlternateUnitOfMeasureID")
			End If
		End Set
	End Property
	Private m_AlternateUnitOfMeasureID As Integer?

	<DataMember()>
	Public Property UnitOfMeasureDescription As String
		Get
			Return m_UnitOfMeasureDescription
		End Get
		Set(value As String)
			If Not Object.Equals(m_UnitOfMeasureDescription, value) Then
				m_UnitOfMeasureDescription = value
				RaisePropertyChanged("UnitOfMeasureDescription")
			End If
		End Set
	End Property
	Private m_UnitOfMeasureDescription As String
#End Region
#End Region
#Region " IsRequired "
	<DataMember()>
	Public Property IsRequired As Boolean
		Get
			Return m_IsRequired
		End Get
		Set(value As Boolean)
			If Not Object.Equals(m_IsRequired, value) Then
				m_IsRequired = value
				RaisePropertyChanged("IsRequired", "PriceToolTip")
			End If
		End Set
	End Property
	Private m_IsRequired As Boolean

	''' <summary>
	''' Depends only on IsRequired, whose setter raises change notification for this property as
	''' well.
	''' </summary>
	Public ReadOnly Property PriceToolTip As String
		Get
			If IsRequired Then
				Return "This is a required field during submission."
			End If
			Return String.Empty
		End Get
	End Property
#End Region

	Public Overloads Property IncludeLookupData As Boolean
#End Region

	''' <summary>
	''' Falls back to 999.99, the same ceiling OnValidate enforces, whenever the adjusted NTE is
	''' missing, zero or negative. Example: with no NTEUnitPrice this returns 999.99; with an
	''' adjusted NTE of 4.5 it returns 4.5.
	''' </summary>
	Public Overloads Property AbsoluteNTEPrice As Decimal
		Get
			If AdjustedNTEPrice.GetValueOrDefault(0D) > 0D Then
				Return AdjustedNTEPrice.GetValueOrDefault(0D)
			End If
			Return 999.99D
		End Get
		Set(value As Decimal)
			'Do nothing, readonly property
		End Set
	End Property

#Region " Clone PriceSurveyUPC <> PriceSurveyUPCViewModel "

	''' <summary>
	''' A Nothing entity still yields a new, empty view model rather than Nothing. Every assignment
	''' below runs a property setter, so validation and notifications fire during the copy.
	''' </summary>
	Public Shared Narrowing Operator CType(PriceSurveyUPC As PriceSurveyUpc) As PriceSurveyItemVM
		Dim PriceSurveyUPCViewModel As New PriceSurveyItemVM
		If PriceSurveyUPC IsNot Nothing Then
			With PriceSurveyUPCViewModel
				.ID = PriceSurveyUPC.ID
				.PriceSurveyID = PriceSurveyUPC.PriceSurveyID
				.UpcID = PriceSurveyUPC.UpcID
				.UnitPrice = PriceSurveyUPC.SurveyPrice
				.NTEUnitPrice = PriceSurveyUPC.NTE
				.IsExcluded = PriceSurveyUPC.IsExcluded
				.IsRequired = PriceSurveyUPC.IsRequiredOnPriceSurvey
				.CreatedDate = PriceSurveyUPC.CreatedDate
				.CreatedByAppUserID = PriceSurveyUPC.CreatedByAppUserID
				.LastModifiedDate = PriceSurveyUPC.LastModifiedDate
				.LastModifiedByAppUserID = PriceSurveyUPC.LastModifiedByAppUserID
				' The entity's own UPC is passed as a fallback. A cached instance with the same ID
				' takes precedence over it.
				Dim u As UPC = GetUPC(PriceSurveyUPC.UpcID, PriceSurveyUPC.UPC)
				Dim fs As FoodSubcategory = If(u Is Nothing, Nothing, GetFoodSubCategory(u.FoodSubcategoryID, u.FoodSubcategory))
				Dim fc As FoodCategory = If(fs Is Nothing, Nothing, GetFoodCategory(fs.FoodCategoryID, fs.FoodCategory))
				If u IsNot Nothing Then
					' Links the resolved subcategory and category back onto the UPC object.
					' Because that object is the cached instance, later conversions of the same
					' UPC see the linked graph.
					u.FoodSubcategory = fs
				End If
				If fs IsNot Nothing Then
					fs.FoodCategory = fc
				End If
				If u IsNot Nothing Then
					.UpcCode = u.Code
					.UpcDescription = u.Description
					.PackageSize = u.PackageSize
					.BaseUnitOfMeasureID = u.ctUnitOfMeasureID
					.UnitCount = u.BenefitQuantity
					If u.FoodSubcategory IsNot Nothing Then
						If u.FoodSubcategory.IsFruitAndVegetablesCashValue() Then
							' Scales the unit count by 100 for subcategories reporting
							' IsFruitAndVegetablesCashValue, so 0.5 becomes 50. A Nothing count
							' stays Nothing. If the multiplication overflows, the exception is
							' swallowed and the count is left unchanged.
							Try
								.UnitCount = .UnitCount * 100D
							Catch
							End Try
						End If
						.UnitOfMeasureDescription = u.FoodSubcategory.GetUnitOfMeasureByCategoryCode
						.AlternateUnitOfMeasureID = u.FoodSubcategory.ctUnitOfMeasureID
						If u.FoodSubcategory.IsFormula() Then
							' For formula subcategories, the fixed ID replaces the subcategory's
							' own unit of measure.
							.AlternateUnitOfMeasureID = 25
						End If
					End If
					' This fallback runs after the formula override above, so an empty base ID can
					' end up as that fixed value.
					If .BaseUnitOfMeasureID.IsEmpty Then
						.BaseUnitOfMeasureID = .AlternateUnitOfMeasureID
					End If
					If u.lkPackageTypeID.IsNotEmpty Then
						' Stores the package type as a negative ID. Package type 3 becomes -4 and
						' 0 becomes -1, so non-negative package type IDs always map to negative
						' values. The package type's name replaces the description.
						.AlternateUnitOfMeasureID = u.lkPackageTypeID.Value * (-1) - 1
						.UnitOfMeasureDescription = u.PackageType.Name
					End If
				End If
				If fs IsNot Nothing Then
					.FoodSubCategoryID = fs.ID
					.FoodSubCategoryCode = fs.SubcategoryCode
					.FoodSubCategoryDescription = fs.Description
				End If
				If fc IsNot Nothing Then
					.FoodCategoryID = fc.ID
					.FoodCategoryCode = fc.CategoryCode
					.FoodCategoryDescription = fc.Description
				End If
			End With
		End If
		Return PriceSurveyUPCViewModel
	End Operator
	''' <summary>
	''' Nullable view-model values collapse to 0 or False, except NTE, which stays nullable.
	''' IsAvailableOnPriceSurvey is always True. A Nothing view model yields an empty entity.
	''' </summary>
	Public Shared Widening Operator CType(PriceSurveyItemVM As PriceSurveyItemVM) As PriceSurveyUpc
		Dim PriceSurveyUPC As New PriceSurveyUpc
		If PriceSurveyItemVM IsNot Nothing Then
			With PriceSurveyUPC
				.ID = PriceSurveyItemVM.ID
				.PriceSurveyID = PriceSurveyItemVM.PriceSurveyID.GetValueOrDefault(0)
				.UpcID = PriceSurveyItemVM.UpcID.GetValueOrDefault(0)
				.SurveyPrice = PriceSurveyItemVM.UnitPrice.GetValueOrDefault(0D)
				.NTE = PriceSurveyItemVM.NTEUnitPrice
				.IsExcluded = PriceSurveyItemVM.IsExcluded.GetValueOrDefault(False)
				.IsAvailableOnPriceSurvey = True
				.IsRequiredOnPriceSurvey = PriceSurveyItemVM.IsRequired
				.CreatedDate = PriceSurveyItemVM.CreatedDate
				.CreatedByAppUserID = PriceSurveyItemVM.CreatedByAppUserID
				.LastModifiedDate = PriceSurveyItemVM.LastModifiedDate
				.LastModifiedByAppUserID = PriceSurveyItemVM.LastModifiedByAppUserID
				' The lookup graph is attached only on request. Each level is loaded through the
				' same caches used by the narrowing conversion.
				If PriceSurveyItemVM.IncludeLookupData Then
					.UPC = GetUPC(.UpcID, Nothing)
					If .UPC IsNot Nothing Then
						.UPC.FoodSubcategory = GetFoodSubCategory(.UPC.FoodSubcategoryID, .UPC.FoodSubcategory)
						If .UPC.FoodSubcategory IsNot Nothing Then
							.UPC.FoodSubcategory.FoodCategory = GetFoodCategory(.UPC.FoodSubcategory.FoodCategoryID, .UPC.FoodSubcategory.FoodCategory)
						End If
					End If
				End If
			End With
		End If
		Return PriceSurveyUPC
	End Operator
#End Region

#Region " Calculations "
	''' <summary>
	''' Multiplies only the factors present, in order. If Units is missing, PackageSize is ignored
	''' and UnitValue is returned as is. An overflow leaves the result Nothing. Math.Round uses its
	''' default to-even rounding at four places. Example: 1.25 × 2 × 3 gives 7.5.
	''' </summary>
	Private Function CalculateAdjustedAmount(UnitValue As Decimal?, Units As Decimal?, PackageSize As Decimal?) As Decimal?
		Dim adjustedValue As Decimal? = Nothing
		Try
			If UnitValue.IsNotEmpty AndAlso Units.IsNotEmpty AndAlso PackageSize.IsNotEmpty Then
				Dim unitSize As Decimal? = UnitValue * Units
				adjustedValue = unitSize * PackageSize
			ElseIf UnitValue.IsNotEmpty AndAlso Units.IsNotEmpty Then
				adjustedValue = UnitValue * Units
			Else
				adjustedValue = UnitValue
			End If
		Catch
		End Try
		If adjustedValue.IsNotEmpty Then
			adjustedValue = Math.Round(adjustedValue.Value, 4)
		End If
		Return adjustedValue
	End Function
	''' <summary>
	''' Inverse of CalculateAdjustedAmount, with the same fallbacks but no rounding. Example: 7.5 /
	''' (2 × 3) gives 1.25. A zero unit count or package size throws DivideByZeroException, which is
	''' caught, so the result is Nothing and that Nothing is then written into the stored unit
	''' value.
	''' </summary>
	Private Function CalculateUnitAmount(AdjustedValue As Decimal?, Units As Decimal?, PackageSize As Decimal?) As Decimal?
		Dim unitValue As Decimal? = Nothing
		Try
			If AdjustedValue.IsNotEmpty AndAlso Units.IsNotEmpty AndAlso PackageSize.IsNotEmpty Then
				Dim numerator As Decimal? = AdjustedValue
				Dim denominator As Decimal? = Units * PackageSize
				unitValue = numerator / denominator
			ElseIf AdjustedValue.IsNotEmpty AndAlso Units.IsNotEmpty Then
				unitValue = AdjustedValue / Units
			Else
				unitValue = AdjustedValue
			End If
		Catch
		End Try
		Return unitValue
	End Function
#End Region

#Region " Lookups "
	''' <summary>
	''' Created on first access, the lists are shared by all instances for the life of the process
	''' until ClearCache empties them. Lookups scan each list linearly by ID.
	''' </summary>
	Private Shared ReadOnly Property UPCs As List(Of UPC)
		Get
			If m_UPCs Is Nothing Then m_UPCs = New List(Of UPC)
			Return m_UPCs
		End Get
	End Property
	Private Shared m_UPCs As List(Of UPC)
	Private Shared ReadOnly Property FoodSubCategories As List(Of FoodSubcategory)
		Get
			If m_FoodSubCategories Is Nothing Then m_FoodSubCategories = New List(Of FoodSubcategory)
			Return m_FoodSubCategories
		End Get
	End Property
	Private Shared m_FoodSubCategories As List(Of FoodSubcategory)
	Private Shared ReadOnly Property FoodCategories As List(Of FoodCategory)
		Get
			If m_FoodCategories Is Nothing Then m_FoodCategories = New List(Of FoodCategory)
			Return m_FoodCategories
		End Get
	End Property
	Private Shared m_FoodCategories As List(Of FoodCategory)

	Public Shared Sub ClearCache()
		UPCs.Clear()
		FoodSubCategories.Clear()
		FoodCategories.Clear()
	End Sub
#End Region

#Region " Read lookup data "
	''' <summary>
	''' Search order is the cache by ID, then the supplied instance (which is added to the cache),
	''' then the model's own loader. Only non-null results are cached, so an ID that cannot be found
	''' is looked up again on every call.
	''' </summary>
	Public Shared Function GetUPC(UpcID As Integer, Optional UPC As UPC = Nothing) As UPC
		Dim obj As UPC = (From l As UPC In UPCs Where l.ID = UpcID).FirstOrDefault
		If obj Is Nothing AndAlso UPC IsNot Nothing Then
			obj = UPC
			UPCs.Add(obj)
		End If
		If obj Is Nothing Then
			obj = Tormevo.Model.UPC.GetUpc(UpcID, Nothing)
			If obj IsNot Nothing Then
				UPCs.Add(obj)
			End If
		End If
		Return obj
	End Function
	''' <summary>
	''' Same cache, fallback and load order as GetUPC, applied to food subcategories.
	''' </summary>
	Public Shared Function GetFoodSubCategory(FoodSubCategoryID As Integer, Optional FoodSubCategory As FoodSubcategory = Nothing) As FoodSubcategory
		Dim obj As FoodSubcategory = (From l As FoodSubcategory In FoodSubCategories Where l.ID = FoodSubCategoryID).FirstOrDefault
		If obj Is Nothing AndAlso FoodSubCategory IsNot Nothing Then
			obj = FoodSubCategory
			FoodSubCategories.Add(obj)
		End If
		If obj Is Nothing Then
			obj = Tormevo.Model.FoodSubcategory.GetFoodSubcategory(FoodSubCategoryID)
			If obj IsNot Nothing Then
				FoodSubCategories.Add(obj)
			End If
		End If
		Return obj
	End Function
	''' <summary>
	''' Same cache, fallback and load order as GetUPC, applied to food categories.
	''' </summary>
	Public Shared Function GetFoodCategory(FoodCategoryID As Integer, Optional FoodCategory As FoodCategory = Nothing) As FoodCategory
		Dim obj As FoodCategory = (From l As FoodCategory In FoodCategories Where l.ID = FoodCategoryID).FirstOrDefault
		If obj Is Nothing AndAlso FoodCategory IsNot Nothing Then
			obj = FoodCategory
			FoodCategories.Add(obj)
		End If
		If obj Is Nothing Then
			obj = Tormevo.Model.FoodCategory.GetFoodCategory(FoodCategoryID)
			If obj IsNot Nothing Then
				FoodCategories.Add(obj)
			End If
		End If
		Return obj
	End Function
#End Region

#Region " Validation "
	''' <summary>
	''' With no names, clears all errors and validates AdjustedSurveyPrice, the only property
	''' OnValidate handles. Other names pass through to the base class unchanged.
	''' </summary>
	Public Overrides Sub Validate(ParamArray PropertyNames() As String)
		If PropertyNames Is Nothing OrElse PropertyNames.Count = 0 Then
			Me.ClearValidationErrors()
			MyBase.Validate("AdjustedSurveyPrice")
		Else
			MyBase.Validate(PropertyNames)
		End If
	End Sub
	''' <summary>
	''' Each run clears all errors first, so at most one message is reported. Branches are checked
	''' in order: required but zero or less, then over the positive adjusted NTE while still within
	''' 999.99, then over 999.99. Example: an adjusted NTE of 4.00 with a price of 5.00 hits the NTE
	''' branch, while a price of 1200 hits the ceiling branch even when an NTE is set. The NTE
	''' branch passes True as the last argument to AddValidationError, and the other two branches
	''' pass False.
	''' </summary>
	Protected Overrides Sub OnValidate(PropertyName As String)
		Select Case PropertyName
			Case "AdjustedSurveyPrice"
				'Clear those Validation Error message when property changed.
				Me.ClearValidationErrors()
				Dim SurveyPriceCanBeEmpty As Boolean = False
				If Me.IsRequired AndAlso Me.AdjustedSurveyPrice.GetValueOrDefault(0D) <= 0D Then
					Me.AddValidationError(Me.UpcCode, Me.UpcCode & " - " & Me.UpcDescription & " price is a required field.", SurveyPriceCanBeEmpty)
				ElseIf Me.AdjustedNTEPrice.GetValueOrDefault(0D) > 0D AndAlso Me.AdjustedSurveyPrice.IsNotEmpty AndAlso Me.AdjustedSurveyPrice > Me.AdjustedNTEPrice AndAlso
					Me.AdjustedSurveyPrice <= 999.99 Then
					' In a non-interactive process, a price over the NTE adds no error at all.
					If System.Environment.UserInteractive Then
						Me.AddValidationError(Me.UpcCode, Me.UpcCode & " - " & Me.UpcDescription & " price must be less than or equal to $" & Me.AdjustedNTEPrice.Value.ToString("0.00##") & ".", True)
					End If
				ElseIf Me.AdjustedSurveyPrice.IsNotEmpty AndAlso Me.AdjustedSurveyPrice > 999.99 Then
					Me.AddValidationError(Me.UpcCode, Me.UpcCode & " - " & Me.UpcDescription & " price must be less than or equal to $999.99.", SurveyPriceCanBeEmpty)
				End If
		End Select
	End Sub
#End Region


End Class
