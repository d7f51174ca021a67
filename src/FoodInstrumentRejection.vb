' Rejection records for a food instrument, each with a serial number, an optional food instrument
' ID, a reason ID and a rejection date. Two lookups fetch a new redemption data service from
' DataServicesFactory on each call. A third lookup queries a FoodContext that the caller passes
' in, so the caller can reuse a context it already has open.
Imports System.Linq
Imports System.Runtime.Serialization
Imports System.Data.Entity
Imports Tormevo.Framework.Model

<DataContract()> Public Class FoodInstrumentRejection
    Inherits ModelBase

#Region " Properties "


    <DataMember()> Public Property SerialNumber As Decimal

    ''' <summary>
    ''' Nullable, so a rejection need not be linked to a food instrument.
    ''' </summary>
    <DataMember()> Public Property FoodInstrumentID As Integer?

    <DataMember()> Public Property lkFIRejectedReasonID As Integer

    <DataMember()> Public Property RejectedDate As DateTime


#End Region

#Region " Methods "
    ''' <summary>
    ''' Get Food Instrument Rejection by Food Instrument ID
    ''' </summary>
    Public Shared Function GetFoodInstrumentRejectionByFoodInstrumentID(FoodInstrumentID As Integer) As FoodInstrumentRejection
        Dim ds As IRedemptionDataService = DataServicesFactory.GetRedemptionDataService()
        Return ds.GetFoodInstrumentRejectionByFoodInstrumentID(FoodInstrumentID)
    End Function
    Public Shared Function GetFoodInstrumentRejectionByFoodInstrument(foodInstrumentId As Integer, ByRef FoodContext As FoodContext) As FoodInstrumentRejection
        ' With no context there is nothing to query, so the caller gets Nothing, the same result
        ' as when no rejection matches.
        If (FoodContext Is Nothing) Then
            Return Nothing
        End If
        Return FoodContext.FoodInstrumentRejections.Where(Function(reject) reject.FoodInstrumentID = foodInstrumentId).FirstOrDefault()
    End Function
    Public Shared Function GetFoodInstrumentRejectionsByFoodInstrumentID(FoodInstrumentID As Integer) As List(Of FoodInstrumentRejection)
        Dim ds As IRedemptionDataService = DataServicesFactory.GetRedemptionDataService()
        Return ds.GetFoodInstrumentRejectionsByFoodInstrumentID(FoodInstrumentID)
    End Function
#End Region


End Class
