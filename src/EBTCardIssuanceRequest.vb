Imports System.Runtime.Serialization
Imports System.Text
Imports Tormevo.Framework

<DataContract>
<Serializable>
Public Class EBTCardIssuanceRequest

#Region " Constructors "

    Public Sub New()
        ' Do nothing
    End Sub

    ''' <summary>
    ''' Order matters: SetClinic runs first, so the clinic's ID wins over the family's, but the
    ''' family's email then replaces the clinic's. SetIndividual runs after SetFamily so that a
    ''' foster child can clear FamilyID and replace FamilyIdentifier.
    ''' </summary>
    Public Sub New(CardNumber As String, clinic As Clinic, family As Family, individual As Individual, guardian As ParentGuardianCareTaker, proxy As Proxy)
        Me.CardNumber = CardNumber
        ' Every non-default constructor sets the holder type to 1; the parameterless constructor
        ' leaves it at 0.
        Me.CardHolderTypeID = 1
        SetClinic(clinic)
        SetFamily(family)
        SetIndividual(individual)
        SetAccountHolder(individual, guardian, proxy)
    End Sub

    ''' <summary>
    ''' The clinic is applied before the mock participant, so mockParticipant.ClinicID is used only
    ''' when the clinic is Nothing or has no ID.
    ''' </summary>
    Public Sub New(CardNumber As String, clinic As Clinic, mockParticipant As MockParticipant)
        Me.CardNumber = CardNumber
        Me.CardHolderTypeID = 1
        SetClinic(clinic)
        SetAccountHolder(mockParticipant)
    End Sub

    ''' <summary>
    ''' Copies the identity fields from an existing update request. This is the only constructor
    ''' that sets CardStatusDate.
    ''' </summary>
    Public Sub New(CardNumber As String, request As EBTUpdateEBARequest, CardStatusDate As Nullable(Of DateTime))
        Me.CardNumber = CardNumber
        Me.CardHolderTypeID = 1
        Me.CardStatusDate = CardStatusDate
        SetEBTUpdateEBARequest(request)
    End Sub

#End Region

    <DataMember>
    Public Property ClinicID As Nullable(Of Integer)

    <DataMember>
    Public Property FamilyID As Nullable(Of Integer)

    <DataMember>
    Public Property IndividualID As Nullable(Of Integer)

    <DataMember>
    Public Property FosterIndividualID As Nullable(Of Integer)

    <DataMember>
    Public Property MockParticipantID As Nullable(Of Integer)

    <DataMember>
    Public Property ParentGuardianCareTakerID As Nullable(Of Integer)

    <DataMember>
    Public Property ProxyID As Nullable(Of Integer)

    <DataMember>
    Public Property FamilyIdentifier As String

    <DataMember>
    Public Property CardNumber As String

    <DataMember>
    Public Property CardHolderTypeID As Integer

    <DataMember>
    Public Property FirstName As String

    <DataMember>
    Public Property MiddleName As String

    <DataMember>
    Public Property LastName As String

    <DataMember>
    Public Property DateOfBirth As Date

    <DataMember>
    Public Property EmailAddress As String

    <DataMember>
    Public Property CardStatusDate As Nullable(Of DateTime)

#Region " Private Methods "

    Private Sub SetClinic(clinic As Clinic)
        If (clinic IsNot Nothing) Then
            Me.ClinicID = clinic.ID
            Me.EmailAddress = clinic.EmailAddress
        End If
    End Sub

    Private Sub SetFamily(family As Family)
        If (family IsNot Nothing) Then
            ' Keeps any ClinicID already set from the clinic. For example, clinic ID 5 and family
            ' ClinicID 7 give 5; with no clinic the result is 7.
            Me.ClinicID = If(Me.ClinicID, family.ClinicID)
            Me.FamilyID = family.ID
            Me.FamilyIdentifier = family.WicId
            ' This is a plain assignment, so a family with no email still overwrites the clinic's
            ' email with Nothing.
            Me.EmailAddress = family.EmailAddress
        End If
    End Sub

    Private Sub SetIndividual(individual As Individual)
        If (individual IsNot Nothing) Then
            ' A foster child's card is keyed to the child rather than the family. The participant
            ' ID replaces the family identifier, FamilyID is cleared, and IndividualID stays
            ' unset.
            If (individual.IsFosterChild) Then
                Me.FamilyIdentifier = individual.ParticipantID
                Me.FosterIndividualID = individual.ID
                Me.FamilyID = Nothing
            Else
                Me.IndividualID = individual.ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Picks a single account holder in priority order: foster child, then guardian, then proxy.
    ''' Only that holder's ID and name are recorded. A non-foster individual's own name is never
    ''' used here. If none applies, the names stay Nothing and DateOfBirth keeps its default value.
    ''' </summary>
    Private Sub SetAccountHolder(individual As Individual, guardian As ParentGuardianCareTaker, proxy As Proxy)
        If ((individual IsNot Nothing) AndAlso (individual.IsFosterChild)) Then
            Me.FirstName = individual.FirstName
            Me.MiddleName = individual.MiddleName
            Me.LastName = individual.LastName
            Me.DateOfBirth = individual.DateOfBirth
        ElseIf (guardian IsNot Nothing) Then
            Me.ParentGuardianCareTakerID = guardian.ID
            Me.FirstName = guardian.FirstName
            Me.MiddleName = guardian.MiddleName
            Me.LastName = guardian.LastName
            ' A guardian without a birth date gets Date.MinValue, which GetRequestString prints as
            ' 01/01/0001.
            Me.DateOfBirth = If(guardian.DateOfBirth, Date.MinValue)
        ElseIf (proxy IsNot Nothing) Then
            Me.ProxyID = proxy.ID
            Me.FirstName = proxy.FirstName
            Me.MiddleName = proxy.MiddleName
            Me.LastName = proxy.LastName
            Me.DateOfBirth = If(proxy.DateOfBirth, Date.MinValue)
        End If
    End Sub

    Private Sub SetAccountHolder(mockParticipant As MockParticipant)
        If (mockParticipant IsNot Nothing) Then
            ' Uses the same fill-if-empty rule as SetFamily. Unlike that path, the email set by
            ' SetClinic is left untouched.
            Me.ClinicID = If(Me.ClinicID, mockParticipant.ClinicID)
            Me.FamilyIdentifier = mockParticipant.FamilyIdentifier
            Me.MockParticipantID = mockParticipant.ID
            Me.FirstName = mockParticipant.FirstName
            Me.MiddleName = mockParticipant.MiddleName
            Me.LastName = mockParticipant.LastName
            Me.DateOfBirth = mockParticipant.DateOfBirth
        End If
    End Sub

    Private Sub SetEBTUpdateEBARequest(request As EBTUpdateEBARequest)
        If (request IsNot Nothing) Then
            Me.ClinicID = request.ClinicID
            Me.FamilyID = request.FamilyID
            Me.IndividualID = request.IndividualID
            Me.FosterIndividualID = request.FosterIndividualID
            Me.MockParticipantID = request.MockParticipantID
            Me.ParentGuardianCareTakerID = request.ParentGuardianCareTakerID
            Me.ProxyID = request.ProxyID
            Me.FamilyIdentifier = request.FamilyIdentifier
            Me.FirstName = request.FirstName
            Me.MiddleName = request.MiddleName
            Me.LastName = request.LastName
            ' A missing birth date in the source request falls back to Date.MinValue, because this
            ' property is not nullable.
            Me.DateOfBirth = If(request.DateOfBirth, Date.MinValue)
            Me.EmailAddress = request.EmailAddress
        End If
    End Sub

#End Region

End Class

Public Module EBTCardIssuanceRequestExtensions

    ''' <summary>
    ''' Returns an empty string for a Nothing request. Otherwise it returns one sentence, ending in
    ''' a line break from AppendLine, that names the family identifier, card number, holder name and
    ''' birth date.
    ''' </summary>
    Public Function GetRequestString(request As EBTCardIssuanceRequest) As String
        Dim requestString As New StringBuilder()
        If (request IsNot Nothing) Then
            Dim name = Formatting.US.FormatFullName(request.FirstName, request.MiddleName, request.LastName, Nothing, False)
            ' The "/" in a custom format string stands for the current culture's date separator,
            ' so the output can differ from slashes under some cultures.
            Dim dob = request.DateOfBirth.ToString("MM/dd/yyyy")
            requestString.AppendLine($"Issue {request.FamilyIdentifier} card number {request.CardNumber} to the primary cardholder {name} born on {dob}.")
        End If
        Return requestString.ToString()
    End Function

End Module
