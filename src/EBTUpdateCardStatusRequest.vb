' Builds a serializable request to change an EBT card's status, and describes it in plain English.
' The constructor stamps the request with the current time and records the clinic when one is
' given. It also derives the status type from whether a reason was supplied. The extension method
' turns the reason ID into a readable name for display.
Imports System.Runtime.Serialization
Imports System.Text
Imports Tormevo.Framework.Formatting
<Serializable()>
<DataContract()>
Public Class EBTUpdateCardStatusRequest
    <DataMember()> Public Property ClinicID As Integer?
    <DataMember()> Public Property CardIssuanceID As Integer
    <DataMember()> Public Property CardNumber As String
    <DataMember()> Public Property CardStatusDate As Date?
    ''' <summary>
    ''' Set by the constructor to 2 when a positive reason is given, otherwise 1.
    ''' </summary>
    <DataMember()> Public Property CardStatusTypeID As Short
    <DataMember()> Public Property CardStatusReasonID As Short?

    Public Sub New()

    End Sub

    Public Sub New(ByVal CardNumber As String, ByVal clinic As Clinic, ByVal CardIssuanceID As Integer, ByVal CardStatusReasonID As Short?)
        Me.CardNumber = CardNumber
        Me.CardIssuanceID = CardIssuanceID
        ' The status date is the moment the request object is built, not a value passed in by the
        ' caller.
        Me.CardStatusDate = TormevoDateTime.Now
        Me.CardStatusReasonID = CardStatusReasonID
        If clinic IsNot Nothing Then
            Me.ClinicID = clinic.ID
        End If
        ' Comparing a Nothing reason gives Nothing, which If treats as false. So reason 5 gives
        ' type 2, while a reason of 0 or Nothing gives type 1.
        Me.CardStatusTypeID = If(CardStatusReasonID > 0, 2, 1)
    End Sub
End Class

Public Module EBTUpdateCardStatusRequestExtensions
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetRequestString(ByVal request As EBTUpdateCardStatusRequest) As String
        Dim sb As New StringBuilder
        If request IsNot Nothing Then
            Dim StatusReason As String = "Unknown"
            If request.CardStatusReasonID.HasValue Then
                ' The reason text stays "Unknown" when there is no reason ID or when no configured
                ' deactivate reason has a matching ID.
                Dim DeactivateReason As Lookup.DeactivateReason = Configuration.Current.DeactivateReason.FirstOrDefault(Function(r) r.ID = request.CardStatusReasonID.Value)
                If DeactivateReason IsNot Nothing Then
                    StatusReason = DeactivateReason.Name
                End If
            End If
            sb.AppendLine(String.Format("Change the status of card number {0} to {1}.", request.CardNumber, StatusReason))
        End If
        ' A Nothing request gives an empty string rather than an exception.
        Return sb.ToString()
    End Function
End Module
