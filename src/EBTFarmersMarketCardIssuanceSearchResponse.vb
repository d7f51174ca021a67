' Holds the results of a farmers-market card search: card issuances, each paired with a
' card-number string, and card deactivations. Helper methods pull ID lists out of both sets.
' FilterBy narrows the response to the records tied to one status-change request. For an issuance
' request, it finds the nearest issuance on that card created within 20 seconds and adds the
' deactivations that point at it. For a deactivation request, it finds the nearest matching
' deactivation through its issuance and adds that issuance. The Has checks guard every query, so a
' list that is Nothing or empty yields empty results.
Imports System.Runtime.Serialization
Imports Tormevo.Utilities.Interfaces

<Serializable, DataContract>
Public Class EBTFarmersMarketCardIssuanceSearchResponse
    ''' <summary>
    ''' Item1 is the string compared with the request's card number during matching, and Item2 is
    ''' the issuance record itself.
    ''' </summary>
    <DataMember>
    Public Property CardIssuances As List(Of Tuple(Of String, FarmersMarketCardIssuance))
    <DataMember>
    Public Property CardDeactivations As List(Of FarmersMarketCardDeactivation)

    ''' <summary>
    ''' True when both lists are Nothing or empty, as happens after FilterBy finds no match.
    ''' </summary>
    Public Function IsEmpty() As Boolean
        Return Not HasCardIssuances AndAlso Not HasCardDeactivations
    End Function

    Public Function HasCardIssuances() As Boolean
        Return CardIssuances IsNot Nothing AndAlso CardIssuances.Any
    End Function

    Public Function HasCardDeactivations() As Boolean
        Return CardDeactivations IsNot Nothing AndAlso CardDeactivations.Any
    End Function

    ''' <summary>
    ''' Issuance IDs are merged first, then deactivation IDs. A list that is Nothing or empty is
    ''' skipped.
    ''' </summary>
    Public Function InventoryTransactionIDs() As List(Of Integer)
        Dim result As New List(Of Integer)

        If HasCardIssuances() Then
            result.MergeRange(CardIssuances.Select(Function(ci) ci.Item2.InventoryTransactionID))
        End If

        If HasCardDeactivations() Then
            result.MergeRange(CardDeactivations.Select(Function(ci) ci.InventoryTransactionID))
        End If

        Return result
    End Function

    ''' <summary>
    ''' Only positive IDs are kept. A null ID turns into 0 through GetValueOrDefault and fails the
    ''' filter, so .Value is never read on an empty Nullable.
    ''' </summary>
    Public Function FosterIndividualIDs() As List(Of Integer)
        Dim result As New List(Of Integer)

        If HasCardIssuances() Then
            result.MergeRange(CardIssuances.Where(Function(ci) ci.Item2.FosterIndividualID.GetValueOrDefault > 0).Select(Function(ci) ci.Item2.FosterIndividualID.Value))
        End If

        If HasCardDeactivations() Then
            result.MergeRange(CardDeactivations.Where(Function(ci) ci.FosterIndividualID.GetValueOrDefault > 0).Select(Function(ci) ci.FosterIndividualID.Value))
        End If

        Return result
    End Function

    Public Function MockParticipantIDs() As List(Of Integer)
        Dim result As New List(Of Integer)

        If HasCardIssuances() Then
            result.MergeRange(CardIssuances.Where(Function(ci) ci.Item2.MockParticipantID.GetValueOrDefault > 0).Select(Function(ci) ci.Item2.MockParticipantID.Value))
        End If

        If HasCardDeactivations() Then
            result.MergeRange(CardDeactivations.Where(Function(ci) ci.MockParticipantID.GetValueOrDefault > 0).Select(Function(ci) ci.MockParticipantID.Value))
        End If

        Return result
    End Function

    ''' <summary>
    ''' Draws only from issuances. Deactivations are not consulted here or in ProxyIDs.
    ''' </summary>
    Public Function ParentGuardianCareTakerIDs() As List(Of Integer)
        Dim result As New List(Of Integer)

        If HasCardIssuances() Then
            result.MergeRange(CardIssuances.Where(Function(ci) ci.Item2.ParentGuardianCareTakerID.GetValueOrDefault > 0).Select(Function(ci) ci.Item2.ParentGuardianCareTakerID.Value))
        End If

        Return result
    End Function

    Public Function ProxyIDs() As List(Of Integer)
        Dim result As New List(Of Integer)

        If HasCardIssuances() Then
            result.MergeRange(CardIssuances.Where(Function(ci) ci.Item2.ProxyID.GetValueOrDefault > 0).Select(Function(ci) ci.Item2.ProxyID.Value))
        End If

        Return result
    End Function

    ''' <summary>
    ''' Builds a new response and leaves this one's lists untouched. Both helpers always return a
    ''' list that is not Nothing, possibly empty.
    ''' </summary>
    Public Function FilterBy(request As EBTCardStatusChangeRequest) As EBTFarmersMarketCardIssuanceSearchResponse
        Dim result As New EBTFarmersMarketCardIssuanceSearchResponse()

        result.CardIssuances = GetCardIssuances(request)
        result.CardDeactivations = GetCardDeactivations(request)

        Return result
    End Function

    Private Function GetMatchingIssuance(ByVal request As EBTCardStatusChangeRequest) As Tuple(Of String, FarmersMarketCardIssuance)
        ' Get matching issuance, since we can't link it to a deactivation any other way. We assume that the request date is the same day as issuance,
        '   and nearest to issuance, to account for any elapsed time.
        If request.IsIssuance AndAlso HasCardIssuances() Then
            ' Example: two issuances on the same card were created at 12:00:00 and 12:00:12, and
            ' the request is dated 12:00:15. Their differences are 15 and 3 seconds, so both pass
            ' the 20-second window. Ordering ascending returns the 12:00:12 issuance. With no
            ' candidates, FirstOrDefault gives Nothing.
            Return CardIssuances.Where(Function(ci) ci.Item1 = request.EBTCardNumber AndAlso
                                                       Math.Abs(DateDiff(DateInterval.Second, ci.Item2.CreatedDate, request.CardStatusDate)) <= 20).OrderBy(Function(ci) Math.Abs(DateDiff(DateInterval.Second, ci.Item2.CreatedDate, request.CardStatusDate))).Select(Function(ci) ci).Distinct().FirstOrDefault()
        End If

        Return Nothing
    End Function

    Private Function GetCardIssuances(ByVal request As EBTCardStatusChangeRequest) As List(Of Tuple(Of String, FarmersMarketCardIssuance))
        Dim result As New List(Of Tuple(Of String, FarmersMarketCardIssuance))

        If request.IsIssuance() Then
            Dim match = GetMatchingIssuance(request)
            If match IsNot Nothing Then
                result.Add(match)
            End If
        End If

        ' For a deactivation request, the issuance is found by matching its ID to the matched
        ' deactivation's CardIssuanceID. Distinct drops repeated entries.
        If request.IsDeactivation() AndAlso HasCardIssuances() Then
            Dim matchedDeactivation = GetMatchingDeactivation(request)
            If matchedDeactivation IsNot Nothing Then
                result.AddRange(CardIssuances.Where(Function(ci) ci.Item2.ID = matchedDeactivation.CardIssuanceID).Select(Function(ci) ci).Distinct())
            End If
        End If

        Return result
    End Function

    Private Function GetMatchingDeactivation(ByVal request As EBTCardStatusChangeRequest) As FarmersMarketCardDeactivation
        ' Find the matching Deactivation by linking to its issuance 
        If request.IsDeactivation() AndAlso HasCardIssuances() AndAlso HasCardDeactivations() Then
            ' The join pairs each deactivation with its issuance, because the card number lives
            ' only on the issuance tuple. A null CardStatusReasonID is compared as 0. The
            ' 20-second window is measured from the deactivation's CreatedDate, and the closest
            ' one wins.
            Return (From ci In CardIssuances
                    Join cd In CardDeactivations On ci.Item2.ID Equals cd.CardIssuanceID
                    Where ci.Item1 = request.EBTCardNumber AndAlso
                          cd.lkDeactivateReasonID = If(request.CardStatusReasonID, 0) AndAlso
                          Math.Abs(DateDiff(DateInterval.Second, cd.CreatedDate, request.CardStatusDate)) <= 20).OrderBy(Function(a) Math.Abs(DateDiff(DateInterval.Second, a.cd.CreatedDate, request.CardStatusDate))).Select(Function(a) a.cd).Distinct.FirstOrDefault()
        End If

        Return Nothing
    End Function

    Private Function GetCardDeactivations(ByVal request As EBTCardStatusChangeRequest) As List(Of FarmersMarketCardDeactivation)
        Dim result As New List(Of FarmersMarketCardDeactivation)

        ' Every deactivation recorded against the matched issuance is returned, however far its
        ' date lies from the request date.
        If request.IsIssuance AndAlso HasCardDeactivations() Then
            Dim matchingIssuance = GetMatchingIssuance(request)
            If matchingIssuance IsNot Nothing Then
                result.AddRange((From cd In CardDeactivations
                                 Where cd.CardIssuanceID = matchingIssuance.Item2.ID).Select(Function(cd) cd).Distinct())
            End If
        End If

        ' A deactivation request contributes at most the single nearest deactivation.
        If request.IsDeactivation Then
            Dim match = GetMatchingDeactivation(request)
            If match IsNot Nothing Then
                result.Add(match)
            End If
        End If

        Return result
    End Function

End Class
