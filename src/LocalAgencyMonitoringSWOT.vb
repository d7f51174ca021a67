Imports Tormevo.Model.Logic.Security
Imports System.Runtime.Serialization


<Serializable()>
<DataContract()>
Partial Public Class LocalAgencyMonitoringSWOT
    Inherits ModelBase


#Region "Properties"

    ''' <summary>
    ''' Gets or sets the Local Agency Monitoring ID.
    ''' </summary>
    <DataMember()>
    Public Property LocalAgencyMonitoringID() As Integer
        Get
            Return _LocalAgencyMonitoringID
        End Get
        Set(ByVal value As Integer)
            _LocalAgencyMonitoringID = value
        End Set
    End Property
    Private _LocalAgencyMonitoringID As Integer

    ''' <summary>
    ''' Gets or sets the Strengths.
    ''' </summary>
    <DataMember()>
    Public Property Strengths() As String
        Get
            Return _Strengths
        End Get
        Set(ByVal value As String)
            _Strengths = value
        End Set
    End Property
    Private _Strengths As String

    ''' <summary>
    ''' Gets or sets the Weaknesses.
    ''' </summary>
    <DataMember()>
    Public Property Weaknesses() As String
        Get
            Return _Weaknesses
        End Get
        Set(ByVal value As String)
            _Weaknesses = value
        End Set
    End Property
    Private _Weaknesses As String


    ''' <summary>
    ''' Gets or sets the Opportunities.
    ''' </summary>
    <DataMember()>
    Public Property Opportunities() As String
        Get
            Return _Opportunities
        End Get
        Set(ByVal value As String)
            _Opportunities = value
        End Set
    End Property
    Private _Opportunities As String

    ''' <summary>
    ''' Gets or sets the Threats.
    ''' </summary>
    <DataMember()>
    Public Property Threats() As String
        Get
            Return _Threats
        End Get
        Set(ByVal value As String)
            _Threats = value
        End Set
    End Property
    Private _Threats As String

#End Region
#Region "Methods"
    ''' <summary>
    ''' Invokes the service layer to add or update the Local Agency Monitoring SWOT object.
    ''' </summary>
    Public Shared Function AddOrUpdateLocalAgencyMonitoringSWOT(_LocalAgencyMonitoringSWOT As LocalAgencyMonitoringSWOT) As Integer
        Return DataServicesFactory.GetCommonDataservice().AddOrUpdateLocalAgencyMonitoringSWOT(_LocalAgencyMonitoringSWOT)
    End Function
    ''' <summary>
    ''' Gets the SWOT of the specified Local Agency Monitoring
    ''' </summary>
    Public Shared Function GetLocalAgencySWOTByLocalAgencyMonitoringID(_LocalAgencyMonitoringID As Integer) As LocalAgencyMonitoringSWOT
        ' Takes a monitoring ID, not a SWOT ID, and returns a single object rather than a
        ' list.
        Return DataServicesFactory.GetCommonDataservice().GetLocalAgencySWOTByLocalAgencyMonitoringID(_LocalAgencyMonitoringID)
    End Function
    ''' <summary>
    ''' Copies the inherited ID, the monitoring link and the four SWOT texts onto Target, so
    ''' afterwards Target refers to the same record. Target must not be Nothing or the With
    ''' block throws. Target itself is never reassigned. The strings are shared, which is
    ''' harmless because String is immutable.
    ''' </summary>
    Public Sub CopyValuesTo(ByRef Target As LocalAgencyMonitoringSWOT)
        With Target
            .ID = ID
            .LocalAgencyMonitoringID = LocalAgencyMonitoringID
            .Strengths = Strengths
            .Weaknesses = Weaknesses
            .Opportunities = Opportunities
            .Threats = Threats
        End With
    End Sub
#End Region


End Class
