Imports System.Runtime.Serialization

<DataContract()> _
Partial Public Class ForecastComponentFoodPrescription
    Inherits ModelBase


#Region "Properties"

    ''' <summary>
    ''' ID of the food basket component this prescription belongs to.
    ''' </summary>
    <DataMember()>
    Public Property ForecastComponentFoodBasketID As Integer

    Private m_FoodClassificationID As Integer
    ''' <summary>
    ''' Required Unique Identifier for food classification dimension
    ''' </summary>
    ''' <value>Unique Identifier for food classification dimension</value>
    ''' <returns>Unique Identifier for food classification dimension</returns>
    ''' <remarks>Food classification is dimension on food prescriptions.</remarks>
    <DataMember()>
    Public Property FoodClassificationID As Integer
        Get
            Return m_FoodClassificationID
        End Get
        Set(value As Integer)
            ' Clearing the loaded classification makes the next read reload it for the new ID.
            m_FoodClassificationID = value
            m_FoodClassification = Nothing
        End Set
    End Property

    Private m_FoodClassification As FoodClassification
    ''' <summary>
    ''' Food classification for given food prescription set, loaded by the Food Classification ID. Referenced From Each Food Prescription
    ''' </summary>
    Public ReadOnly Property FoodClassification As FoodClassification
        Get
            ' IDs of zero or below leave it Nothing. If the lookup returns Nothing, it is retried
            ' on every read.
            If m_FoodClassification Is Nothing And FoodClassificationID > 0 Then m_FoodClassification = FoodIssuance.GetFoodClassificationByID(FoodClassificationID)
            Return m_FoodClassification
        End Get
    End Property

    ''' <value>string food classification name</value>
    ''' <returns>string food classification name</returns>
    <DataMember()>
    Public Property FoodClassificationName As String


    <DataMember()>
    Public Property CurrentPrice As Decimal


    <DataMember()>
    Public Property AdjustedPrice As Decimal

    ''' <summary>
    ''' Used as a plain multiplier on both prices, e.g. price 40 at 0.25 gives 10.
    ''' </summary>
    <DataMember()>
    Public Property ParticipationPercent As Decimal


    ''' <summary>
    ''' Returns the difference between CurrentPrice and AdjustedPrice as a percent
    ''' </summary>
    ''' <value>Decimal fraction of the CurrentPrice, 0 when the CurrentPrice is 0.</value>
    ''' <returns>Decimal fraction of the CurrentPrice, 0 when the CurrentPrice is 0.</returns>
    Public ReadOnly Property PercentageIncrease As Decimal
        Get
            ' Example: current 10 and adjusted 11 give 0.1.
            Return If(CurrentPrice <> 0, (AdjustedPrice - CurrentPrice) / CurrentPrice, 0D)
        End Get
    End Property

    ''' <summary>
    ''' Returns the product of the CurrentPrice and ParticipationPercent as a decimal dollar amount
    ''' </summary>
    ''' <value>Decimal dollar amount for the food prescription at the ParticipationPercent</value>
    ''' <returns>Decimal dollar amount for the food prescription at the ParticipationPercent</returns>
    Public ReadOnly Property CurrentPercentageCostPerParticipation As Decimal
        Get
            Return CurrentPrice * ParticipationPercent
        End Get
    End Property

    Public ReadOnly Property AdjustedPercentageCostPerParticipation As Decimal
        Get
            ' When CurrentPrice is not 0, this equals the current figure times (1 +
            ' PercentageIncrease).
            Return AdjustedPrice * ParticipationPercent
        End Get
    End Property

#End Region

    Sub Save()
        ' The ID returned by the service replaces this one.
        ID = DataServicesFactory.GetFinanceDataService.SaveorUpdateForecastComponentFoodPrescription(Me)
    End Sub


    Shared Function GetDetailsByID(foodPrescriptionComponentID As Integer) As List(Of ForecastComponentFoodPrescriptionDetail)
        Return DataServicesFactory.GetFinanceDataService.GetForecastComponentFoodPrescriptionDetailsByForecastComponentFoodPrescriptionID(foodPrescriptionComponentID)
    End Function

    Shared Function GetByFoodBasketComponentID(foodBasketComponentID As Integer, stateAgencyID As Integer) As List(Of ForecastComponentFoodPrescription)
        Return DataServicesFactory.GetFinanceDataService().GetForecastComponentFoodPrescriptionsByFoodBasketID(foodBasketComponentID, stateAgencyID)
    End Function


    Shared Function GetDefaultFoodBasket(stateAgencyID As Integer) As List(Of ForecastComponentFoodPrescription)
        Return DataServicesFactory.GetFinanceDataService().GetForecastComponentFoodPrescriptionDefault(stateAgencyID)
    End Function

    Shared Sub SaveList(forecastComponentFoodPrescriptionList As List(Of ForecastComponentFoodPrescription))
        DataServicesFactory.GetFinanceDataService().SaveorUpdateForecastComponentFoodPrescriptionList(forecastComponentFoodPrescriptionList)
    End Sub
End Class
