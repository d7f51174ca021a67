' Carries one food issuance request: food instruments split into three lists by source (normal,
' formula warehouse, local inventory), the local inventory products and formula orders that go
' with them, delayed-signature participation records, and clinic details. The shared Issuance and
' ReplacementIssuance methods take a list of these requests, hand it to the food data service from
' DataServicesFactory, and return that service's results unchanged.
Imports System.Runtime.Serialization
Imports Tormevo.Framework

Public Class FoodIssuanceParameter
    <DataMember()>
    Public Property FoodInstrumentsNormal As New List(Of FoodInstrument)
    <DataMember()>
    Public Property FoodInstrumentsFormulaWarehouse As New List(Of FoodInstrument)
    <DataMember()>
    Public Property FoodInstrumentsLocalInventory As New List(Of FoodInstrument)
    'Product to be issued from the food instrument
    <DataMember()>
    Public Property ProductIssuanceLocalInventory As New List(Of ProductInventoryTransportObject)
    <DataMember()>
    Public Property FormulaOrderFormulaWarehouse As New List(Of FormulaOrder)
    <DataMember()>
    Public Property ParticipationToFITemporaryStorage As New List(Of DelayedSignatureFoodInstrumentParticipation)
    <DataMember()>
    Public Property ParticipationsTemporaryStorage As New List(Of DelayedSignatureParticipation)
    <DataMember()>
    Public Property Participations As New List(Of Participation)
    ''' <summary>
    ''' Unlike the lists above, this has no initializer, so it is Nothing until a caller assigns it.
    ''' </summary>
    <DataMember()>
    Public Property ParticipationIDs As List(Of Integer)
    <DataMember()>
    Public Property ClinicID As Integer
    <DataMember()>
    Public Property ClinicName As String
    <DataMember()>
    Public Property ClinicPhoneNumber As String
    <DataMember()> Public Property TimeoutPeriodInMinutes As Integer

    ''' <summary>
    ''' Union drops duplicates under FoodInstrument's default equality and keeps first-seen order:
    ''' normal, then formula warehouse, then local inventory.
    ''' </summary>
    Public Function AllFoodInstruments() As List(Of FoodInstrument)
        Return FoodInstrumentsNormal.Union(FoodInstrumentsFormulaWarehouse).Union(FoodInstrumentsLocalInventory).ToList
    End Function

    ''' <summary>
    ''' IsAutoBenefits defaults to False and is passed straight through to the service.
    ''' </summary>
    Public Shared Function Issuance(ServerID As Integer, FIParameter As List(Of FoodIssuanceParameter), Optional IsAutoBenefits As Boolean = False) As List(Of FoodIssuanceReturnObject)
        Return DataServicesFactory.GetFoodDataService().Issuance(ServerID, FIParameter, IsAutoBenefits)
    End Function

    Public Shared Function ReplacementIssuance(ServerID As Integer, FIParameter As List(Of FoodIssuanceParameter)) As List(Of FoodIssuanceReturnObject)
        Return DataServicesFactory.GetFoodDataService().ReplacementIssuance(ServerID, FIParameter)
    End Function
End Class
