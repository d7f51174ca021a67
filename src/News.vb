' Holds a news item: title, link, article text and priority, an optional state, local agency and
' clinic scope, and effective and expiration dates. Every persistence call is routed to the common
' data service. Save sends the object and copies back only the ID from the instance the service
' returns. The shared functions pass the state, local agency and clinic IDs, or a news ID,
' straight through and return the service's result. The properties are Overridable with plain
' backing fields, so derived types can intercept them.
Imports System.Runtime.Serialization

<DataContract()>
Partial Public Class News
    Inherits ModelBase
    Private _Title As String
    <DataMember()> Public Overridable Property Title() As String
        Get
            Return _Title
        End Get
        Set(value As String)
            _Title = value
        End Set
    End Property
    Private _ExternalLink As String
    <DataMember()> Public Overridable Property ExternalLink() As String
        Get
            Return _ExternalLink
        End Get
        Set(value As String)
            _ExternalLink = value
        End Set
    End Property
    Private _NewsArticle As String
    <DataMember()> Public Overridable Property NewsArticle() As String
        Get
            Return _NewsArticle
        End Get
        Set(value As String)
            _NewsArticle = value
        End Set
    End Property
    Private _PriorityID As Integer
    <DataMember()> Public Overridable Property PriorityID() As Integer
        Get
            Return _PriorityID
        End Get
        Set(value As Integer)
            _PriorityID = value
        End Set
    End Property
    ''' <summary>
    ''' StateID, LAID and ClinicID are nullable on the item, but the shared queries take plain
    ''' integers, so callers must supply a value for each level when querying.
    ''' </summary>
    Private _StateID As Integer?
    <DataMember()> Public Overridable Property StateID() As Integer?
        Get
            Return _StateID
        End Get
        Set(value As Integer?)
            _StateID = value
        End Set
    End Property
    Private _LAID As Integer?
    <DataMember()> Public Overridable Property LAID() As Integer?
        Get
            Return _LAID
        End Get
        Set(value As Integer?)
            _LAID = value
        End Set
    End Property
    Private _ClinicID As Integer?
    <DataMember()> Public Overridable Property ClinicID() As Integer?
        Get
            Return _ClinicID
        End Get
        Set(value As Integer?)
            _ClinicID = value
        End Set
    End Property
    ''' <summary>
    ''' Both dates are non-nullable, so an unset date holds the default Date value rather than
    ''' Nothing.
    ''' </summary>
    Private _EffectiveDate As Date
    <DataMember()> Public Overridable Property EffectiveDate() As Date
        Get
            Return _EffectiveDate
        End Get
        Set(value As Date)
            _EffectiveDate = value
        End Set
    End Property
    Private _ExpirationDate As Date
    <DataMember()> Public Overridable Property ExpirationDate() As Date
        Get
            Return _ExpirationDate
        End Get
        Set(value As Date)
            _ExpirationDate = value
        End Set
    End Property

    ''' <summary>
    ''' Only the ID is taken from the returned object; any other field the service changes on its
    ''' copy is not reflected on this instance. If the service returns Nothing, reading its ID
    ''' throws.
    ''' </summary>
    Public Sub Save()
        ID = DataServicesFactory.GetCommonDataservice().SaveorUpdateNews(Me).ID
    End Sub
    Public Shared Function GetAllNews(stateId As Integer, localAgencyId As Integer, clinicId As Integer) As List(Of News)
        Return DataServicesFactory.GetCommonDataservice().GetAllNews(stateId, localAgencyId, clinicId)
    End Function
    Public Shared Function GetAllUnexpiredNews(stateId As Integer, localAgencyId As Integer, clinicId As Integer) As List(Of News)
        Return DataServicesFactory.GetCommonDataservice().GetAllUnExpiredNews(stateId, localAgencyId, clinicId)
    End Function
    Public Shared Function GetDashboardNewsList(stateId As Integer, localAgencyId As Integer, clinicId As Integer) As List(Of News)
        Return DataServicesFactory.GetCommonDataservice().GetDashboardNewsList(stateId, localAgencyId, clinicId)
    End Function
    Public Shared Function GetNewsbyId(newsId As Integer) As News
        Return DataServicesFactory.GetCommonDataservice().GetNewsbyId(newsId)
    End Function
    ''' <summary>
    ''' The Boolean result comes straight from the data service; nothing here interprets it.
    ''' </summary>
    Public Shared Function DeleteNewsbyId(newsId As Integer) As Boolean
        Return DataServicesFactory.GetCommonDataservice().DeleteNewsbyId(newsId)
    End Function
End Class
