' Holds one WHOHCToAge growth reference row on top of GrowthStatistic, keyed by gender and a
' decimal age in months. It can load the whole table from the certification data service.
Imports System.Runtime.Serialization

<Serializable()> _
<DataContract()> _
Public Class WHOHCToAge
    Inherits GrowthStatistic

    <DataMember()> _
    Public Overridable Property GenderValue As String
    Public Property Gender As Gender
        Get
            ' Only GenderValue is a DataMember; Gender is derived from it. Any value other than
            ' exactly "M", including Nothing or "m", reads as F. Any Gender other than M is stored
            ' as "F".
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

    Public Shared Function GetHCToAgeStatistics() As IList(Of WHOHCToAge)
        ' Each call fetches the full table again; nothing is cached in this class.
        Dim certificationDataservice As ICertificationDataService = DataServicesFactory.GetCertificationDataService()
        Return certificationDataservice.GetWHOHCToAgeStatistics()
    End Function
End Class
