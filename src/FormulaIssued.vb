' Holds one issued-formula record and offers a shared lookup that returns those records for a
' family, agency scope and date range. The lookup hands all its work to the food data service.
Imports Tormevo.Utilities.Services
Imports Tormevo.Utilities.Interfaces
Imports Tormevo.Utilities.Security.EbtSecurity
''' <summary>
''' Every property except FamilyID is a string, so dates and quantities are kept as text.
''' </summary>
Public Class FormulaIssued
    Public Property Source As String
    Public Property OrderStatus As String
    Public Property FoodInstrumentSerialNumber As String
    Public Property FoodSubcategoryIssued As String
    Public Property IssuedDate As String
    Public Property IssuedToFamily As String
    Public Property Quantity As String
    Public Property FamilyID As Int32
    ''' <summary>
    ''' Passes every argument through unchanged, including the nullable clinic and agency IDs and
    ''' the warehouse flag. Filtering, and what a null ID means, are left to the food data service.
    ''' </summary>
    Public Shared Function GetIssuedFormulaFromInventoryOrWarehouse(
                                                 ByVal ClinicID As Int32?,
                                                ByVal LocalAgencyID As Int32?,
                                                ByVal StateAgencyID As Int32?,
                                                ByVal WICFamilyID As String,
                                                ByVal StartDate As Date,
                                                 ByVal EndDate As Date, ByVal IncludeFormulaWarehouseInSearch As Boolean) As List(Of FormulaIssued)
        Return DataServicesFactory.GetFoodDataService.GetIssuedFormulaFromInventoryOrWarehouse(ClinicID, LocalAgencyID, StateAgencyID, WICFamilyID, StartDate, EndDate, IncludeFormulaWarehouseInSearch)
    End Function
End Class
