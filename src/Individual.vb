Imports System.Runtime.Serialization
Imports Tormevo.Model.Lookup
Imports Tormevo.Model.His
Imports System.Text.RegularExpressions

''' <summary>
''' Represents base class for storing individual's information.
''' </summary>
''' <remarks></remarks>
<Serializable()>
<Runtime.Serialization.DataContract()>
Public MustInherit Class Individual
    Inherits ModelBase

    ''' <summary>
    ''' These defaults apply to objects built with New. Both values are DataMembers, so a
    ''' received contract supplies its own values.
    ''' </summary>
    Public Sub New()
        IsImmunizationConsent = True
        IsPhysicalPresence = True
    End Sub

#Region " Properties "

    ''' <summary>
    ''' Gets or sets an extended list of data item updates.
    ''' </summary>
    ''' <value>The update data item audits.</value>
    <DataMember()>
    Public Property UpdateDataItemAudits() As List(Of UpdateDataItemAudit)
        Get
            ' Never returns Nothing. Even after the setter assigns Nothing, the next read puts
            ' in a new empty list.
            If m_UpdateDataItemAudits Is Nothing Then
                m_UpdateDataItemAudits = New List(Of UpdateDataItemAudit)()
            End If
            Return m_UpdateDataItemAudits
        End Get
        Set
            m_UpdateDataItemAudits = Value
        End Set
    End Property

    Private m_UpdateDataItemAudits As List(Of UpdateDataItemAudit)

    ''' <summary>
    ''' Gets or sets the individual's household family ID.
    ''' </summary>
    ''' <value>The family ID.</value>
    ''' <remarks></remarks>
    <DataMember()>
    Public Property FamilyID() As Integer
        Get
            Return _FamilyID
        End Get
        Set(ByVal value As Integer)
            _FamilyID = value
        End Set
    End Property
    Private _FamilyID As Integer

    ''' <summary>
    ''' Gets or sets the individual's identifier assigned by the Child Nutrition Database System.
    ''' </summary>
    ''' <value>The participant ID.</value>
    ''' <remarks></remarks>
    <DataMember()>
    Public Overridable Property ParticipantID() As String
        Get
            Return _ParticipantID
        End Get
        Set(ByVal value As String)
            _ParticipantID = value
        End Set
    End Property
    Private _ParticipantID As String

    ''' <summary>
    ''' Gets or sets the individual's first name.
    ''' </summary>
    ''' <value>The first name.</value>
    ''' <remarks></remarks>
    <DataMember()>
    Public Overridable Property FirstName() As String
        Get
            Return _FirstName

        End Get
        Set(ByVal value As String)
            _FirstName = value
        End Set
    End Property
    Private _FirstName As String

    ''' <summary>
    ''' Gets or sets the individual's middle name or initial.
    ''' </summary>
    ''' <value>The middle name.</value>
    ''' <remarks></remarks>
    <DataMember()>
    Public Overridable Property MiddleName() As String
        Get
            Return _MiddleName
        End Get
        Set(ByVal value As String)
            _MiddleName = value
        End Set
    End Property
    Private _MiddleName As String

    ''' <summary>
    ''' Gets or sets the individual's last name.
    ''' </summary>
    ''' <value>The last name.</value>
    ''' <remarks></remarks>
    <DataMember()>
    Public Overridable Property LastName() As String
        Get
            Return _LastName
        End Get
        Set(ByVal value As String)
            _LastName = value
        End Set
    End Property
    Private _LastName As String

    ''' <summary>
    ''' Gets the individual's full name in a fixed format (first, middle initial and last name).
    ''' </summary>
    ''' <value>The full name.</value>
    ''' <remarks></remarks>
    Public ReadOnly Property FullName() As String
        Get
            ' For example, "Ann", "M", "Lee" gives "Ann M. Lee", and an empty middle name
            ' gives "Ann Lee". The middle name is used whole, followed by a period.
            Return FormatName(Me.FirstName, Me.MiddleName, Me.LastName)
        End Get
    End Property

    ''' <summary>
    ''' Gets the individual's first name concatenated with middle initial.
    ''' </summary>
    ''' <value>The first name and middle initial.</value>
    ''' <remarks></remarks>
    Public ReadOnly Property FirstNameMiddleInitial() As String
        Get
            Return Individual.FormatFirstNameAndMiddleInitial(Me.FirstName, Me.MiddleName)
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the individual's suffix.
    ''' </summary>
    ''' <value>The suffix.</value>
    ''' <remarks></remarks>
    <DataMember()>
    Public Overridable Property Suffix() As String
        Get
            Return _Suffix
        End Get
        Set(ByVal value As String)
            _Suffix = value
        End Set
    End Property
    Private _Suffix As String

    ''' <summary>
    ''' Gets the or sets alias name of the individual.
    ''' </summary>
    ''' <value>The alias name of the individual.</value>
    ''' <remarks></remarks>
    <DataMember>
    Public Overridable Property AliasName() As String
        Get
            Return _AliasName
        End Get
        Set(ByVal value As String)
            _AliasName = value
        End Set
    End Property
    Private _AliasName As String

    ''' <summary>
    ''' Gets or sets the individual's date of birth.
    ''' </summary>
    ''' <value>The date of birth.</value>
    ''' <remarks></remarks>
    <DataMember()>
    Public Overridable Property DateOfBirth() As Date
        Get
            Return _DateOfBirth
        End Get
        Set(ByVal value As Date)
            _DateOfBirth = value
        End Set
    End Property
    Private _DateOfBirth As Date

    ''' <summary>
    ''' Gets or sets the individual's social security number.
    ''' </summary>
    ''' <value>The SSN.</value>
    ''' <remarks>This field is encrypted in our database but is stored as plain text in memory
    ''' so code like this will work:  Application.Individual.SSN = "111-22-3333"
    ''' </remarks>
    Public Overridable Property SSN As String
        Get
            ' SSNE holds the encrypted bytes. m_SSN keeps the decrypted text after the first
            ' read, so the decrypt service is called at most once while m_SSN is set.
            If SSNE IsNot Nothing Then
                If m_SSN Is Nothing Then
                    m_SSN = DataServicesFactory.GetCommonDataservice.Decrypt(SSNE)
                End If
                Return m_SSN
            Else
                ' With no encrypted value, this returns an empty string rather than Nothing.
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            ' A Nothing, empty or whitespace value clears both the plain and the encrypted
            ' SSN.
            If Not String.IsNullOrWhiteSpace(value) Then
                ' The value is encrypted only when it differs from the kept plain text, so
                ' setting the same SSN again makes no service call.
                If m_SSN <> value Then
                    m_SSN = value
                    SSNE = DataServicesFactory.GetCommonDataservice.Encrypt(value)

                End If
            Else
                m_SSN = Nothing
                SSNE = Nothing
            End If
        End Set
    End Property
    Private m_SSN As String
    ''' <summary>
    ''' Gets or sets the individual's SSN.
    ''' </summary>
    ''' <value>The SSNE.</value>
    ''' <remarks></remarks>
    <DataMember()>
    Public Overridable Property SSNE() As Byte()
        Get
            Return _SSNE
        End Get
        Set(ByVal value As Byte())
            _SSNE = value
        End Set
    End Property
    Private _SSNE As Byte()

    ''' <summary>
    ''' Gets or sets the individual's Medicaid Number.
    ''' </summary>
    ''' <value>The MedicaidNumber.</value>
    ''' <remarks></remarks>
    <DataMember()>
    Public Overridable Property MedicaidNumber() As String
        Get
            Return _MedicaidNumber
        End Get
        Set(ByVal value As String)
            _MedicaidNumber = value
        End Set
    End Property
    Private _MedicaidNumber As String

    ''' <summary>
    ''' Gets or sets a value indicating whether concept of race was observed during face-to-face interview
    ''' </summary>
    ''' <value></value>
    ''' <remarks>Individual's self-reported race is classified into the following categories (as defined by Office of Management and Budget (OMB)
    ''' Yes - White, Black or African American, Asian, American Indian or Alaskan, Native Hawaiian or Other Pacific Islander
    ''' No - Declined to Answer for Unreported, don't know or refused</remarks>
    <DataMember()>
    Public Overridable Property IsRaceObserved() As Boolean?
        Get
            Return _IsRaceObserved
        End Get
        Set(ByVal value As Boolean?)
            _IsRaceObserved = value
        End Set
    End Property
    Private _IsRaceObserved As Boolean?

    ''' <summary>
    ''' The individual's tobacco use category; SmokeCategory is the category object loaded with
    ''' the individual.
    ''' </summary>
    <DataMember()>
    Public Overridable Property SmokeCategoryID As Integer?
    <DataMember()>
    Public Overridable Property SmokeCategory As Lookup.SmokeCategory

    ''' <summary>
    ''' Controls whether FosterIncomeContact is loaded at all.
    ''' </summary>
    <DataMember()>
    Public Overridable Property IsFosterChild As Boolean
        Get
            Return _IsFosterChild
        End Get
        Set
            _IsFosterChild = Value
        End Set
    End Property
    Private _IsFosterChild As Boolean

    ''' <summary>
    ''' Gets or sets the ID of the type of proof that the child is a current foster child.
    ''' </summary>
    ''' <value>The ID of the proof of foster care.</value>
    ''' <remarks></remarks>
    <DataMember()>
    Public Property lkProofOfFosterCareID() As Integer?
        Get
            Return _lkProofOfFosterCareID
        End Get
        Set(ByVal value As Integer?)
            _lkProofOfFosterCareID = value
        End Set
    End Property
    Private _lkProofOfFosterCareID As Integer?

    ''' <summary>
    ''' Gets or sets the proof that the child is a foster care.
    ''' </summary>
    ''' <value>The proof of foster care.</value>
    ''' <remarks></remarks>
    Public Property ProofOfFosterCare As ProofOfFosterCare
        Get
            ' An ID of Nothing or 0 means no proof is set. The object is looked up once and
            ' then kept. Single throws InvalidOperationException when the ID is missing from
            ' the configured list or appears more than once. Set the object through this
            ' property so the ID and the object stay in step.
            If Not lkProofOfFosterCareID Is Nothing AndAlso lkProofOfFosterCareID <> 0 AndAlso m_ProofOfFosterCare Is Nothing Then m_ProofOfFosterCare = Configuration.Current.ProofsOfFosterCare.Single(Function(x) x.ID = lkProofOfFosterCareID)
            Return m_ProofOfFosterCare
        End Get
        Set(ByVal value As ProofOfFosterCare)
            m_ProofOfFosterCare = value
            ' Clearing the object also clears the stored ID, so the getter will not load it
            ' again.
            lkProofOfFosterCareID = If(m_ProofOfFosterCare Is Nothing, CType(Nothing, Integer?), m_ProofOfFosterCare.ID)
        End Set
    End Property
    Private m_ProofOfFosterCare As ProofOfFosterCare

    ''' <summary>
    ''' Gets or sets the foster care entry date.
    ''' </summary>
    ''' <value>The foster care entry date.</value>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Overridable Property FosterCareEntryDate() As Date?
        Get
            Return _FosterCareEntryDate
        End Get
        Set(ByVal value As Date?)
            _FosterCareEntryDate = value
        End Set
    End Property
    Private _FosterCareEntryDate As Date?

    ''' <summary>
    ''' Gets or sets the ID of an ethnicity definition for an individual.
    ''' </summary>
    ''' <value>The ID of an ethnicity definition for an individual. </value>
    ''' <remarks></remarks>
    <DataMember()>
    Public Property EthnicityID() As Integer?
        Get
            Return _EthnicityID
        End Get
        Set(ByVal value As Integer?)
            _EthnicityID = value
        End Set
    End Property
    Private _EthnicityID As Integer?

    ''' <summary>
    ''' Gets or sets a value indicating whether a individual is disqualified from WIC Program
    ''' </summary>
    ''' <value>A value indicating whether a individual is disqualified from WIC Program</value>
    ''' <remarks></remarks>
    <DataMember()>
    Public Property IsDisqualified() As Boolean?
        Get
            Return _IsDisqualified
        End Get
        Set(ByVal value As Boolean?)
            _IsDisqualified = value
        End Set
    End Property
    Private _IsDisqualified As Boolean?

    ''' <summary>
    ''' Gets or sets ethnicity definition for an individual.
    ''' </summary>
    ''' <value>The ethnicity.</value>
    ''' <remarks></remarks>
    Public Property Ethnicity() As Ethnicity
        Get
            ' Same lookup rule as ProofOfFosterCare: Nothing or 0 means no ethnicity, the
            ' object is resolved once from configuration, and Single throws on an unknown ID.
            If Not EthnicityID Is Nothing AndAlso EthnicityID <> 0 AndAlso m_Ethnicity Is Nothing Then m_Ethnicity = Configuration.Current.Ethnicities.Single(Function(x) x.ID = EthnicityID)
            Return m_Ethnicity
        End Get
        Set(ByVal value As Ethnicity)
            m_Ethnicity = value
            EthnicityID = If(m_Ethnicity Is Nothing, CType(Nothing, Integer?), m_Ethnicity.ID)
        End Set
    End Property
    Private m_Ethnicity As Ethnicity


    ''' <summary>
    ''' Gets or sets the collection of individual's race definitions.
    ''' </summary>
    ''' <value>The individual race.</value>
    ''' <remarks></remarks>
    <DataMember()>
    Public Overridable Property IndividualRaces() As List(Of IndividualRace)
        Get
            ' Never returns Nothing. A Nothing assignment is replaced with an empty list on
            ' the next read.
            If m_IndividualRaces Is Nothing Then
                m_IndividualRaces = New List(Of IndividualRace)
            End If
            Return m_IndividualRaces
        End Get
        Set(ByVal value As List(Of IndividualRace))
            m_IndividualRaces = value
        End Set
    End Property
    Private m_IndividualRaces As List(Of IndividualRace)


    ''' <summary>
    ''' Gets or sets a value whether immunization consent.
    ''' </summary>
    ''' <value>The is immunization consent.</value>
    ''' <remarks></remarks>
    <DataMember()>
    Public Property IsImmunizationConsent() As Boolean
        Get
            Return _IsImmunizationConsent
        End Get
        Set
            _IsImmunizationConsent = value
        End Set
    End Property
    Private _IsImmunizationConsent As Boolean

    ''' <summary>
    ''' Gets or sets a value whether all family members(physical presence) must personally sign the application.
    ''' </summary>
    ''' <value>The is physical presence.</value>
    ''' <remarks></remarks>
    <DataMember()>
    Public Property IsPhysicalPresence() As Boolean
        Get
            Return _IsPhysicalPresence
        End Get
        Set
            _IsPhysicalPresence = value
        End Set
    End Property
    Private _IsPhysicalPresence As Boolean

    ''' <summary>
    ''' Gets or sets the ID of the exception reason for physical presence type
    ''' </summary>
    ''' <value>The ID of the exception reason for physical presence</value>
    <DataMember()>
    Public Property PhysicalPresencelkExceptionReasonID() As Integer?
        Get
            Return _PhysicalPresencelkExceptionReasonID
        End Get
        Set(ByVal value As Integer?)
            _PhysicalPresencelkExceptionReasonID = value
        End Set
    End Property
    Private _PhysicalPresencelkExceptionReasonID As Integer?

    ''' <summary>
    ''' Gets or sets the individual's date of death.
    ''' </summary>
    ''' <value>The deceased date.</value>
    <DataMember()>
    Public Property DeceasedDate() As Date?
        Get
            Return _DeceasedDate
        End Get
        Set(ByVal value As Date?)
            _DeceasedDate = value
        End Set
    End Property
    Private _DeceasedDate As Date?

    ''' <summary>
    ''' Gets or sets the reason exception reason  for physical presence type.
    ''' </summary>
    ''' <value>The exception reason for physical presence</value>
    Public Property PhysicalPresenceExReason As ExceptionReason
        Get
            ' Same lookup rule as ProofOfFosterCare, resolved against the configured physical
            ' presence exceptions.
            If Not PhysicalPresencelkExceptionReasonID Is Nothing AndAlso PhysicalPresencelkExceptionReasonID <> 0 AndAlso m_PhysicalPresenceExReason Is Nothing Then m_PhysicalPresenceExReason = Configuration.Current.PhysicalPresenceExceptions.Single(Function(x) x.ID = PhysicalPresencelkExceptionReasonID)
            Return m_PhysicalPresenceExReason
        End Get
        Set(ByVal Value As ExceptionReason)
            m_PhysicalPresenceExReason = Value
            PhysicalPresencelkExceptionReasonID = If(m_PhysicalPresenceExReason Is Nothing, CType(Nothing, Integer?), m_PhysicalPresenceExReason.ID)
        End Set
    End Property
    Private m_PhysicalPresenceExReason As ExceptionReason

    ''' <summary>
    ''' Gets or sets the ID for  special need being served for an individual.
    ''' </summary>
    ''' <value>The special need ID.</value>
    ''' <remarks></remarks>
    <DataMember()>
    Public Property lkSpecialNeedID() As Integer?
        Get
            Return _lkSpecialNeedID
        End Get
        Set(ByVal value As Integer?)
            _lkSpecialNeedID = value
        End Set
    End Property
    Private _lkSpecialNeedID As Integer?


    ''' <summary>
    ''' Gets or sets the individual's special need.
    ''' </summary>
    ''' <value>The special need.</value>
    ''' <remarks></remarks>
    Public Property SpecialNeed() As SpecialNeed
        Get
            ' Same lookup rule as ProofOfFosterCare, resolved against the configured special
            ' needs.
            If Not lkSpecialNeedID Is Nothing AndAlso lkSpecialNeedID <> 0 AndAlso m_SpecialNeed Is Nothing Then m_SpecialNeed = Configuration.Current.SpecialNeeds.Single(Function(x) x.ID = lkSpecialNeedID)
            Return m_SpecialNeed
        End Get
        Set(ByVal value As SpecialNeed)
            m_SpecialNeed = value
            lkSpecialNeedID = If(m_SpecialNeed Is Nothing, CType(Nothing, Integer?), m_SpecialNeed.ID)
        End Set
    End Property
    Private m_SpecialNeed As SpecialNeed

    ''' <summary>
    ''' Get or sets all information about individual's family.
    ''' </summary>
    ''' <value>The family.</value>
    ''' <exception cref="ArgumentException">Value is nothing.</exception>
    ''' <remarks></remarks>
    Public Property Family() As Family
        Get
            ' While FamilyID is not 0, every read fetches the family from Cache again. The
            ' kept field is returned only when FamilyID is 0.
            If FamilyID <> 0 Then
                m_Family = Cache.Retrieve(Of Family)(FamilyID)
            End If
            Return m_Family
        End Get
        Set(ByVal value As Family)
            ' Nothing is rejected with ArgumentException, so the family can be replaced but
            ' never cleared through this property.
            If value IsNot Nothing Then
                FamilyID = value.ID
                m_Family = value
            Else
                Throw New ArgumentException()
            End If
        End Set
    End Property
    Private m_Family As Family

    ''' <summary>
    ''' Gets the individual's most recent complete certification.
    ''' </summary>
    ''' <value>The most recent certification.</value>
    ''' <remarks>Gets the certification having the highest start date.</remarks>
    Public ReadOnly Property ActiveCertification() As Certification
        Get
            ' Fetched from Cache by individual ID on every read while ID > 0. With no ID, the
            ' last kept value, initially Nothing, is returned.
            If ID > 0 Then
                m_ActiveCertification = Cache.Retrieve(Of Certification)(ID)
            End If
            Return m_ActiveCertification
        End Get
    End Property
    Private m_ActiveCertification As Certification

    ''' <summary>
    ''' Get a CertificationDetail object.
    ''' </summary>
    ''' <value>The Certification Detail object.</value>
    ''' <remarks>The most recent details object.</remarks>
    Public ReadOnly Property ActiveCertificationDetails() As CertificationDetail
        Get
            ' Same rule as ActiveCertification: read from Cache by ID on every access while ID
            ' > 0.
            If ID > 0 Then
                m_ActiveCertificationDetails = Cache.Retrieve(Of CertificationDetail)(ID)
            End If
            Return m_ActiveCertificationDetails
        End Get
    End Property
    Private m_ActiveCertificationDetails As CertificationDetail

    ''' <summary>
    ''' Get a bool value specifying whether this family is currently certified or not
    ''' </summary>
    ''' <value>The is currently certified.</value>
    ''' <remarks></remarks>
    Public ReadOnly Property IsCertified() As Boolean
        Get
            ' The result is reused for up to 3 seconds after it was fetched. For example, if
            ' it was fetched at 10:00:00, a read at 10:00:02 returns the kept value and a read
            ' at 10:00:04 calls the service again. Values written by ResetCertificationStatus
            ' last only until that window runs out.
            If ID > 0 Then
                'Load data every 3 seconds - allows for same page to refresh with database without pounding
                If Not m_IsCertified.HasValue OrElse
                (TormevoDateTime.Now.TimeOfDay.TotalSeconds - m_IsCertifiedDataLoadedTime.TimeOfDay.TotalSeconds) > 3 Then
                    m_IsCertified = DataServicesFactory.GetCertificationDataService.IsIndividualCertified(ID)
                    m_IsCertifiedDataLoadedTime = TormevoDateTime.Now
                End If
                Return m_IsCertified.Value
            End If
            Return False 'No id, not a valid certification... no rows at all at the moment
        End Get
    End Property
    Private m_IsCertified As Boolean?
    Private m_IsCertifiedDataLoadedTime As Date

    ''' <summary>
    ''' Gets a bool value specifying whether this family is currently certified or not
    ''' </summary>
    ''' <value>The is currently certified.</value>
    ''' <remarks></remarks>
    Public ReadOnly Property IsCertifiedAndNotOnWaitlist() As Boolean
        Get
            ' Not cached: every read calls the certification data service.
            If ID > 0 Then
                Return DataServicesFactory.GetCertificationDataService.IsIndividualCertifiedAndNotOnWaitlist(ID)
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Gets a bool value specifying whether this family has ever been certified or not
    ''' </summary>
    ''' <value>The is Ever certified.</value>
    ''' <remarks>This does not necessarily mean that the family is currently certified</remarks>
    Public ReadOnly Property IsEverCertified() As Boolean
        Get
            If ID > 0 AndAlso Not m_IsEverCertified.HasValue Then
                Return DataServicesFactory.GetCertificationDataService.IsIndividualCertifiedAtleastOnce(ID)
            End If
            Return m_IsEverCertified.GetValueOrDefault()
        End Get
    End Property
    Private m_IsEverCertified As Boolean?

    ''' <summary>
    ''' Gets a bool value specifying whether individual is temporarily certified or not.
    ''' </summary>
    ''' <value>true/false</value>
    ''' <remarks></remarks>
    Public ReadOnly Property IsTemporarilyCertified As Boolean
        Get
            If ID > 0 Then
                Return DataServicesFactory.GetCertificationDataService.IsIndividualTemporarilyCertified(ID)
            Else
                'No id, not a valid certification... no rows at all at the moment
            End If
        End Get
    End Property

    ''' <summary>
    ''' Reloads the individual's current application.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ReloadApplication()
        ' Loads straight from the data service and points the loaded application back at this
        ' instance.
        m_Application = GetApplication()
        m_Application.Individual = Me
    End Sub
    Public Property Application As Application
        Get
            ' Read from Cache by ID on every access while ID > 0. The back-reference is set on
            ' each read so Application.Individual is always this instance.
            If ID > 0 Then
                m_Application = Cache.Retrieve(Of Application)(ID)
            End If
            If m_Application IsNot Nothing Then
                m_Application.Individual = Me
            End If
            Return m_Application
        End Get
        Set(value As Application)
            m_Application = value
        End Set
    End Property
    Private m_Application As Application

    ''' <summary>
    ''' Gets the dietary age category.
    ''' </summary>
    ''' <value>Category Object</value>
    ''' <remarks></remarks>
    Public ReadOnly Property DietaryAgeCategory As DietaryAgeCategory
        Get
            ' Computed once and kept, so a later change to DateOfBirth does not change it. A
            ' Nothing result, as with ID 0, is recomputed on each read.
            If m_DietaryAgeCategory Is Nothing Then
                m_DietaryAgeCategory = GetDietaryAgeCategory()
            End If
            Return m_DietaryAgeCategory
        End Get
    End Property
    Private m_DietaryAgeCategory As DietaryAgeCategory

    ''' <summary>
    ''' Gets the current certification status for this individual, as per WICStatus 
    ''' </summary>
    ''' <value>WicStatus</value>
    ''' <remarks></remarks>
    Public ReadOnly Property WicStatus As WicStatus
        Get
            'Load data every 3 seconds - allows for same page to refresh with database without pounding
            If Not m_WicStatus.HasValue OrElse
            (TormevoDateTime.Now.TimeOfDay.TotalSeconds - m_WICStatusDataLoadedTime.TimeOfDay.TotalSeconds) > 3 Then
                ' Uses the same 3-second window as IsCertified. Unlike IsCertified, this call
                ' is made even when ID is 0.
                m_WicStatus = DataServicesFactory.GetCertificationDataService().GetIndividualWICStatus(ID)
                m_WICStatusDataLoadedTime = TormevoDateTime.Now
            End If
            Return m_WicStatus.Value
        End Get
    End Property
    Private m_WicStatus As WicStatus?
    Private m_WICStatusDataLoadedTime As Date

    ''' <summary>   
    ''' Returns true if this individual is designated high risk individual for fraud. False otherwise. </summary>
    ''' <remarks></remarks>
    ''' <returns></returns>
    Public ReadOnly Property IsHighRisk As Boolean
        Get
            ' A True individual flag from the application decides the result. A False or
            ' Nothing flag falls through to the active certification's flag, and no active
            ' certification means False. For example: application Nothing and certification
            ' True gives True; application False and no certification gives False. Application
            ' must not be Nothing here.
            If ID > 0 Then
                Dim IndividualSpecificHighRisk As Boolean? = Application.IsHighRisk

                Dim isCertificationSpecificHighRisk As Boolean
                If ActiveCertification IsNot Nothing Then
                    ' Reads the field that the ActiveCertification call on the line above has
                    ' just filled from the cache.
                    isCertificationSpecificHighRisk = m_ActiveCertification.IsHighRisk
                End If
                'Eat the null here.  Null records are created by workflow and need to be filled out for proper reporting.
                Return If(IndividualSpecificHighRisk.GetValueOrDefault(), True, isCertificationSpecificHighRisk)
            End If
            Return False 'No id, not a valid certification... no rows at all at the moment
        End Get
    End Property

    ''' <summary>
    ''' Returns True is individual is Homeless, False otherwise
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public ReadOnly Property IsIndividualHomeLess As Boolean
        Get
            ' Requires Family to be loaded. A family with a homeless status of any kind counts
            ' as homeless.
            Return Me.Family.HomelessStatus IsNot Nothing
        End Get

    End Property

    ''' <summary>
    ''' Returns True if individual is migrant, false otherwise.
    ''' </summary>
    Public ReadOnly Property IsIndividualMigrant As Boolean
        Get
            ' Requires Family to be loaded. Any migrant status counts as migrant.
            Return Me.Family.MigrantStatus IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns True if individual is in a foster care, false otherwise.
    ''' </summary>
    Public ReadOnly Property IsIndividualInFosterCare As Boolean
        Get
            ' Reads only the stored foster flag. Proof of foster care and the entry date play
            ' no part.
            Return Me.IsFosterChild
        End Get
    End Property

    Public ReadOnly Property FoodAgeCategory As FoodAgeCategory
        Get
            ' Computed once and kept. A later DateOfBirth change does not move the category.
            If m_FoodAgeCategory Is Nothing Then
                m_FoodAgeCategory = GetFoodAgeCategory()
            End If

            Return m_FoodAgeCategory
        End Get
    End Property
    Private m_FoodAgeCategory As FoodAgeCategory

    ''' <summary>
    ''' Gets the farmers market age category of the individual.
    ''' </summary>
    ''' <value>Category Object</value>
    ''' <remarks></remarks>
    Public ReadOnly Property FarmersMarketAgeCategory As FarmersMarketAgeCategory
        Get
            ' Computed once and kept, like FoodAgeCategory.
            If m_FarmersMarketAgeCategory Is Nothing Then
                m_FarmersMarketAgeCategory = GetFarmersMarketAgeCategory()
            End If

            Return m_FarmersMarketAgeCategory
        End Get
    End Property
    Private m_FarmersMarketAgeCategory As FarmersMarketAgeCategory

    ''' <summary>
    ''' Gets the IncomeContact object which represents foster parent of this child (if this child is foster child).
    ''' </summary>
    ''' <value>Category Object</value>
    ''' <remarks></remarks>
    Public Property FosterIncomeContact As IncomeContact
        Get
            ' Returns Nothing for anyone not marked as a foster child, even if a contact was
            ' assigned through the setter.
            If IsFosterChild Then
                'only load this in if this is actually a foster child.
                If m_FosterIncomeContact Is Nothing Then
                    m_FosterIncomeContact = GetFosterIncomeContact()
                    'GetFosterIncomeContact is caching an income contact
                    'without a family assigned.
                    If m_FosterIncomeContact IsNot Nothing AndAlso
                        Family IsNot Nothing AndAlso Family.ID = m_FosterIncomeContact.FamilyID Then
                        ' The loaded contact is joined to this Family only when both carry the
                        ' same family ID.
                        m_FosterIncomeContact.Family = Family
                    End If
                End If
                Return m_FosterIncomeContact
            End If
            Return Nothing
        End Get
        Set(value As IncomeContact)
            m_FosterIncomeContact = value
        End Set
    End Property
    Private m_FosterIncomeContact As IncomeContact

    ''' <summary>
    ''' Gets or sets the milestone for the date when the Individual called to apply for WIC.
    ''' </summary>
    ''' <value>The initial contact date.</value>
    <DataMember()>
    Public Property InitialContactDate As DateTime
        Get
            Return m_InitialContactDate
        End Get
        Set(ByVal value As DateTime)
            m_InitialContactDate = value
        End Set
    End Property
    Private m_InitialContactDate As DateTime

    ''' <summary>
    ''' Gets or sets the milestone for the initial Application date.
    ''' </summary>
    ''' <value>The initial application date.</value>
    <DataMember()>
    Public Property InitialApplicationDate As DateTime
        Get
            Return m_InitialApplicationDate
        End Get
        Set(ByVal value As DateTime)
            m_InitialApplicationDate = value
        End Set
    End Property
    Private m_InitialApplicationDate As DateTime

    ''' <summary>
    ''' Gets or sets the comment thread ID is for storing Individual's specific comment
    ''' </summary>
    ''' <value>The comment thread ID.</value>
    <DataMember()>
    Public Property CommentThreadID() As Integer?
        Get
            Return _CommentThreadID
        End Get
        Set(value As Integer?)
            _CommentThreadID = value
        End Set
    End Property
    Private _CommentThreadID As Integer?

    ''' <summary>
    ''' Gets or sets if individual is online applicant
    ''' </summary>
    ''' <value>true/false</value>
    ''' <remarks></remarks>
    <DataMember()>
    Public Property IsOnlineApplicant As Boolean
        Get
            Return m_IsOnlineApplicant
        End Get
        Set(value As Boolean)
            m_IsOnlineApplicant = value
        End Set
    End Property
    Private m_IsOnlineApplicant As Boolean

    ''' <summary>
    ''' Gets or sets the ID of actual online applicant status
    ''' </summary>
    ''' <value>The online applicant status ID.</value>
    <DataMember()>
    Public Property OnlineApplicantStatusID() As Integer?
        Get
            Return _OnlineApplicantStatusID
        End Get
        Set(value As Integer?)
            _OnlineApplicantStatusID = value
        End Set
    End Property
    Private _OnlineApplicantStatusID As Integer?

    ''' <summary>
    ''' Gets or sets the actual OnlineApplicantStatus.
    ''' </summary>
    ''' <value>The online applicant status.</value>
    ''' <remarks></remarks>
    Public Property OnlineApplicantStatus As Lookup.OnlineApplicantStatus
        Get
            ' Same lookup rule as ProofOfFosterCare, resolved against the configured online
            ' applicant statuses.
            If Not OnlineApplicantStatusID Is Nothing AndAlso OnlineApplicantStatusID <> 0 AndAlso m_OnlineApplicantStatus Is Nothing Then
                m_OnlineApplicantStatus = Configuration.Current.OnlineApplicantStatus.Single(Function(x) x.ID = OnlineApplicantStatusID)
            End If
            Return m_OnlineApplicantStatus
        End Get
        Set(value As Lookup.OnlineApplicantStatus)
            m_OnlineApplicantStatus = value
            If m_OnlineApplicantStatus IsNot Nothing Then
                OnlineApplicantStatusID = m_OnlineApplicantStatus.ID
            Else
                OnlineApplicantStatusID = Nothing
            End If
        End Set
    End Property
    Private m_OnlineApplicantStatus As Lookup.OnlineApplicantStatus
    ''' <summary>
    ''' Gets a bool value specifying whether the individual is a woman or not.
    ''' </summary>
    ''' <value>True if the individual is a woman.</value>
    ''' <remarks></remarks>
    Public ReadOnly Property IsWoman As Boolean
        Get
            ' Checks the runtime type, so any subclass of Woman also counts.
            Return TypeOf Me Is Woman
        End Get
    End Property
    ''' <summary>
    ''' Gets a bool value specifying whether the individual is a child.
    ''' </summary>
    ''' <value>True if the individual is a child.</value>
    ''' <remarks></remarks>
    Public ReadOnly Property IsChild As Boolean
        Get
            ' Checks the runtime type, so any subclass of Child also counts.
            Return TypeOf Me Is Child
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the individual's farmers market EBA number.
    ''' </summary>
    Public Property FarmersMarketEBANumber As String
        Get
            Return m_FarmersMarketEBANumber
        End Get
        Set(value As String)
            m_FarmersMarketEBANumber = value
        End Set
    End Property
    Private m_FarmersMarketEBANumber As String


