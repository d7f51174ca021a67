' Holds one WHOWeightToLength growth reference row on top of GrowthStatistic, keyed by gender and
' a decimal length in centimetres. It can load the whole table from the certification data
' service.
Imports System.Runtime.Serialization

<Serializable()> _
<DataContract()> _
Public Class WHOWeightToLength
    Inherits GrowthStatistic

    <DataMember()> _
    Public Overridable Property GenderValue As String
    Public Property Gender As Gender
        Get
            ' Gender is derived from the serialized GenderValue. Only exactly "M" maps to M, and
            ' anything else, Nothing included, maps to F. Setting any Gender other than M stores
            ' "F".
            Return If(GenderValue = "M", Model.Gender.M, Model.Gender.F)
        End Get
        Set(value As Gender)
            GenderValue = If(value = Gender.M, "M", "F")
        End Set
    End Property

    <DataMember()> _
    Public Property LengthInCms As Decimal
        Get
            Return m_LengthInCms
        End Get
        Set(value As Decimal)
            m_LengthInCms = value
        End Set
    End Property
    Private m_LengthInCms As Decimal

    Public Shared Function GetWeightToLengthStatistics() As IList(Of WHOWeightToLength)
        ' The full table is fetched from the data service on each call and is not cached here.
        Dim certificationDataservice As ICertificationDataService = DataServicesFactory.GetCertificationDataService()
        Return certificationDataservice.GetWHOWeightToLengthStatistics()
    End Function

End Class
