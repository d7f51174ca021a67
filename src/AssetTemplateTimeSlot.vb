' A weekly timeslot on an asset template, adding the day of week and the template link to the
' inherited start and end times.
Imports System.Runtime.Serialization

<DataContract()> _
Public Class AssetTemplateTimeSlot : Inherits TimespanModelBase

#Region "Fields"
    Private m_AssetTemplateID As Integer
    Private m_DayOfWeek As Nullable(Of Integer)
    Private m_AssetTemplate As AssetTemplate
#End Region

#Region "Properties"

    <DataMember()> _
    Public Property AssetTemplateID() As Integer
        Get
            Return m_AssetTemplateID
        End Get
        Set(ByVal Value As Integer)
            m_AssetTemplateID = Value
        End Set
    End Property


    Private m_OneSec As New TimeSpan(0, 0, 1)
    ''' <summary>
    ''' EndTime minus one second; for example, 17:00:00 gives 16:59:59, so back-to-back slots do not
    ''' overlap under inclusive comparison.
    ''' </summary>
    Public ReadOnly Property CalculationsEndTime() As TimeSpan
        Get
            Return EndTime.Add(-m_OneSec)
        End Get
    End Property
    ''' <summary>
    ''' 0=Sunday, 1=Monday....etc
    ''' </summary>
    <DataMember()> _
    Public Property DayOfWeek() As Nullable(Of Integer)
        Get
            Return m_DayOfWeek
        End Get
        Set(ByVal Value As Nullable(Of Integer))
            m_DayOfWeek = Value
        End Set
    End Property

    Public Property AssetTemplate() As AssetTemplate
        Get
            Return m_AssetTemplate
        End Get
        Set(ByVal Value As AssetTemplate)
            m_AssetTemplate = Value
            If Not m_AssetTemplate Is Nothing Then
                m_AssetTemplateID = m_AssetTemplate.ID
            End If
        End Set
    End Property

#End Region


    ''' <summary>
    ''' MemberwiseClone copies the fields, so the clone shares the same AssetTemplate object.
    ''' </summary>
    Public Function ShallowCopy() As AssetTemplateTimeSlot
        Return DirectCast(MemberwiseClone(), AssetTemplateTimeSlot)
    End Function

    ''' <summary>
    ''' Copies the ID, times, day and template onto TimeSlot. The template goes through its setter,
    ''' so AssetTemplateID follows only when the template is not Nothing.
    ''' </summary>
    Public Sub CopyValuesTo(ByRef TimeSlot As AssetTemplateTimeSlot)
        With TimeSlot
            .ID = Me.ID
            .AssetTemplate = Me.AssetTemplate
            .StartTime = Me.StartTime
            .EndTime = Me.EndTime
            .DayOfWeek = Me.DayOfWeek
        End With
    End Sub
End Class