#End Region

#Region " Methods "

    ''' <summary>
    ''' Get Individual's current WIC Application.
    ''' </summary>
    ''' <returns>Application object.</returns>
    ''' <remarks></remarks>
    Public Function GetApplication() As Application
        Return DataServicesFactory.GetCertificationDataService().GetApplication(ID)
    End Function

    ''' <summary>
    ''' Gets all of the individual's applications.
    ''' </summary>
    ''' <returns>A list of Application objects.</returns>
    ''' <remarks></remarks>
    Public Function GetApplications() As List(Of Application)
        Return DataServicesFactory.GetCertificationDataService().GetApplications(ID)
    End Function

    ''' <summary>
    ''' Gets an individual's Family if one exists.
    ''' </summary>
    ''' <returns>A Family object.</returns>
    ''' <remarks></remarks>
    Public Function GetFamily() As Family
        Return FamilyService.GetFamilyByIndividualId(ID)
    End Function
    ''' <summary>
    ''' Creates a formatted string consisting of the individual's first name and middle initial.
    ''' </summary>
    ''' <param name="FirstName">The first name.</param>
    ''' <param name="MiddleName">The middle name.</param>
    ''' <returns>The formatted string.</returns>
    ''' <remarks></remarks>
    Public Shared Function FormatFirstNameAndMiddleInitial(ByVal FirstName As String, ByVal MiddleName As String) As String

        ' For example, "Ann", "M" gives "Ann M.", and an empty or Nothing middle name returns
        ' the first name alone.
        If (String.IsNullOrEmpty(MiddleName)) Then
            Return FirstName
        Else
            Return String.Format("{0} {1}.", FirstName, MiddleName)
        End If
    End Function

    ''' <summary>
    ''' Creates a formatted string consisting of all individual's name, specifically concatenated with first, middle initial and last names.
    ''' </summary>
    ''' <param name="FirstName">The first name.</param>
    ''' <param name="MiddleName">The middle name.</param>
    ''' <param name="LastName">The last name.</param>
    ''' <returns>The formatted string.</returns>
    ''' <remarks></remarks>
    Public Shared Function FormatName(ByVal FirstName As String, ByVal MiddleName As String, ByVal LastName As String) As String

        If (String.IsNullOrEmpty(MiddleName)) Then
            Return String.Format("{0} {1}", FirstName, LastName)
        Else
            Return String.Format("{0} {1}. {2}", FirstName, MiddleName, LastName)
        End If

    End Function

    ''' <summary>
    ''' Start New Application for Child and saves is in database.
    ''' </summary>
    ''' <param name="NewApplication"></param>
    ''' <param name="FamilyObj"></param>
    ''' <returns>New Application if certification was ended successfully</returns>
    Public Function StartNewApplication(NewApplication As Application, FamilyObj As Family) As Application
        ' This instance is passed as the child for the new application.
        Return DataServicesFactory.GetCertificationDataService().StartNewApplicationForChild(NewApplication, Me, FamilyObj)
    End Function

    ''' <summary>
    ''' Start New Application for Woman and saves is in database.
    ''' </summary>
    ''' <param name="NewApplication"></param>
    ''' <param name="Woman"></param>
    ''' <param name="WicCategoryID"></param>
    ''' <param name="FamilyObj"></param>
    ''' <returns>New Application if certification was ended successfully</returns>
    Public Function StartNewApplication(NewApplication As Application, Woman As Woman, WicCategoryID As Integer, FamilyObj As Family) As Application
        ' This overload passes the Woman argument, not this instance, to the data service.
        Return DataServicesFactory.GetCertificationDataService().StartNewApplicationForWoman(NewApplication, Woman, WicCategoryID, FamilyObj)
    End Function

    Public Shared Function GetIndividualDetailedCarePlan(_Individual As Individual) As String

        'Implemented at the data service level
        Return DataServicesFactory.GetCertificationDataService().GetIndividualDetailedCarePlan(_Individual)

    End Function

    ''' <summary>
    ''' Updates the certification status and the certifiedEver status for immediate cache reset
    ''' </summary>
    ''' <param name="CertAction"></param>
    Public Sub ResetCertificationStatus(CertAction As WICStatusChangeAction)
        ' WicStatus is fetched again here, but its load time is not updated, so the next
        ' WicStatus read may fetch it once more. Approval or reinstatement sets both flags to
        ' True. Termination, ineligibility or death sets only IsCertified to False, because
        ' having been certified once stays true. Any other action only refreshes WicStatus.
        m_WicStatus = DataServicesFactory.GetCertificationDataService().GetIndividualWICStatus(ID)
        If CertAction = WICStatusChangeAction.Certified OrElse CertAction = WICStatusChangeAction.CertificationReinstated Then
            m_IsCertified = True
            m_IsEverCertified = True
        ElseIf CertAction = WICStatusChangeAction.CertificationTerminated OrElse
                CertAction = WICStatusChangeAction.InEligible OrElse
                CertAction = WICStatusChangeAction.ReportedAsDeceased Then
            m_IsCertified = False
        End If

    End Sub

