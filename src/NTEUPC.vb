' A calculated NTE for one UPC in one peer group, with the price statistics behind it, a flag for
' subcategory-level pricing, and the rule set and calculation input used. It has no methods of its
' own.
Imports System.Runtime.Serialization

<DataContract()>
Public Class NTEUPC
    Inherits ModelBase

    Private m_PercentChange As Decimal?

#Region " Properties "

    <DataMember()> Public Property PeerGroupID As Integer

    <DataMember()> Public Property UPCID As Integer

    <DataMember()> Public Property NTE As Decimal

    <DataMember()> Public Property EffectiveDate As Date?

    <DataMember()> Public Property CalculatedDate As Date

    <DataMember()> Public Property AveragePrice As Decimal?

    <DataMember()> Public Property StandardDeviation As Decimal?

    <DataMember()> Public Property ItemCount As Integer?

    <DataMember()> Public Property MaximumPrice As Decimal?

    <DataMember()> Public Property IsSubcategoryLevelPrice As Boolean?

    <DataMember()> Public Property PercentChange As Decimal?
        Get
            Return m_PercentChange
        End Get
        Set(value As Decimal?)
            m_PercentChange = value
            If (value.HasValue = True) Then
                ' Anything above 1000 is capped at 999.9, so 2500 is stored as 999.9 while 1000
                ' itself is kept.
                If (value.Value > 1000) Then
                    m_PercentChange = 999.9D
                End If
            End If
        End Set
    End Property

    <DataMember()> Public Property NTERuleSetID As Integer

    <DataMember()> Public Property NTECalculationInputID As Integer

#End Region

End Class
