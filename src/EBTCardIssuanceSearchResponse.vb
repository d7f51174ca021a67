' Holds the card issuances (each paired with a card number string) and the card deactivations
' returned by a search, and narrows them to the records tied to one card status change request.
' FilterBy builds a new response from GetCardIssuances and GetCardDeactivations, and both of these
' rely on the two matching helpers. An issuance request is matched to the nearest issuance for the
' card and pulls in that issuance's deactivations. A deactivation request is matched to the
' nearest deactivation and pulls in the issuance it belongs to. Either list may be Nothing, so
' each reader checks HasCardIssuances or HasCardDeactivations before touching it.
Imports System.Runtime.Serialization

<Serializable()>
<DataContract()>
Public Class EBTCardIssuanceSearchResponse
    ''' <summary>
    ''' Item1 is the card number compared with the request's EBTCardNumber, and Item2 is the
    ''' issuance record.
    ''' </summary>
    <DataMember>
    Public Property CardIssuances As List(Of Tuple(Of String, CardIssuance))
    <DataMember>
    Public Property CardDeactivations As List(Of CardDeactivation)

    ''' <summary>
    ''' True when each list is either Nothing or empty.
    ''' </summary>
    Public Function IsEmpty() As Boolean
        Return HasCardIssuances() = False AndAlso HasCardDeactivations() = False
    End Function

    Public Function HasCardIssuances() As Boolean
        Return CardIssuances IsNot Nothing AndAlso CardIssuances.Any
    End Function

    Public Function HasCardDeactivations() As Boolean
        Return CardDeactivations IsNot Nothing AndAlso CardDeactivations.Any
    End Function

    ''' <summary>
    ''' Collects transaction IDs from issuances first and then from deactivations, and a list that
    ''' is Nothing contributes nothing.
    ''' </summary>
    Public Function InventoryTransactionIDs() As List(Of Integer)
        Dim ids As New List(Of Integer)
        If HasCardIssuances() Then
            ids.MergeRange(CardIssuances.Select(Function(ci) ci.Item2.InventoryTransactionID))
        End If
        If HasCardDeactivations() Then
            ids.MergeRange(CardDeactivations.Select(Function(ci) ci.InventoryTransactionID))
        End If
        Return ids
    End Function

    ''' <summary>
    ''' Null, zero and negative IDs are skipped, so a record with a FosterIndividualID of 0 adds
    ''' nothing; the next three methods use the same filter.
    ''' </summary>
    Public Function FosterIndividualIDs() As List(Of Integer)
        Dim ids As New List(Of Integer)
        If HasCardIssuances() Then
            ids.MergeRange(CardIssuances.Where(Function(ci) ci.Item2.FosterIndividualID.GetValueOrDefault > 0).Select(Function(ci) ci.Item2.FosterIndividualID.Value))
        End If
        If HasCardDeactivations() Then
            ids.MergeRange(CardDeactivations.Where(Function(ci) ci.FosterIndividualID.GetValueOrDefault > 0).Select(Function(ci) ci.FosterIndividualID.Value))
        End If
        Return ids
    End Function

    Public Function MockParticipantIDs() As List(Of Integer)
        Dim ids As New List(Of Integer)
        If HasCardIssuances() Then
            ids.MergeRange(CardIssuances.Where(Function(ci) ci.Item2.MockParticipantID.GetValueOrDefault > 0).Select(Function(ci) ci.Item2.MockParticipantID.Value))
        End If
        If HasCardDeactivations() Then
            ids.MergeRange(CardDeactivations.Where(Function(ci) ci.MockParticipantID.GetValueOrDefault > 0).Select(Function(ci) ci.MockParticipantID.Value))
        End If
        Return ids
    End Function

    ''' <summary>
    ''' Reads only from issuances, as ProxyIDs does, and never looks at deactivations.
    ''' </summary>
    Public Function ParentGuardianCareTakerIDs() As List(Of Integer)
        Dim ids As New List(Of Integer)
        If HasCardIssuances() Then
            ids.MergeRange(CardIssuances.Where(Function(ci) ci.Item2.ParentGuardianCareTakerID.GetValueOrDefault > 0).Select(Function(ci) ci.Item2.ParentGuardianCareTakerID.Value))
        End If
        Return ids
    End Function

    Public Function ProxyIDs() As List(Of Integer)
        Dim ids As New List(Of Integer)
        If HasCardIssuances() Then
            ids.MergeRange(CardIssuances.Where(Function(ci) ci.Item2.ProxyID.GetValueOrDefault > 0).Select(Function(ci) ci.Item2.ProxyID.Value))
        End If
        Return ids
    End Function

    ''' <summary>
    ''' Returns a new response and leaves this instance's lists unchanged.
    ''' </summary>
    Public Function FilterBy(request As EBTCardStatusChangeRequest) As EBTCardIssuanceSearchResponse
        Return New EBTCardIssuanceSearchResponse() With {.CardIssuances = GetCardIssuances(request), .CardDeactivations = GetCardDeactivations(request)}
    End Function

    Private Function GetMatchingIssuance(request As EBTCardStatusChangeRequest) As Tuple(Of String, CardIssuance)
        If request.IsIssuance() AndAlso HasCardIssuances() Then
            ' Keeps issuances for the same card whose CreatedDate is within 20 hour boundaries of
            ' the status date, then takes the one nearest in seconds. For example, an issuance
            ' created at 10:00 against a request at 10:40 counts as 0 hours and qualifies.
            Return CardIssuances.Where(Function(ci) ci.Item1 = request.EBTCardNumber AndAlso Math.Abs(DateDiff(DateInterval.Hour, ci.Item2.CreatedDate, request.CardStatusDate)) <= 20).OrderBy(Function(ci) Math.Abs(DateDiff(DateInterval.Second, ci.Item2.CreatedDate, request.CardStatusDate))).Select(Function(ci) ci).Distinct.FirstOrDefault
        End If
        Return Nothing
    End Function

    Private Function GetCardIssuances(request As EBTCardStatusChangeRequest) As List(Of Tuple(Of String, CardIssuance))
        Dim issuances As New List(Of Tuple(Of String, CardIssuance))
        If request.IsIssuance Then
            Dim ci As Tuple(Of String, CardIssuance) = GetMatchingIssuance(request)
            If ci IsNot Nothing Then issuances.Add(ci)
        End If
        ' For a deactivation request, adds the issuance that the matched deactivation points to
        ' through CardIssuanceID.
        If request.IsDeactivation AndAlso HasCardIssuances() Then
            Dim matchingDeactivation As CardDeactivation = GetMatchingDeactivation(request)
            If matchingDeactivation IsNot Nothing Then issuances.AddRange(CardIssuances.Where(Function(ci) ci.Item2.ID = matchingDeactivation.CardIssuanceID).Select(Function(ci) ci).Distinct)
        End If
        Return issuances
    End Function

    Private Function GetMatchingDeactivation(request As EBTCardStatusChangeRequest) As CardDeactivation
        If request.IsDeactivation AndAlso HasCardIssuances() AndAlso HasCardDeactivations() Then
            ' Joins each issuance to its deactivations by issuance ID, then keeps pairs with the
            ' same card, the same reason and a CreatedDate within 20 seconds; a null request
            ' reason is compared as 0. A deactivation at 10:00:00 against a request at 10:00:25
            ' differs by 25 seconds and is dropped. The closest remaining deactivation wins.
            Return CardIssuances.Join(CardDeactivations, Function(ci) ci.Item2.ID, Function(cd) cd.CardIssuanceID, Function(ci, cd) New With {ci, cd}).Where(Function(a) a.ci.Item1 = request.EBTCardNumber AndAlso a.cd.lkDeactivateReasonID = If(request.CardStatusReasonID, 0) AndAlso Math.Abs(DateDiff(DateInterval.Second, a.cd.CreatedDate, request.CardStatusDate)) <= 20).OrderBy(Function(a) Math.Abs(DateDiff(DateInterval.Second, a.cd.CreatedDate, request.CardStatusDate))).Select(Function(a) a.cd).Distinct.FirstOrDefault
        End If
        Return Nothing
    End Function

    Private Function GetCardDeactivations(request As EBTCardStatusChangeRequest) As List(Of CardDeactivation)
        Dim deactivations As New List(Of CardDeactivation)
        ' For an issuance request, includes each deactivation that references the matched
        ' issuance.
        If request.IsIssuance AndAlso HasCardDeactivations() Then
            Dim matchingIssuance As Tuple(Of String, CardIssuance) = GetMatchingIssuance(request)
            If matchingIssuance IsNot Nothing Then deactivations.AddRange(CardDeactivations.Where(Function(cd) cd.CardIssuanceID = matchingIssuance.Item2.ID).Select(Function(cd) cd).Distinct)
        End If
        If request.IsDeactivation Then
            Dim matchingDeactivation As CardDeactivation = GetMatchingDeactivation(request)
            If matchingDeactivation IsNot Nothing Then deactivations.Add(matchingDeactivation)
        End If
        Return deactivations
    End Function

End Class
