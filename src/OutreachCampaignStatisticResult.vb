Imports System.Runtime.Serialization

''' <summary>
''' Participation counts for one clinic of a local agency, compared before and after an outreach
''' campaign.
''' </summary>
<Serializable()> <DataContract()> Public Class OutreachCampaignStatisticResult
    Inherits ModelBase

#Region " properties "


    ''' <summary>
    ''' Starts at 0 until assigned, as every Integer field in this class does.
    ''' </summary>
    Private _ClinicID As Integer
    ''' <summary>
    ''' The data contract serializer writes only members marked DataMember, so each public property
    ''' travels under its own name and its private backing field does not.
    ''' </summary>
    <DataMember()> Public Property ClinicID As Integer
        Get
            Return _ClinicID
        End Get
        Set(value As Integer)
            _ClinicID = value
        End Set
    End Property

    ''' <summary>
    ''' This ID and LocalAgencyName below are set independently of each other.
    ''' </summary>
    Private _LocalAgencyID As Integer
    <DataMember()> Public Property LocalAgencyID As Integer
        Get
            Return _LocalAgencyID
        End Get
        Set(value As Integer)
            _LocalAgencyID = value
        End Set
    End Property

    ''' <summary>
    ''' String fields start as Nothing, so a name that is never assigned is serialized as null
    ''' rather than as text.
    ''' </summary>
    Private _LocalAgencyName As String
    <DataMember()> Public Property LocalAgencyName As String
        Get
            Return _LocalAgencyName
        End Get
        Set(value As String)
            _LocalAgencyName = value
        End Set
    End Property

    Private _ClinicName As String
    <DataMember()> Public Property ClinicName As String
        Get
            Return _ClinicName
        End Get
        Set(value As String)
            _ClinicName = value
        End Set
    End Property

    ''' <summary>
    ''' Kept apart from the two participation counts below.
    ''' </summary>
    Private _FamilyNumbers As Integer
    <DataMember()> Public Property FamilyNumbers As Integer
        Get
            Return _FamilyNumbers
        End Get
        Set(value As Integer)
            _FamilyNumbers = value
        End Set
    End Property

    ''' <summary>
    ''' No difference is stored. A change such as 120 before and 150 after, 30 more, is worked out
    ''' from the two counts.
    ''' </summary>
    Private _PartNumbersBeforeCampaign As Integer
    <DataMember()> Public Property PartNumbersBeforeCampaign As Integer
        Get
            Return _PartNumbersBeforeCampaign
        End Get
        Set(value As Integer)
            _PartNumbersBeforeCampaign = value
        End Set
    End Property

    ''' <summary>
    ''' Setters store values as given, so this count may be lower than the before count, and the
    ''' change is then negative: for example, 150 before and 120 after is 30 fewer.
    ''' </summary>
    Private _PartNumbersAfterCampaign As Integer
    <DataMember()> Public Property PartNumbersAfterCampaign As Integer
        Get
            Return _PartNumbersAfterCampaign
        End Get
        Set(value As Integer)
            _PartNumbersAfterCampaign = value
        End Set
    End Property

#End Region

End Class
