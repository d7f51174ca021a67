Imports Tormevo.Common.ExtensionMethods

''' <summary>
''' Every member marked DataMember is serialized with the object by the data contract serializer;
''' ShortDescription has no such attribute and is not serialized. Instances come from the shared
''' lookup functions, which pass each call straight to the common data service. Serialization does
''' not run the constructor or field initializers, so a deserialized instance gets its lists and
''' ReportType only from the payload.
''' </summary>
<Serializable()> _
<Runtime.Serialization.DataContract()> _
Public Class Reports
    Inherits ModelBase

#Region "Constructor"
    ''' <summary>
    ''' Only the ModelBase constructor runs here. The navigation fields get their empty lists and
    ''' new ReportType from their initializers, which run during construction.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region "Properties"

    ''' <summary>
    ''' Nothing in this class ties this value to the ReportType navigation property. Setting one
    ''' leaves the other unchanged, and CopyValuesTo copies only this ID.
    ''' </summary>
    <Runtime.Serialization.DataMember()> _
    Public Property ReportTypeID() As Integer
        Get
            Return _ReportTypeID
        End Get
        Set(ByVal value As Integer)
            _ReportTypeID = value
        End Set
    End Property
    Private _ReportTypeID As Integer

    <Runtime.Serialization.DataMember()> _
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    Private _Name As String

    <Runtime.Serialization.DataMember()> _
    Public Property DisplayName() As String
        Get
            Return _DisplayName
        End Get
        Set(ByVal value As String)
            _DisplayName = value
        End Set
    End Property
    Private _DisplayName As String

    <Runtime.Serialization.DataMember()> _
    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal value As String)
            _Description = value
        End Set
    End Property
    Private _Description As String

    <Runtime.Serialization.DataMember()> _
    Public Property HasPermission() As Boolean
        Get
            Return _HasPermission
        End Get
        Set(ByVal value As Boolean)
            _HasPermission = value
        End Set
    End Property
    Private _HasPermission As Boolean

    <Runtime.Serialization.DataMember()> _
    Public Property ReportNotes() As String
        Get
            Return _ReportNotes
        End Get
        Set(ByVal value As String)
            _ReportNotes = value
        End Set
    End Property
    Private _ReportNotes As String

    <Runtime.Serialization.DataMember()> _
    Public Property IsActive() As Boolean
        Get
            Return _IsActive
        End Get
        Set(ByVal value As Boolean)
            _IsActive = value
        End Set
    End Property
    Private _IsActive As Boolean

    <Runtime.Serialization.DataMember()> _
    Public Property IsOnReportServer() As Boolean
        Get
            Return _IsOnReportServer
        End Get
        Set(ByVal value As Boolean)
            _IsOnReportServer = value
        End Set
    End Property
    Private _IsOnReportServer As Boolean

#End Region

#Region "Navigation Properties"

    ''' <summary>
    ''' The setter accepts Nothing, and after that the getter returns Nothing. Callers that replace
    ''' the list own the new instance.
    ''' </summary>
    <Runtime.Serialization.DataMember()> _
    Public Property ReportsToctNavModule() As List(Of ReportsToctNavModule)
        Get
            Return Me.m_ReportsToctNavModule
        End Get
        Set(ByVal value As List(Of ReportsToctNavModule))
            Me.m_ReportsToctNavModule = value
        End Set
    End Property
    ''' <summary>
    ''' The lists start empty and ReportType starts as a new instance. A fresh Reports never
    ''' yields Nothing from these unless a caller assigns it.
    ''' </summary>
    Private m_ReportsToctNavModule As List(Of ReportsToctNavModule) = New List(Of ReportsToctNavModule)()

    <Runtime.Serialization.DataMember()> _
    Public Property ReportsToAppPermission() As List(Of ReportsToAppPermission)
        Get
            Return Me.m_ReportsToAppPermission
        End Get
        Set(ByVal value As List(Of ReportsToAppPermission))
            Me.m_ReportsToAppPermission = value
        End Set
    End Property
    Private m_ReportsToAppPermission As List(Of ReportsToAppPermission) = New List(Of ReportsToAppPermission)()

    <Runtime.Serialization.DataMember()> _
    Public Property ReportType() As ReportType
        Get
            Return Me.m_ReportType
        End Get
        Set(ByVal value As ReportType)
            Me.m_ReportType = value
        End Set
    End Property
    ''' <summary>
    ''' A new instance's ReportTypeID is 0 while this holds a default ReportType. Neither is derived
    ''' from the other.
    ''' </summary>
    Private m_ReportType As ReportType = New ReportType()

#End Region

