' Represents a card status change that is identified by family, foster individual or mock
' participant. It also carries the card number, status date, status type and optional reason. The
' filter constructor copies only the four identifying fields from an EBTCardIssuanceFilter, so the
' caller must set the card, date, type and reason. Extensions classify the request as an issuance
' or a deactivation by comparing CardStatusTypeID with the Active and Inactive card status types,
' and build a one-line summary.
Imports System.Text

<Serializable> _
<Runtime.Serialization.DataContract()> _
Public Class EBTCardStatusChangeRequest
    <Runtime.Serialization.DataMember()> _
    Public Property FamilyID As Int32?

    <Runtime.Serialization.DataMember()> _
    Public Property FamilyIdentifier As String

    <Runtime.Serialization.DataMember()> _
    Public Property FosterIndividualID As Int32?

    <Runtime.Serialization.DataMember()> _
    Public Property MockParticipantID As Int32?

    <Runtime.Serialization.DataMember()> _
    Public Property EBTCardNumber As String

    <Runtime.Serialization.DataMember()> _
    Public Property CardStatusDate As DateTime

    <Runtime.Serialization.DataMember()> _
    Public Property CardStatusTypeID As Short

    <Runtime.Serialization.DataMember()> _
    Public Property CardStatusReasonID As Short?

    Public Sub New()
    End Sub

    ''' <summary>
    ''' A Nothing filter leaves every identifier at Nothing.
    ''' </summary>
    Public Sub New(ByVal filter As EBTCardIssuanceFilter)
        SetFilter(filter)
    End Sub

    Private Sub SetFilter(ByVal filter As EBTCardIssuanceFilter)
        If filter IsNot Nothing Then
            Me.FamilyID = filter.FamilyID
            Me.FamilyIdentifier = filter.FamilyIdentifier
            Me.FosterIndividualID = filter.FosterIndividualID
            Me.MockParticipantID = filter.MockParticipantID
        End If
    End Sub
End Class

Public Module EBTCardStatusChangeRequestExtensions
    <System.Runtime.CompilerServices.Extension()> _
    Public Function IsIssuance(request As EBTCardStatusChangeRequest) As Boolean
        ' Both classifiers return False for a Nothing request. A status type that is neither
        ' Active nor Inactive also makes both return False.
        Return (request IsNot Nothing) AndAlso (request.CardStatusTypeID = Tormevo.Net.Services.EBT.BalanceInquiry.CardStatusType.Active)
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function IsDeactivation(request As EBTCardStatusChangeRequest) As Boolean
        Return (request IsNot Nothing) AndAlso (request.CardStatusTypeID = Tormevo.Net.Services.EBT.BalanceInquiry.CardStatusType.Inactive)
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetRequestString(request As EBTCardStatusChangeRequest) As String
        Dim sb As New StringBuilder

        If request IsNot Nothing Then
            Dim reasonName As String = "Unknown"

            ' The reason is resolved the same way as for card replacement. An empty or unmatched
            ' CardStatusReasonID leaves "Unknown".
            If request.CardStatusReasonID.HasValue Then
                Dim reason As Lookup.DeactivateReason = Configuration.Current.DeactivateReason _
                                                                      .FirstOrDefault(Function(r) r.ID = CInt(request.CardStatusReasonID))

                If reason IsNot Nothing Then
                    reasonName = reason.Name
                End If
            End If

            ' The status shown is the reason name, not CardStatusTypeID, which does not appear in
            ' the summary. A Nothing request returns an empty string.
            sb.AppendLine(String.Format("Change the status of card number {0} to {1}.", request.EBTCardNumber, reasonName))
        End If

        Return sb.ToString()
    End Function
End Module
