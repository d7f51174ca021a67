' Links a food instrument to a food instrument override as a force-pay record, which Save stores
' through the food data service.
Imports System.Runtime.Serialization

Public Class FoodInstrumentForcePay
    Inherits ModelBase

    <DataMember()> Public Property FoodInstrumentID As Integer

    <DataMember()> Public Property FoodInstrumentOverrideID As Integer

    ''' <summary>
    ''' Save overwrites the inherited ID with whatever value the service returns.
    ''' </summary>
    Public Sub Save()
        Me.ID = DataServicesFactory.GetFoodDataService().AddorUpdateFoodInstrumentForcePay(Me)
    End Sub

End Class
