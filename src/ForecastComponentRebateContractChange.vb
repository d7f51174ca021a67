''' <summary>
''' Leaves food cost and participation at 1. Its effect comes only through AdjustmentToRebateAmount.
''' </summary>
<System.Runtime.Serialization.DataContract()> _
Public Class ForecastComponentRebateContractChange
    Inherits ForecastComponentBaseClass

    ''' <summary>
    ''' Loads, saves and deletes forecast components tied to a rebate contract, and every member
    ''' that does work hands it to the finance data service. ID, which Save assigns, is separate
    ''' from the serialized ForecastComponentID. Call Save before AdjustmentToRebateAmount, because
    ''' the rebate calculation is keyed by that ID.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property ForecastComponentID() As Integer

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property RebateContractID() As Integer

    ''' <summary>
    ''' Every argument, including the optional categories, is ignored, so the result is 1 for any
    ''' agency, month or category.
    ''' </summary>
    Public Overrides Function AdjustmentToFoodCost(ByVal stateAgencyID As Integer, ByVal ParticipationMonthID As Integer, ByVal StartParticipationMonthID As Integer, Optional ByVal WicCategory As System.Nullable(Of Byte) = Nothing, Optional ByVal FoodCategory As FoodCategory = Nothing) As Decimal
        Return 1
    End Function

    Public Overrides Function AdjustmentToParticipation(ByVal stateAgencyID As Integer, ByVal ParticipationMonthID As Integer, ByVal StartParticipationMonthID As Integer, Optional ByVal WicCategory As System.Nullable(Of Byte) = Nothing) As Decimal
        Return 1
    End Function

    ''' <summary>
    ''' The finance data service calculates this from the component's ID, so the component must
    ''' already be saved.
    ''' </summary>
    Public Function AdjustmentToRebateAmount(ByVal ParticipationMonthID As Integer, ByVal BasedOnParticipationMonthID As Integer) As Decimal
        ' This passes the inherited ID, not ForecastComponentID, and forwards both month IDs
        ' unchanged.
        Return DataServicesFactory.GetFinanceDataService().CalculateForecastComponentRebateAdjustment(ID, ParticipationMonthID, BasedOnParticipationMonthID)
    End Function
    Public Sub Save()

        ' The ID is taken from the object the service returns.
        ID = DataServicesFactory.GetFinanceDataService().SaveorUpdateForecastComponentRebateContractChange(Me).ID
    End Sub

    ''' <summary>
    ''' These shared lookups need no instance and return whatever the service returns.
    ''' </summary>
    Public Shared Function GetByID(ByVal ID As Integer) As ForecastComponentRebateContractChange
        Return DataServicesFactory.GetFinanceDataService().GetForecastCompenentRebateContractChangeByID(ID)
    End Function
    Public Shared Function GetAllRebateContractChangeForecastComponents() As IList(Of ForecastComponentRebateContractChange)
        Return DataServicesFactory.GetFinanceDataService().GetAllRebateContractChangeForecastComponents()
    End Function
    ''' <summary>
    ''' The Boolean result comes straight from the service.
    ''' </summary>
    Public Shared Function DeleteForecastComponentRebateContractChangebyId(ByVal id As Integer) As Boolean
        Return DataServicesFactory.GetFinanceDataService().DeleteForecastComponentRebateContractchangebyId(id)
    End Function
End Class
