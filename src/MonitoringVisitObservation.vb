' Models one observation recorded on a monitoring visit. It holds observed and not-applicable
' flags, an optional comment thread ID, and the ID of the lookup entry it answers. The lookup
' object is resolved lazily by ID from the cached configuration list, and assigning it writes the
' ID back.
Imports System.Runtime.Serialization
Partial Public Class MonitoringVisitObservation
    Inherits ModelBase

    <DataMember()>
    Public Property MonitoringVisitID As Integer

    <DataMember()>
    Public Overridable Property lkMonitoringVisitObservationID As Integer

    <DataMember()>
    Public Overridable Property IsNA As Boolean

    <DataMember()>
    Public Overridable Property IsObserved As Boolean


    <DataMember()>
    Public Overridable Property CommentThreadID As Integer?

    Private m_lkMonitoringVisitObservation As Lookup.MonitoringVisitObservation
    Public Property lkMonitoringVisitObservation As Lookup.MonitoringVisitObservation
        Get
            ' IDs of 0 or less skip the search. SingleOrDefault returns Nothing when no
            ' configuration entry matches and throws if more than one shares the ID.
            If m_lkMonitoringVisitObservation Is Nothing AndAlso lkMonitoringVisitObservationID > 0 Then
                m_lkMonitoringVisitObservation = Configuration.Current.MonitoringVisitObservations.Where(Function(_Item) _Item.ID = lkMonitoringVisitObservationID).SingleOrDefault
            End If
            Return m_lkMonitoringVisitObservation
        End Get
        Set(value As Lookup.MonitoringVisitObservation)
            m_lkMonitoringVisitObservation = value
            lkMonitoringVisitObservationID = If(value IsNot Nothing, value.ID, 0)
        End Set
    End Property


End Class
