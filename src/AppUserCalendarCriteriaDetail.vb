' Links one appointment type ID to a calendar criteria record. Setting the parent navigation
' property runs a fixup that moves this detail between the parents' collections and copies the
' parent's ID into AppUserCalendarCriteriaID.
Imports System.Runtime.Serialization

<DataContract()>
Public Class AppUserCalendarCriteriaDetail
    Inherits ModelBase

#Region "Simple Properties"

    <DataMember()>
    Public Property AppUserCalendarCriteriaID As Integer

    <DataMember()>
    Public Property AppointmentTypeID As Integer

#End Region

#Region "Navigation Properties"

    Public Overridable Property AppUserCalendarCriteria As AppUserCalendarCriteria
        Get
            Return Me._AppUserCalendarCriteria
        End Get
        Set(value As AppUserCalendarCriteria)
            ' The reference check keeps a repeat assignment from re-running the fixup. It also
            ' stops the round trip with the parent's CollectionChanged handler.
            If Not ReferenceEquals(Me._AppUserCalendarCriteria, value) Then
                Dim previousValue As AppUserCalendarCriteria = Me._AppUserCalendarCriteria
                Me._AppUserCalendarCriteria = value
                FixupAppUserCalendarCriteria(previousValue)
            End If
        End Set
    End Property
    Private _AppUserCalendarCriteria As AppUserCalendarCriteria

#End Region

#Region "Fixup"

    ''' <summary>
    ''' Order matters: the field is already updated before the old parent's collection removes this
    ''' detail, so the old parent's handler sees a different reference and does not null it. For
    ''' example, a new parent with ID 7 yields AppUserCalendarCriteriaID = 7. Setting Nothing only
    ''' detaches and leaves the ID unchanged.
    ''' </summary>
    Private Sub FixupAppUserCalendarCriteria(previousValue As AppUserCalendarCriteria)
        If previousValue IsNot Nothing AndAlso previousValue.AppUserCalendarCriteriaDetails.Contains(Me) Then
            previousValue.AppUserCalendarCriteriaDetails.Remove(Me)
        End If
        If Me.AppUserCalendarCriteria IsNot Nothing Then
            If Not Me.AppUserCalendarCriteria.AppUserCalendarCriteriaDetails.Contains(Me) Then
                Me.AppUserCalendarCriteria.AppUserCalendarCriteriaDetails.Add(Me)
            End If
            If Not Equals(Me.AppUserCalendarCriteriaID, Me.AppUserCalendarCriteria.ID) Then
                Me.AppUserCalendarCriteriaID = Me.AppUserCalendarCriteria.ID
            End If
        End If
    End Sub

#End Region

End Class
