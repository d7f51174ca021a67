' Holds a scanned document's own ID, the ID of its monitoring visit and an optional reference to
' that visit. Only the two IDs are data members, so the visit object is not serialized.
Imports System.Runtime.Serialization
<DataContract()>
Public Class MonitoringVisitScannedDocument
    Inherits ScannedDocument

    Private _ScannedDocumentID As Integer
    Private _MonitoringVisitID As Integer
    Private _MonitoringVisit As MonitoringVisit

    <DataMember()>
    Public Property ScannedDocumentID As Integer
        Get
            Return _ScannedDocumentID
        End Get
        Set(value As Integer)
            _ScannedDocumentID = value
        End Set
    End Property

    <DataMember()>
    Public Property MonitoringVisitID As Integer
        Get
            Return _MonitoringVisitID
        End Get
        Set(value As Integer)
            _MonitoringVisitID = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this reference leaves MonitoringVisitID unchanged; the two are kept separately.
    ''' </summary>
    Public Property MonitoringVisit As MonitoringVisit
        Get
            Return _MonitoringVisit
        End Get
        Set(value As MonitoringVisit)
            _MonitoringVisit = value
        End Set
    End Property
End Class
