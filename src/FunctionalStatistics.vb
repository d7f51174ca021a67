' Holds timing statistics for one function: a total time, a call count and an average derived from
' them. It also fetches a list of such records through the security data service. The stored
' values are set by callers or by that service. AverageFunctionTime is not kept in its field but
' recomputed on every read from the other two properties.
Imports System.Runtime.Serialization

Public Class FunctionalStatistics
    Private m_AggregateTime As Nullable(Of Double)
    Private m_FunctionID As Integer
    Private m_FunctionName As String
    Private m_FunctionFrequency As Long
    Private m_AverageFunctionTime As Nullable(Of Double)

    <DataMember()>
    Public Property FunctionID As Integer
        Get
            Return Me.m_FunctionID
        End Get
        Set(value As Integer)
            Me.m_FunctionID = value
        End Set
    End Property

    <DataMember()>
    Public Property FunctionName As String
        Get
            Return Me.m_FunctionName
        End Get
        Set(value As String)
            Me.m_FunctionName = value
        End Set
    End Property

    <DataMember()>
    Public Property AggregateTime As Nullable(Of Double)
        Get
            Return Me.m_AggregateTime
        End Get
        Set(value As Nullable(Of Double))
            Me.m_AggregateTime = value
        End Set
    End Property

    <DataMember()>
    Public Property FunctionFrequency As Long
        Get
            Return Me.m_FunctionFrequency
        End Get
        Set(value As Long)
            Me.m_FunctionFrequency = value
        End Set
    End Property

    ''' <summary>
    ''' Worked out on each read as AggregateTime divided by FunctionFrequency, so 12.0 over 4 calls
    ''' gives 3.0. A null AggregateTime gives null. A frequency of zero yields Infinity, or NaN when
    ''' the time is also 0, rather than an error.
    ''' </summary>
    Public ReadOnly Property AverageFunctionTime As Nullable(Of Double)
        Get
            Return Me.AggregateTime / Me.FunctionFrequency
        End Get
    End Property

    ''' <summary>
    ''' Uses none of the instance's own values. It passes every filter straight to the security data
    ''' service taken from the factory and returns that service's list. Any of the nullable filters
    ''' may be left null.
    ''' </summary>
    Public Function GetAggregateRecordsForAllFunctions(SelectedDate As Date?, StartDate As Date?, EndDate As Date?, AgencyId As Integer?, Clinicid As Integer?) As List(Of FunctionalStatistics)
        Dim db As ISecurityDataService
        db = DataServicesFactory.GetSecurityDataservice
        Return db.GetAggregateRecordsForAllFunctions(SelectedDate, StartDate, EndDate, AgencyId, Clinicid)
    End Function

End Class
