' Holds the settings for a chart as a lookup entry: a chart type code, a target code and a target,
' and for each of the Y and X axes a title, a measurement string, a minimum, a maximum and an
' interval. Each property only reads and writes its private backing field and does no checks, so
' callers must not assume that a minimum is below its maximum or that an interval is nonzero.
' Every property is a data member, so all thirteen values travel with the entry in data-contract
' serialization.
Imports System.Runtime.Serialization

Namespace Lookup
<DataContract()>
<Serializable()> _
Public Class GrowthChartType
    Inherits LookupBase

    ''' <summary>
    ''' String fields start as Nothing, so an entry that was never filled returns Nothing from these
    ''' getters rather than an empty string.
    ''' </summary>
    Private m_ChartTypeCode As String
    Private m_TargetCode As String
    Private m_Target As String
    Private m_YTitle As String
    Private m_YMeasurement As String
    ''' <summary>
    ''' Decimal bounds default to 0, so an axis whose values were never set has YMin = YMax = 0.
    ''' </summary>
    Private m_YMin As Decimal
    Private m_YMax As Decimal
    ''' <summary>
    ''' Like the bounds, the interval defaults to 0, so code that steps from YMin toward YMax by
    ''' YInterval must treat 0 as unset, or it never advances.
    ''' </summary>
    Private m_YInterval As Decimal
    Private m_XTitle As String
    Private m_XMeasurement As String
    Private m_XMin As Decimal
    Private m_XMax As Decimal
    Private m_XInterval As Decimal

    Public Sub New()
    End Sub

    <DataMember()> _
    Public Property ChartTypeCode As String
        Get
            Return m_ChartTypeCode
        End Get
        Set
            m_ChartTypeCode = Value
        End Set
    End Property

    <DataMember()> _
    Public Property TargetCode As String
        Get
            Return m_TargetCode
        End Get
        Set
            m_TargetCode = Value
        End Set
    End Property

    <DataMember()> _
    Public Property Target As String
        Get
            Return m_Target
        End Get
        Set
            m_Target = Value
        End Set
    End Property

    <DataMember()> _
    Public Property YTitle As String
        Get
            Return m_YTitle
        End Get
        Set
            m_YTitle = Value
        End Set
    End Property

    <DataMember()> _
    Public Property YMeasurement As String
        Get
            Return m_YMeasurement
        End Get
        Set
            m_YMeasurement = Value
        End Set
    End Property

    <DataMember()> _
    Public Property YMin As Decimal
        Get
            Return m_YMin
        End Get
        Set
            m_YMin = Value
        End Set
    End Property

    <DataMember()> _
    Public Property YMax As Decimal
        Get
            Return m_YMax
        End Get
        Set
            m_YMax = Value
        End Set
    End Property

    <DataMember()> _
    Public Property YInterval As Decimal
        Get
            Return m_YInterval
        End Get
        Set
            m_YInterval = Value
        End Set
    End Property

    <DataMember()> _
    Public Property XTitle As String
        Get
            Return m_XTitle
        End Get
        Set
            m_XTitle = Value
        End Set
    End Property

    <DataMember()> _
    Public Property XMeasurement As String
        Get
            Return m_XMeasurement
        End Get
        Set
            m_XMeasurement = Value
        End Set
    End Property

    <DataMember()> _
    Public Property XMin As Decimal
        Get
            Return m_XMin
        End Get
        Set
            m_XMin = Value
        End Set
    End Property

    <DataMember()> _
    Public Property XMax As Decimal
        Get
            Return m_XMax
        End Get
        Set
            m_XMax = Value
        End Set
    End Property

    <DataMember()> _
    Public Property XInterval As Decimal
        Get
            Return m_XInterval
        End Get
        Set
            m_XInterval = Value
        End Set
    End Property

End Class
End Namespace
