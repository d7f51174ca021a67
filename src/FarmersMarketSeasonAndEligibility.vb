' Models the configuration for farmers market benefits: a season with its redemption periods, a
' state eligibility record tied to a season and fiscal year, and the category and location
' eligibility rows beneath it. Each class pairs an integer foreign key with an object reference.
' Setting the object copies its ID into the key. Several getters load the referenced object on the
' first read with a non-zero key and cache it. Shared functions pass retrieval, saving and
' deletion to the food data service obtained from DataServicesFactory, so the classes keep no
' shared state of their own.
Imports System.Runtime.Serialization

Public Class FarmersMarketCategoryEligibility
	Inherits ModelBase

	<DataMember>
	Public Property FarmersMarketStateEligibilityID As Integer

	''' <summary>
	''' The WICCategory getter reads this field directly and treats zero as "no category", so with a
	''' zero key it never looks anything up.
	''' </summary>
	Private m_WICCategoryID As Integer
	<DataMember>
	Public Property WICCategoryID As Integer
		Get
			Return m_WICCategoryID
		End Get
		Set(value As Integer)
			m_WICCategoryID = value
		End Set
	End Property

	Private m_FarmersMarketAgeCategoryID As Integer
	<DataMember>
	Public Property FarmersMarketAgeCategoryID As Integer
		Get
			Return m_FarmersMarketAgeCategoryID
		End Get
		Set(value As Integer)
			m_FarmersMarketAgeCategoryID = value
		End Set
	End Property

	<DataMember>
	Public Property IsEligible As Boolean
	<DataMember>
	Public Property MaximumBenefit As Decimal

	Private m_FarmersMarketStateEligibility As FarmersMarketStateEligibility
	Public Property FarmersMarketStateEligibility As FarmersMarketStateEligibility
		Get
			Return m_FarmersMarketStateEligibility
		End Get
		Set(value As FarmersMarketStateEligibility)
			' A null assignment is ignored, so both the reference and
			' FarmersMarketStateEligibilityID keep their values; this setter cannot clear the
			' reference.
			If value IsNot Nothing Then
				m_FarmersMarketStateEligibility = value
				FarmersMarketStateEligibilityID = value.ID
			End If
		End Set
	End Property

	Private m_WICCategory As Lookup.WICCategory
	<DataMember>
	Public Property WICCategory As Lookup.WICCategory
		Get
			' Searches the in-memory configuration list. If nothing matches, FirstOrDefault yields
			' Nothing and the next read searches again. Once an object is cached, a later change
			' to WICCategoryID does not replace it.
			If m_WICCategory Is Nothing AndAlso m_WICCategoryID <> 0 Then m_WICCategory = (From o In Configuration.Current.WICCategories Where o.ID = m_WICCategoryID).FirstOrDefault
			Return m_WICCategory
		End Get
		Set(value As Lookup.WICCategory)
			' Unlike the setter above, this one stores Nothing. That clears the cached object but
			' keeps the ID, so the next read resolves the lookup again from the ID.
			m_WICCategory = value
			If value IsNot Nothing Then m_WICCategoryID = value.ID
		End Set
	End Property

	Private m_FarmersMarketAgeCategory As Lookup.FarmersMarketAgeCategory
	<DataMember>
	Public Property FarmersMarketAgeCategory As Lookup.FarmersMarketAgeCategory
		Get
			' Uses the same lazy pattern, but the lookup comes from the food data service rather
			' than configuration, so the first read with a non-zero ID costs a service call.
			If m_FarmersMarketAgeCategory Is Nothing AndAlso m_FarmersMarketAgeCategoryID <> 0 Then m_FarmersMarketAgeCategory = DataServicesFactory.GetFoodDataService.GetFarmersMarketAgeCategory(m_FarmersMarketAgeCategoryID)
			Return m_FarmersMarketAgeCategory
		End Get
		Set(value As Lookup.FarmersMarketAgeCategory)
			m_FarmersMarketAgeCategory = value
			If value IsNot Nothing Then m_FarmersMarketAgeCategoryID = value.ID
		End Set
	End Property

	Public Shared Function GetAllFarmersMarketCategories() As List(Of FarmersMarketCategoryEligibility)
		Return DataServicesFactory.GetFoodDataService.GetAllFarmersMarketCategoriesEligibility.ToList
	End Function
	''' <summary>
	''' Returns the service's list as is, while GetAllFarmersMarketCategories builds a new list from
	''' the result with ToList.
	''' </summary>
	Public Shared Function GetFarmersMarketCategories(ForStateEligibilityID As Integer) As List(Of FarmersMarketCategoryEligibility)
		Return DataServicesFactory.GetFoodDataService.GetFarmersMarketCategoryEligibilities(ForStateEligibilityID)
	End Function
