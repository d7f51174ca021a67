' Models one investigation on a case file and keeps two kinds of links in step. The investigation
' reason is loaded lazily from the configured lookup list by its ID. The CaseInvestigators
' collection is watched, so each investigator added points back to this object and each one
' removed is detached. Saving and loading investigators go through the family data service, which
' is taken from DataServicesFactory on every call.
Imports System.Runtime.Serialization

<DataContract> _
Public Class CaseInvestigation
    Inherits ModelBase

    <DataMember> _
    Public Overridable Property CaseFileID As Integer

    <DataMember> _
    Public Overridable Property ctCaseInvestigationReasonID As Integer

    <DataMember> _
    Public Overridable Property CivilRightsIndicator As Boolean

    <DataMember> _
    Public Overridable Property CommentThreadID As Nullable(Of Integer)

    Public Property CaseInvestigationReason As Lookup.CaseInvestigationReason
        Get
            ' An Integer compared with Nothing is compared with 0, so an ID of 0 leaves the reason
            ' Nothing. Any other ID must match exactly one configured reason, because Single
            ' throws on none or several. The result is cached, so a later direct change to the ID
            ' does not reload it.
            If m_CaseInvestigationReason Is Nothing AndAlso ctCaseInvestigationReasonID <> Nothing Then
                m_CaseInvestigationReason = (From _Item As Lookup.CaseInvestigationReason In Configuration.Current.CaseInvestigationReasons
                                        Where _Item.ID = Me.ctCaseInvestigationReasonID).Single
            End If
            Return m_CaseInvestigationReason
        End Get
        Set(value As Lookup.CaseInvestigationReason)
            m_CaseInvestigationReason = value
            ' The value must not be Nothing, because its ID is copied into
            ' ctCaseInvestigationReasonID to keep the two in agreement.
            Me.ctCaseInvestigationReasonID = value.ID
        End Set
    End Property
    Private m_CaseInvestigationReason As Lookup.CaseInvestigationReason

    Private _CaseInvestigators As ICollection(Of CaseInvestigator)
    <DataMember> _
    Public Overridable Property CaseInvestigators As ICollection(Of CaseInvestigator)
        Get
            If Me._CaseInvestigators Is Nothing Then
                Dim newCollection As FixupCollection(Of CaseInvestigator) = New FixupCollection(Of CaseInvestigator)()
                ' The handler is attached when the collection is first created, so investigators
                ' added through the getter are fixed up.
                AddHandler newCollection.CollectionChanged, AddressOf FixupCaseInvestigators
                Me._CaseInvestigators = newCollection
            End If

            Return Me._CaseInvestigators
        End Get
        Set(value As ICollection(Of CaseInvestigator))
            ' Assigning the same collection again does nothing. Otherwise the handler moves from
            ' the old collection to the new one, so changes to a discarded collection no longer
            ' touch its investigators. A collection that is not a FixupCollection gets no fixup.
            If Not (Object.ReferenceEquals(Me._CaseInvestigators, value)) Then
                Dim _oldValue As FixupCollection(Of CaseInvestigator) = TryCast(Me._CaseInvestigators, FixupCollection(Of CaseInvestigator))

                If (_oldValue IsNot Nothing) Then
                    RemoveHandler _oldValue.CollectionChanged, AddressOf FixupCaseInvestigators
                End If

                Me._CaseInvestigators = value
                Dim newCollection As FixupCollection(Of CaseInvestigator) = TryCast(value, FixupCollection(Of CaseInvestigator))

                If (newCollection IsNot Nothing) Then
                    AddHandler newCollection.CollectionChanged, AddressOf FixupCaseInvestigators
                End If
            End If
        End Set
    End Property

    Private Sub FixupCaseInvestigators(sender As Object, e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each _investigator As CaseInvestigator In e.NewItems
                _investigator.CaseInvestigation = Me
            Next
        End If

        ' A removed investigator is detached only if it still points here, so one already moved to
        ' another investigation keeps its new link. An event with no NewItems or OldItems, such as
        ' a Reset, changes nothing.
        If e.OldItems IsNot Nothing Then
            For Each _investigator As CaseInvestigator In e.OldItems
                If Object.ReferenceEquals(_investigator.CaseInvestigation, Me) Then
                    _investigator.CaseInvestigation = Nothing
                End If
            Next
        End If
    End Sub

    'Static members to save caseInvestigation
    Public Shared Function Save(_CaseInvestigation As CaseInvestigation) As Integer
        Dim _FamilyDataService As IFamilyDataService = DataServicesFactory.GetFamilyDataservice
        Return _FamilyDataService.SaveCaseInvestigation(_CaseInvestigation)
    End Function

    Public Shared Function GetInvestigators(_CaseInvestigationID As Integer) As List(Of CaseInvestigator)
        Dim _FamilyDataService As IFamilyDataService = DataServicesFactory.GetFamilyDataservice
        Return _FamilyDataService.GetCaseInvestigators(_CaseInvestigationID)
    End Function

End Class
