Imports System.Runtime.Serialization

<DataContract()> _
Public Class ForecastComponentFoodPrescriptionDetail
    Inherits ModelBase

#Region "Properties"

    ''' <summary>
    ''' ID of the parent prescription. ForecastComponentFoodPrescription.GetDetailsByID loads
    ''' details by this value.
    ''' </summary>
    <DataMember()>
    Public Overridable Property ForecastComponentFoodPrescriptionID As Integer

    ''' <summary>
    ''' is an taxonomy included in the stateagency settings which is used to group food subcategories by food prescription type for budget setting and forecasting.  Food prescription types include: VEGETABLE,White,High-Pro,WM2P,WM1P,BMAST,BMAPS
    ''' </summary>
    <DataMember()>
    Public Overridable Property FoodSubcategoryID As Integer


    <DataMember()>
    Public Overridable Property Quantity As Decimal
#End Region

    Sub Save()
        ' Save sets ID from the service. SaveList returns nothing, so it does not set the IDs of
        ' the items it saves.
        ID = DataServicesFactory.GetFinanceDataService.SaveorUpdateForecastComponentFoodPrescriptiondetail(Me)
    End Sub


    Shared Sub SaveList(details As List(Of ForecastComponentFoodPrescriptionDetail))
        DataServicesFactory.GetFinanceDataService.SaveForecastComponentFoodPrescriptionDetailList(details)
    End Sub
End Class
