' Holds one app user's calendar criteria for a clinic (three show flags) plus a collection of
' detail rows, and keeps both ends of the parent–detail link in step. The details getter creates a
' FixupCollection on first read and subscribes to its CollectionChanged event. The setter moves
' that subscription from the old collection to the new one. The handler sets each added detail's
' back-reference to this object and clears it on removed details. Together with the detail's own
' property setter, this means changing the link from either side updates the other.
Imports System.Collections.Specialized
Imports System.Runtime.Serialization

<DataContract()>
Public Class AppUserCalendarCriteria
    Inherits ModelBase

#Region "Simple Properties"

    <DataMember()>
    Public Property AppUserID As Integer

    <DataMember()>
    Public Property ClinicID As Integer

    <DataMember()>
    Public Property ShowAppointments As Boolean

    <DataMember()>
    Public Property ShowNutritionEduc As Boolean

    <DataMember()>
    Public Property ShowStaffEvents As Boolean

#End Region

#Region "Navigation Properties"

    <DataMember()>
    Public Overridable Property AppUserCalendarCriteriaDetails As ICollection(Of AppUserCalendarCriteriaDetail)
        Get
            ' Created on demand, so a read never returns Nothing. That holds even after the setter
            ' stored Nothing, because the next read builds a fresh, empty collection.
            If Me._AppUserCalendarCriteriaDetails Is Nothing Then
                Dim newCollection = New FixupCollection(Of AppUserCalendarCriteriaDetail)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupAppUserCalendarCriteriaDetails
                Me._AppUserCalendarCriteriaDetails = newCollection
            End If
            Return Me._AppUserCalendarCriteriaDetails
        End Get
        Set(value As ICollection(Of AppUserCalendarCriteriaDetail))
            If Not ReferenceEquals(Me._AppUserCalendarCriteriaDetails, value) Then
                ' Only a FixupCollection raises CollectionChanged. A plain ICollection assigned
                ' here gets no handler, so adding to it will not set the details' back-references.
                Dim previousValue As FixupCollection(Of AppUserCalendarCriteriaDetail) = TryCast(Me._AppUserCalendarCriteriaDetails, FixupCollection(Of AppUserCalendarCriteriaDetail))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupAppUserCalendarCriteriaDetails
                End If
                ' Details in the replaced collection keep pointing at this object; they are not
                ' cleared here.
                Me._AppUserCalendarCriteriaDetails = value
                Dim newValue As FixupCollection(Of AppUserCalendarCriteriaDetail) = TryCast(value, FixupCollection(Of AppUserCalendarCriteriaDetail))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupAppUserCalendarCriteriaDetails
                End If
            End If
        End Set
    End Property
    Private _AppUserCalendarCriteriaDetails As ICollection(Of AppUserCalendarCriteriaDetail)

#End Region

#Region "Fixup"

    Private Sub FixupAppUserCalendarCriteriaDetails(sender As Object, e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As AppUserCalendarCriteriaDetail In e.NewItems
                ' Assigning the back-reference runs the detail's fixup, which finds itself already
                ' in this collection (Contains is true) and so does not add itself again, ending
                ' the loop.
                item.AppUserCalendarCriteria = Me
            Next
        End If
        If e.OldItems IsNot Nothing Then
            For Each item As AppUserCalendarCriteriaDetail In e.OldItems
                ' A detail that was already moved to another criteria object is left alone. Only a
                ' link that still points here is cleared.
                If ReferenceEquals(item.AppUserCalendarCriteria, Me) Then
                    item.AppUserCalendarCriteria = Nothing
                End If
            Next
        End If
    End Sub

#End Region

End Class
