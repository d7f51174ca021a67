' Records a before-and-after snapshot of one individual's demographic fields, each with its own
' status ID, exchanged as a data contract. The three shared methods are meant to run in order on
' the same instance. SetCndsTransactionDefaultStatus sets TransactionType and the statuses.
' PopulateCurrentDemographicValues fills the Before fields from the local Individual.
' PopulateCndsValues fills the After fields from a CndsPerson. The last two branch on
' TransactionType, so if the first call is skipped, the "PERS" fields stay empty.
Imports System.Data.EntityClient
Imports System.Data.SqlClient
Imports System.Runtime.Serialization
Imports System.Xml.Serialization
Imports Tormevo.Model.Lookup
Imports Tormevo.Common

<Serializable>
<DataContract>
Public Class CndsTransactionHistory
    Inherits ModelBase

#Region "Properties"

    <DataMember>
    Public Property IndividualID As Integer
    <DataMember>
    Public Property TransactionType As String
    <DataMember>
    Public Property ctCndsTransactionStatusID As Integer


    <DataMember>
    Public Property SourceCndsID As String
    <DataMember>
    Public Property TargetCndsID As String
    <DataMember>
    Public Property FNameBefore As String
    <DataMember>
    Public Property FNameAfter As String
    <DataMember>
    Public Property FNameStatusID As Integer?
    <DataMember>
    Public Property LNameBefore As String
    <DataMember>
    Public Property LNameAfter As String
    <DataMember>
    Public Property LNameStatusID As Integer?
    <DataMember>
    Public Property DOBBefore As DateTime
    <DataMember>
    Public Property DOBAfter As DateTime?
    <DataMember>
    Public Property DOBStatusID As Integer?
    <DataMember>
    Public Property SSNBefore As Byte()
    <DataMember>
    Public Property SSNAfter As Byte()
    ''' <summary>
    ''' This property has no DataMember, so DataContract serialization leaves it out. It holds the
    ''' plain-text SSN that is stored encrypted in SSNAfter.
    ''' </summary>
    Public Property SSNAfterText As String
    <DataMember>
    Public Property SSNStatusID As Integer?
    <DataMember>
    Public Property GenderBefore As String
    <DataMember>
    Public Property GenderAfter As String
    <DataMember>
    Public Property GenderStatusID As Integer?
    <DataMember>
    Public Property lkLanguageReadIDBefore As Integer?
    <DataMember>
    Public Property lkLanguageReadIDAfter As Integer?
    <DataMember>
    Public Property lkLanguageReadStatusID As Integer?
    <DataMember>
    Public Property RaceBefore As String
    <DataMember>
    Public Property RaceAfter As String
    <DataMember>
    Public Property RaceStatusID As Integer?
    <DataMember>
    Public Property ctEthnicityIDBefore As Integer?
    <DataMember>
    Public Property ctEthnicityIDAfter As Integer?
    <DataMember>
    Public Property ctEthnicityStatusID As Integer?

#End Region


#Region "Constructors"


#End Region

