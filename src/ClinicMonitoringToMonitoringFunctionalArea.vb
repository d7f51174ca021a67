' Represents one link row between a clinic monitoring record and a monitoring functional area,
' with free-text notes attached to that pairing. CopyValuesTo transfers the ID, both keys and the
' notes onto another existing instance.
Imports System
Imports System.Runtime.Serialization
<Serializable()>
<DataContract()>
Partial Public Class ClinicMonitoringToMonitoringFunctionalArea
    Inherits ModelBase
    Public Sub New()
    End Sub
    Private _ClinicMonitoringID As Int32
    <DataMember()> _
    Public Property ClinicMonitoringID As Int32
        Get
            Return _ClinicMonitoringID
        End Get
        Set(value As Int32)
            _ClinicMonitoringID = value
        End Set
    End Property
    Private _MonitoringFunctionalAreaID As Int32
    <DataMember()> _
    Public Property MonitoringFunctionalAreaID As Int32
        Get
            Return _MonitoringFunctionalAreaID
        End Get
        Set(value As Int32)
            _MonitoringFunctionalAreaID = value
        End Set
    End Property
    Private _FunctionalAreaNotes As String
    <DataMember()>
    Public Property FunctionalAreaNotes As String
        Get
            Return _FunctionalAreaNotes
        End Get
        Set(value As String)
            _FunctionalAreaNotes = value
        End Set
    End Property
    ''' <summary>
    ''' Target must already exist; only its members are set, and ByRef is not used to replace it.
    ''' The notes string is assigned by reference.
    ''' </summary>
    Public Sub CopyValuesTo(ByRef Target As ClinicMonitoringToMonitoringFunctionalArea)
        With Target
            .ID = Me.ID
            .ClinicMonitoringID = Me.ClinicMonitoringID
            .MonitoringFunctionalAreaID = Me.MonitoringFunctionalAreaID
            .FunctionalAreaNotes = Me.FunctionalAreaNotes
        End With
    End Sub
End Class
