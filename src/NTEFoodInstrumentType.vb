' A calculated NTE for one food instrument type within one peer group, with the price statistics
' behind it (average, standard deviation, item count, maximum) and the rule set and calculation
' input that produced it. PercentChange is capped when assigned. Two shared methods read an NTE
' amount, or average prices, for a given date from the food data service.
Imports System.Collections.Generic
Imports System.Runtime.Serialization

<DataContract()>
Public Class NTEFoodInstrumentType
    Inherits ModelBase

    Private m_PercentChange As Decimal?

#Region " Properties "

    <DataMember()> Public Property PeerGroupID As Integer

    <DataMember()> Public Property FoodInstrumentTypeID As Integer

    <DataMember()> Public Property NTE As Decimal

    <DataMember()> Public Property EffectiveDate As Date?

    <DataMember()> Public Property CalculatedDate As Date

    <DataMember()> Public Property AveragePrice As Decimal?

    <DataMember()> Public Property StandardDeviation As Decimal?

    <DataMember()> Public Property ItemCount As Integer?

    <DataMember()> Public Property MaximumPrice As Decimal?

    <DataMember()> Public Property PercentChange As Decimal?
        Get
            Return m_PercentChange
        End Get
        Set(value As Decimal?)
            m_PercentChange = value
            If (value.HasValue = True) Then
                ' Values above 1000 are stored as 999.9. For example, 1500 becomes 999.9, while
                ' exactly 1000 and any negative value are kept as given. Nothing stays Nothing.
                If (value.Value > 1000) Then
                    m_PercentChange = 999.9D
                End If
            End If
        End Set
    End Property

    <DataMember()> Public Property NTERuleSetID As Integer

    <DataMember()> Public Property NTECalculationInputID As Integer

#End Region

#Region " Shared Methods "


    Public Shared Function GetNteAmount(ByVal foodInstrumentTypeID As Integer,
                                        ByVal peerGroupID As Integer,
                                        ByVal effectiveDate As Date) As Decimal
        Return DataServicesFactory.GetFoodDataService().GetFoodInstrumentTypeNteAmount(foodInstrumentTypeID, peerGroupID, effectiveDate)
    End Function

    Public Shared Function GetAverageFoodInstrumentPrices(ByVal effectiveDate As Date) As Dictionary(Of Integer, Decimal)
        Return DataServicesFactory.GetFoodDataService().GetAverageFoodInstrumentPrices(effectiveDate)
    End Function

#End Region

End Class
