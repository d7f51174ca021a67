Imports System.ServiceModel
Partial Public Interface IVendorDataService

    ''' <summary>
    ''' Searches VendorPriceSurvey and MinimumInventoryDefinition by FoodSubcategoryID.
    ''' </summary>
    ''' <param name="FoodSubcategoryID">Food Subcategory ID to be used for searching.</param>
    ''' <returns>Count of VendorPriceSurvey</returns>
    <OperationContract()>
    Function SearchVendorPriceSurveyAndMinimumInventoryDefintion(ByVal FoodSubcategoryID As Integer) As Integer

End Interface
