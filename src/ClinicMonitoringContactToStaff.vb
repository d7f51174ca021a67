' Represents one link row that ties a clinic monitoring record to a staff member by their IDs,
' with a CopyValuesTo method that copies the ID and both keys onto another instance.
Imports System
Imports System.Runtime.Serialization
<Serializable()>
<DataContract()>
Partial Public Class ClinicMonitoringContactToStaff
    Inherits ModelBase
    Public Sub New()
    End Sub
    Private _ClinicMonitoringID As Int32
    <DataMember()>
    Public Property ClinicMonitoringID As Int32
        Get
            Return _ClinicMonitoringID
        End Get
        Set(value As Int32)
            _ClinicMonitoringID = value
        End Set
    End Property
    Private _StaffID As Int32
    <DataMember()>
    Public Property StaffID As Int32
        Get
            Return _StaffID
        End Get
        Set(value As Int32)
            _StaffID = value
        End Set
    End Property
    ''' <summary>
    ''' Target must already exist; only its members are set, and ByRef is not used to replace it.
    ''' </summary>
    Public Sub CopyValuesTo(ByRef Target As ClinicMonitoringContactToStaff)
        With Target
            .ID = Me.ID
            .ClinicMonitoringID = Me.ClinicMonitoringID
            .StaffID = Me.StaffID
        End With
    End Sub
End Class
