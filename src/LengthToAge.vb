' Holds one row of length-for-age growth statistics by sex and age in months, on top of the
' GrowthStatistic base. GetLengthToAgeStatistics loads the whole set through the certification
' data service. Sex is stored as the string GenderValue, and the Gender property converts it to
' and from the Gender enum.
Imports System.Runtime.Serialization

<Serializable()> _
<DataContract()>
Public Class LengthToAge
    Inherits GrowthStatistic


#Region " Constructors "
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region " Properties "
    <DataMember()>
    Public Overridable Property GenderValue As String
        Get
            Return _GenderValue
        End Get
        Set(ByVal Value As String)
            _GenderValue = Value
        End Set
    End Property
    Private _GenderValue As String


    ''' <summary>
    ''' Not a DataMember, so only GenderValue is serialized. Anything other than "M", including
    ''' Nothing or "X", reads as F, and setting any value other than M stores "F".
    ''' </summary>
    Public Property Gender() As Gender
        Get
            Return If(GenderValue = "M", Model.Gender.M, Model.Gender.F)
        End Get
        Set(ByVal Value As Gender)
            GenderValue = If(Value = Model.Gender.M, "M", "F")
        End Set
    End Property
    ''' <summary>
    ''' Decimal so ages can be fractional months.
    ''' </summary>
    <DataMember()> _
            Public Property AgeInMonths As Decimal
        Get
            Return m_AgeInMonths
        End Get
        Set(ByVal Value As Decimal)
            m_AgeInMonths = Value
        End Set
    End Property
    Private m_AgeInMonths As Decimal
#End Region

    Public Shared Function GetLengthToAgeStatistics() As IList(Of LengthToAge)
        Dim _DataService As ICertificationDataService = DataServicesFactory.GetCertificationDataService()
        Return _DataService.GetLengthToAgeStatistics()
    End Function
End Class
