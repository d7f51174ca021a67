Imports System.Runtime.Serialization

<DataContract()>
Public Class FarmersMarketIssuanceReturnObject
    ''' <summary>
    ''' These lists are matched to the caller's records by position, not by key.
    ''' </summary>
    <DataMember>
    Public FMFoodInstrumentIDs As List(Of Integer)
    <DataMember>
    Public FMSerialNumbers As List(Of Decimal)
    <DataMember>
    Public ParticipationIDs As List(Of Integer)
End Class
