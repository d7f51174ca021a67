' Represents a request to replace an EBT card. The old card number and the household data go to
' the base issuance request. This class adds the new card number, the existing issuance ID and an
' optional status reason. Each constructor first runs the base constructor, then sets
' CardStatusDate to the current time. A widening conversion turns the request into an
' EBTUpdateCardStatusRequest, and an extension builds a one-line summary that looks up the reason
' name in the configured deactivation reasons.
Imports System.Text

<Serializable> _
<Runtime.Serialization.DataContract()> _
Public Class EBTCardReplacementRequest
    Inherits EBTCardIssuanceRequest

    <Runtime.Serialization.DataMember()> _
    Property CardIssuanceID As Integer

    <Runtime.Serialization.DataMember()> _
    Property NewCardNumber As String

    <Runtime.Serialization.DataMember()> _
    Public Property CardStatusReasonID As Short?

    Public Sub New()
        ' CardIssuanceID:=Nothing arrives as 0 because the parameter is an Integer. The chained
        ' constructor still sets CardStatusDate to the current time.
        Me.New(CardNumber:=Nothing, NewCardNumber:=Nothing, clinic:=Nothing, family:=Nothing, individual:=Nothing, guardian:=Nothing, proxy:=Nothing, CardIssuanceID:=Nothing, CardStatusReasonID:=Nothing)
    End Sub

    Public Sub New(ByVal CardNumber As String,
                   ByVal NewCardNumber As String,
                   ByVal clinic As Clinic,
                   ByVal family As Family,
                   ByVal individual As Individual,
                   ByVal guardian As ParentGuardianCareTaker,
                   ByVal proxy As Proxy,
                   ByVal CardIssuanceID As Integer,
                   ByVal CardStatusReasonID As Short?)
        MyBase.New(CardNumber, clinic, family, individual, guardian, proxy)

        Me.NewCardNumber = NewCardNumber
        Me.CardIssuanceID = CardIssuanceID

        ' The base constructor has already run by this point, so this timestamp replaces any value
        ' the base set for CardStatusDate.
        Me.CardStatusDate = TormevoDateTime.Now
        Me.CardStatusReasonID = CardStatusReasonID
    End Sub

    Public Sub New(ByVal CardNumber As String,
                   ByVal NewCardNumber As String,
                   ByVal clinic As Clinic,
                   ByVal mockParticipant As MockParticipant,
                   ByVal CardIssuanceID As Integer,
                   ByVal CardStatusReasonID As Short?)
        ' This is the mock-participant path. Only the card number, clinic and mock participant go
        ' to the base, so the family, individual, guardian and proxy data are whatever the base
        ' sets for a mock participant.
        MyBase.New(CardNumber, clinic, mockParticipant)

        Me.NewCardNumber = NewCardNumber
        Me.CardIssuanceID = CardIssuanceID

        'Data for use in Mock Participant Card Processing rules
        Me.CardStatusDate = TormevoDateTime.Now
        Me.CardStatusReasonID = CardStatusReasonID
    End Sub

    ''' <summary>
    ''' Because the conversion is widening, it is implicit. A Nothing request converts to Nothing
    ''' instead of throwing.
    ''' </summary>
    Public Shared Widening Operator CType(request As EBTCardReplacementRequest) As EBTUpdateCardStatusRequest
        If request Is Nothing Then
            Return Nothing
        Else
            ' Clinic is passed as Nothing and ClinicID is copied afterwards, so the result keeps
            ' the source's clinic ID without a Clinic object. NewCardNumber is not carried over.
            Dim updateCardStatusRequest As New EBTUpdateCardStatusRequest(CardNumber:=request.CardNumber,
                                                                          clinic:=Nothing,
                                                                          CardIssuanceID:=request.CardIssuanceID,
                                                                          CardStatusReasonID:=request.CardStatusReasonID)
            updateCardStatusRequest.ClinicID = request.ClinicID

            Return updateCardStatusRequest
        End If
    End Operator

End Class

Public Module EBTCardReplacementRequestExtensions
    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetRequestString(request As EBTCardReplacementRequest) As String
        Dim sb As New StringBuilder

        If request IsNot Nothing Then
            Dim reasonName As String = "Unknown"

            If request.CardStatusReasonID.HasValue Then
                ' HasValue has been checked, so CInt always sees a value. For example, a reason ID
                ' of 3 with no configured entry of ID 3 makes FirstOrDefault return Nothing, and
                ' reasonName stays "Unknown".
                Dim reason As Lookup.DeactivateReason = Configuration.Current.DeactivateReason _
                                                                      .FirstOrDefault(Function(r) r.ID = CInt(request.CardStatusReasonID))

                If reason IsNot Nothing Then
                    reasonName = reason.Name
                End If
            End If

            sb.AppendLine(String.Format("Replace card number {0} with {1} using a reason of {2}.", request.CardNumber, request.NewCardNumber, reasonName))
        End If

        ' A Nothing request yields an empty string. Otherwise the result is one line that ends
        ' with a line break from AppendLine.
        Return sb.ToString()
    End Function
End Module
