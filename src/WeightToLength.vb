' Describes one weight-for-length growth reference row, keyed by gender and LengthInCms. The
' shared method returns every row from the certification data service.
Imports System.Runtime.Serialization

<Serializable()> _
<DataContract()> _
Partial Public Class WeightToLength
    Inherits GrowthStatistic

#Region " Interface "

    Private _GenderValue As String
    <DataMember()>
    Public Overridable Property GenderValue() As String
        Get
            Return Me._GenderValue
        End Get
        Set(value As String)
            Me._GenderValue = value
        End Set
    End Property

    ''' <summary>
    ''' Same mapping as in WeightToAge: only the exact string "M" in GenderValue gives Gender.M, and
    ''' anything else, including Nothing, gives Gender.F. Setting this stores "M" or "F".
    ''' </summary>
    Public Property Gender() As Gender
        Get
            If Me.GenderValue = "M" Then
                Return Gender.M
            End If

            Return Gender.F
        End Get

        Set(Value As Gender)
            Me.GenderValue = If(Value = Gender.M, "M", "F")
        End Set
    End Property

    Private m_LengthInCms As Decimal
    <DataMember()>
    Public Property LengthInCms() As Decimal
        Get
            Return m_LengthInCms
        End Get
        Set(value As Decimal)
            m_LengthInCms = value
        End Set
    End Property

    Public Shared Function GetWeightToLengthStatistics() As IList(Of WeightToLength)
        Dim objDataService As ICertificationDataService = DataServicesFactory.GetCertificationDataService()
        Return objDataService.GetWeightToLengthStatistics()

    End Function

#End Region

End Class
