' Models one row of BMI-for-age growth statistics, keyed by gender and age in months, and loads
' the full set through the certification data service. Gender is stored as the one-letter string
' in GenderValue, and only that string is serialized.
Imports Tormevo.DataServices

<Serializable(), System.Runtime.Serialization.DataContract()>
Public Class BMIToAge
    Inherits GrowthStatistic

#Region " Properties "

    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property GenderValue As String

    ''' <summary>
    ''' Any GenderValue other than exactly "M", including Nothing or "m", reads as Gender.F.
    ''' </summary>
    Public Property Gender As Gender
        Get
            Return If(GenderValue = "M", Gender.M, Gender.F)
        End Get
        Set(value As Gender)
            GenderValue = If(value = Gender.M, "M", "F")
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property AgeInMonths As Decimal
        Get
            Return m_AgeInMonths
        End Get
        Set(value As Decimal)
            m_AgeInMonths = value
        End Set
    End Property
    Private m_AgeInMonths As Decimal

#End Region

#Region " Constructors "

    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region " Methods "

    Public Shared Function GetBMIToAgeStatistics() As IList(Of BMIToAge)
        Dim dataService = DataServicesFactory.GetCertificationDataService

        Return dataService.GetBMIToAgeStatistics
    End Function

#End Region

End Class
