' Builds a request describing an EBA account and its account holder, using either a real family
' and individual or a mock participant. The constructors set default household codes, then call
' the setters in a fixed order. The clinic goes first, so its ID wins over later If(ClinicID, ...)
' fallbacks. The family comes before the individual, because a foster child overrides the family
' fields. The extension method renders the result as a one-sentence description.
Imports System.Runtime.Serialization
Imports System.Text
Imports Tormevo.Framework.Formatting
<Serializable()>
<DataContract()>
Public Class EBTUpdateEBARequest
    <DataMember()> Public Property FailureLogID As Integer?
    <DataMember()> Public Property ClinicID As Integer?
    <DataMember()> Public Property FamilyID As Integer?
    <DataMember()> Public Property IndividualID As Integer?
    <DataMember()> Public Property FosterIndividualID As Integer?
    <DataMember()> Public Property MockParticipantID As Integer?
    <DataMember()> Public Property ParentGuardianCareTakerID As Integer?
    <DataMember()> Public Property ProxyID As Integer?
    <DataMember()> Public Property FamilyIdentifier As String
    ''' <summary>
    ''' The constructors set this to 1. GetRequestString reads the value 2 as inactive and any other
    ''' value as active.
    ''' </summary>
    <DataMember()> Public Property HouseholdStatusID As Short
    ''' <summary>
    ''' Set to 1 for a real family. For a mock participant it is 2, or 3 for an educational buy.
    ''' </summary>
    <DataMember()> Public Property HouseholdTypeID As Short
    <DataMember()> Public Property FirstName As String
    <DataMember()> Public Property MiddleName As String
    <DataMember()> Public Property LastName As String
    <DataMember()> Public Property EmailAddress As String
    <DataMember()> Public Property DateOfBirth As Date?
    <DataMember()> Public Property StreetAddress1 As String
    <DataMember()> Public Property StreetAddress2 As String
    <DataMember()> Public Property City As String
    <DataMember()> Public Property StateAbbreviation As String
    <DataMember()> Public Property ZipCode As String

    Public Sub New()

    End Sub

    Public Sub New(clinic As Clinic, family As Family, individual As Individual, guardian As ParentGuardianCareTaker, proxy As Proxy)
        Me.HouseholdStatusID = 1
        Me.HouseholdTypeID = 1
        ' The clinic's email and address are used only when the family has neither a mailing nor a
        ' physical address. The family must not be Nothing here, because its addresses are read
        ' before any null check.
        SetClinic(clinic, family.MailingAddress Is Nothing AndAlso family.PhysicalAddress Is Nothing)
        SetFamily(family)
        SetIndividual(individual)
        SetAccountHolder(family, individual, guardian, proxy)
    End Sub

    Public Sub New(clinic As Clinic, mockParticipant As MockParticipant)
        Me.HouseholdStatusID = 1
        Me.HouseholdTypeID = 2
        SetClinic(clinic, True)
        SetAccountHolder(mockParticipant)
    End Sub

    Private Sub SetClinic(clinic As Clinic, UseAddress As Boolean)
        If clinic IsNot Nothing Then
            Me.ClinicID = clinic.ID
            If UseAddress Then
                Me.EmailAddress = clinic.EmailAddress
                Dim address As New Address
                ' The mailing address is preferred only when it is flagged as different and
                ' actually present; otherwise the physical address is used. If neither exists, the
                ' empty Address is passed on and SetAddress ignores it unless its ID is positive.
                If clinic.IsMailingAddressDifferent AndAlso clinic.CurrentMailingAddress IsNot Nothing Then
                    clinic.CurrentMailingAddress.CopyValuesTo(address)
                ElseIf clinic.CurrentPhysicalAddress IsNot Nothing Then
                    clinic.CurrentPhysicalAddress.CopyValuesTo(address)
                End If
                SetAddress(address)
            End If
        End If
    End Sub

    Private Sub SetFamily(family As Family)
        If family IsNot Nothing Then
            ' Keeps the clinic's ID if SetClinic already set one, and falls back to the family's
            ' clinic only when it did not.
            Me.ClinicID = If(Me.ClinicID, family.ClinicID)
            Me.FamilyID = family.ID
            Me.FamilyIdentifier = family.WicId
            Me.EmailAddress = family.EmailAddress
            SetAddress(family)
        End If
    End Sub

    Public Sub SetAddress(family As Family)
        If family IsNot Nothing Then
            Dim address As New Address
            If family.IsMailingAddressDifferent AndAlso family.MailingAddress IsNot Nothing Then
                family.MailingAddress.CopyValuesTo(address)
            ElseIf family.PhysicalAddress IsNot Nothing Then
                family.PhysicalAddress.CopyValuesTo(address)
            End If
            ' A family address with a blank first street line is skipped, so any address already
            ' taken from the clinic stays in place.
            If Not String.IsNullOrWhiteSpace(address.StreetAddress1) Then
                SetAddress(address)
            End If
        End If
    End Sub

    Private Sub SetAddress(address As Address)
        ' Only an address with a positive ID is copied; otherwise the address fields stay as they
        ' were.
        If address IsNot Nothing AndAlso address.ID > 0 Then
            Me.StreetAddress1 = address.StreetAddress1
            Me.StreetAddress2 = address.StreetAddress2
            Me.City = address.City
            Me.ZipCode = address.ZipCode
            ' Any exception while reading the state abbreviation, such as a missing State, is
            ' swallowed. The abbreviation is left unset and the request is still built.
            Try
                Me.StateAbbreviation = address.State.Abbreviation
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub SetIndividual(individual As Individual)
        If individual IsNot Nothing Then
            ' For a foster child the participant ID becomes the account identifier and FamilyID is
            ' cleared. This keys the request to the individual instead of the family.
            If individual.IsFosterChild Then
                Me.FamilyIdentifier = individual.ParticipantID
                Me.FosterIndividualID = individual.ID
                Me.FamilyID = Nothing
            Else
                Me.IndividualID = individual.ID
            End If
        End If
    End Sub

    Private Sub SetAccountHolder(family As Family, individual As Individual, guardian As ParentGuardianCareTaker, proxy As Proxy)
        ' The holder is looked up only for a non-foster individual when the caller passed no
        ' guardian and no proxy. The order is: the proxy from the latest card issuance, then the
        ' guardian from that issuance, then the family's first parent or guardian.
        If family IsNot Nothing AndAlso individual IsNot Nothing AndAlso Not individual.IsFosterChild AndAlso guardian Is Nothing AndAlso proxy Is Nothing Then
            Dim cardIssuanceInfo As Tuple(Of String, CardIssuance) = CardIssuance.GetLatestIndividualCardIssuance(individual, Nothing)
            proxy = CardIssuance.GetLatestProxy(cardIssuanceInfo, family)
            If proxy Is Nothing Then
                guardian = CardIssuance.GetLatestGuardian(cardIssuanceInfo, family)
            End If
            If guardian Is Nothing AndAlso proxy Is Nothing Then
                guardian = family.ParentGuardian1
            End If
        End If
        ' Precedence is a foster child's own details, then a guardian, then a proxy, so a guardian
        ' passed by the caller wins over a proxy. If none applies, the name and birth-date fields
        ' stay empty.
        If individual IsNot Nothing AndAlso individual.IsFosterChild Then
            Me.FirstName = individual.FirstName
            Me.MiddleName = individual.MiddleName
            Me.LastName = individual.LastName
            Me.DateOfBirth = individual.DateOfBirth
        ElseIf guardian IsNot Nothing Then
            Me.ParentGuardianCareTakerID = guardian.ID
            Me.FirstName = guardian.FirstName
            Me.MiddleName = guardian.MiddleName
            Me.LastName = guardian.LastName
            ' A missing birth date is stored as Date.MinValue, which GetRequestString reports as
            ' "an unknown date".
            Me.DateOfBirth = If(guardian.DateOfBirth, Date.MinValue)
        ElseIf proxy IsNot Nothing Then
            Me.ProxyID = proxy.ID
            Me.FirstName = proxy.FirstName
            Me.MiddleName = proxy.MiddleName
            Me.LastName = proxy.LastName
            Me.DateOfBirth = If(proxy.DateOfBirth, Date.MinValue)
        End If
    End Sub

    Private Sub SetAccountHolder(mockParticipant As MockParticipant)
        If mockParticipant IsNot Nothing Then
            Me.HouseholdTypeID = If(mockParticipant.IsEducationalBuy, 3S, 2S)
            ' Keeps a clinic ID already set from the clinic, and otherwise uses the mock
            ' participant's own clinic.
            Me.ClinicID = If(Me.ClinicID, mockParticipant.ClinicID)
            Me.FamilyIdentifier = mockParticipant.FamilyIdentifier
            Me.MockParticipantID = mockParticipant.ID
            Me.FirstName = mockParticipant.FirstName
            Me.MiddleName = mockParticipant.MiddleName
            Me.LastName = mockParticipant.LastName
            Me.DateOfBirth = mockParticipant.DateOfBirth
        End If
    End Sub
End Class

Public Module EBTUpdateEBARequestExtensions
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetRequestString(ByVal request As EBTUpdateEBARequest) As String
        Dim sb As New StringBuilder
        If request IsNot Nothing Then
            Dim name As String = Tormevo.Framework.Formatting.US.FormatFullName(request.FirstName, request.MiddleName, request.LastName, Nothing, False)
            Dim birthdate As String = "an unknown date"
            ' A null birth date or Date.MinValue prints as unknown. Otherwise the date is
            ' formatted like 03/07/2015.
            If request.DateOfBirth.HasValue AndAlso Not Object.Equals(request.DateOfBirth.Value, Date.MinValue) Then
                birthdate = request.DateOfBirth.Value.ToString("MM/dd/yyyy")
            End If
            Dim status As String = If(request.HouseholdStatusID = 2, "inactive", "active")
            ' Produces a single sentence with no trailing newline. A Nothing request leaves the
            ' builder empty, so an empty string is returned.
            sb.Append($"Change {request.FamilyIdentifier} head of household to {name} born on {birthdate} and make the account {status}.")
        End If
        Return sb.ToString()
    End Function
End Module