#End Region

#Region " WICStatus changes "


    ''' <summary>
    ''' Gets the certification status name based on the status .
    ''' </summary>
    ''' <param name="Status">The status.</param>
    ''' <returns>The certification status name as string.</returns>
    ''' <remarks></remarks>
    Public Shared Function GetWICStatusName(ByVal Status As String) As String
        Dim StatusName As String = Nothing
        ' Matching is exact and case-sensitive, and "X" and "X1" are separate codes. Nothing
        ' or any unlisted code returns Nothing.
        Select Case Status
            Case "N"
                StatusName = "Applicant"
            Case "A"
                StatusName = "Active/Certified"
            Case "T"
                StatusName = "Certification Terminated"
            Case "E"
                StatusName = "Enrolled (Certified but not receiving benefits)"
            Case "X"
                StatusName = "Certification Expired"
            Case "I"
                StatusName = "Application Ineligible"
            Case "D"
                StatusName = "Deceased"
            Case "W"
                StatusName = "On Waitlist"
            Case "X1"
                StatusName = "Application Expired"
            Case "DQ"
                StatusName = "Disqualified"
            Case Else
        End Select

        Return StatusName
    End Function

#End Region

#Region " WIC Category "

    ''' <summary>
    ''' True while the individual's category still makes them eligible (a child until the fifth
    ''' birthday, a woman by her category and pregnancy dates).
    ''' </summary>
    Public MustOverride ReadOnly Property IsCategorilyEligible As Boolean

    ''' <summary>
    ''' Get category name of the Individual in the system.
    ''' </summary>
    ''' <param name="Category">The category.</param>
    ''' <returns>Category name of the Individual.</returns>
    ''' <remarks></remarks>
    Public Shared Function GetWICCategoryName(Category As String) As String

        Dim CategoryName As String = Nothing
        ' This is a different code table from the status names: here "N" means a
        ' non-breastfeeding woman, not an applicant. Unlisted codes return Nothing.
        Select Case Category
            Case "P"
                CategoryName = "Pregnant"
            Case "B"
                CategoryName = "Breastfeeding Woman"
            Case "N"
                CategoryName = "Non-Breastfeeding Woman"
            Case "C"
                CategoryName = "Child"
            Case "I"
                CategoryName = "Infant"
        End Select

        Return CategoryName
    End Function

    ''' <summary>
    ''' Generates the WIC Category data for an Woman or Child.
    ''' </summary>
    ''' <returns>WicCategory.</returns>
    ''' <remarks></remarks>
    Public Function GetWICCategory() As WicCategory
        Dim WomanWIC As WicCategory
        If IsWoman Then
            WomanWIC = CType(Me, Woman).WicCategory
        ElseIf IsChild Then
            WomanWIC = CType(Me, Child).WicCategory
        End If
        Return WomanWIC
    End Function

    ''' <summary>
    ''' Generates the WIC Category data based on the the specified date.
    ''' Call this when you need the WIC Category as of a specific date.
    ''' </summary>
    ''' <param name="DateReference">The date to generate the WIC category for.</param>
    ''' <returns>WicCategory.</returns>
    ''' <remarks></remarks>
    Public Function GetWICCategory(DateReference As Date) As WicCategory
        Dim WomanWIC As WicCategory
        If IsWoman Then
            ' A woman's category does not depend on the date passed in; only a child's
            ' category is computed for DateReference.
            WomanWIC = CType(Me, Woman).WicCategory
        ElseIf IsChild Then
            WomanWIC = CType(Me, Child).WicCategoryForDateReference(DateReference)

        End If
        Return WomanWIC
    End Function

    ''' <summary>
    ''' Returns the current WIC Category name as a string value for the individual.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetWICCategoryName() As String
        ' Relies on the category's ToString matching a configured CategoryCode. Single throws
        ' when no category name matches or more than one does.
        Dim _WICCategory = Configuration.Current.WICCategories.Where(Function(x) x.CategoryCode = GetWICCategory.ToString()).Select(Function(x) x.Name).Single()
        Return _WICCategory
    End Function

    ''' <summary>
    ''' Update the values of Individual and each related record with values from the CNDS record. 
    ''' </summary>
    ''' <param name="m_person"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function RefreshIndividualFromCnds(ByVal m_person As CndsPerson) As Individual
        ' ParticipantID is always overwritten, even when every other field is left alone.
        ParticipantID = m_person.ParticipantId
        ' Names are compared after removing every non-letter and ignoring case, so
        ' punctuation, spaces or case alone never overwrite the local name. For example, local
        ' "O'Brien" and CNDS "OBRIEN" both reduce to "OBrien" and "OBRIEN", which match, so
        ' the local spelling is kept. When they do differ, the CNDS value is stored as CNDS
        ' sent it, not the stripped form. FirstName and LastName must not be Nothing here,
        ' because Regex.Replace throws ArgumentNullException on a null input.
        Dim firstN As String = Regex.Replace(Me.FirstName, "[^A-Za-z]", "")
        Dim lastN As String = Regex.Replace(Me.LastName, "[^A-Za-z]", "")
        Dim middleN As String = If(Not String.IsNullOrEmpty(Me.MiddleName), Regex.Replace(Me.MiddleName, "[^A-Za-z]", ""), String.Empty)
        Dim suffixN As String = If(Not String.IsNullOrEmpty(Me.Suffix), Regex.Replace(Me.Suffix, "[^A-Za-z]", ""), String.Empty)
        If String.Compare(firstN, m_person.FirstName, True) <> 0 Then
            Me.FirstName = m_person.FirstName
        End If
        If String.Compare(lastN, m_person.LastName, True) <> 0 Then
            Me.LastName = m_person.LastName
        End If
        ' The local middle name is compared with the CNDS middle initial. A full local middle
        ' name is therefore replaced by the initial: local "Marie" reduces to "Marie", which
        ' differs from "M", so MiddleName becomes "M".
        If String.Compare(middleN, m_person.MiddleInitial, True) <> 0 Then
            Me.MiddleName = m_person.MiddleInitial
        End If
        If String.Compare(suffixN, m_person.NameSuffix, True) <> 0 Then
            Me.Suffix = m_person.NameSuffix
        End If
        ' Date of birth and, for a child, gender are taken from CNDS only while the individual
        ' has never been certified. Once certified, the local values stay as they are.
        ' m_person.DateOfBirth must have a value in this branch, because .Value throws
        ' InvalidOperationException on an empty nullable.
        If Me.IsEverCertified = False Then
            Me.DateOfBirth = m_person.DateOfBirth.Value
            If (Me.IsChild) Then
                DirectCast(Me, Child).GenderValue = m_person.SexCode
            End If
        End If
        ' Family must be loaded. An empty CNDS language code, or one that maps to no configured
        ' LanguagesRead entry, leaves the family's language as it was.
        If Not String.IsNullOrEmpty(m_person.LanguagePreference) Then
            Me.Family.LanguageRead = Configuration.Current.LanguagesRead.FirstOrDefault(Function(L) L.Name = CndsPersonHelper.GetLanguageNameFromCodeForCnds(m_person.LanguagePreference))
        End If
        ' The SSN is copied only when the system shows SSNs. A blank CNDS SSN then clears both
        ' the plain and the encrypted SSN through the SSN setter.
        If SystemConfiguration.Current.IsSSNVisible Then
            Me.SSN = m_person.PrimarySSN
        End If


        ' strip off all races, and re-add...
        Dim incomingRaceCodeList As String = m_person.RaceCodes
        ' The race list is rebuilt only when CNDS sends at least one race code. An empty or
        ' Nothing code string leaves the existing races untouched instead of clearing them.
        If Not String.IsNullOrEmpty(incomingRaceCodeList) Then
            Dim RaceCodeArray As Char() = incomingRaceCodeList.ToCharArray()
            Me.IndividualRaces.Clear()
            Dim newRace As IndividualRace
            Dim thisRaceName As String
            ' Each character is one race code. A code is skipped when it maps to no name, maps
            ' to "Unreported", or names a race already in the list. For example, "AAB" adds at
            ' most two races. Single throws if a mapped name has no configured Race, or
            ' matches more than one.
            For Each aRaceCode As Char In RaceCodeArray
                newRace = New IndividualRace()
                thisRaceName = CndsPersonHelper.GetRaceNameFromCode(aRaceCode)
                ' so there is a race code.  is the race code unreported / don't know / None? is it not already in our list?
                If (Not String.IsNullOrEmpty(thisRaceName) AndAlso
                    String.Compare(thisRaceName, "Unreported", True) <> 0) And
                    Not Me.IndividualRaces.Exists(Function(indRace) String.Compare(indRace.Race.Name, thisRaceName, True) = 0) Then
                    ' OK, it is a code AND NOT already in our list. ADD
                    newRace.Race = Configuration.Current.Races.Where(Function(candidate) String.Compare(candidate.Name, thisRaceName, True) = 0).Select(Function(candidate) candidate).Single()
                    newRace.IndividualID = Me.ID
                    Me.IndividualRaces.Add(newRace)
                End If
            Next
        End If

        ' Additionally, we'll set the ethnicity. We'll add it if it is hispanic/latino, not if it is unknown/not hispanic
        If Not String.IsNullOrEmpty(m_person.Ethnicity) AndAlso String.Compare(m_person.EthnicityName, "Unreported", True) <> 0 Then
            ' They are Hispanic/Latino. So, if it is unknown or different, then change it to hispanic/latino
            If Me.Ethnicity Is Nothing OrElse String.Compare(Me.Ethnicity.Name, m_person.EthnicityName, True) <> 0 Then
                ' we have to change it to hispanic/latino
                Me.Ethnicity = Configuration.Current.Ethnicities.Where(Function(e) String.Compare(e.Name, m_person.EthnicityName) = 0).FirstOrDefault()
            End If
        Else
            ' they specifically are NOT hispanic/latino, to set their ethnicity object to nothing (unknown)
            '            OR
            ' They are unknown.
            Me.Ethnicity = Nothing
        End If

        ' Returns this same instance. Every change above is made in memory only, and nothing
        ' in this method saves it.
        Return Me
    End Function


