' Holds one row of a certification count report: a year, a month, a clinic, a WIC category, a
' no-income flag and a nullable total. Its properties are plain backing-field wrappers marked as
' data members, with no validation. The shared query passes a month, a year and a list of clinic
' IDs to the security data service and returns that service's list unchanged. Any range checks on
' month or year are therefore left to the caller or the service.
Imports System.Math
Imports System.Runtime.Serialization
Public Class CertificationReport
    Inherits ModelBase

    <DataMember()> _
    Public Property CertificationYear As Integer
        Get
            Return Me.m_CertificationYear
        End Get
        Set(value As Integer)

            Me.m_CertificationYear = value

        End Set
    End Property

    Private m_CertificationYear As Integer

    <DataMember()> _
    Public Property CertificationMonth As Short
        Get
            Return Me.m_CertificationMonth
        End Get
        Set(value As Short)

            Me.m_CertificationMonth = value

        End Set
    End Property

    Private m_CertificationMonth As Short


    <DataMember()> _
    Public Property HasNoIncome As Boolean
        Get
            Return Me.m_HasNoIncome
        End Get
        Set(value As Boolean)

            Me.m_HasNoIncome = value

        End Set
    End Property

    Private m_HasNoIncome As Boolean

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
    Public Property WICCategoryID As Integer
        Get
            Return Me.m_WICCategoryID
        End Get
        Set(value As Integer)

            Me.m_WICCategoryID = value

        End Set
    End Property

    Private m_WICCategoryID As Integer


    ''' <summary>
    ''' The total is nullable, so a row can carry no count at all, which is different from a count
    ''' of zero.
    ''' </summary>
    <DataMember()> _
    Public Property TotalCertifications As Nullable(Of Integer)
        Get
            Return Me.m_TotalCertifications
        End Get
        Set(value As Nullable(Of Integer))

            Me.m_TotalCertifications = value

        End Set
    End Property

    Private m_TotalCertifications As Nullable(Of Integer)

    ''' <summary>
    ''' Month comes before year here, and the arguments are forwarded to the service in that same
    ''' order.
    ''' </summary>
    Public Shared Function GetCertificationReportsByClinicIDList(Month As Integer, Year As Integer, ClinicIDs As List(Of Integer)) As List(Of CertificationReport)
        Return DataServicesFactory.GetSecurityDataservice.GetCertificationReportsByClinicIDList(Month, Year, ClinicIDs)
    End Function

End Class
