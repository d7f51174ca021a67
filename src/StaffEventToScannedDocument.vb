' Links a scanned document to a staff event, carrying the event's ID as a data-contract member.
Imports System.Runtime.Serialization


''' <summary> ScannedDocuments class </summary>
<DataContract()>
Public Class StaffEventToScannedDocument
    Inherits ScannedDocument
    <DataMember()> Public Property StaffEventID As Integer
    ''' <summary>
    ''' Lacks DataMember, so data-contract serialization leaves this object out and only
    ''' StaffEventID is carried.
    ''' </summary>
    Public Property StaffEvent As StaffEvent
        Get
            Return m_StaffEvent
        End Get
        Set(value As StaffEvent)
            m_StaffEvent = value
        End Set
    End Property

    Private m_StaffEvent As StaffEvent

    Public Property Dummy As Boolean
End Class