End Class

Public Class FarmersMarketLocationEligibility
	Inherits ModelBase

	Private m_FarmersMarketStateEligibilityID As Integer
	<DataMember>
	Public Property FarmersMarketStateEligibilityID As Integer
		Get
			Return m_FarmersMarketStateEligibilityID
		End Get
		Set(value As Integer)
			m_FarmersMarketStateEligibilityID = value
		End Set
	End Property

	''' <summary>
	''' Both location keys are nullable, so a row can carry either key, both, or neither.
	''' </summary>
	<DataMember>
	Public Property LocalAgencyID As Nullable(Of Integer)


	<DataMember>
	Public Property ClinicID As Nullable(Of Integer)

	<DataMember>
	Public Property FarmersMarketSeasonID As Integer

	''' <summary>
	''' Clinic and LocalAgency are plain auto-properties that are not linked to ClinicID or
	''' LocalAgencyID, so setting one of them leaves the matching ID unchanged.
	''' </summary>
	Public Property Clinic As Clinic
	Public Property LocalAgency As LocalAgency
	Private m_FarmersMarketSeason As FarmersMarketSeason
	Public Property FarmersMarketSeason As FarmersMarketSeason
		Get
			Return m_FarmersMarketSeason
		End Get
		Set(value As FarmersMarketSeason)
			' Null is ignored here as well, so FarmersMarketSeasonID is only ever changed directly
			' or by a non-null season.
			If value IsNot Nothing Then
				m_FarmersMarketSeason = value
				FarmersMarketSeasonID = value.ID
			End If
		End Set
	End Property
	Shared Function GetFarmersMarketLocationEligibilities(ForStateEligibilityID As Integer) As List(Of FarmersMarketLocationEligibility)
		Return DataServicesFactory.GetFoodDataService.GetFarmersMarketLocationEligibilities(ForStateEligibilityID)
	End Function
End Class

Public Class FarmersMarketRedemptionPeriod
	Inherits ModelBase

	<DataMember>
	Public Property FarmersMarketSeasonID As Integer
	<DataMember>
	Public Property RedemptionPeriodStartDate As DateTime
	<DataMember>
	Public Property RedemptionPeriodEndDate As DateTime
	<DataMember>
	Public Property MaximumFundingLevel As Decimal
	Private m_FarmersMarketSeason As FarmersMarketSeason
	Public Property FarmersMarketSeason As FarmersMarketSeason
		Get
			Return m_FarmersMarketSeason
		End Get
		Set(value As FarmersMarketSeason)
			If value IsNot Nothing Then
				m_FarmersMarketSeason = value
				FarmersMarketSeasonID = value.ID
			End If
		End Set
	End Property
	Public Shared Function GetAllfarmersMarketRedemptionPeriods() As IList(Of FarmersMarketRedemptionPeriod)
		Return DataServicesFactory.GetFoodDataService.GetAllFarmersMarketRedemptionPeriods.ToList
	End Function
	''' <summary>
	''' ToList copies the service result, so a caller can change the returned list without affecting
	''' the service's sequence.
	''' </summary>
	Shared Function GetFarmersMarketRedemptionPeriodsBySeasonID(SeasonID As Integer) As IList(Of FarmersMarketRedemptionPeriod)
		Return DataServicesFactory.GetFoodDataService.GetFarmersMarketRedemptionPeriodsBySeasonID(SeasonID).ToList
	End Function
	Shared Function DeleteFarmersMarketRedemptionPeriod(id As Integer) As Boolean
		Return DataServicesFactory.GetFoodDataService().DeleteFarmersMarketRedemptionPeriod(id)
	End Function
End Class

Public Class FarmersMarketSeason
	Inherits ModelBase

	<DataMember>
	Public Property SeasonStartDate As DateTime
	<DataMember>
	Public Property SeasonEndDate As DateTime

	<DataMember>
	Public Property MaximumFundingLevel As Decimal
	Public ReadOnly Property Description As String
		Get
			' Each date is formatted as two-digit month, day and year, and the two are joined with
			' " - ". In a .NET custom format the "/" is replaced by the current culture's date
			' separator.
			Return Format(SeasonStartDate, "MM/dd/yy") & " - " & Format(SeasonEndDate, "MM/dd/yy")
		End Get
	End Property
	''' <summary>
	''' Used as the Sort comparison. Nothing counts as equal to Nothing and less than any period, so
	''' null entries sort first. Non-null periods are ordered by start date alone, and List.Sort
	''' does not guarantee the order of periods that share a start.
	''' </summary>
	Private Shared Function CompareRedemptionPeriods(x As FarmersMarketRedemptionPeriod, y As FarmersMarketRedemptionPeriod) As Integer
		If x Is Nothing Then
			' If x is nothing, then if y is also nothing, they are equal.
			If y Is Nothing Then
				Return 0
			Else
				' If x is nothing, and y is not nothing, x is less.
				Return -1
			End If
		Else
			' If x is not nothing, and y is nothing, x is greater.
			If y Is Nothing Then
				Return 1
			Else
				' Compare redemption starts in case of typo and start and end reversed.
				Return x.RedemptionPeriodStartDate.CompareTo(y.RedemptionPeriodStartDate)
			End If
		End If
	End Function
	Private m_FarmersMarketRedemptionPeriods As List(Of FarmersMarketRedemptionPeriod)
	<DataMember>
	Public Overridable Property FarmersMarketRedemptionPeriods As List(Of FarmersMarketRedemptionPeriod)
		Get
			If m_FarmersMarketRedemptionPeriods Is Nothing Then m_FarmersMarketRedemptionPeriods = New List(Of FarmersMarketRedemptionPeriod)
			' The stored list is sorted in place on every read, so anyone holding a reference sees
			' it reordered. A list passed to the setter is not sorted until the next get.
			m_FarmersMarketRedemptionPeriods.Sort(AddressOf CompareRedemptionPeriods)
			Return m_FarmersMarketRedemptionPeriods
		End Get
		Set(value As List(Of FarmersMarketRedemptionPeriod))
			m_FarmersMarketRedemptionPeriods = value
		End Set
	End Property

	''' <summary>
	''' Collects every season whose start and end both fall inside the given season's range, bounds
	''' included, so the given season is always in the result. For a season spanning months one
	''' through six, a season spanning two through three is kept and one spanning five through seven
	''' is not. An unknown ID yields an empty list.
	''' </summary>
	Shared Function GetSeasonIdsWithTimeFrame(seasonId As Integer) As List(Of Integer)

		Dim seasonList As New List(Of Integer)
		Dim givenSeason As FarmersMarketSeason = GetFarmersMarketSeason(seasonId)
		If givenSeason IsNot Nothing Then
			seasonList = (From season In GetAllFarmersMarketSeasons()
						  Where season.SeasonStartDate >= givenSeason.SeasonStartDate And season.SeasonEndDate <= givenSeason.SeasonEndDate
						  Select season.ID).ToList
		End If
		Return seasonList
	End Function

	''' <summary>
	''' Groups seasons by their exact start and end pair, keeps the first of each group in input
	''' order, then orders the survivors by start date. Three seasons where two share both dates
	''' give two results. A null list throws when the query runs.
	''' </summary>
	Shared Function SuppressDuplicateTimeFrames(ProvidedList As List(Of FarmersMarketSeason)) As List(Of FarmersMarketSeason)

		Dim SuppressedList As List(Of FarmersMarketSeason) =
				(From _FMS In ProvidedList
				 Group By _FMS.SeasonStartDate, _FMS.SeasonEndDate Into Group
				 Select Group.First).OrderBy(Function(x) x.SeasonStartDate).ToList

		Return SuppressedList
	End Function

	Public Shared Function DetermineIfClinicIsInAFarmersMarketSeason(ClinicID As Integer) As FarmersMarketSeason
		Return DataServicesFactory.GetFoodDataService.DetermineIfClinicIsInAFarmersMarketSeason(ClinicID)
	End Function
	Shared Function GetFarmersMarketSeason(SeasonID As Integer) As FarmersMarketSeason
		Return DataServicesFactory.GetFoodDataService.GetFarmersMarketSeason(SeasonID)
	End Function
	Public Shared Function GetAllFarmersMarketSeasons() As List(Of FarmersMarketSeason)
		Return DataServicesFactory.GetFoodDataService.GetAllFarmersMarketSeasons
	End Function
End Class

Public Class FarmersMarketStateEligibility
	Inherits ModelBase

	<DataMember>
	Public Property StateAgencyID As Integer
	<DataMember>
	Public Property FiscalYearID As Integer
	<DataMember>
	Public Property FarmersMarketSeasonID As Integer

	<DataMember>
	Public Property AvailableStartDate As DateTime
	<DataMember>
	Public Property AvailableEndDate As DateTime

	<DataMember>
	Public Property LastDepositDate As DateTime
	<DataMember>
	Public Property LastAcceptanceDate As DateTime

	<DataMember>
	Public Property MaximumFamilyBenefit As Nullable(Of Decimal)
	<DataMember>
	Public Property CheckDenomination As Decimal

	''' <summary>
	''' These backing lists are public and carry DataMember, like the wrapper properties below, so
	''' each list can be reached under two names that share the same storage.
	''' </summary>
	<DataMember>
	Public Property m_CategoryEligibilities As List(Of FarmersMarketCategoryEligibility)
	<DataMember>
	Public Property m_LocationEligibilities As List(Of FarmersMarketLocationEligibility)
	<DataMember>
	Public Property LocationEligibilities As List(Of FarmersMarketLocationEligibility)
		Get
			' An empty list is created on first read so callers can add rows without a null check.
			' The setter can still store Nothing, and the next get replaces it.
			If m_LocationEligibilities Is Nothing Then m_LocationEligibilities = New List(Of FarmersMarketLocationEligibility)
			Return m_LocationEligibilities
		End Get
		Set(value As List(Of FarmersMarketLocationEligibility))
			m_LocationEligibilities = value
		End Set
	End Property
	<DataMember>
	Public Property CategoryEligibilities As List(Of FarmersMarketCategoryEligibility)
		Get
			If m_CategoryEligibilities Is Nothing Then m_CategoryEligibilities = New List(Of FarmersMarketCategoryEligibility)
			Return m_CategoryEligibilities
		End Get
		Set(value As List(Of FarmersMarketCategoryEligibility))
			m_CategoryEligibilities = value
		End Set
	End Property

	Private m_FarmersMarketSeason As FarmersMarketSeason
	<DataMember>
	Public Property FarmersMarketSeason As FarmersMarketSeason
		Get
			Return m_FarmersMarketSeason
		End Get
		Set(value As FarmersMarketSeason)
			' A null assignment is ignored, so FarmersMarketSeasonID is never reset through this
			' property.
			If value IsNot Nothing Then
				m_FarmersMarketSeason = value
				FarmersMarketSeasonID = value.ID
			End If
		End Set
	End Property

	Private m_FiscalYear As FiscalYear
	Public Property FiscalYear As FiscalYear
		Get
			' The fiscal year is fetched once from the finance data service when FiscalYearID is
			' non-zero and is then cached. Changing FiscalYearID later does not refresh it.
			If m_FiscalYear Is Nothing AndAlso FiscalYearID <> 0 Then
				m_FiscalYear = DataServicesFactory.GetFinanceDataService.GetFiscalYearByID(FiscalYearID)
			End If
			Return m_FiscalYear
		End Get
		Set(value As FiscalYear)
			m_FiscalYear = value
			If value IsNot Nothing Then FiscalYearID = value.ID
		End Set
	End Property

	Public Shared Function GetFarmersMarketStateEligibility(FiscalYearID As Integer, StateAgencyID As Integer) As FarmersMarketStateEligibility
		Return DataServicesFactory.GetFoodDataService.GetFarmersMarketStateEligibility(FiscalYearID, StateAgencyID)
	End Function
	Public Shared Function GetFarmersMarketStateEligibilityID(SeasonID As Integer) As Integer
		Return DataServicesFactory.GetFoodDataService.GetFarmersMarketStateEligibilityID(SeasonID)
	End Function
	''' <summary>
	''' The whole record, including its location and category lists, goes to the service in a single
	''' call, and the service's integer result is returned unchanged.
	''' </summary>
	Public Shared Function AddOrUpdateFarmersMarketStateEligibility(StateRules As FarmersMarketStateEligibility) As Integer
		Return DataServicesFactory.GetFoodDataService.AddOrUpdateStateEligibility(StateRules)
	End Function
End Class
