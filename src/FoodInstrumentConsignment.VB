Imports Tormevo.Framework.Model
Imports System.Runtime.Serialization

<DataContract()> Public Class FoodInstrumentConsignment
    Inherits ModelBase

    <DataMember()> Public Property ServerID As Integer
    <DataMember()> Public Property BlockStartingNumber As Decimal
    <DataMember()> Public Property BlockEndingNumber As Decimal
    <DataMember()> Public Property LastUsedNumber As Decimal

    Public Shared Function UpdateFoodInstrumentConsignment(ByVal ServerID As Integer, ByVal CheckCount As Integer) As Decimal
        Dim dataService = DataServicesFactory.GetFoodDataService()
        Return dataService.UpdateFoodInstrumentConsignmentByServerID(ServerID, CheckCount)
    End Function

End Class
