' Represents a scanned document attached to a visit; AddScannedDocument sets both
' MonitoringVisitID and the MonitoringVisit reference, and only the ID is a data member.
Imports System.Runtime.Serialization
<DataContract()>
Public Class MonitoringVisitToScannedDocument
    Inherits ScannedDocument

    <DataMember()>
    Public Property MonitoringVisitID As Integer

    Private m_MonitoringVisit As MonitoringVisit

    Public Property MonitoringVisit As MonitoringVisit
        Get

            Return m_MonitoringVisit
        End Get
        Set(value As MonitoringVisit)
            m_MonitoringVisit = value
        End Set
    End Property


    Public Property Dummy As Boolean

End Class