#End Region

#Region " Services "

    ''' <summary>
    ''' Gets the Family service.
    ''' </summary>
    ''' <value>The Family service.</value>
    ''' <remarks></remarks>
    Protected ReadOnly Property FamilyService() As IFamilyDataService
        Get
            ' The service is obtained once per instance and reused.
            If m_FamilySvc Is Nothing Then
                m_FamilySvc = DataServicesFactory.GetFamilyDataservice()
            End If
            Return m_FamilySvc
        End Get
    End Property
    Private m_FamilySvc As IFamilyDataService

#End Region

#Region " Certification and WomanSocialContacts "

    ''' <summary>
    ''' Gets previous child/woman dietary contact history if contact history exists.
    ''' </summary>
    ''' <returns>A dietary contact history for an individual.</returns>
    ''' <remarks></remarks>
    Public Function GetDietaryContactHistry() As List(Of Tormevo.Model.DietaryContact)
        ' For an Integer, comparing with Nothing means comparing with 0. An unsaved individual
        ' gets Nothing, not an empty list.
        If ID <> Nothing Then
            Return DataServicesFactory.GetCertificationDataService().GetDietaryContactHistory(ID)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Gets current woman social contact history if contact history exists.
    ''' </summary>
    ''' <returns >A social contact history for an individual.</returns>
    ''' <remarks></remarks>
    Public Function GetWomanSocialContactHistory() As List(Of Tormevo.Model.WomanSocialContact)
        ' Same rule as the dietary history: ID 0 returns Nothing.
        If ID <> Nothing Then
            Return DataServicesFactory.GetCertificationDataService().GetWomanSocialContactHistory(ID)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Gets current child social contact history if contact history exists.
    ''' </summary>
    ''' <returns>A social contact history for an individual.</returns>
    ''' <remarks></remarks>
    Public Function GetChildSocialContactHistory() As List(Of Tormevo.Model.ChildSocialContact)
        ' Same rule as the dietary history: ID 0 returns Nothing.
        If ID <> Nothing Then
            Return DataServicesFactory.GetCertificationDataService().GetChildSocialContactHistory(ID)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Gets individual wic category for ageing.
    ''' </summary>
    ''' <returns>Dietary Age Category object.</returns>
    ''' <remarks>Used to get the DietaryAgeCategory navigation property.</remarks>
    Private Function GetDietaryAgeCategory() As DietaryAgeCategory
        ' The category depends only on DateOfBirth. The ID is only checked to skip the call
        ' for unsaved individuals.
        Return If(ID <> Nothing, DataServicesFactory.GetCertificationDataService().GetDietaryAgeCategory(DateOfBirth), Nothing)
    End Function

    ''' <summary>
    ''' Get all the certifications of an individual based on individualID
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAllPreviousCertificationsForIndividual() As IList(Of Certification)

        Return DataServicesFactory.GetCertificationDataService().GetAllPreviousCertificationsForIndividual(ID)

    End Function

    Public Function GetFoodAgeCategory() As FoodAgeCategory
        ' create anonymous class
        Dim Lambda = New With {.individualAgeInMonths = 0}

        ' Values live on an anonymous object so that the query lambdas below read the adjusted
        ' age.
        Dim Age As Age = New Age(DateOfBirth)
        Lambda.individualAgeInMonths = Age.FoodAgeInMonths
        'if this is a child and they are 1 month-of-age but have not yet reached their one-month date, then they are still 0 months-old!
        If (Lambda.individualAgeInMonths = 1 AndAlso DateOfBirth.AddMonths(1) > TormevoDate.Today.Date) Then
            ' For example, suppose Age reports 1 month for a child born March 10 and viewed on
            ' April 5. March 10 plus one month is April 10, which is later than today, so the
            ' age used becomes 0.
            Lambda.individualAgeInMonths = 0
        End If
        ' Returns the first active category whose inclusive LowValue..HighValue range contains
        ' the age in months, or Nothing when none does.
        Return Configuration.Current.FoodAgeCategories.Where(Function(x) x.LowValue <= Lambda.individualAgeInMonths AndAlso Lambda.individualAgeInMonths <= x.HighValue AndAlso x.IsActive = True).FirstOrDefault()
    End Function

    Public Function GetFarmersMarketAgeCategory() As FarmersMarketAgeCategory
        'create anonymous class
        Dim Lambda = New With {.individualAgeInMonths = 0}

        Dim Age As Age = New Age(DateOfBirth)
        Lambda.individualAgeInMonths = Age.FoodAgeInMonths
        ' Unlike food categories, this uses no one-month correction and applies no IsActive
        ' filter. Both bounds are inclusive. SingleOrDefault returns Nothing when no range
        ' matches and throws when ranges overlap at the age, for example one range ending at
        ' 12 and another starting at 12.
        Return Configuration.Current.FarmersMarketAgeCategories.Where(Function(_Item) _Item.LowValue <= Lambda.individualAgeInMonths And _Item.HighValue >= Lambda.individualAgeInMonths).SingleOrDefault()
    End Function

    ''' <summary>
    ''' Get recent certification for the individual
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetRecentCertification() As Certification
        Return DataServicesFactory.GetCertificationDataService().GetRecentCertification(ID)
    End Function

    ''' <summary>
    ''' Gets the Certification Detail object.
    ''' This is the object that contains the actual numbers that come in from CNDS, etc.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetRecentCertificationDetails() As CertificationDetail
        Return DataServicesFactory.GetCertificationDataService().GetRecentCertificationDetails(ID)
    End Function

    ''' <summary>
    ''' Tests whether this individual is certified on ANY date within the given date range.
    ''' </summary>
    ''' <param name="AsOfThisStartDate"></param>
    ''' <param name="AsOfThisEndDate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsCertifiedAnyDayBetweenTheseDates(AsOfThisStartDate As Date, AsOfThisEndDate As Date) As Boolean
        Return DataServicesFactory.GetCertificationDataService().IsIndividualCertifiedAnyDayBetweenTheseDates(ID, AsOfThisStartDate, AsOfThisEndDate)
    End Function

    ''' <summary>
    ''' Tests whether this certification is "current" as of the date that is passed in.
    ''' </summary>
    ''' <param name="AsOfThisDate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsCertifiedAsOfThisDate(AsOfThisDate As Date) As Boolean
        Return DataServicesFactory.GetCertificationDataService().IsIndividualCertifiedAsOfThisDate(ID, AsOfThisDate)
    End Function

    Public Function IsCertifiedToday() As Boolean
        Return DataServicesFactory.GetCertificationDataService().IsCertifiedToday(ID)
    End Function

    ''' <summary>
    ''' Returns current status for the individual based on the lookup category of status
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Used to calculate the WicStatus navigation property.</remarks>
    Public Function GetIndividualCertificationStatus() As WicStatus
        ' Calls the service directly every time, without the 3-second reuse applied by the
        ' WicStatus property.
        Return DataServicesFactory.GetCertificationDataService().GetIndividualWICStatus(ID)
    End Function

    ''' <summary>
    ''' Gets Child Income Contact if Child is Foster Child
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetFosterIncomeContact() As IncomeContact
        Return DataServicesFactory.GetCertificationDataService().GetFosterIncomeContact(ID)
    End Function

    ''' <summary>
    ''' Makes changes to Woman Entity specific to current WIC BreastFeedingCode/NonBreastFeedingCode after a certification
    ''' </summary>
    ''' <param name="IndividualID"></param>
    ''' <param name="WicCategoryID"></param>
    ''' <param name="CurrentCertificaitonID"></param>
    ''' <param name="CurrentCertificationStartDate"></param>
    ''' <remarks></remarks>
    Public Shared Sub AfterCertificationUpdateWomanBreastFeedingorNonBFCategory(IndividualID As Integer, WicCategoryID As Integer, CurrentCertificaitonID As Integer, CurrentCertificationStartDate As Date)
        DataServicesFactory.GetCertificationDataService().AfterCertificationUpdateWomanBreastFeedingorNonBFCategory(IndividualID, WicCategoryID, CurrentCertificaitonID, CurrentCertificationStartDate)
    End Sub

    ''' <summary>
    ''' Gets all the certification details for a given IndividualID. 
    ''' </summary>
    ''' <param name="IndividualID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCertificationDetailsListForIndividual(IndividualID As Integer) As List(Of CertificationDetail)
        Return DataServicesFactory.GetCertificationDataService().GetCertificationDetailsListForIndividual(IndividualID)

    End Function

#End Region

#Region " IndividualHeaderDetails "
    ''' <summary>
    ''' Get the Participant Name, Certification information, violation information from Individual
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetIndividualHeaderDetails() As IndividualHeaderDetails
        Return DataServicesFactory.GetCertificationDataService().GetIndividualHeaderDetails(ID, FamilyID)
    End Function

    ''' <summary>
    ''' Get the Participant Name, Certification information, violation information from Individual based on a given ID
    ''' </summary>
    ''' <param name="IndividualID"></param>
    ''' <param name="FamilyID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetIndividualHeaderDetails(ByVal IndividualID As Integer, ByVal FamilyID As Integer) As IndividualHeaderDetails
        Return DataServicesFactory.GetCertificationDataService().GetIndividualHeaderDetails(IndividualID, FamilyID)
    End Function

    ''' <summary>
    ''' Returns the first name, middle initial and last name from the Individual based on a given ID
    ''' </summary>
    ''' <param name="IndividualID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetIndividualFullName(ByVal IndividualID As Integer) As String
        Return DataServicesFactory.GetFamilyDataservice.GetIndividualFullName(IndividualID)
    End Function

