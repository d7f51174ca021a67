' Records an authorization period for a food subcategory, with a start date, an optional end date
' and an optional reconstituted fluid ounce amount. Shared methods save, delete and read these
' records through the food data service. Save and delete both call Cache.RemoveList for the
' authorization list keyed by the food category id the caller passes, so the caller must pass the
' category the record belongs to. GetAuthorizations reads that cached list and filters it by
' subcategory. GetSubcatAuthorizations and GetSubcatAuthorizationsLatestUpdate call the data
' service directly and do not use the cache.
Imports System.Xml.Serialization
Imports System.Web
Imports System.Runtime.Serialization
Imports Tormevo.Utility.Enumerations
Partial Public Class FoodSubcategoryAuthorization
    Inherits ModelBase

#Region " Properties "
    Private _FoodSubcategoryID As Integer
    <DataMember()> Public Property FoodSubcategoryID() As Integer
        Get
            Return _FoodSubcategoryID
        End Get
        Set(ByVal value As Integer)
            _FoodSubcategoryID = value
        End Set
    End Property

    Private _StartDate As Date
    <DataMember()> Public Property StartDate() As Date
        Get
            Return _StartDate
        End Get
        Set(ByVal value As Date)
            _StartDate = value
        End Set
    End Property

    Private _EndDate As Date?
    <DataMember()> Public Property EndDate() As Date?
        Get
            Return _EndDate
        End Get
        Set(ByVal value As Date?)
            _EndDate = value
        End Set
    End Property

    Private _ReconstitutedFluidOunces As Decimal?
    <DataMember()> Public Property ReconstitutedFluidOunces() As Decimal?
        Get
            Return _ReconstitutedFluidOunces
        End Get
        Set(ByVal value As Decimal?)
            _ReconstitutedFluidOunces = value
        End Set
    End Property
#End Region

#Region " Methods "
    Public Shared Function SaveAuthorization(ByVal Auth As FoodSubcategoryAuthorization, ByVal FoodCategoryID As Integer) As Integer
        SaveAuthorization = DataServicesFactory.GetFoodDataService().SaveFoodSubcategoryAuthorization(Auth)
        ' Runs only after the save call returns, so if the save throws, the cached list is not
        ' removed.
        Cache.RemoveList(GetType(FoodSubcategoryAuthorization), FoodCategoryID)
    End Function

    Public Shared Function DeleteAuthorization(ByVal AuthorizationID As Integer, ByVal FoodCategoryID As Integer) As Boolean
        DeleteAuthorization = DataServicesFactory.GetFoodDataService().DeleteFoodSubcategoryAuthorization(AuthorizationID)
        ' Same order as in SaveAuthorization: the cache call runs only after the delete call has
        ' returned.
        Cache.RemoveList(GetType(FoodSubcategoryAuthorization), FoodCategoryID)
    End Function

    Public Shared Function GetAuthorizations(ByVal FoodCategoryID As Integer, ByVal GivenFoodSubcateogryID As Integer) As List(Of FoodSubcategoryAuthorization)
        Dim list As List(Of FoodSubcategoryAuthorization) = Cache.RetrieveList(Of FoodSubcategoryAuthorization)(FoodCategoryID)
        ' Filters in memory. All authorizations cached for the category are read, and only rows
        ' whose FoodSubcategoryID equals the given id are kept. For example, category 5 with
        ' subcategory 12 returns just the subcategory 12 rows, and no match gives an empty list.
        GetAuthorizations = (From _e In list Where _e.FoodSubcategoryID = GivenFoodSubcateogryID Select _e).ToList()
    End Function
    Public Shared Function GetSubcatAuthorizations(ByVal FoodCategoryID As Integer) As List(Of FoodSubcategoryAuthorization)
        Dim authorizations As List(Of FoodSubcategoryAuthorization) = DataServicesFactory.GetFoodDataService().GetSubcatAuthorizations(FoodCategoryID)
        Return authorizations
    End Function
    Public Shared Function GetSubcatAuthorizationsLatestUpdate(ByVal FoodCategoryID As Integer) As DateTime
        Dim mostRecentUpdate As DateTime = DataServicesFactory.GetFoodDataService().GetSubcatAuthorizationsLatestUpdate(FoodCategoryID)
        Return mostRecentUpdate
    End Function

#End Region

End Class
