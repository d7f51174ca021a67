' Holds one row of a staffing report: a date, a clinic, an application role with its name, and a
' full-time-equivalent count that is rounded to two decimals when read. Two shared queries pass
' reporting-period options, a month, a fiscal year and a local agency ID straight to the security
' data service. The first returns rows of this type; the second returns pairs of a string and a
' nullable decimal.
Imports System.Data.Common
Imports System.Data.EntityClient
Imports System.Math
Imports System.Runtime.Serialization

Imports Tormevo.Framework.ExtensionMethods

Public Partial Class StaffReport
    Inherits ModelBase

    <DataMember()> _
    Public Property ReportDate As DateTime
        Get
            Return Me.m_ReportDate
        End Get
        Set(value As DateTime)
            Me.m_ReportDate = value
        End Set
    End Property
    Private m_ReportDate As DateTime

    <DataMember()> _
    Public Property ClinicID As Integer
        Get
            Return Me.m_ClinicID
        End Get
        Set(value As Integer)
            Me.m_ClinicID = value
        End Set
    End Property
    Private m_ClinicID As Integer

    <DataMember()> _
    Public Property AppRoleID As Integer
        Get
            Return Me.m_AppRoleID
        End Get
        Set(value As Integer)
            Me.m_AppRoleID = value
        End Set
    End Property
    Private m_AppRoleID As Integer
    Private m_FTECount As Decimal?
    <DataMember()> _
    Public Property FTECount As Decimal?
        Get
            ' The rounded value is written back to the field, so later reads return it unchanged.
            ' Decimal rounding defaults to the nearest even digit at the midpoint: 1.235 becomes
            ' 1.24, and 1.245 also becomes 1.24. Nothing stays Nothing.
            If (Me.m_FTECount.HasValue) Then
                Me.m_FTECount = New Decimal?(Round(Me.m_FTECount.Value, 2))
            End If
            Return Me.m_FTECount
        End Get
        Set(value As Decimal?)
            Me.m_FTECount = value
        End Set
    End Property

    <DataMember()> _
    Public Property AppRoleName As String
        Get
            Return Me.m_AppRoleName
        End Get
        Set(value As String)
            Me.m_AppRoleName = value
        End Set
    End Property
    Private m_AppRoleName As String
    Sub New()

    End Sub
    ''' <summary>
    ''' The arguments are forwarded in the same order they arrive, and the service's list is
    ''' returned as is.
    ''' </summary>
    Public Shared Function GetStaffByClinicsReportingPeriod(CurrentMonthToDate As Boolean, Year As FiscalYear, Month As Integer, ShowForAllMonths As Boolean, LocalAgencyID As Integer) As List(Of StaffReport)
        Return DataServicesFactory.GetSecurityDataservice().GetStaffByClinicsReportingPeriod(CurrentMonthToDate, Year, Month, ShowForAllMonths, LocalAgencyID)
    End Function
    Public Shared Function GetAverageStaffByLocalAgencyReportingPeriod(CurrentMonthToDate As Boolean, Year As FiscalYear, Month As Integer, ShowForAllMonths As Boolean, LocalAgencyID As Integer) As List(Of Tuple(Of String, Decimal?))
        Return DataServicesFactory.GetSecurityDataservice().GetAverageStaffByLocalAgencyReportingPeriod(CurrentMonthToDate, Year, Month, ShowForAllMonths, LocalAgencyID)
    End Function
End Class
