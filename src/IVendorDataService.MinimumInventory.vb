Imports System.ServiceModel
Partial Public Interface IVendorDataService

    ''' <summary>
    ''' Searches VendorPriceSurvey and MinimumInventoryDefinition by FoodSubcategoryID.
    ''' </summary>
    ''' <param name="FoodSubcategoryID">Food Subcategory ID to be used for searching.</param>
    ''' <returns>Count of VendorPriceSurvey</returns>
    <OperationContract()>
    Function SearchVendorPriceSurveyAndMinimumInventoryDefintion(ByVal FoodSubcategoryID As Integer) As Integer

    <OperationContract()>
    Function GetCurrentVendorMinimumInventory(ByVal PeerGroupID As Integer) As VendorMinimumInventory

    <OperationContract()>
    Function InsertVendorMinimumInventory(ByVal VendorMinimumInventory As VendorMinimumInventory) As Integer

End Interface
