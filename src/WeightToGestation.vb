' Describes one weight-for-gestation growth reference row, keyed by a numeric Type and
' GestationInWeeks, with the rows loaded from the certification data service.
Imports System.Runtime.Serialization

<DataContract()> _
Partial Public Class WeightToGestation
    Inherits GrowthStatistic

#Region " Interface "

    Private m_Type As Integer
    <DataMember()>
    Public Property Type() As Integer
        Get
            Return m_Type
        End Get
        Set(value As Integer)
            m_Type = value
        End Set
    End Property

    Private m_GestationInWeeks As Decimal
    <DataMember()>
    Public Property GestationInWeeks() As Decimal
        Get
            Return m_GestationInWeeks
        End Get
        Set(value As Decimal)
            m_GestationInWeeks = value
        End Set
    End Property


    ''' <summary>
    ''' Each call asks the certification data service again; nothing is cached at this level.
    ''' </summary>
    Public Shared Function GetWeightToGestationStatistics() As IList(Of WeightToGestation)

        Dim objDataService As ICertificationDataService = DataServicesFactory.GetCertificationDataService()
        Return objDataService.GetWeightToGestationStatistics()

    End Function

#End Region

#Region " Functions "
    ''' <summary>
    ''' Per-instance cache of all rows. It is loaded from the data service on the first call to
    ''' GetWeightForWeekGestation and reused by later calls on the same instance.
    ''' </summary>
    Private m_WeightToGestationStatistics As IList(Of WeightToGestation)
    Sub GetWeightForWeekGestation(Type As Integer, WeeksGestation As Integer)
        If m_WeightToGestationStatistics Is Nothing Then
            m_WeightToGestationStatistics = GetWeightToGestationStatistics()
        End If

        Dim oWeight = From i As WeightToGestation In m_WeightToGestationStatistics Where i.Type = Type AndAlso i.GestationInWeeks = WeeksGestation
                            Select i.C5

    End Sub


#End Region
End Class