#End Region

#Region " Deceased Date "

    ''' <summary>
    ''' Updates individual's deceased date.
    ''' </summary>
    ''' <param name="DeceasedDate">Date Of Death</param>
    ''' <param name="WICCategoryID">The Wic Category ID of the individual</param>
    Public Sub UpdateIndividualDeceasedDate(DeceasedDate As Date?, WICCategoryID As Integer)
        ' The database is updated first and the in-memory date only afterward. If the service
        ' call throws, this instance keeps its old date.
        DataServicesFactory.GetCertificationDataService().UpdateIndividualDeceasedDate(ID, DeceasedDate, WICCategoryID)
        Me.DeceasedDate = DeceasedDate
    End Sub
    ''' <summary>
    ''' Updates individual's deceased date.
    ''' </summary>
    ''' <param name="IndividualID">The individual ID</param>
    ''' <param name="DeceasedDate">Date Of Death</param>
    ''' <param name="WICCategoryID">The Wic Category ID of the individual</param>
    Public Shared Sub UpdateIndividualDeceasedDate(IndividualID As Integer, DeceasedDate As Date?, WICCategoryID As Integer)
        ' Changes only the stored record. No loaded Individual instance is updated.
        DataServicesFactory.GetCertificationDataService().UpdateIndividualDeceasedDate(IndividualID, DeceasedDate, WICCategoryID)
    End Sub


#End Region

#Region "Health and Immunization "
    ''' <summary>
    ''' Gets individual's next Food Issuance date if exists.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNextFoodIssuanceDate() As Date?
        Return DataServicesFactory.GetFoodDataService().GetNextFoodIssuanceDate(ID)
    End Function
    ''' <summary>
    ''' Returns a list of participants by clinicIds
    ''' </summary>
    ''' <param name="Month"></param>
    ''' <param name="Year"></param>
    ''' <param name="ClinicIDs"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Shared Function GetParticipantsByClinicIDList(Month As Integer, Year As Integer, ClinicIDs As List(Of Integer)) As List(Of Individual)

        Return DataServicesFactory.GetFoodDataService().GetParticipantsByClinicIDList(Month, Year, ClinicIDs)

    End Function
    ''' <summary>
    ''' Returns a list of participants by clinicIds for NUTRITION reports
    ''' </summary>
    ''' <param name="ClinicIDs"></param>
    ''' <returns></returns>
    Shared Function GetIndividualsByClinicIDList(ClinicIDs As List(Of Integer)) As List(Of Individual)
        Return DataServicesFactory.GetFamilyDataservice().GetIndividualsByClinicIDList(ClinicIDs)
    End Function
    ''' <summary>
    ''' Returns a list of participants By Clinic IDs
    ''' </summary>
    ''' <param name="Month"></param>
    ''' <param name="Year"></param>
    ''' <param name="ClinicIDs"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Shared Function GetFormulaIssuancesByClinicIDList(Month As Integer, Year As Integer, ClinicIDs As List(Of Integer)) As List(Of Participation)

        Return DataServicesFactory.GetFoodDataService().GetFormulaIssuancesByClinicIDList(Month, Year, ClinicIDs)

    End Function

    ''' <summary>
    ''' Checks if the individual has obtained formula for that month or not.
    ''' </summary>
    ''' <param name="IndividualID"></param>
    ''' <param name="ParticipationMonthID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Shared Function DidIndividualParticipate(ByVal IndividualID As Integer, ByVal ParticipationMonthID As Integer) As Boolean
        Return DataServicesFactory.GetFoodDataService().DidIndividualParticipate(IndividualID, ParticipationMonthID)

    End Function

#End Region
#Region " CNDS Retrieve by id, search by name "

    ''' <summary>
    ''' Creates this individual as a new person in CNDS.
    ''' </summary>
    ''' <returns>The CNDS create response.</returns>
    Public Function CreatePersonInCnds() As CreateCndsPersonResponse
        Dim response As CreateCndsPersonResponse = DataServicesFactory.GetFamilyDataservice().CndsPersonCreate(Me)
        Return response
    End Function

    ''' <summary>
    ''' Searches CNDS for persons matching this individual.
    ''' </summary>
    ''' <returns>The CNDS search response.</returns>
    Public Function SearchPersonInCnds() As SearchCndsPersonResponse
        ' The SSN visibility setting is passed along so the search can take it into account.
        Dim response As SearchCndsPersonResponse = DataServicesFactory.GetFamilyDataservice().CndsPersonSearch(Me, SystemConfiguration.Current.IsSSNVisible)
        Return response
    End Function

    ''' <summary>
    ''' Looks up this individual in CNDS by the participant ID.
    ''' </summary>
    ''' <returns>The CNDS lookup response.</returns>
    Public Function LookupPersonInCnds() As CreateCndsPersonResponse
        ' Requires ParticipantID to be set, for example by RefreshIndividualFromCnds.
        Dim response As CreateCndsPersonResponse = DataServicesFactory.GetFamilyDataservice().CndsPersonLookupById(ParticipantID)
        Return response
    End Function

    ''' <summary>
    ''' Looks up a person in CNDS by the given CNDS id.
    ''' </summary>
    ''' <param name="CndsId">The CNDS id.</param>
    ''' <returns>The CNDS lookup response.</returns>
    Public Shared Function LookupPersonByCndsId(ByVal CndsId As String) As CreateCndsPersonResponse
        Dim response As CreateCndsPersonResponse = DataServicesFactory.GetFamilyDataservice().CndsPersonLookupById(CndsId)
        Return response
    End Function

    ''' <summary>
    ''' Updates this individual's person record in CNDS.
    ''' </summary>
    ''' <returns>The CNDS update response.</returns>
    Public Function UpdatePersonInCnds() As CreateCndsPersonResponse
        Dim response As CreateCndsPersonResponse = DataServicesFactory.GetFamilyDataservice().CndsPersonUpdate(Me)
        Return response
    End Function

    ''' <summary>
    ''' Merges two CNDS person records.
    ''' </summary>
    ''' <param name="sourceid">The source CNDS id.</param>
    ''' <param name="targetid">The target CNDS id.</param>
    ''' <param name="personid">The person ID.</param>
    ''' <returns>The CNDS merge response.</returns>
    Public Shared Function MergePersonInCnds(ByVal sourceid As String, ByVal targetid As String, ByVal personid As Integer) As MergeCndsPersonResponse
        Dim response As MergeCndsPersonResponse = DataServicesFactory.GetFamilyDataservice().CndsPersonMerge(sourceid, targetid, personid)
        Return response
    End Function

    ''' <summary>
    ''' Retrieves an Individual's data from CNDS / His based on the participant ID, updates the information,
    ''' and returns that information as a wicResultResponse
    ''' </summary>
    ''' <returns>
    ''' A wicResultResponse instance with all of the data from His filled in.
    ''' </returns>
    Public Function GetHisData() As wicResultResponse
        'The clinic's county is used, since in reality the participant being looked for is
        'almost certainly in their own county.
        Dim countyOfClinic As Integer = Clinic.Current.CurrentPhysicalAddress.CountyID
        ' Uses the county of the current clinic, not the participant's address. Single throws
        ' when that county ID is not exactly one entry among all counties.
        Dim currCounty As String = County.GetAllCounties.Where(Function(c) c.ID = countyOfClinic).Single().FIPSCode
        Return DataServicesFactory.GetFamilyDataservice.GetParticipantInfoFromHis(ParticipantID, currCounty)
    End Function

