Imports System.Runtime.Serialization

<Serializable>
<DataContract()>
Public MustInherit Class GrowthStatistic
    Inherits ModelBase

#Region "Properties"
    <DataMember()>
    Public Property L() As Decimal

    <DataMember()>
    Public Property S() As Decimal

    <DataMember()>
    Public Property M() As Decimal

    <DataMember()>
    Public Property C2() As Decimal

    <DataMember()>
    Public Property C3() As Decimal

    <DataMember()>
    Public Property C5() As Decimal

    <DataMember()>
    Public Property C10() As Decimal

    <DataMember()>
    Public Property C25() As Decimal

    <DataMember()>
    Public Property C50() As Decimal

    <DataMember()>
    Public Property C75() As Decimal

    <DataMember()>
    Public Property C90() As Decimal

    <DataMember()>
    Public Property C95() As Decimal

    <DataMember()>
    Public Property C97() As Decimal

    <DataMember()>
    Public Property C98() As Decimal

#End Region

    ''' <summary>
    ''' Computes z = ((Measurement / M) ^ L - 1) / (L * S) and returns 100 times the normal
    ''' cumulative probability of z. L, S and M must be non-zero or the Decimal division throws. A
    ''' measurement equal to M gives z = 0, so the percentile is 50.
    ''' </summary>
    Public Function GetPercentile(Measurement As Decimal) As Decimal
        'c So far you have worked with proportions and converted z-scores to proportions. This time let's
        'c go the other way. Given a subject's ChartHC value and your knowledge of the reference
        'c population's median, sample standard deviation, and transformation parameter, work backwards
        ' to compute the subject's z-score, and then convert the z-score to a percentage.

        'ph = (Y / M) ** L
        'zscore = (ph - 1.0) / (L * S)
        Dim ph As Decimal = (CDec((Measurement / M) ^ L) - 1) / (L * S)
        Dim Percentile As Decimal = CDec(100 * CDbl(1 - ConvertZtoP(ph)))
        ' ConvertZtoP already returns the cumulative probability, so this undoes the 1 - p above
        ' and leaves 100 * p.
        Percentile = 100 - Percentile
        Return Percentile
    End Function

    ''' <summary>
    ''' Polynomial approximation of the standard normal cumulative probability. For Z = 0, t = 1,
    ''' the polynomial sums to about 1.2533 and 1 / sqrt(2 * pi) is about 0.3989, so p = 0.5.
    ''' </summary>
    Private Function ConvertZtoP(Z As Decimal) As Decimal
        Dim absz As Decimal = 0
        Dim t As Decimal = 0
        Dim p As Decimal = 0

        absz = Math.Abs(Z)
        t = 1 / (1 + (0.2316419D * absz))
        p = 1 - (1 / CDec(Math.Sqrt(2 * CDec(Math.PI.ToString())))) * CDec(Math.Exp((-absz * absz) / 2)) * ((0.31938153D * t) + (-0.356563782D * t * t) + (1.781477937D * CDec(t ^ 3)) + (-1.821255978D * CDec(t ^ 4)) + (1.330274429D * CDec(t ^ 5)))

        ' The formula gives the probability below |Z|, so symmetry gives 1 - p for negative Z.
        If Z < 0 Then
            Return 1 - p
        Else
            Return p
        End If

    End Function
End Class

''' <summary>
''' Gets set of HeadCircumference to Age data in months
''' </summary>
<Serializable>
<DataContract()>
Public Class HCToAge
    Inherits GrowthStatistic

#Region "Share Methods"
    Public Shared Function GetHCToAgeStatistics() As IList(Of HCToAge)
        Dim CertificationDataService = DataServicesFactory.GetCertificationDataService
        Return CertificationDataService.GetHCToAgeStatistics
    End Function
#End Region

#Region "Properties"
    <DataMember()>
    Public Overridable Property GenderValue() As String

    Public Property Gender() As Gender
        Get
            ' Any value other than "M", including Nothing or lowercase "m", reads as female.
            Return If(GenderValue = "M", Model.Gender.M, Model.Gender.F)
        End Get
        Set(value As Gender)
            GenderValue = If(value = Model.Gender.M, "M", "F")
        End Set
    End Property

    <DataMember()>
    Public Property AgeInMonths As Decimal

#End Region


End Class
