' Computes forecast factors from an external factor correlation. Both overrides pass
' ExternalFactorCorrelationID, the agency, the month and the start month to the finance data
' service and return its result unchanged. The WIC and food category arguments are accepted but
' not passed on. Name and type ID come through the ForecastComponent wrapped by
' ForecastComponentBaseClass. Shared methods list and delete these records.
Imports System.Runtime.Serialization
<DataContract()> _
Public Class ForecastComponentExternalFactor
    Inherits ForecastComponentBaseClass

#Region "Properties"
    <DataMember()>
    Public Property ForecastComponentID As Integer

    <DataMember()>
    Public Property ExternalFactorCorrelationID As Integer

#End Region

    ''' <summary>
    ''' Nothing is cached here. A forecast that walks many months makes one service call per month
    ''' and per adjustment kind.
    ''' </summary>
    Public Overrides Function AdjustmentToFoodCost(stateAgencyID As Integer, ParticipationMonthID As Integer, StartParticipationMonthID As Integer, Optional WicCategory As Byte? = Nothing, Optional FoodCategory As FoodCategory = Nothing) As Decimal
        Return DataServicesFactory.GetFinanceDataService.CalculateForecastComponentExternalFactorFoodCostAdjustment(ExternalFactorCorrelationID, stateAgencyID, ParticipationMonthID, StartParticipationMonthID)
    End Function

    ''' <summary>
    ''' Calculates adjustment to participation percent or the dollar amount based on actual historical data multiplied by a correlation value provide by the user
    ''' </summary>
    Public Overrides Function AdjustmentToParticipation(stateAgencyID As Integer, ParticipationMonthID As Integer, StartParticipationMonthID As Integer, Optional WicCategory As Byte? = Nothing) As Decimal
        Return DataServicesFactory.GetFinanceDataService.CalculateForecastComponentExternalFactorParticipationAdjustment(ExternalFactorCorrelationID, stateAgencyID, ParticipationMonthID, StartParticipationMonthID)
    End Function

    Public Shared Function GetForecastComponentExternalFactors() As List(Of ForecastComponentExternalFactor)
        Return DataServicesFactory.GetFinanceDataService().GetForecastComponentExternalFactors()
    End Function

    ''' <summary>
    ''' Returns the Boolean result from the data service.
    ''' </summary>
    Shared Function DeleteForecastComponentExternalFactorbyId(id As Integer) As Boolean
        Return DataServicesFactory.GetFinanceDataService.DeleteForecastComponentExternalFactorbyId(id)
    End Function
End Class