#End Region

#Region " Appointment & Education related "


    ''' <summary>
    ''' Returns True if Individual's appointment type is Nutrition Ed-Individual, False otherwise
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsIndividualNeedsNutritionEducationIndividualAppointment() As Boolean
        Return DataServicesFactory.GetAppointmentDataService().IsIndividualNeedsNutritionEducationIndividualAppointment(ID)
    End Function

    ''' <summary>
    ''' Returns True if Individual's appointment type is Nutrition Ed-Individual, False otherwise
    ''' </summary>
    ''' <param name="IndividualID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsIndividualNeedsNutritionEducationIndividualAppointment(ByVal IndividualID As Integer) As Boolean
        Return DataServicesFactory.GetAppointmentDataService().IsIndividualNeedsNutritionEducationIndividualAppointment(IndividualID)
    End Function

#End Region


#Region "OutOfState"

    ''' <summary>
    ''' Means to get Individual's Future Issuance Status
    ''' </summary>
    ''' <param name="IndividualID"></param>
    ''' <param name="FamilyIssuanceDay"></param>
    ''' <param name="CertificationStartDate"></param>
    ''' <param name="CertificationEndDate"></param>
    ''' <returns>returns Individual Future Issuance Status</returns>
    ''' <remarks></remarks>
    Public Shared Function GetIndividualsFutureIssuanceStatus(
                              ByVal IndividualID As Integer,
                              ByVal FamilyIssuanceDay As Integer?,
                              ByVal CertificationStartDate As Date,
                              ByVal CertificationEndDate As Date?) As List(Of IndividualFutureIssuanceStatus)

        Return DataServicesFactory.GetFoodDataService().GetIndividualsFutureIssuanceStatus(IndividualID, FamilyIssuanceDay, CertificationStartDate, CertificationEndDate)

    End Function


#End Region

#Region " Cnds person search by ID"

    ''' <summary>
    ''' Get Individual id  using CNDS ID
    ''' </summary>
    ''' <param name="ParticipantID"></param>
    ''' <returns>Individual ID</returns>
    ''' <remarks></remarks>
    Public Shared Function GetIDByParticipantID(ByVal ParticipantID As String) As Integer
        Return DataServicesFactory.GetFamilyDataservice().GetIndividualIDByParticipantID(ParticipantID)
    End Function

    ''' <summary>
    ''' Searches for the cnds ID in the individual history table, and returns the newest individual ID associated with this
    ''' cnds ID.
    ''' </summary>
    ''' <param name="ParticipantID">The CNDS ID of the participant being looked for.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetIDFromCndsTransactionHistory(ByVal ParticipantID As String) As Integer
        Return DataServicesFactory.GetFamilyDataservice().GetIDFromCndsTransactionHistory(ParticipantID)
    End Function

    ''' <summary>
    ''' Returns individual's detail
    ''' </summary>
    ''' <param name="IndividualID"></param>
    ''' <returns>individualDetail</returns>
    ''' <remarks></remarks>
    Public Shared Function GetIndividualDetail(ByVal IndividualID As Integer) As IndividualDetail
        Return DataServicesFactory.GetCertificationDataService().GetIndividualDetail(IndividualID)

    End Function

    ''' <summary>
    ''' Re-formats a CNDS id of a family, then, if specified, generates a new, unique CNDS id for this family
    ''' </summary>
    ''' <param name="OldCndsId">Original (old) CNDS id</param>
    ''' <param name="GenerateNewId">Boolean value, specifying whether new, unique CNDS id should be generated</param>
    ''' <param name="NewCndsId">New CNDS id</param>
    ''' <returns>Boolean value, specifying success of the re-format operation</returns>
    ''' <remarks></remarks>
    Public Shared Function GenerateOrReplaceCndsId(ByVal OldCndsId As String, ByVal GenerateNewId As Boolean, ByRef NewCndsId As String) As Boolean
        ' On return, NewCndsId holds the result produced by the family data service.
        Return DataServicesFactory.GetFamilyDataservice.GenerateOrReplaceCndsId(OldCndsId, GenerateNewId, NewCndsId)
    End Function

    ''' <summary>
    ''' Re-converts a "new" style CNDS id to the "old" style (used within CNDS system)
    ''' </summary>
    ''' <param name="CndsId">New CNDS id</param>
    ''' <returns>Boolean value, specifying success of the re-convert operation</returns>
    ''' <remarks></remarks>
    Public Shared Function ConvertCndsIdToOriginalFormat(ByVal CndsId As String) As Boolean
        Return DataServicesFactory.GetFamilyDataservice.ConvertCndsIdToOriginalFormat(CndsId)
    End Function
#End Region
End Class
