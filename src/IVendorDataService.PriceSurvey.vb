Imports System.ServiceModel
Partial Public Interface IVendorDataService


#Region "Price Survey"
    ''' <summary>
    ''' Both lookups return Integer?, so Nothing is a possible result. EffectiveDate may also be
    ''' Nothing.
    ''' </summary>
    <OperationContract()>
    Function GetPriceSurveyID(ByVal VendorID As Integer, ByVal EffectiveDate As Date?) As Integer?

    ''' <summary>
    ''' Takes the same VendorID and nullable EffectiveDate as GetPriceSurveyID, so both lookups can
    ''' be asked about one vendor and date and their answers read side by side.
    ''' </summary>
    <OperationContract()>
    Function GetPriceSurveyStatusID(ByVal VendorID As Integer, ByVal EffectiveDate As Date?) As Integer?


    <OperationContract()>
    Function GetPriceSurvey(ByVal PriceSurveyID As Integer) As PriceSurvey

    <OperationContract()>
    Function GetPriceSurveysByVendor(ByVal VendorID As Integer) As List(Of PriceSurveySearchResult)

    ''' <summary>
    ''' Has the same VendorID input and PriceSurveySearchResult element type as
    ''' GetPriceSurveysByVendor, so code that reads one list can read the other.
    ''' </summary>
    <OperationContract()>
    Function GetSubmittedPriceSurveysByVendor(ByVal VendorID As Integer) As List(Of PriceSurveySearchResult)

    ''' <summary>
    ''' Returns a single PriceSurvey rather than a list, unlike the two by-vendor calls above.
    ''' </summary>
    <OperationContract()>
    Function GetUnsubmittedPriceSurvey(ByVal VendorID As Integer) As PriceSurvey

    <OperationContract()>
    Function SearchPriceSurveys(ByVal PriceSurveySearch As PriceSurveySearch) As List(Of PriceSurveySearchResult)

    ''' <summary>
    ''' Category, subcategory and UPC lookups form a chain. Each takes PeerGroupID and a nullable
    ''' EffectiveDate, and the subcategory and UPC calls add a nullable ID from the level above.
    ''' </summary>
    <OperationContract()>
    Function GetPriceSurveyFoodCategories(ByVal PeerGroupID As Integer, ByVal EffectiveDate As Date?) As List(Of FoodCategory)

    <OperationContract()>
    Function GetPriceSurveyFoodSubcategories(ByVal PeerGroupID As Integer, ByVal EffectiveDate As Date?, ByVal FoodCategoryID As Integer?) As List(Of FoodSubcategory)

    <OperationContract()>
    Function GetPriceSurveyUPCs(ByVal PeerGroupID As Integer, ByVal EffectiveDate As Date?, ByVal FoodSubcategoryID As Integer?) As List(Of PriceSurveyUpc)

    <OperationContract()>
    Function GetPriceSurveyUpcsByPriceSurveyId(ByVal PriceSurveyID As Integer) As List(Of PriceSurveyUpc)

    ''' <summary>
    ''' Adds a PeerGroupID to the survey ID that GetPriceSurveyUpcsByPriceSurveyId takes.
    ''' </summary>
    <OperationContract()>
    Function GetPriceSurveyUpcsByPriceSurveyIdAndAllUpcs(ByVal PriceSurveyID As Integer, ByVal PeerGroupID As Integer) As List(Of PriceSurveyUpc)

    ''' <summary>
    ''' Category and subcategory IDs are plain Integers here, while GetPriceSurveyFoodSubcategories
    ''' and GetPriceSurveyUPCs take them as nullable.
    ''' </summary>
    <OperationContract()>
    Function GetPriceSurveyUpcsByPriceSurveyIdAndAllUpcsByFoodCategoryId(ByVal PriceSurveyID As Integer, _
                                                                         ByVal PeerGroupID As Integer, _
                                                                         ByVal FoodCategoryID As Integer, _
                                                                         ByVal FoodSubcategoryID As Integer) As List(Of PriceSurveyUpc)

    <OperationContract()>
    Function GetPriceSurveyValidationResults(ByVal Filter As PriceSurveyValidationFilter) As List(Of PriceSurveyValidationSearchResult)

    <OperationContract()>
    Function GetRequiredFoodCategories(ByVal PeerGroupID As Integer) As List(Of FoodCategory)

    <OperationContract()>
    Function GetRequiredFoodSubcategories(ByVal PeerGroupID As Integer) As List(Of FoodSubcategory)

    ''' <summary>
    ''' Takes the survey, the IDs of UPCs to drop, two Boolean switches and an acceptance method ID,
    ''' and returns an Integer.
    ''' </summary>
    <OperationContract()>
    Function InsertOrUpdatePriceSurveyAndTrimUpcs(ByVal PriceSurvey As PriceSurvey, _
                                                  ByVal DeletedUpcIDs As List(Of Integer), _
                                                  ByVal CascadeToSelectedVendors As Boolean, _
                                                  ByVal NewApplicantPriceAcceptanceMethodID As Integer, _
                                                  ByVal ExcludeMainPriceSurveySave As Boolean) As Integer

    ''' <summary>
    ''' This is a Sub, so the caller gets no value back.
    ''' </summary>
    <OperationContract()>
    Sub InsertOrUpdatePriceSurveyUploadLog(ByVal PriceSurveyUploadLog As PriceSurveyUploadLog)

#End Region
End Interface
