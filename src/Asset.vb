' An asset record with optional state agency, local agency and clinic IDs, a start date, an
' optional end date and a location flag. Saving, listing and checking whether a date change
' conflicts are single calls to the appointment data service, which decides each outcome; this
' class only carries the values.
Imports System.Runtime.Serialization

<DataContract()> _
Public Class Asset : Inherits ModelBase

    ''' <summary>
    ''' A new asset starts on TormevoDate.Today with no end date. DataContract deserialization does
    ''' not run this constructor, so deserialized assets take their dates from the data alone.
    ''' </summary>
    Public Sub New()
        m_StartDate = TormevoDate.Today
        m_EndDate = Nothing
    End Sub

#Region "Fields"
    Private m_Name As String
    Private m_Description As String
    ''' <summary>
    ''' Each owner ID may be Nothing independently; nothing in this class enforces which combination
    ''' is set.
    ''' </summary>
    Private m_StateAgencyID As Integer?
    Private m_LocalAgencyID As Integer?
    Private m_ClinicID As Integer?
    Private m_StartDate As DateTime
    Private m_EndDate As DateTime?
    Private m_IsLocation As Boolean
#End Region

#Region "Properties"
    <DataMember()> _
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            m_Name = value
        End Set
    End Property

    <DataMember()> _
    Public Property Description() As String
        Get
            Return m_Description
        End Get
        Set(ByVal value As String)
            m_Description = value
        End Set
    End Property

    <DataMember()> _
    Public Property StateAgencyID() As Integer?
        Get
            Return m_StateAgencyID
        End Get
        Set(ByVal value As Integer?)
            m_StateAgencyID = value
        End Set
    End Property

    <DataMember()> _
    Public Property LocalAgencyID() As Integer?
        Get
            Return m_LocalAgencyID
        End Get
        Set(ByVal value As Integer?)
            m_LocalAgencyID = value
        End Set
    End Property

    <DataMember()> _
    Public Property ClinicID() As Integer?
        Get
            Return m_ClinicID
        End Get
        Set(ByVal value As Integer?)
            m_ClinicID = value
        End Set
    End Property

    <DataMember()> _
    Public Property StartDate() As DateTime
        Get
            Return m_StartDate
        End Get
        Set(ByVal value As DateTime)
            m_StartDate = value
        End Set
    End Property

    <DataMember()> _
    Public Property EndDate() As DateTime?
        Get
            Return m_EndDate
        End Get
        Set(ByVal value As DateTime?)
            m_EndDate = value
        End Set
    End Property

    <DataMember()> _
    Public Property IsLocation() As Boolean
        Get
            Return m_IsLocation
        End Get
        Set(ByVal value As Boolean)
            m_IsLocation = value
        End Set
    End Property

#End Region

#Region "Save"
    ''' <summary>
    ''' Passes this asset to the data service and returns its Integer result; the method does not
    ''' store that result on the asset.
    ''' </summary>
    Public Function SaveAssetDetails() As Integer
        Return DataServicesFactory.GetAppointmentDataService.SaveAssetDetails(Me)
    End Function
#End Region

#Region "Start/End Date Update Logic"

    ''' <summary>
    ''' Takes the asset ID and the proposed end date as arguments instead of reading them from this
    ''' object. It returns the data service's list of conflict details for that location.
    ''' </summary>
    Public Function CheckCanChangeAssetEndDateByLocation(ByVal LocationID As Integer, ByVal LocationContext As LocationContext, ByVal AssetID As Integer, ByVal NewEndDate As DateTime) As List(Of AssetEndDateConflictDetails)
        Return DataServicesFactory.GetAppointmentDataService.CheckCanChangeAssetEndDate(LocationID, LocationContext, AssetID, NewEndDate)
    End Function

    ''' <summary>
    ''' Start-date counterpart of the end-date check; it returns the same
    ''' AssetEndDateConflictDetails type.
    ''' </summary>
    Public Function CheckCanChangeAssetStartDateByLocation(ByVal LocationID As Integer, ByVal LocationContext As LocationContext, ByVal AssetID As Integer, ByVal NewStartDate As DateTime) As List(Of AssetEndDateConflictDetails)
        Return DataServicesFactory.GetAppointmentDataService.CheckCanChangeAssetStartDate(LocationID, LocationContext, AssetID, NewStartDate)
    End Function

#End Region

#Region "GetAssets"
    ''' <summary>
    ''' Shared; returns every asset the data service supplies, with no filtering here.
    ''' </summary>
    Public Shared Function GetAllAssets() As List(Of Asset)
        Return DataServicesFactory.GetAppointmentDataService.GetAllAssets
    End Function
#End Region

End Class
