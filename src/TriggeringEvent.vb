' Links a record to the event that triggered it, using a type ID and the event's own ID, and loads
' that event on demand. TriggeringEventObject loads the compliance buy, inventory audit or
' monitoring visit that matches TriggeringEventTypeId on first read and caches it.
' TriggeringEventAppUser and TriggeringEventDate cast that cached object to the type their Select
' Case expects, so the type ID and the stored object must agree. An object assigned through the
' setter is kept and not reloaded.
Imports System.Runtime.Serialization
Imports System.ComponentModel.DataAnnotations
Imports Tormevo.Framework
Imports System.ComponentModel

<DataContract()>
Partial Public Class TriggeringEvent
    Inherits ModelBase
#Region "Properties"
    <DataMember()> _
    Public Overridable Property TriggeringEventId As Integer

    <DataMember()> _
    Public Overridable Property TriggeringEventTypeId As Integer

    Public Overridable ReadOnly Property TriggeringEventTypeName As String
        Get
            ' Only a positive type ID is cast to TriggeringEventType to read its StringValue; zero
            ' or a negative value gives "N/A".
            If TriggeringEventTypeId > 0 Then
                Return CType(TriggeringEventTypeId, TriggeringEventType).StringValue
            Else
                Return "N/A"
            End If
        End Get
    End Property

    ''' <summary>
    ''' Loading runs only while nothing is cached and both IDs are positive. If either ID is zero,
    ''' the getter returns the cached value, possibly Nothing, without throwing. An unrecognised
    ''' positive type ID throws.
    ''' </summary>
    Public Property TriggeringEventObject() As Object
        Get
            'Hydrate the triggering event, in the event that it isn't obtained by a child property
            If m_TriggeringEventObject Is Nothing AndAlso TriggeringEventId > 0 AndAlso TriggeringEventTypeId > 0 Then
                Select Case TriggeringEventTypeId
                    Case TriggeringEventType.CompliancePrice
                        m_TriggeringEventObject = ComplianceBuy.GetComplianceBuy(TriggeringEventId)
                    Case TriggeringEventType.Inventory
                        Dim ivAudit = InventoryAudit.GetInventoryAudit(TriggeringEventId)
                        m_TriggeringEventObject = ivAudit.InventoryAudit
                    Case TriggeringEventType.MonitoringVisit
                        m_TriggeringEventObject = MonitoringVisit.GetMonitoringVisitByID(TriggeringEventId)
                    Case Else
                        Throw New Exception("Unknown TriggeringEventType on TriggeringEvent object.")
                End Select
            End If
            Return m_TriggeringEventObject
        End Get
        Set(value As Object)
            m_TriggeringEventObject = value
        End Set
    End Property
    Private m_TriggeringEventObject As Object

    Public Overridable ReadOnly Property TriggeringEventAppUser As AppUser
        Get
            ' The lookup reruns while the cached user is Nothing or has ID 0. For compliance buys
            ' and monitoring visits, a missing or non-positive CompletedByAppUserID leaves the
            ' cache unchanged. Inventory audits fall back to the logged-in user instead. Each
            ' branch dereferences the cast TriggeringEventObject, so that object must be set or
            ' loadable. Any other type ID, including 0, throws.
            If m_TriggeringEventAppUser Is Nothing OrElse m_TriggeringEventAppUser.ID = 0 Then
                'Get AppUser   
                Select Case TriggeringEventTypeId
                    Case TriggeringEventType.CompliancePrice
                        Dim compliance = DirectCast(TriggeringEventObject, ComplianceBuy)
                        If compliance.CompletedByAppUserID.HasValue AndAlso compliance.CompletedByAppUserID > 0 Then
                            m_TriggeringEventAppUser = MonitoringVisit.GetAppUser(compliance.CompletedByAppUserID.Value)
                        End If
                    Case TriggeringEventType.Inventory
                        Dim iVen = DirectCast(TriggeringEventObject, InventoryAudit)
                        If iVen.CompletedByAppUserID.HasValue AndAlso iVen.CompletedByAppUserID > 0 Then
                            m_TriggeringEventAppUser = MonitoringVisit.GetAppUser(iVen.CompletedByAppUserID.Value)
                        Else
                            m_TriggeringEventAppUser = MonitoringVisit.GetAppUser(AppUser.LoggedInUserID)
                        End If
                    Case TriggeringEventType.MonitoringVisit
                        Dim monitor = DirectCast(TriggeringEventObject, MonitoringVisit)
                        If monitor.CompletedByAppUserID.HasValue AndAlso monitor.CompletedByAppUserID > 0 Then
                            m_TriggeringEventAppUser = MonitoringVisit.GetAppUser(monitor.CompletedByAppUserID.Value)
                        End If
                    Case Else
                        Throw New Exception("Unknown TriggeringEventType on TriggeringEvent object.  Ensure that a triggering event exists for this Vendor Violation.")
                End Select
            End If
            Return m_TriggeringEventAppUser
        End Get
    End Property
    Private m_TriggeringEventAppUser As AppUser

    ''' <summary>
    ''' The value is recomputed from TriggeringEventObject on every read. A value assigned through
    ''' the setter is therefore replaced whenever the type ID matches one of the three cases, and it
    ''' is returned unchanged only for other type IDs. Example: a monitoring visit with
    ''' CompletedDate Nothing returns its DateOfVisit.
    ''' </summary>
    Public Property TriggeringEventDate As Date?
        Get
            'Identify the trigger date.
            'In the situation that the linking object does not provide a completed date,
            'provide the opened date as a reasonable substitute
            'to ensure that the issue is triggered.
            Select Case TriggeringEventTypeId
                Case TriggeringEventType.CompliancePrice
                    Dim buy = DirectCast(TriggeringEventObject, ComplianceBuy)
                    ' A CompletedDate equal to Date.MinValue counts as missing, the same as
                    ' Nothing.
                    If buy.CompletedDate IsNot Nothing AndAlso buy.CompletedDate > Date.MinValue Then
                        m_TriggeringEventDate = buy.CompletedDate
                    Else
                        m_TriggeringEventDate = buy.OpenedDate
                    End If
                Case TriggeringEventType.Inventory
                    Dim iven = DirectCast(TriggeringEventObject, InventoryAudit)
                    If iven.CompletedDate IsNot Nothing AndAlso iven.CompletedDate > Date.MinValue Then
                        m_TriggeringEventDate = iven.CompletedDate
                    Else
                        m_TriggeringEventDate = iven.OpenedDate
                    End If
                Case TriggeringEventType.MonitoringVisit
                    Dim monitor = DirectCast(TriggeringEventObject, MonitoringVisit)
                    If monitor.CompletedDate IsNot Nothing AndAlso monitor.CompletedDate > Date.MinValue Then
                        m_TriggeringEventDate = monitor.CompletedDate
                    Else
                        m_TriggeringEventDate = monitor.DateOfVisit
                    End If
            End Select

            Return m_TriggeringEventDate
        End Get
        Set(value As Date?)
            m_TriggeringEventDate = value
        End Set
    End Property
    Private m_TriggeringEventDate As Date?

#End Region

End Class
