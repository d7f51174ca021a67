' Holds one WHOLengthToAge growth reference row on top of GrowthStatistic, keyed by gender and a
' decimal age in months. It can load the whole table from the certification data service.
Imports System.Runtime.Serialization

<Serializable()> _
<DataContract()> _
Public Class WHOLengthToAge
    Inherits GrowthStatistic

    <DataMember()> _
    Public Overridable Property GenderValue As String
    Public Property Gender As Gender
        Get
            ' Gender is derived from the serialized GenderValue. Anything but exactly "M", Nothing
            ' included, maps to F. Setting any Gender other than M stores "F".
            Return If(GenderValue = "M", Model.Gender.M, Model.Gender.F)
        End Get
        Set(value As Gender)
            GenderValue = If(value = Gender.M, "M", "F")
        End Set
    End Property

    <DataMember()> _
    Public Property AgeInMonths As Decimal
        Get
            Return m_AgeInMonths
        End Get
        Set(value As Decimal)
            m_AgeInMonths = value
        End Set
    End Property
    Private m_AgeInMonths As Decimal

    Public Shared Function GetLengthToAgeStatistics() As IList(Of WHOLengthToAge)
        ' The table is fetched from the data service on every call, with no caching here.
        Dim certificationDataservice As ICertificationDataService = DataServicesFactory.GetCertificationDataService()
        Return certificationDataservice.GetWHOLengthToAgeStatistics()
    End Function

End Class
