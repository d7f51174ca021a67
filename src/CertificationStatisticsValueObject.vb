' Defines two growth statistic records, stature against age and weight against stature, each read
' as a whole list from the certification data service. Gender is serialized as the string
' GenderValue and exposed through a Gender property that converts to and from it.
Imports System.Runtime.Serialization

<Serializable()>
<DataContract()>
Public Class StatureToAge
    Inherits GrowthStatistic

    <DataMember()> Public Overridable Property GenderValue() As String

    Public Property Gender() As Gender
        Get
            ' Only the exact string "M" maps to Gender.M; any other value, including Nothing or a
            ' lowercase "m", reads as Gender.F.
            Return If(GenderValue = "M", Tormevo.Model.Gender.M, Tormevo.Model.Gender.F)
        End Get
        Set(ByVal value As Gender)
            GenderValue = If(value = Tormevo.Model.Gender.M, "M", "F")
        End Set
    End Property

    <DataMember> Public Property AgeInMonths() As Decimal

    Public Shared Function GetStatureToAgeStatistics() As IList(Of StatureToAge)
        Dim dataservice = DataServicesFactory.GetCertificationDataService
        Return dataservice.GetStatureToAgeStatistics()
    End Function


End Class

<Serializable()>
<DataContract()>
Public Class WeightToStature
    Inherits GrowthStatistic

    <DataMember()> Public Overridable Property GenderValue() As String

    Public Property Gender() As Gender
        Get
            Return If(GenderValue = "M", Tormevo.Model.Gender.M, Tormevo.Model.Gender.F)
        End Get
        Set(ByVal value As Gender)
            GenderValue = If(value = Tormevo.Model.Gender.M, "M", "F")
        End Set
    End Property

    <DataMember> Public Property LengthInCms() As Decimal

    Public Shared Function GetWeightToStatureStatistics() As IList(Of WeightToStature)
        Dim dataservice = DataServicesFactory.GetCertificationDataService
        Return dataservice.GetWeightToStatureStatistics()
    End Function

End Class
