' Represents a request to unlock an EBT card's PIN. It holds the card number, the issuance ID, a
' clinic ID and the family or foster-child identifier. The constructor derives these from optional
' clinic, family and individual objects, and an extension produces a one-line summary that names
' the card.
Imports System.Text

<Serializable> _
<Runtime.Serialization.DataContract()> _
Public Class EBTUnlockPINRequest

    <Runtime.Serialization.DataMember()> _
    Property ClinicID As Int32?

    <Runtime.Serialization.DataMember()> _
    Property CardIssuanceID As Integer

    <Runtime.Serialization.DataMember()> _
    Property CardNumber As String

    <Runtime.Serialization.DataMember()> _
    Property FamilyIdentifier As String

    Public Sub New()
        ' CardIssuanceID:=Nothing becomes 0, and ClinicID and FamilyIdentifier stay Nothing.
        Me.New(CardNumber:=Nothing, clinic:=Nothing, family:=Nothing, individual:=Nothing, CardIssuanceID:=Nothing)
    End Sub

    Public Sub New(ByVal CardNumber As String,
                   ByVal clinic As Clinic,
                   ByVal family As Family,
                   ByVal individual As Individual,
                   ByVal CardIssuanceID As Integer)
        Me.CardNumber = CardNumber
        Me.CardIssuanceID = CardIssuanceID

        If clinic IsNot Nothing Then Me.ClinicID = clinic.ID

        If family IsNot Nothing Then
            ' An explicit clinic takes precedence. The family's ClinicID is used only when no
            ' clinic is given.
            If clinic Is Nothing Then Me.ClinicID = family.ClinicID
            Me.FamilyIdentifier = family.WicId
        End If

        ' A foster child's ParticipantID replaces the family WicId even when a family was
        ' supplied. With no family, a foster child still supplies the identifier.
        If (individual IsNot Nothing) AndAlso (individual.IsFosterChild) Then
            Me.FamilyIdentifier = individual.ParticipantID
        End If
    End Sub
End Class

Public Module EBTUnlockPINRequestExtensions
    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetRequestString(request As EBTUnlockPINRequest) As String
        Dim sb As New StringBuilder

        If request IsNot Nothing Then
            sb.AppendLine(String.Format("Unlock the PIN for card number {0}.", request.CardNumber))
        End If

        ' A Nothing request yields an empty string.
        Return sb.ToString()
    End Function
End Module
