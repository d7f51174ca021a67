' Describes whose EBT cards to look up and which cards to include, for one family, one foster
' child, one mock participant or one card status change request. Every public constructor chains
' to the private constructor, which sets the two include flags and reads IsSynchronization from
' the current system configuration. Each constructor then calls one Set helper to fill in the
' identifiers. The functions in EBTCardIssuanceFilterExtensions read these fields to work out the
' kind of search and whether reference or remote data is wanted.
Imports System.Runtime.Serialization
Imports Tormevo.Utility

<Serializable, DataContract> _
Public Class EBTCardIssuanceFilter

    <DataMember>
    Public Property FamilyID As Integer?

    <DataMember>
    Public Property FamilyIdentifier As String

    <DataMember>
    Public Property FosterIndividualID As Integer?

    <DataMember>
    Public Property MockParticipantID As Integer?

    ''' <summary>
    ''' The parameterless constructor sets both include flags to True, and any other constructor
    ''' sets them to the values it is given.
    ''' </summary>
    <DataMember>
    Public Property IncludeIssuedCards As Boolean

    <DataMember>
    Public Property IncludeDeactivatedCards As Boolean

    ''' <summary>
    ''' Taken from configuration when the filter is built, and forced to False for a filter built
    ''' from a status change request.
    ''' </summary>
    <DataMember>
    Public Property IsSynchronization As Boolean

    ''' <summary>
    ''' Sets no identifier, so IsFamilySearch, IsFosterIndividualSearch and IsMockParticipantSearch
    ''' all return False for this filter.
    ''' </summary>
    Public Sub New()
        Me.New(True, True)
    End Sub

    Private Sub New(includeIssuedCards As Boolean, includeDeactivatedCards As Boolean)
        Me.IncludeIssuedCards = includeIssuedCards
        Me.IncludeDeactivatedCards = includeDeactivatedCards
        ' The setting is read once here, so a configuration change made later does not affect a
        ' filter that already exists.
        Me.IsSynchronization = SystemConfiguration.Current.IsEBTEnabled
    End Sub

    Public Sub New(family As Family, includeIssuedCards As Boolean, includeDeactivatedCards As Boolean)
        Me.New(includeIssuedCards, includeDeactivatedCards)
        Me.SetFamily(family)
    End Sub

    Public Sub New(individual As Individual, includeIssuedCards As Boolean, includeDeactivatedCards As Boolean)
        Me.New(includeIssuedCards, includeDeactivatedCards)
        Me.SetIndividual(individual)
    End Sub

    Public Sub New(mockParticipant As MockParticipant, includeIssuedCards As Boolean, includeDeactivatedCards As Boolean)
        Me.New(includeIssuedCards, includeDeactivatedCards)
        Me.SetMockParticipant(mockParticipant)
    End Sub

    Public Sub New(request As EBTCardStatusChangeRequest)
        ' This order is needed: SetCardStatusChangeRequest must run after the private constructor
        ' so that its IsSynchronization = False replaces the configured value.
        Me.New(True, True)
        Me.SetCardStatusChangeRequest(request)
    End Sub

    Private Sub SetFamily(family As Family)
        ' A Nothing family leaves both identifiers unset.
        If family IsNot Nothing Then
            Me.FamilyID = family.ID
            Me.FamilyIdentifier = family.WicId
        End If
    End Sub

    Private Sub SetIndividual(individual As Individual)
        If individual IsNot Nothing Then
            ' A foster child is looked up by its own ParticipantID and ID, and FamilyID is cleared
            ' so that IsFamilySearch returns False for it.
            If individual.IsFosterChild Then
                Me.FamilyIdentifier = individual.ParticipantID
                Me.FosterIndividualID = individual.ID
                Me.FamilyID = Nothing
            Else
                ' If a child who is not a foster child has no Family, no identifiers are set.
                Me.SetFamily(individual.Family)
            End If
        End If
    End Sub

    Private Sub SetMockParticipant(mockParticipant As MockParticipant)
        If mockParticipant IsNot Nothing Then
            Me.FamilyIdentifier = mockParticipant.FamilyIdentifier
            Me.MockParticipantID = mockParticipant.ID
        End If
    End Sub

    Private Sub SetCardStatusChangeRequest(request As EBTCardStatusChangeRequest)
        If request IsNot Nothing Then
            ' Copies all four identifiers as they are, so more than one search predicate can
            ' return True at once.
            Me.FamilyIdentifier = request.FamilyIdentifier
            Me.FamilyID = request.FamilyID
            Me.FosterIndividualID = request.FosterIndividualID
            Me.MockParticipantID = request.MockParticipantID
        End If

        ' Runs even when request is Nothing.
        Me.IsSynchronization = False
    End Sub
End Class

Public Module EBTCardIssuanceFilterExtensions

    ''' <summary>
    ''' GetValueOrDefault turns Nothing into 0, so an ID that is unset, 0 or negative does not
    ''' count. For example, FamilyID = 0 returns False.
    ''' </summary>
    Public Function IsFamilySearch(filter As EBTCardIssuanceFilter) As Boolean
        Return filter IsNot Nothing AndAlso filter.FamilyID.GetValueOrDefault() > 0
    End Function

    Public Function IsFosterIndividualSearch(filter As EBTCardIssuanceFilter) As Boolean
        Return filter IsNot Nothing AndAlso filter.FosterIndividualID.GetValueOrDefault() > 0
    End Function

    Public Function IsMockParticipantSearch(filter As EBTCardIssuanceFilter) As Boolean
        Return filter IsNot Nothing AndAlso filter.MockParticipantID.GetValueOrDefault() > 0
    End Function

    ''' <summary>
    ''' True only when all three flags are True, so it always returns False for a filter built from
    ''' a status change request.
    ''' </summary>
    Public Function IncludeReferenceData(filter As EBTCardIssuanceFilter) As Boolean
        Return filter IsNot Nothing AndAlso filter.IsSynchronization AndAlso filter.IncludeIssuedCards AndAlso filter.IncludeDeactivatedCards
    End Function

    ''' <summary>
    ''' Depends only on IsSynchronization, so unlike IncludeReferenceData it ignores the two include
    ''' flags.
    ''' </summary>
    Public Function IncludeRemoteData(filter As EBTCardIssuanceFilter) As Boolean
        Return filter IsNot Nothing AndAlso filter.IsSynchronization
    End Function

End Module