#Region "Methods"

    ''' <summary>
    ''' Sets all nine status IDs to the same SuccessfulUpdate value and stores publishTableType as
    ''' the type that the other methods switch on. "PERS" fills the extra fields, "XREF" sets only
    ''' the shared ones plus a target ID, and any other value matches neither case.
    ''' </summary>
    Public Shared Function SetCndsTransactionDefaultStatus(transaction As CndsTransactionHistory, publishTableType As String) As CndsTransactionHistory
        Dim setStatus = CndsBatchJobStatus.SuccessfulUpdate

        transaction.FNameStatusID = CInt(setStatus)
        transaction.LNameStatusID = CInt(setStatus)
        transaction.DOBStatusID = CInt(setStatus)
        transaction.SSNStatusID = CInt(setStatus)
        transaction.GenderStatusID = CInt(setStatus)
        transaction.lkLanguageReadStatusID = CInt(setStatus)
        transaction.RaceStatusID = CInt(setStatus)
        transaction.ctEthnicityStatusID = CInt(setStatus)
        transaction.ctCndsTransactionStatusID = CInt(setStatus)

        transaction.TransactionType = publishTableType

        Return transaction
    End Function

    ''' <summary>
    ''' Copies the local Individual's current values into the Before fields, plus IndividualID and
    ''' SourceCndsID.
    ''' </summary>
    Public Shared Function PopulateCurrentDemographicValues(transaction As CndsTransactionHistory, ind As Individual) As CndsTransactionHistory
        transaction.IndividualID = ind.ID
        transaction.FNameBefore = ind.FirstName
        transaction.LNameBefore = ind.LastName

        transaction.SourceCndsID = ind.ParticipantID

        transaction.DOBBefore = ind.DateOfBirth
        ' A woman gets "F". Any other individual is cast to Child for its GenderValue, so this
        ' line expects every non-woman to be a Child.
        transaction.GenderBefore = If(ind.IsWoman, "F"c, CChar(CType(ind, Child).GenderValue))
        Select Case transaction.TransactionType
            ' The SSN is copied only when configuration makes it visible, and it stays in its
            ' encrypted byte form.
            Case "PERS"
                'current demographic values
                If (SystemConfiguration.Current.IsSSNVisible) Then transaction.SSNBefore = ind.SSNE

                'lkLanguageReadIDBefore?
                transaction.lkLanguageReadIDBefore = ind.Family.lkLanguageReadID

                'RaceBefore?
                Dim participantRaces As New List(Of String)
                For Each rl In ind.IndividualRaces
                    participantRaces.Add(rl.Race.Name)
                Next
                ' Names are sorted and joined with bare commas, so "White" and "Asian" become
                ' "Asian,White", and no races gives an empty string. This matches the format of
                ' RaceAfter.
                transaction.RaceBefore = String.Join(",", participantRaces.OrderBy(Function(r) r).ToList())

                'ctEthnicityIDBefore?
                transaction.ctEthnicityIDBefore = ind.EthnicityID
            Case "XREF"
        End Select
        Return transaction
    End Function

    ''' <summary>
    ''' Copies the CndsPerson values into the After fields. CChar keeps only the first character of
    ''' SexCode.
    ''' </summary>
    Public Shared Function PopulateCndsValues(transaction As CndsTransactionHistory, person As CndsPerson) As CndsTransactionHistory
        transaction.FNameAfter = person.FirstName
        transaction.LNameAfter = person.LastName
        transaction.DOBAfter = person.DateOfBirth
        transaction.GenderAfter = CChar(person.SexCode)
        Select Case transaction.TransactionType
            Case "PERS"
                'cnds values
                transaction.TargetCndsID = person.ParticipantId

                'SSNAfter?
                If (SystemConfiguration.Current.IsSSNVisible) Then
                    ' The plain SSN is encrypted for SSNAfter and also kept as text in
                    ' SSNAfterText.
                    transaction.SSNAfter = DataServicesFactory.GetCommonDataservice.Encrypt(person.PrimarySSN)
                    transaction.SSNAfterText = person.PrimarySSN
                End If

                'lkLanguageReadIDAfter
                If Not String.IsNullOrEmpty(person.LanguagePreference) Then
                    ' The language code is turned into a name and matched by name against the
                    ' configured languages. If no name matches, lkLanguageReadIDAfter stays
                    ' Nothing.
                    Dim languageRead = Configuration.Current.LanguagesRead.Where(Function(L) L.Name = CndsPersonHelper.GetLanguageNameFromCodeForCnds(person.LanguagePreference)).FirstOrDefault()
                    If Not languageRead Is Nothing Then transaction.lkLanguageReadIDAfter = languageRead.ID
                End If

                'RaceAfter
                Dim singleRaceCodes = person.RaceCodes.ToCharArray()
                Dim raceNamesList As New List(Of String)
                ' Each character of RaceCodes is read as one code. Names that are empty or
                ' "Unreported" (ignoring case) are dropped, so codes naming "White" and
                ' "Unreported" give "White".
                For Each rc In person.RaceCodes
                    Dim raceName = CndsPersonHelper.GetRaceNameFromCode(rc)
                    If Not String.IsNullOrEmpty(raceName) AndAlso String.Compare(raceName, "Unreported", True) <> 0 Then
                        raceNamesList.Add(raceName)
                    End If
                Next

                'Turn list into sorted CSV
                transaction.RaceAfter = String.Join(",", raceNamesList.OrderBy(Function(r) r).ToList())

                'ctEthnicityIDAfter
                If Not String.IsNullOrEmpty(person.Ethnicity) AndAlso String.Compare(person.EthnicityName, "Unreported", True) <> 0 Then
                    ' The two-argument String.Compare here is case-sensitive, so a name that
                    ' differs only in case finds no match and leaves ctEthnicityIDAfter as
                    ' Nothing.
                    Dim ethnicity = Configuration.Current.Ethnicities.Where(Function(e) String.Compare(e.Name, person.EthnicityName) = 0).FirstOrDefault()
                    If Not ethnicity Is Nothing Then
                        transaction.ctEthnicityIDAfter = ethnicity.ID
                    End If
                End If
            Case "XREF"
                ' For "XREF" the target is NewParticipantId rather than ParticipantId, and the
                ' other type-specific fields are not touched.
                transaction.TargetCndsID = person.NewParticipantId

        End Select
        Return transaction
    End Function

#End Region

End Class