#Region "Shared functions"

    ''' <summary>
    ''' Each shared function fetches the common data service anew and returns its result as is.
    ''' Nothing is validated or cached here, so results for empty lists, unknown IDs and failures
    ''' depend on that service.
    ''' </summary>
    Public Shared Function AddOrUpdateReports(ByVal _Reports As List(Of Reports)) As Boolean
        Return DataServicesFactory.GetCommonDataservice.AddOrUpdateReports(_Reports)
    End Function

    Public Shared Function GetAllReports() As List(Of Reports)
        Return DataServicesFactory.GetCommonDataservice.GetAllReports()
    End Function

    Public Shared Function GetAllServerReports() As List(Of Reports)
        Return DataServicesFactory.GetCommonDataservice.GetAllServerReports()
    End Function

    ''' <summary>
    ''' GetReportName shows that callers here treat Nothing as no match from these single-report
    ''' lookups.
    ''' </summary>
    Public Shared Function GetReportByReportID(ByVal _ReportID As Integer) As Reports
        Return DataServicesFactory.GetCommonDataservice.GetReportByReportID(_ReportID)
    End Function

    Public Shared Function GetAllReportTypes() As List(Of ReportType)
        Return DataServicesFactory.GetCommonDataservice.GetAllReportTypes()
    End Function

    Public Shared Function GetReportByRDD(ByVal pRDD As String) As Reports
        Return DataServicesFactory.GetCommonDataservice.GetReportByRDD(pRDD)
    End Function

    ''' <summary>
    ''' This returns DisplayName, not Name. A matched report whose DisplayName is Nothing still
    ''' returns Nothing; String.Empty comes only from a failed lookup.
    ''' </summary>
    Public Shared Function GetReportName(ByVal pRDD As String) As String
        Dim report As Reports = GetReportByRDD(pRDD)

        ' No match gives String.Empty rather than Nothing.
        If report IsNot Nothing Then
            GetReportName = report.DisplayName
        Else
            GetReportName = String.Empty
        End If
    End Function

    ''' <summary>
    ''' This looks up by report name. GetReportByRDD is the lookup by RDD string.
    ''' </summary>
    Public Shared Function GetReportByName(ByVal ReportName As String) As Reports
        Return DataServicesFactory.GetCommonDataservice.GetReportByReportName(ReportName)
    End Function

    ''' <summary>
    ''' With LanguageID 1 and text "Save", "Save" comes straight back. With LanguageID 2, the
    ''' service's answer is returned unchecked, whatever it is.
    ''' </summary>
    Public Shared Function GetLocalizedText(ByVal DefaultText As String, ByVal LanguageID As Integer) As String
        ' Only a LanguageID of 2 or more is sent for translation. Lower IDs, Nothing and empty
        ' text return DefaultText unchanged without a service call.
        If LanguageID >= 2 AndAlso Not String.IsNullOrEmpty(DefaultText) Then
            Return DataServicesFactory.GetCommonDataservice.GetLocalizedText(DefaultText, LanguageID)
        End If

        Return DefaultText
    End Function
#End Region

#Region "Member functions"
    ''' <summary>
    ''' This is recomputed on every read and is never stored. Len and Left count UTF-16 characters,
    ''' so a surrogate pair at positions 200 and 201 is split by the cut.
    ''' </summary>
    Public ReadOnly Property ShortDescription() As String
        Get
            ' Nothing gives an empty string, so this never returns Nothing.
            If Not Description Is Nothing Then
                ' For example, a 250-character description gives its first 200 characters plus
                ' "...", 203 in all. One of exactly 200 characters is returned whole, with no
                ' ellipsis.
                If Len(Description) > 200 Then
                    Return Left(Description, 200) & "..."
                Else
                    Return Left(Description, 200)
                End If
            Else
                Return ""
            End If
        End Get
    End Property
#End Region

#Region "Property copy functions"
    ''' <summary>
    ''' The list is copied by assignment, so Target ends up sharing this ReportsToctNavModule
    ''' list rather than a copy. HasPermission, ReportsToAppPermission and ReportType are not
    ''' copied, so Target keeps its own values.
    ''' </summary>
    Public Sub CopyValuesTo(ByRef Target As Reports)
        ' The caller supplies and owns Target. It must already exist, because a Target of Nothing
        ' throws NullReferenceException at the first member assignment. ByRef has no effect here
        ' since Target is never reassigned.
        With Target
            ' ID comes from ModelBase. Copying it makes Target stand for the same stored report,
            ' so a later AddOrUpdateReports with Target acts on that record.
            .ID = Me.ID
            .ReportTypeID = Me.ReportTypeID
            .Name = Me.Name
            .DisplayName = Me.DisplayName
            .Description = Me.Description
            .ReportNotes = Me.ReportNotes
            .IsActive = Me.IsActive
            .IsOnReportServer = Me.IsOnReportServer
            ' Because the list is shared, an item added through either object appears in both.
            ' Call this before changing either list if the two must stay separate.
            .ReportsToctNavModule = Me.m_ReportsToctNavModule
        End With
    End Sub
#End Region

    ''' <summary>
    ''' ReportRDD holds no fields or methods, only an empty public constructor. The RDD lookups
    ''' above take a plain string rather than this type.
    ''' </summary>
    Public NotInheritable Class ReportRDD
        Public Sub New()
        End Sub

    End Class

End Class
