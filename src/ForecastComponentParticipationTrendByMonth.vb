''' <summary>
''' Supplies a fixed participation multiplier for each calendar month, chosen from twelve stored
''' percentages by the month of the requested participation month. Agency, start month and category
''' do not affect the result, and food cost is left unchanged by returning 1. ForecastComponent is
''' loaded on demand from ForecastComponentID. Save, the shared list function and delete pass
''' straight through to the finance data service.
''' </summary>
<System.Runtime.Serialization.DataContract()> _
Public Class ForecastComponentParticipationTrendByMonth
    Inherits ForecastComponentBaseClass

    ''' <summary>
    ''' The ForecastComponent getter uses this ID to load the linked component when none has been
    ''' set.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property ForecastComponentID() As Integer

    ''' <summary>
    ''' The twelve Percent values are returned unchanged by AdjustmentToParticipation, with no
    ''' scaling or conversion.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property PercentJan() As Decimal

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property PercentFeb() As Decimal

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property PercentMar() As Decimal

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property PercentApr() As Decimal

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property PercentMay() As Decimal

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property PercentJun() As Decimal

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property PercentJul() As Decimal

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property PercentAug() As Decimal

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property PercentSep() As Decimal

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property PercentOct() As Decimal

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property PercentNov() As Decimal

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property PercentDec() As Decimal

    Public Overrides Property ForecastComponent() As ForecastComponent
        Get
            ' The component loads only when an ID is set and nothing is held yet. If the lookup
            ' returns Nothing, it runs again on the next get.
            If ForecastComponentID > 0 AndAlso MyBase.ForecastComponent Is Nothing Then
                MyBase.ForecastComponent = ForecastComponent.GetForecastComponentbyId(ForecastComponentID)
            End If
            Return MyBase.ForecastComponent
        End Get
        Set(value As ForecastComponent)
            ' A value set here wins, because the getter only loads when the base value is Nothing.
            MyBase.ForecastComponent = value
        End Set
    End Property
    Public Overrides Function AdjustmentToFoodCost(ByVal stateAgencyID As Integer, ByVal ParticipationMonthID As Integer, ByVal StartParticipationMonthID As Integer, Optional ByVal WicCategory As System.Nullable(Of Byte) = Nothing, Optional ByVal FoodCategory As FoodCategory = Nothing) As Decimal
        ' 1 leaves food cost unchanged.
        Return 1
    End Function

    Public Overrides Function AdjustmentToParticipation(ByVal stateAgencyID As Integer, ByVal ParticipationMonthID As Integer, ByVal StartParticipationMonthID As Integer, Optional ByVal WicCategory As System.Nullable(Of Byte) = Nothing) As Decimal
        ' The month is looked up on every call, with no caching.
        Dim ParticipationMonth As Tormevo.Model.ParticipationMonth = ParticipationMonth.GetParticipationMonth(ParticipationMonthID)
        If ParticipationMonth IsNot Nothing Then
            ' Only Month values 1 to 12 match a case, and any other value falls through to the
            ' final return.
            Select Case ParticipationMonth.Month
                Case 1
                    Return PercentJan
                Case 2
                    Return PercentFeb
                Case 3
                    Return PercentMar
                Case 4
                    Return PercentApr
                Case 5
                    Return PercentMay
                Case 6
                    Return PercentJun
                Case 7
                    Return PercentJul
                Case 8
                    Return PercentAug
                Case 9
                    Return PercentSep
                Case 10
                    Return PercentOct
                Case 11
                    Return PercentNov
                Case 12
                    Return PercentDec
            End Select
        End If

        ' 0, not the 1 used elsewhere, is returned when the month is missing or outside 1 to 12.
        Return 0
    End Function
    Public Sub Save()
        ' The ID of the object returned by the service replaces this object's ID, so a new record
        ' picks up its generated key.
        ID = DataServicesFactory.GetFinanceDataService().SaveorUpdateForecastComponentParticipationTrendByMonth(Me).ID
    End Sub
    Public Shared Function GetAllParticipationTrendByMonthForecastComponents() As IList(Of ForecastComponentParticipationTrendByMonth)
        Return DataServicesFactory.GetFinanceDataService().GetAllParticipationTrendByMonthForecastComponents()
    End Function
    Public Shared Function DeleteForecastComponentParticipationTrendByMonthbyId(ByVal Id As Integer) As Boolean
        ' The Boolean result comes directly from the service.
        Return DataServicesFactory.GetFinanceDataService().DeleteForecastComponentParticipationTrendByMonthbyId(Id)
    End Function
End Class
