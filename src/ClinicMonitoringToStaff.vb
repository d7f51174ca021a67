' Links a clinic monitoring record to a staff member by their two integer IDs, as a data contract
' built on ModelBase. CopyValuesTo writes the inherited ID and both keys onto a target that must
' not be Nothing. Initializing the Integer fields to Nothing makes them 0.
Imports System.Runtime.Serialization
Imports System.ServiceModel

<Serializable()>
<DataContract()>
Public Class ClinicMonitoringToStaff
    Inherits ModelBase

    Private _ClinicMonitoringID As Integer = Nothing
    <DataMember()>
    Public Property ClinicMonitoringID() As Integer
        Get
            Return _ClinicMonitoringID
        End Get
        Set(ByVal Value As Integer)
            _ClinicMonitoringID = Value
        End Set
    End Property

    Private _StaffID As Integer = Nothing
    <DataMember()>
    Public Property StaffID() As Integer
        Get
            Return _StaffID
        End Get
        Set(ByVal Value As Integer)
            _StaffID = Value
        End Set
    End Property

    Public Overloads Sub CopyValuesTo(ByRef Target As ClinicMonitoringToStaff)
        With Target
            .ID = Me.ID
            .ClinicMonitoringID = Me.ClinicMonitoringID
            .StaffID = Me.StaffID
        End With

    End Sub

End Class
