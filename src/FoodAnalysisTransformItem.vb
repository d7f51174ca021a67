' Bundles one food instrument and its detail with the EBT redemption transaction and detail that
' redeemed it, plus the price survey, UPC and food category records used for analysis. Every
' property is a data member, so the whole record serializes as one unit.
Imports System.Runtime.Serialization

<DataContract()>
Public Class FoodAnalysisTransformItem
    <DataMember()> Public Property FoodInstrument As FoodInstrument
    <DataMember()> Public Property FoodInstrumentDetail As FoodInstrumentDetail
    <DataMember()> Public Property EBTRedemptionTransaction As EBTRedemptionTransaction
    <DataMember()> Public Property EBTRedemptionTransactionDetail As EBTRedemptionTransactionDetail
    ''' <summary>
    ''' Nullable, so an amount that was never set stays distinct from a real zero.
    ''' </summary>
    <DataMember()> Public Property RedeemedAmount As Decimal?
    <DataMember()> Public Property RequestedUnitPrice As Decimal?
    <DataMember()> Public Property PaidUnitPrice As Decimal?
    <DataMember()> Public Property PeerGroupID As Integer?
    <DataMember()> Public Property PriceSurvey As PriceSurvey
    <DataMember()> Public Property PriceSurveyUPC As PriceSurveyUpc
    <DataMember()> Public Property UPC As UPC
    <DataMember()> Public Property FoodSubCategory As FoodSubcategory
    <DataMember()> Public Property FoodCategory As FoodCategory
    ''' <summary>
    ''' Kept beside the requested and paid unit prices so the three prices can be compared on one
    ''' record.
    ''' </summary>
    <DataMember()> Public Property SurveyUnitPrice As Decimal?
End Class
