' Links a scanned document to a clinic monitoring record. Only ClinicMonitoringID is a DataMember,
' so the ClinicMonitoring object in the private field is left out of data contract serialization.
Imports System.Runtime.Serialization

<DataContract()>
Public Class ClinicMonitoringToScannedDocument
    Inherits ScannedDocument

    <DataMember()>
    Public Property ClinicMonitoringID As Integer

    Private m_ClinicMonitoring As ClinicMonitoring
    Public Property ClinicMonitoring As ClinicMonitoring
        Get
            Return m_ClinicMonitoring
        End Get
        Set(ByVal value As ClinicMonitoring)
            m_ClinicMonitoring = value
        End Set
    End Property

End Class
