' Holds one parent, guardian or caretaker's demographic data as a data contract. The SSN is
' serialized only in encrypted form (SSNE), and the plaintext is decrypted on demand and cached.
' The identity document, marital status and education level are serialized as IDs and resolved
' lazily from Configuration.Current, and their setters keep each ID in step with its object.
' CopyObject and CopyValuesTo duplicate the values and clear the target's cached lookups so they
' resolve again from the copied IDs. UpdateDemographicsFromCndsData overwrites fields from
' incoming person data under certification and configuration rules.
Imports System.Runtime.Serialization
Imports System.Text.RegularExpressions
Imports Tormevo.Model.Lookup

<DataContract()>
Public Class ParentGuardianCareTaker
    Inherits ModelBase

    <DataMember()>
    Public Property FirstName As String
    <DataMember()>
    Public Property MiddleName As String
    <DataMember()>
    Public Property LastName As String
    <DataMember()>
    Public Property Suffix As String
    <DataMember()>
    Public Property AliasName As String
    <DataMember()>
    Public Property MaidenName As String
    <DataMember()>
    Public Property DateOfBirth As Date?

    ''' <summary>
    ''' This encrypted byte array is the only serialized form of the SSN, because the plaintext SSN
    ''' property has no DataMember attribute.
    ''' </summary>
    <DataMember()>
    Public Property SSNE As Byte()
    Public Property SSN As String
        Get
            ' Decryption runs once and the result is cached in m_SSN. When there are no encrypted
            ' bytes the getter returns an empty string, never Nothing.
            If SSNE IsNot Nothing Then
                If m_SSN Is Nothing Then
                    m_SSN = DataServicesFactory.GetCommonDataservice().Decrypt(SSNE)
                End If
                Return m_SSN
            Else
                Return ""
            End If

        End Get
        Set(value As String)
            If Not String.IsNullOrWhiteSpace(value) Then
                ' Assigning the value already cached skips a second encryption call.
                If Not m_SSN = value Then
                    ' New value - store and update
                    m_SSN = value
                    SSNE = DataServicesFactory.GetCommonDataservice().Encrypt(value)
                End If
            Else
                ' An empty or whitespace value clears both the encrypted bytes and the cache, so a
                ' later read returns an empty string.
                SSNE = Nothing
                m_SSN = Nothing
            End If
        End Set
    End Property
    Dim m_SSN As String

    <DataMember()>
    Public Property IdentityDocumentID As Integer?

    Public ReadOnly Property FullName As String
        Get
            Return Individual.FormatName(FirstName, MiddleName, LastName)
        End Get
    End Property
    Public ReadOnly Property FirstNameMiddleInitial As String
        Get
            Return Individual.FormatFirstNameAndMiddleInitial(FirstName, MiddleName)
        End Get
    End Property

    Public Property IdentityDocument As IdentityDocument
        Get
            ' An ID of Nothing or 0 means no document. Single throws unless exactly one configured
            ' document has the ID. The cached object is not refreshed when IdentityDocumentID is
            ' changed directly, which is why CopyValuesTo resets the cache.
            If IdentityDocumentID.HasValue AndAlso IdentityDocumentID <> 0 AndAlso m_IdentityDocument Is Nothing Then m_IdentityDocument = (
                From x In Configuration.Current.IdentityDocuments
                Where x.ID = IdentityDocumentID).Single()
            Return m_IdentityDocument
        End Get
        Set(value As IdentityDocument)
            m_IdentityDocument = value
            If m_IdentityDocument IsNot Nothing Then
                ' Setting the object also sets the serialized ID, so both travel together.
                IdentityDocumentID = m_IdentityDocument.ID
            Else
                IdentityDocumentID = Nothing
            End If
        End Set
    End Property
    Dim m_IdentityDocument As IdentityDocument


    <DataMember()>
    Public Property MaritalStatusID As Integer?
    Public Property MaritalStatus As MaritalStatus
        Get
            If MaritalStatusID.HasValue AndAlso MaritalStatusID <> 0 AndAlso m_MaritalStatus Is Nothing Then m_MaritalStatus = (
                From x In Configuration.Current.MaritalStatuses
                Where x.ID = MaritalStatusID).Single()
            Return m_MaritalStatus
        End Get
        Set(value As MaritalStatus)
            m_MaritalStatus = value
            ' CType(Nothing, Integer?) makes the If return a nullable. With a bare Nothing, VB
            ' would infer Integer and store 0 instead of Nothing.
            MaritalStatusID = If(m_MaritalStatus Is Nothing, CType(Nothing, Integer?), m_MaritalStatus.ID)
        End Set
    End Property
    Dim m_MaritalStatus As MaritalStatus

    <DataMember()>
    Public Property EducationLevelID As Integer?
    Public Property EducationLevel As EducationLevel
        Get
            If EducationLevelID.HasValue AndAlso EducationLevelID <> 0 AndAlso m_EducationLevel Is Nothing Then m_EducationLevel = (
                From x In Configuration.Current.EducationLevels
                Where x.ID = EducationLevelID).Single()
            Return m_EducationLevel
        End Get
        Set(value As EducationLevel)
            m_EducationLevel = value
            EducationLevelID = If(m_EducationLevel Is Nothing, CType(Nothing, Integer?), m_EducationLevel.ID)
        End Set
    End Property
    Dim m_EducationLevel As EducationLevel

    <DataMember()>
    Public Property IsParticipant As Boolean?
        Get
            Return m_IsParticipant
        End Get
        Set(value As Boolean?)
            m_IsParticipant = value
        End Set
    End Property
    Dim m_IsParticipant As Boolean?


    ''' <summary>
    ''' Copies all values from FromObj into a ParentGuardianCareTaker object
    ''' </summary>
    ''' <param name="FromObj"></param>
    ''' <param name="ToObj"></param>
    Public Shared Sub CopyObject(ByVal FromObj As ParentGuardianCareTaker, ByRef ToObj As ParentGuardianCareTaker)
        ' A Nothing source sets the caller's ByRef target to Nothing. Otherwise a new target is
        ' created when none is passed, so the caller receives it.
        If Not FromObj Is Nothing Then
            If ToObj Is Nothing Then
                ToObj = New ParentGuardianCareTaker
            End If
            FromObj.CopyValuesTo(ToObj)
        Else
            ToObj = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Copies all values from this object to the specified TargetPG object
    ''' </summary>
    ''' <param name="TargetPG"></param>
    Public Sub CopyValuesTo(ByVal TargetPG As ParentGuardianCareTaker)
        With TargetPG
            .ID = Me.ID
            .FirstName = Me.FirstName
            .MiddleName = Me.MiddleName
            .LastName = Me.LastName
            .Suffix = Me.Suffix
            .AliasName = Me.AliasName
            .MaidenName = Me.MaidenName
            .DateOfBirth = Me.DateOfBirth
            ' Copying goes through the SSN property. The source's plaintext is decrypted and the
            ' target re-encrypts it, and an empty source SSN clears the target's.
            .SSN = Me.SSN
            .IdentityDocumentID = Me.IdentityDocumentID
            ' Clearing the cached lookup makes the target resolve its object from the copied ID,
            ' not keep an object that no longer matches.
            .m_IdentityDocument = Nothing
            .MaritalStatusID = Me.MaritalStatusID
            .m_MaritalStatus = Nothing
            .EducationLevelID = Me.EducationLevelID
            .m_EducationLevel = Nothing
            .IsParticipant = Me.m_IsParticipant

            .CreatedByAppUserID = Me.CreatedByAppUserID
            .CreatedByAppUser = Me.CreatedByAppUser
            .CreatedDate = Me.CreatedDate
            .LastModifiedByAppUserID = Me.LastModifiedByAppUserID
            .LastModifiedByAppUser = Me.LastModifiedByAppUser
            .LastModifiedDate = Me.LastModifiedDate
        End With
    End Sub

    ''' <summary>
    ''' Updates demographics from CNDS
    ''' </summary>
    ''' <param name="person">CNDS data to update from. We can update objects from non-CNDS sources by creating a new CndsPerson object and populating it with the data we want to update from. CndsPerson is just a container for this purpose here.</param>
    ''' <param name="IsEverCertified">If the household member is currently or was previously WIC-certified, this will be True which prevents the demographic data from being imported/synced from the IDM.</param>
    Public Sub UpdateDemographicsFromCndsData(person As CndsPerson, IsEverCertified As Boolean)
        ' FirstName and LastName must not be Nothing here, because Regex.Replace throws on null
        ' input; only MiddleName and Suffix are guarded. Non-letters are stripped before the
        ' case-insensitive comparison. For example, "O'Brien" becomes "OBrien", which equals
        ' incoming "OBRIEN", so the stored punctuation is kept.
        Dim oGuardianFirstName As String = Regex.Replace(Me.FirstName, "[^A-Za-z]", "")
        Dim oGuardianLastName As String = Regex.Replace(Me.LastName, "[^A-Za-z]", "")
        Dim oGuardianMiddleName As String = If(
                  String.IsNullOrEmpty(Me.MiddleName),
                  String.Empty,
                  Regex.Replace(Me.MiddleName, "[^A-Za-z]", ""))
        Dim oGuardianSuffix As String = If(
              String.IsNullOrEmpty(Me.Suffix),
              String.Empty,
              Regex.Replace(Me.Suffix, "[^A-Za-z]", ""))


        If (String.Compare(oGuardianFirstName, person.FirstName, True) <> 0) Then Me.FirstName = person.FirstName
        If (String.Compare(oGuardianLastName, person.LastName, True) <> 0) Then Me.LastName = person.LastName
        ' The stored middle name is compared with the incoming middle initial. A stored "Ann"
        ' therefore differs from "A" and is replaced by the initial.
        If (String.Compare(oGuardianMiddleName, person.MiddleInitial, True) <> 0) Then Me.MiddleName = person.MiddleInitial
        If (String.Compare(oGuardianSuffix, person.NameSuffix, True) <> 0) Then Me.Suffix = person.NameSuffix
        ' We no longer want to update DoB once the participant is WIC-certified
        If Not IsEverCertified Then Me.DateOfBirth = person.DateOfBirth


        ' The SSN is overwritten only when configuration makes SSNs visible. An empty incoming SSN
        ' clears the stored one through the setter.
        If SystemConfiguration.Current.IsSSNVisible Then Me.SSN = person.PrimarySSN
    End Sub
End Class
