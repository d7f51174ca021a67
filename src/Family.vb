' Holds one family's record: its contacts, addresses, telephones, lookup selections, members and
' proxies, and reaches the data services to load, save and delete them. Lookup-backed values are
' kept as an ID plus an object. The getter resolves the object lazily from Configuration.Current,
' and the object setters write the ID back. Members, contacts and signatures are fetched through
' Cache or DataServicesFactory when read, and several of these reads refresh state instead of
' returning a stored copy. GetCarePlanExport walks the members and their overlapping
' certifications and assembles an XML care plan from the private BuildCarePlan helpers, each of
' which returns an element or Nothing for the caller to append. Several save methods need ID set
' first and match IDs returned by the store to local objects by position.
Imports Tormevo.Framework
Imports Tormevo.Model.Lookup
Imports System.Runtime.Serialization
Imports System.Xml
Imports System.Text
Imports System.Collections.ObjectModel

<Serializable, DataContract()>
Partial Public Class Family
    Inherits ModelBase

#Region " Properties "

    ''' <summary>
    ''' Starts True for objects built with New (see the constructor). This keeps Proxy1, Proxy2,
    ''' FamilyProxy1 and FamilyProxy2 returning Nothing until the flag is cleared.
    ''' </summary>
    Private m_IsProxyRefused As Boolean
    <DataMember()>
    Public Property IsProxyRefused() As Boolean
        Get
            Return m_IsProxyRefused
        End Get
        Set(value As Boolean)
            m_IsProxyRefused = value
        End Set
    End Property

    ''' <summary>
    ''' A value of 0 makes the Clinic getter skip loading, so 0 acts as "no clinic".
    ''' </summary>
    Private m_ClinicID As Integer
    <DataMember()>
    Public Property ClinicID() As Integer
        Get
            Return m_ClinicID
        End Get
        Set(value As Integer)
            m_ClinicID = value
        End Set
    End Property

    ''' <summary>
    ''' Loaded once from Clinic.GetClinic on the first read and then kept. Assigning Nothing clears
    ''' only the object and leaves ClinicID, so the next read loads the same clinic again.
    ''' </summary>
    Private m_Clinic As Clinic
    Public Overridable Property Clinic() As Clinic
        Get
            If m_Clinic Is Nothing AndAlso ClinicID <> 0 Then
                m_Clinic = Tormevo.Model.Clinic.GetClinic(ClinicID)
            End If
            Return m_Clinic
        End Get
        Set(value As Clinic)
            m_Clinic = value
            ' Only a non-Nothing clinic updates ClinicID, which keeps the ID and the object in
            ' step whenever a real clinic is assigned.
            If value IsNot Nothing Then
                ClinicID = value.ID
            End If
        End Set
    End Property

    ''' <summary>
    ''' Filled by SaveNew and SaveNewFromPhalcon from the identifier the store generates. It is also
    ''' written as the WICID attribute of every participant in the care plan export.
    ''' </summary>
    Private m_WicId As String
    <DataMember()>
    Public Property WicId() As String
        Get
            Return m_WicId
        End Get
        Set(value As String)
            m_WicId = value
        End Set
    End Property

    ''' <summary>
    ''' Non-nullable, unlike the ParentGuardian2 and CareTaker IDs. SaveNew always sends
    ''' ParentGuardian1's ID, while the other two parties are sent as 0 when absent.
    ''' </summary>
    Private m_ParentGuardian1ID As Integer
    <DataMember()>
    Public Property ParentGuardian1ID() As Integer
        Get
            Return m_ParentGuardian1ID
        End Get
        Set(value As Integer)
            m_ParentGuardian1ID = value
        End Set
    End Property

    Private m_ParentGuardian2ID As Integer?
    <DataMember()>
    Public Property ParentGuardian2ID() As Integer?
        Get
            Return m_ParentGuardian2ID
        End Get
        Set(value As Integer?)
            m_ParentGuardian2ID = value
        End Set
    End Property

    Private m_CareTakerID As Integer?
    <DataMember()>
    Public Property CareTakerID() As Integer?
        Get
            Return m_CareTakerID
        End Get
        Set(value As Integer?)
            m_CareTakerID = value
        End Set
    End Property

    ''' <summary>
    ''' The person objects are kept apart from the ID properties above, and no member of this class
    ''' copies one into the other. CopyValuesTo therefore moves both the IDs and the objects.
    ''' </summary>
    Private m_ParentGuardian1 As ParentGuardianCareTaker
    ''' <summary>
    ''' IsRequired makes DataContractSerializer reject a payload without this member. The Order
    ''' values place the ordered members after the unordered ones, which the serializer writes first
    ''' in alphabetical order.
    ''' </summary>
    <DataMember(IsRequired:=True, Order:=1)>
    Public Property ParentGuardian1() As ParentGuardianCareTaker
        Get
            Return m_ParentGuardian1
        End Get
        Set(value As ParentGuardianCareTaker)
            m_ParentGuardian1 = value
        End Set
    End Property

    Private m_ParentGuardian2 As ParentGuardianCareTaker
    <DataMember(Order:=2)>
    Public Property ParentGuardian2() As ParentGuardianCareTaker
        Get
            Return m_ParentGuardian2
        End Get
        Set(value As ParentGuardianCareTaker)
            m_ParentGuardian2 = value
        End Set
    End Property

    Private m_CareTaker As ParentGuardianCareTaker
    <DataMember(Order:=3)>
    Public Property CareTaker() As ParentGuardianCareTaker
        Get
            Return m_CareTaker
        End Get
        Set(value As ParentGuardianCareTaker)
            m_CareTaker = value
        End Set
    End Property

    ''' <summary>
    ''' Plain storage. AddPhysicalAddress and DeletePhysicalAddress change it only after the store
    ''' call succeeds, and SaveNew saves it once the new family ID exists.
    ''' </summary>
    Private m_PhysicalAddress As Address
    <DataMember(Order:=4)>
    Public Property PhysicalAddress() As Address
        Get
            Return m_PhysicalAddress
        End Get
        Set(value As Address)
            m_PhysicalAddress = value
        End Set
    End Property

    Private m_MailingAddress As Address
    <DataMember(Order:=5)>
    Public Property MailingAddress() As Address
        Get
            Return m_MailingAddress
        End Get
        Set(value As Address)
            ' Assigns when either the new or the current address is Nothing, or when their
            ' GetFullAddress texts differ ignoring letter case. Two addresses whose full texts
            ' differ only in case count as equal, so the existing object and its ID are kept and
            ' the call has no effect.
            If Not (value IsNot Nothing AndAlso m_MailingAddress IsNot Nothing) OrElse String.Compare(m_MailingAddress.GetFullAddress(), value.GetFullAddress(), True) <> 0 Then
                m_MailingAddress = value
                ' Any non-Nothing assignment marks the mailing address as different. Assigning
                ' Nothing leaves the flag as it was.
                If m_MailingAddress IsNot Nothing Then
                    m_IsMailingAddressDifferent = True
                End If
            End If
        End Set
    End Property

    Private m_IsMailingAddressDifferent As Boolean
    <DataMember(Order:=6)>
    Public Property IsMailingAddressDifferent() As Boolean
        Get
            Return m_IsMailingAddressDifferent
        End Get
        Set(value As Boolean)
            ' Turning the flag off also drops the mailing address, so the two are cleared
            ' together. Turning it on does not create an address.
            If Not value Then
                m_MailingAddress = Nothing
            End If
            m_IsMailingAddressDifferent = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing and 0 both mean no homeless status; the object getter below resolves only a nonzero
    ''' value. CopyValuesTo copies this ID rather than the object, so a copied family resolves its
    ''' own object on first read.
    ''' </summary>
    Private m_lkHomelessStatusID As Integer?
    <DataMember(Order:=7)>
    Public Property lkHomelessStatusID() As Integer?
        Get
            Return m_lkHomelessStatusID
        End Get
        Set(value As Integer?)
            m_lkHomelessStatusID = value
        End Set
    End Property

    Private m_HomelessStatus As HomelessStatus
    Public Property HomelessStatus() As HomelessStatus
        Get
            ' Resolved once from Configuration.Current.HomelessStatuses and then cached. Single
            ' throws when no entry, or more than one entry, has this ID. Changing
            ' lkHomelessStatusID later does not drop an object already cached, so change the two
            ' together through the object setter.
            If m_lkHomelessStatusID.HasValue AndAlso lkHomelessStatusID.Value <> 0 AndAlso m_HomelessStatus Is Nothing Then
                m_HomelessStatus = Configuration.Current.HomelessStatuses.Where(Function(x) x.ID = lkHomelessStatusID.Value).Single()
            End If
            Return m_HomelessStatus
        End Get
        Set(value As HomelessStatus)
            m_HomelessStatus = value
            ' Setting Nothing also clears the ID, so after any assignment through this setter the
            ' ID and the object describe the same value.
            lkHomelessStatusID = If(m_HomelessStatus Is Nothing, Nothing, New Integer?(m_HomelessStatus.ID))
        End Set
    End Property

    Private m_lkMigrantStatusID As Integer?
    <DataMember()>
    Public Property lkMigrantStatusID() As Integer?
        Get
            Return m_lkMigrantStatusID
        End Get
        Set(value As Integer?)
            m_lkMigrantStatusID = value
        End Set
    End Property

    Private m_MigrantStatus As MigrantStatus
    Public Property MigrantStatus() As MigrantStatus
        Get
            ' Same lazy lookup as HomelessStatus, against Configuration.Current.MigrantStatuses,
            ' with the same Single rule and the same caching once resolved.
            If m_lkMigrantStatusID.HasValue AndAlso lkMigrantStatusID <> 0 AndAlso m_MigrantStatus Is Nothing Then
                m_MigrantStatus = Configuration.Current.MigrantStatuses.Where(Function(x) x.ID = lkMigrantStatusID).Single()
            End If
            Return m_MigrantStatus
        End Get
        Set(value As MigrantStatus)
            m_MigrantStatus = value
            ' Writes the backing field directly instead of going through lkMigrantStatusID; the
            ' effect is the same, because that setter only stores the value.
            Me.m_lkMigrantStatusID = If(m_MigrantStatus Is Nothing, Nothing, New Integer?(m_MigrantStatus.ID))
        End Set
    End Property

    Private m_ctMilitaryStatusID As Integer?
    <DataMember()>
    Public Property ctMilitaryStatusID() As Integer?
        Get
            Return m_ctMilitaryStatusID
        End Get
        Set(value As Integer?)
            m_ctMilitaryStatusID = value
        End Set
    End Property

    Private m_MilitaryStatus As MilitaryStatus
    Public Property MilitaryStatus() As MilitaryStatus
        Get
            ' Same lazy lookup against MilitaryStatuses. CopyValuesTo copies ctMilitaryStatusID,
            ' while UpdateBasicInfo sends this cached object.
            If m_ctMilitaryStatusID.HasValue AndAlso ctMilitaryStatusID <> 0 AndAlso m_MilitaryStatus Is Nothing Then
                m_MilitaryStatus = Configuration.Current.MilitaryStatuses.Where(Function(x) x.ID = ctMilitaryStatusID).Single()
            End If
            Return m_MilitaryStatus
        End Get
        Set(value As MilitaryStatus)
            m_MilitaryStatus = value
            Me.m_ctMilitaryStatusID = If(m_MilitaryStatus Is Nothing, Nothing, New Integer?(m_MilitaryStatus.ID))
        End Set
    End Property

    ''' <summary>
    ''' List order matters. SaveNew, SaveNewFromPhalcon and UpdateTelephones write the IDs returned
    ''' by the store into these phones by index.
    ''' </summary>
    Private m_Telephones As IList(Of Phone)
    <DataMember(Order:=10)>
    Public Overridable Property Telephones() As IList(Of Phone)
        Get
            ' Creates an empty list when the field is Nothing, so readers of Telephones get a list
            ' rather than Nothing.
            If m_Telephones Is Nothing Then
                m_Telephones = New List(Of Phone)
            End If
            Return m_Telephones
        End Get
        Set(value As IList(Of Phone))
            ' ToList stores a new List holding the same Phone objects. Later adds or removes on
            ' the caller's collection do not reach this family, and a read-only input still yields
            ' a list this class can change. The value must not be Nothing.
            m_Telephones = value.ToList()
        End Set
    End Property

    ''' <summary>
    ''' Kept beside PrimaryTelephone. The setter below updates it only in the cases it can resolve,
    ''' and SaveNew and SaveNewFromPhalcon refresh it from each phone's IsPrimary flag.
    ''' </summary>
    Private m_PrimaryTelephoneID As Integer?
    <DataMember()>
    Public Property PrimaryTelephoneID() As Integer?
        Get
            Return m_PrimaryTelephoneID
        End Get
        Set(value As Integer?)
            m_PrimaryTelephoneID = value
        End Set
    End Property

    Private m_PrimaryTelephone As Phone
    <DataMember(Order:=11)>
    Public Property PrimaryTelephone() As Phone
        Get
            Return m_PrimaryTelephone
        End Get
        Set(value As Phone)
            ' A non-Nothing value on an empty list changes nothing. A phone found by Contains
            ' becomes primary together with its ID. Otherwise the first listed phone with
            ' IsValueSameAs True becomes primary, and its ID is recorded only when nonzero, so an
            ' unsaved match keeps the old PrimaryTelephoneID. With no match nothing changes. A
            ' value-equal copy thus resolves to the listed instance, which later reference tests
            ' such as RemoveTelephoneObject's Is check will match.
            If value IsNot Nothing AndAlso Telephones.Count > 0 Then
                If Telephones.Contains(value) Then
                    m_PrimaryTelephone = value
                    m_PrimaryTelephoneID = m_PrimaryTelephone.ID
                Else
                    Dim l_Phone As Phone = Telephones.Where(Function(_Ph) _Ph.IsValueSameAs(value)).FirstOrDefault()
                    If l_Phone IsNot Nothing Then
                        m_PrimaryTelephone = l_Phone
                        If m_PrimaryTelephone.ID <> 0 Then
                            m_PrimaryTelephoneID = m_PrimaryTelephone.ID
                        End If
                    End If
                End If
            ElseIf value Is Nothing Then
                m_PrimaryTelephone = Nothing
                m_PrimaryTelephoneID = Nothing
            End If
        End Set
    End Property

    Private m_EmailAddress As String
    <DataMember(Order:=12)>
    Public Property EmailAddress() As String
        Get
            Return m_EmailAddress
        End Get
        Set(value As String)
            m_EmailAddress = value
        End Set
    End Property

    Private m_lkVoterRegistrationID As Integer?
    <DataMember()>
    Public Property lkVoterRegistrationID() As Integer?
        Get
            Return m_lkVoterRegistrationID
        End Get
        Set(value As Integer?)
            m_lkVoterRegistrationID = value
        End Set
    End Property

    Private m_VoterRegistration As VoterRegistration
    Public Property VoterRegistration() As VoterRegistration
        Get
            ' Same lazy lookup against Configuration.Current.VoterRegistrations, with Single
            ' requiring exactly one matching entry.
            If m_lkVoterRegistrationID.HasValue AndAlso lkVoterRegistrationID <> 0 AndAlso m_VoterRegistration Is Nothing Then
                m_VoterRegistration = Configuration.Current.VoterRegistrations.Where(Function(x) x.ID = lkVoterRegistrationID).Single()
            End If
            Return m_VoterRegistration
        End Get
        Set(value As VoterRegistration)
            m_VoterRegistration = value
            Me.m_lkVoterRegistrationID = If(m_VoterRegistration Is Nothing, Nothing, New Integer?(m_VoterRegistration.ID))
        End Set
    End Property

    Private m_lkResidenceProofID As Integer?
    <DataMember()>
    Public Property lkResidenceProofID() As Integer?
        Get
            Return m_lkResidenceProofID
        End Get
        Set(value As Integer?)
            m_lkResidenceProofID = value
        End Set
    End Property

    Private m_ResidenceProof As ResidenceProof
    Public Property ResidenceProof() As ResidenceProof
        Get
            ' Same lazy lookup against ResidenceProofs. UpdateResidenceProofforFamily sends
            ' lkResidenceProofID, while UpdateBasicInfo sends this cached object.
            If m_lkResidenceProofID.HasValue AndAlso lkResidenceProofID <> 0 AndAlso m_ResidenceProof Is Nothing Then
                m_ResidenceProof = Configuration.Current.ResidenceProofs.Where(Function(x) x.ID = lkResidenceProofID).Single()
            End If
            Return m_ResidenceProof
        End Get
        Set(value As ResidenceProof)
            m_ResidenceProof = value
            Me.m_lkResidenceProofID = If(m_ResidenceProof Is Nothing, Nothing, New Integer?(m_ResidenceProof.ID))
        End Set
    End Property

    Private m_IsConfidentiality As Boolean
    <DataMember(Order:=18)>
    Public Property IsConfidentiality() As Boolean
        Get
            Return m_IsConfidentiality
        End Get
        Set(value As Boolean)
            m_IsConfidentiality = value
        End Set
    End Property

    ''' <summary>
    ''' Non-nullable, so 0 stands for "no language read". The LanguageRead getter skips the lookup
    ''' for 0.
    ''' </summary>
    Private m_lkLanguageReadID As Integer
    <DataMember()>
    Public Property lkLanguageReadID() As Integer
        Get
            Return m_lkLanguageReadID
        End Get
        Set(value As Integer)
            m_lkLanguageReadID = value
        End Set
    End Property

    Private m_LanguageRead As LanguageRead
    Public Property LanguageRead() As LanguageRead
        Get
            ' Resolved once from LanguagesRead and cached; Single throws unless exactly one entry
            ' carries the ID.
            If lkLanguageReadID <> 0 AndAlso m_LanguageRead Is Nothing Then
                m_LanguageRead = Configuration.Current.LanguagesRead.Where(Function(x) x.ID = lkLanguageReadID).Single()
            End If
            Return m_LanguageRead
        End Get
        Set(value As LanguageRead)
            m_LanguageRead = value
            ' Assigning Nothing clears only the object and keeps the ID, so the next read resolves
            ' the same language again. The PreferredMethodOfContact, OnlineApplicantStatus and
            ' status setters clear their IDs instead.
            If m_LanguageRead IsNot Nothing Then
                m_lkLanguageReadID = m_LanguageRead.ID
            End If
        End Set
    End Property

    Private m_lkLanguageSpokenID As Integer
    <DataMember()>
    Public Property lkLanguageSpokenID() As Integer
        Get
            Return m_lkLanguageSpokenID
        End Get
        Set(value As Integer)
            m_lkLanguageSpokenID = value
        End Set
    End Property

    Private m_LanguageSpoken As LanguageSpoken
    Public Property LanguageSpoken() As LanguageSpoken
        Get
            ' Same pattern as LanguageRead: lazy, cached, and assigning Nothing keeps
            ' lkLanguageSpokenID. The care plan export prefers this language over LanguageRead for
            ' PrimaryLanguage.
            If lkLanguageSpokenID <> 0 AndAlso m_LanguageSpoken Is Nothing Then
                m_LanguageSpoken = Configuration.Current.LanguagesSpoken.Where(Function(x) x.ID = lkLanguageSpokenID).Single()
            End If
            Return m_LanguageSpoken
        End Get
        Set(value As LanguageSpoken)
            m_LanguageSpoken = value
            If m_LanguageSpoken IsNot Nothing Then
                m_lkLanguageSpokenID = m_LanguageSpoken.ID
            End If
        End Set
    End Property

    Private m_IsInterpreterNeeded As Boolean
    <DataMember()>
    Public Property IsInterpreterNeeded() As Boolean
        Get
            Return m_IsInterpreterNeeded
        End Get
        Set(value As Boolean)
            m_IsInterpreterNeeded = value
        End Set
    End Property

    Private m_IsSignLanguageInterpreterNeeded As Boolean
    <DataMember()>
    Public Property IsSignLanguageInterpreterNeeded() As Boolean
        Get
            Return m_IsSignLanguageInterpreterNeeded
        End Get
        Set(value As Boolean)
            m_IsSignLanguageInterpreterNeeded = value
        End Set
    End Property

    ''' <summary>
    ''' Caches the first proxy activation after the first read made while proxies are not refused.
    ''' Later reads reuse it without calling the data service again.
    ''' </summary>
    Private m_FamilyProxy1 As FamilyProxyActivation
    Private m_Proxy1 As Proxy
    Public ReadOnly Property Proxy1() As Proxy
        Get
            If Not IsProxyRefused AndAlso m_FamilyProxy1 Is Nothing Then
                m_FamilyProxy1 = FamilyProxy1
            End If
            ' A proxy counts only when the activation is active and its proxy has an assigned date
            ' on or before TormevoDate.Today; a future or missing assigned date gives Nothing.
            ' Because the activation stays cached, an assigned date of tomorrow returns Nothing
            ' today and the proxy tomorrow on the same instance.
            If m_FamilyProxy1 IsNot Nothing AndAlso m_FamilyProxy1.IsActive Then
                If m_FamilyProxy1.Proxy IsNot Nothing AndAlso m_FamilyProxy1.Proxy.AssignedDate.HasValue Then
                    If Not (m_FamilyProxy1.Proxy.AssignedDate.Value > TormevoDate.Today.Date) Then
                        Return m_FamilyProxy1.Proxy
                    End If
                End If
            End If
            Return Nothing
        End Get
    End Property

    Private m_FamilyProxy2 As FamilyProxyActivation
    Private m_Proxy2 As Proxy
    ''' <summary>
    ''' Same rules and caching as Proxy1, using the second activation from FamilyProxy2.
    ''' </summary>
    Public ReadOnly Property Proxy2() As Proxy
        Get
            If Not IsProxyRefused AndAlso m_FamilyProxy2 Is Nothing Then
                m_FamilyProxy2 = FamilyProxy2
            End If
            If m_FamilyProxy2 IsNot Nothing AndAlso m_FamilyProxy2.IsActive Then
                If m_FamilyProxy2.Proxy IsNot Nothing AndAlso m_FamilyProxy2.Proxy.AssignedDate.HasValue Then
                    If Not (m_FamilyProxy2.Proxy.AssignedDate.Value > TormevoDate.Today.Date) Then
                        Return m_FamilyProxy2.Proxy
                    End If
                End If
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property FamilyProxy1() As FamilyProxyActivation
        Get
            ' Calls the data service on every read; only Proxy1 and Proxy2 cache the result. True
            ' here against False in FamilyProxy2 is the only difference between the two, and a
            ' refused family gets Nothing without any call.
            Return If(Not IsProxyRefused, DataServicesFactory.GetFamilyDataservice().GetFamilyProxyActivation(ID, True), Nothing)
        End Get
    End Property

    Public ReadOnly Property FamilyProxy2() As FamilyProxyActivation
        Get
            Return If(Not IsProxyRefused, DataServicesFactory.GetFamilyDataservice().GetFamilyProxyActivation(ID, False), Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Day of the month. UpdateFamilyIssuanceDay only stores values from 1 to 31, and Nothing means
    ''' no day is stored.
    ''' </summary>
    Private m_IssuanceDay As Integer?
    <DataMember()>
    Public Property IssuanceDay() As Integer?
        Get
            Return m_IssuanceDay
        End Get
        Set(value As Integer?)
            m_IssuanceDay = value
        End Set
    End Property

    ''' <summary>
    ''' Sent by UpdateBasicInfo and written as FosterCare in the family eco-social part of the care
    ''' plan export.
    ''' </summary>
    Private m_IsFoster As Boolean
    <DataMember(Order:=27)>
    Public Property IsFoster() As Boolean
        Get
            Return m_IsFoster
        End Get
        Set(value As Boolean)
            m_IsFoster = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing lets the IssuanceFrequency getter fall back to the system-wide setting.
    ''' </summary>
    <DataMember()>
    Public Property IssuanceFrequencyID As Integer?

    Private m_IssuanceFrequency As IssuanceFrequency
    Public Property IssuanceFrequency() As IssuanceFrequency
        Get
            ' On first read the frequency is resolved in this order: the stored ID; otherwise the
            ' configured entry whose NumberOfMonths equals
            ' SystemConfiguration.Current.IssuanceFrequency, when that is nonzero; otherwise the
            ' entry at index 2 of the configured list. The result is cached, so changing
            ' IssuanceFrequencyID alone is not picked up; UpdateIssuanceFrequency resets it
            ' through the setter. Single throws on zero or several matches.
            If m_IssuanceFrequency Is Nothing Then
                If IssuanceFrequencyID.HasValue Then
                    m_IssuanceFrequency = Configuration.Current.IssuanceFrequency.Where(Function(_Item) _Item.ID = IssuanceFrequencyID).Single()
                ElseIf SystemConfiguration.Current.IssuanceFrequency <> 0 Then
                    Me.m_IssuanceFrequency = Configuration.Current.IssuanceFrequency.Where(Function(_Item) _Item.NumberOfMonths = SystemConfiguration.Current.IssuanceFrequency).Single()
                Else
                    m_IssuanceFrequency = Configuration.Current.IssuanceFrequency(2)
                End If
            End If
            Return m_IssuanceFrequency
        End Get
        Set(value As IssuanceFrequency)
            ' The value must not be Nothing, because its ID is read right after the assignment.
            m_IssuanceFrequency = value
            IssuanceFrequencyID = value.ID
        End Set
    End Property

    ''' <summary>
    ''' Each read goes through LocalIndividuals, which reloads and re-sorts the list whenever ID is
    ''' nonzero.
    ''' </summary>
    Public ReadOnly Property AllIndividuals() As List(Of Individual)
        Get
            Return LocalIndividuals
        End Get
    End Property

    Private m_LivingIndividuals As List(Of Individual)
    Public ReadOnly Property LivingIndividuals() As List(Of Individual)
        Get
            If AllIndividuals IsNot Nothing Then
                ' Reading AllIndividuals first refreshes m_AllIndividuals, which this filter then
                ' uses. A missing DeceasedDate or Date.MinValue counts as alive. This is the exact
                ' complement of DeceasedIndividuals, so each member lands in exactly one of the
                ' two lists.
                Me.m_LivingIndividuals = m_AllIndividuals.Where(Function(_I) Not _I.DeceasedDate.HasValue OrElse _I.DeceasedDate.Value = Date.MinValue).ToList()
            End If
            Return m_LivingIndividuals
        End Get
    End Property

    Private m_DeceasedIndividuals As List(Of Individual)
    Public ReadOnly Property DeceasedIndividuals() As List(Of Individual)
        Get
            If AllIndividuals IsNot Nothing Then
                ' Only a date later than Date.MinValue counts as deceased, matching the living
                ' test above.
                Me.m_DeceasedIndividuals = m_AllIndividuals.Where(Function(_I) _I.DeceasedDate.HasValue AndAlso _I.DeceasedDate.Value > Date.MinValue).ToList()
            End If
            Return m_DeceasedIndividuals
        End Get
    End Property

    ''' <summary>
    ''' Backing list for all member views and for SetSelectedIndividual. With ID 0 it holds whatever
    ''' was assigned, or an empty list. With a nonzero ID it is replaced from Cache on every read of
    ''' LocalIndividuals.
    ''' </summary>
    Private m_AllIndividuals As List(Of Individual)
    Private Property LocalIndividuals() As List(Of Individual)
        Get
            If m_AllIndividuals Is Nothing Then
                m_AllIndividuals = New List(Of Individual)
            End If
            If ID <> 0 Then
                ' Reloads from Cache, keyed by the family ID, on every read. Changes appear at
                ' once, such as the cache entry removed by AddChild or AddWoman, and any order set
                ' by SetSelectedIndividual is replaced.
                m_AllIndividuals = Cache.RetrieveList(Of Individual)(ID)
                ' Sorts by DateOfBirth descending, youngest first, then moves the last entry to
                ' the front if it is a Woman. Example: a woman born before two children sorts as
                ' child2, child1, woman and becomes woman, child2, child1. If the oldest member is
                ' a child, the sorted order stays.
                Dim l_sortedIndividuals = m_AllIndividuals.OrderByDescending(Function(_Ind) _Ind.DateOfBirth).Select(Function(_Ind) _Ind).ToList()
                Dim l_lastIndividual = l_sortedIndividuals.LastOrDefault()
                If TypeOf l_lastIndividual Is Woman Then
                    l_sortedIndividuals.Remove(l_lastIndividual)
                    l_sortedIndividuals.Insert(0, l_lastIndividual)
                End If
                m_AllIndividuals = l_sortedIndividuals
                ' Points each member's Family back at this instance on every reload.
                For Each l_Ind In m_AllIndividuals
                    l_Ind.Family = Me
                Next
            End If
            Return m_AllIndividuals
        End Get
        Set(value As List(Of Individual))
            m_AllIndividuals = value
        End Set
    End Property

    ''' <summary>
    ''' Not a DataMember, so it is not serialized. The IncomeContact getter keeps it in step with
    ''' the loaded contact.
    ''' </summary>
    Private m_IncomeContactID As Integer?
    Public Property IncomeContactID() As Integer?
        Get
            Return m_IncomeContactID
        End Get
        Set(value As Integer?)
            m_IncomeContactID = value
        End Set
    End Property

    Private m_IncomeContact As IncomeContact
    Public Property IncomeContact() As IncomeContact
        Get
            ' No caching while ID is positive. Each read loads the contact from Cache by the
            ' stored contact ID, or, when no positive ID is known, by family from the
            ' certification data service. It then records the ID and sets the contact's Family
            ' back-reference. With ID 0 or less, only the value assigned through the setter is
            ' returned.
            If ID > 0 Then
                If m_IncomeContactID.HasValue AndAlso m_IncomeContactID > 0 Then
                    m_IncomeContact = Cache.Retrieve(Of IncomeContact)(m_IncomeContactID.Value)
                Else
                    m_IncomeContact = DataServicesFactory.GetCertificationDataService().GetIncomeContactByFamily(ID)
                End If
                If m_IncomeContact IsNot Nothing Then
                    m_IncomeContactID = m_IncomeContact.ID
                    m_IncomeContact.Family = Me
                End If
            End If
            Return m_IncomeContact
        End Get
        Set(value As IncomeContact)
            m_IncomeContact = value
            If m_IncomeContact IsNot Nothing Then
                m_IncomeContactID = m_IncomeContact.ID
            End If
        End Set
    End Property

    Private m_FamilyAssessmentContactID As Integer?
    Public Property FamilyAssessmentContactID() As Integer?
        Get
            Return m_FamilyAssessmentContactID
        End Get
        Set(value As Integer?)
            m_FamilyAssessmentContactID = value
        End Set
    End Property

    Private m_FamilyAssessmentContact As FamilyAssessmentContact
    Public Property FamilyAssessmentContact() As FamilyAssessmentContact
        Get
            ' Same loading rule as IncomeContact: a fresh load on each read while ID is positive,
            ' by stored ID when known, otherwise by family. No back-reference is set on this
            ' contact.
            If ID > 0 Then
                If m_FamilyAssessmentContactID.HasValue AndAlso m_FamilyAssessmentContactID > 0 Then
                    m_FamilyAssessmentContact = Cache.Retrieve(Of FamilyAssessmentContact)(m_FamilyAssessmentContactID.Value)
                Else
                    m_FamilyAssessmentContact = DataServicesFactory.GetCertificationDataService().GetFamilyAssessmentContactByFamilyID(ID)
                End If
                If m_FamilyAssessmentContact IsNot Nothing Then
                    m_FamilyAssessmentContactID = m_FamilyAssessmentContact.ID
                End If
            End If
            Return m_FamilyAssessmentContact
        End Get
        Set(value As FamilyAssessmentContact)
            m_FamilyAssessmentContact = value
            If m_FamilyAssessmentContact IsNot Nothing Then
                m_FamilyAssessmentContactID = m_FamilyAssessmentContact.ID
            End If
        End Set
    End Property

    <DataMember()>
    Public Property CommentThreadID As Integer?

    Private m_PreferredMethodOfContactID As Integer?
    <DataMember()>
    Public Property PreferredMethodOfContactID() As Integer?
        Get
            Return m_PreferredMethodOfContactID
        End Get
        Set(value As Integer?)
            m_PreferredMethodOfContactID = value
        End Set
    End Property

    Private m_PreferredMethodOfContact As Lookup.PreferredMethodOfContact
    Public Property PreferredMethodOfContact() As Lookup.PreferredMethodOfContact
        Get
            ' Resolved once from PreferredMethodsOfContact and cached; Single throws unless
            ' exactly one entry has the ID.
            If PreferredMethodOfContactID.HasValue AndAlso PreferredMethodOfContactID <> 0 AndAlso m_PreferredMethodOfContact Is Nothing Then
                m_PreferredMethodOfContact = Configuration.Current.PreferredMethodsOfContact.Where(Function(x) x.ID = PreferredMethodOfContactID).Single()
            End If
            Return m_PreferredMethodOfContact
        End Get
        Set(value As Lookup.PreferredMethodOfContact)
            m_PreferredMethodOfContact = value
            ' Unlike the language setters, assigning Nothing here also clears the ID.
            If m_PreferredMethodOfContact IsNot Nothing Then
                m_PreferredMethodOfContactID = m_PreferredMethodOfContact.ID
            Else
                m_PreferredMethodOfContactID = Nothing
            End If
        End Set
    End Property

    Private m_CertificationSignature As CertificationSignature
    Public Property CertificationSignature() As CertificationSignature
        Get
            ' Loaded once per instance while ID is positive. GetUpdatedCertificationSignature
            ' reloads it on demand.
            If ID > 0 AndAlso m_CertificationSignature Is Nothing Then
                m_CertificationSignature = Tormevo.Model.CertificationSignature.GetCertificationSignaturebyfamilyId(ID)
            End If
            ' A signature created before today is hidden but stays in the field, so it counts only
            ' on the day it was created. One created yesterday returns Nothing today.
            If m_CertificationSignature IsNot Nothing AndAlso m_CertificationSignature.CreatedDate < TormevoDate.Today.Date Then
                Return Nothing
            Else
                Return m_CertificationSignature
            End If
        End Get
        Set(value As CertificationSignature)
            m_CertificationSignature = value
        End Set
    End Property

    Private m_IsOnlineApplicant As Boolean
    <DataMember()>
    Public Property IsOnlineApplicant() As Boolean
        Get
            Return m_IsOnlineApplicant
        End Get
        Set(value As Boolean)
            m_IsOnlineApplicant = value
        End Set
    End Property

    <DataMember()>
    Public Property OnlineApplicantStatusID As Integer?

    Private m_OnlineApplicantStatus As Lookup.OnlineApplicantStatus
    Public Property OnlineApplicantStatus() As Lookup.OnlineApplicantStatus
        Get
            ' Same lazy, cached lookup against Configuration.Current.OnlineApplicantStatus, with
            ' Single requiring exactly one match.
            If OnlineApplicantStatusID.HasValue AndAlso OnlineApplicantStatusID <> 0 AndAlso m_OnlineApplicantStatus Is Nothing Then
                m_OnlineApplicantStatus = Configuration.Current.OnlineApplicantStatus.Where(Function(x) x.ID = OnlineApplicantStatusID).Single()
            End If
            Return m_OnlineApplicantStatus
        End Get
        Set(value As Lookup.OnlineApplicantStatus)
            m_OnlineApplicantStatus = value
            ' Both branches go through OnlineApplicantStatusID, so assigning Nothing clears the ID
            ' as well.
            If m_OnlineApplicantStatus IsNot Nothing Then
                OnlineApplicantStatusID = m_OnlineApplicantStatus.ID
            Else
                OnlineApplicantStatusID = Nothing
            End If
        End Set
    End Property

#End Region

    Private m_CarePlanExportSchemaIsValid As Boolean
    Private m_CarePlanExportXmlIsValid As Boolean
    ''' <summary>
    ''' Gives new objects an empty phone list, refused proxies and both care-plan export flags set
    ''' to True. DataContractSerializer does not run constructors, so deserialized objects get only
    ''' what the payload and the lazy getters supply.
    ''' </summary>
    Sub New()
        m_Telephones = New List(Of Phone)
        m_IsProxyRefused = True
        m_CarePlanExportSchemaIsValid = True
        m_CarePlanExportXmlIsValid = True
    End Sub

    ''' <summary>
    ''' Copies this family's fields into TargetFamily, creating a new Family when it is Nothing.
    ''' Because the parameter is ByRef, the caller's variable then refers to that new object. Phones
    ''' become new Phone objects, person and address objects go through their CopyObject helpers,
    ''' and lookups travel as IDs, so the target resolves its own lookup objects on demand.
    ''' </summary>
    Public Sub CopyValuesTo(ByRef TargetFamily As Family)
        If TargetFamily Is Nothing Then
            TargetFamily = New Family
        End If

        With TargetFamily
            .ID = Me.ID
            .WicId = Me.m_WicId
            .ClinicID = Me.m_ClinicID
            .ParentGuardian1ID = Me.m_ParentGuardian1ID
            .ParentGuardian2ID = Me.m_ParentGuardian2ID
            .CareTakerID = Me.m_CareTakerID
            ' The target's property is passed as the second argument. If CopyObject takes it
            ' ByRef, VB writes the result back through the property setter after the call.
            ParentGuardianCareTaker.CopyObject(Me.m_ParentGuardian1, .ParentGuardian1)
            ParentGuardianCareTaker.CopyObject(Me.m_ParentGuardian2, .ParentGuardian2)
            ParentGuardianCareTaker.CopyObject(Me.m_CareTaker, .CareTaker)
            .CommentThreadID = Me.CommentThreadID
            .FamilyAssessmentContactID = Me.FamilyAssessmentContactID

            If Me.m_Telephones IsNot Nothing Then
                Dim NewPhone As Phone
                ' Each phone becomes a new Phone attached to the target. The primary flag is
                ' passed only for the source phone that is the same instance as the source's
                ' primary, so its copy becomes the target's PrimaryTelephone.
                For Each Phone As Phone In Me.m_Telephones
                    NewPhone = New Phone
                    Phone.CopyValuesTo(NewPhone)
                    .AddTelephoneObject(NewPhone, Me.m_PrimaryTelephone Is Phone)
                Next
            End If
            ' Copied after the phones, so the source's stored primary ID is what the target ends
            ' up with, whatever the AddTelephoneObject calls recorded.
            .PrimaryTelephoneID = Me.m_PrimaryTelephoneID
            Address.CopyObject(Me.m_PhysicalAddress, .PhysicalAddress)
            ' When an address reaches the target's MailingAddress setter, the target's
            ' IsMailingAddressDifferent turns True. The flag is therefore copied next, and a False
            ' flag then clears the mailing address again.
            Address.CopyObject(Me.m_MailingAddress, .MailingAddress)
            .IsMailingAddressDifferent = Me.m_IsMailingAddressDifferent
            .PreferredMethodOfContactID = Me.m_PreferredMethodOfContactID
            .EmailAddress = Me.m_EmailAddress
            .lkVoterRegistrationID = Me.m_lkVoterRegistrationID
            .lkHomelessStatusID = Me.m_lkHomelessStatusID
            .lkMigrantStatusID = Me.m_lkMigrantStatusID
            .lkLanguageReadID = Me.m_lkLanguageReadID
            .lkLanguageSpokenID = Me.m_lkLanguageSpokenID
            .lkResidenceProofID = Me.m_lkResidenceProofID
            .IssuanceDay = Me.m_IssuanceDay
            .IssuanceFrequencyID = Me.IssuanceFrequencyID
            .ctMilitaryStatusID = Me.m_ctMilitaryStatusID
            .IsInterpreterNeeded = Me.m_IsInterpreterNeeded
            .IsSignLanguageInterpreterNeeded = Me.m_IsSignLanguageInterpreterNeeded
            .IsFoster = Me.m_IsFoster
            .IsProxyRefused = Me.m_IsProxyRefused
            ' The LocalIndividuals setter stores this same list object, so both families share it
            ' until the target reloads from Cache on a read with a nonzero ID.
            .LocalIndividuals = Me.m_AllIndividuals
            .IsOnlineApplicant = Me.m_IsOnlineApplicant
            .OnlineApplicantStatusID = Me.OnlineApplicantStatusID
            .IsConfidentiality = Me.m_IsConfidentiality
            .CreatedByAppUserID = Me.CreatedByAppUserID
            .CreatedByAppUser = Me.CreatedByAppUser
            .CreatedDate = Me.CreatedDate
            .LastModifiedByAppUserID = Me.LastModifiedByAppUserID
            .LastModifiedByAppUser = Me.LastModifiedByAppUser
            .LastModifiedDate = Me.LastModifiedDate
        End With


    End Sub

    ''' <summary>
    ''' Saves the child through the family data service. The service returns the new individual ID
    ''' and fills ParticipantId through its ByRef argument; both are written onto the child.
    ''' </summary>
    Public Function AddChild(ByRef individual As Child) As Integer
        individual.Family = Me
        Dim ParticipantId As String = Nothing
        Dim IndividualId As Integer = DataServicesFactory.GetFamilyDataservice().AddChild(ID, individual, ParticipantId)
        individual.ParticipantID = ParticipantId
        individual.ID = IndividualId
        ' Removing this family's cached Individual list makes the next AllIndividuals read load
        ' the list including the new member.
        Cache.RemoveList(GetType(Individual), ID)

        Return IndividualId
    End Function
    ''' <summary>
    ''' Same flow as AddChild, for a woman: back-reference, save, IDs copied back, and the cached
    ''' member list removed.
    ''' </summary>
    Public Function AddWoman(ByRef individual As Woman) As Integer
        individual.Family = Me
        Dim ParticipantId As String = Nothing
        Dim IndividualId As Integer = DataServicesFactory.GetFamilyDataservice().AddWoman(ID, individual, ParticipantId)
        individual.ParticipantID = ParticipantId
        individual.ID = IndividualId
        Cache.RemoveList(GetType(Individual), ID)
        Return IndividualId
    End Function

    ''' <summary>
    ''' The initial empty list is replaced by the service's response. The family's cached member
    ''' list is removed so the next read sees the new individuals.
    ''' </summary>
    Public Function AddIndividualsWithApplication(ByVal NewApplicants As List(Of NewApplicant)) As List(Of NewApplicantResponse)
        Dim NewApplicantResponses As New List(Of NewApplicantResponse)
        NewApplicantResponses = DataServicesFactory.GetFamilyDataservice().AddIndividualsWithApplication(NewApplicants)
        Cache.RemoveList(GetType(Individual), ID)
        Return NewApplicantResponses
    End Function
    ''' <summary>
    ''' The phone's own IsPrimary flag decides whether it becomes the primary.
    ''' </summary>
    Public Sub AddTelephoneObject(ByVal phone As Phone)
        AddTelephoneObject(phone, phone.IsPrimary)
    End Sub
    ''' <summary>
    ''' The phone is added before PrimaryTelephone is set, because that setter only accepts phones
    ''' it finds in the list. The previous primary loses its IsPrimary flag, so the flag moves with
    ''' the primary.
    ''' </summary>
    Public Sub AddTelephoneObject(ByVal phone As Phone, ByVal setPrimary As Boolean)
        phone.Family = Me
        m_Telephones.Add(phone)
        If setPrimary Then
            If PrimaryTelephone IsNot Nothing Then
                PrimaryTelephone.IsPrimary = False
            End If
            PrimaryTelephone = phone
            phone.IsPrimary = True
        End If
    End Sub

    ''' <summary>
    ''' Adds the phone as non-primary.
    ''' </summary>
    Public Function AddTelephoneObject(ByVal phoneNumber As String, ByVal phoneType As Lookup.PhoneType, ByVal isDoNotCall As Boolean, ByVal isAutoDial As Boolean) As Phone
        Return AddTelephoneObject(phoneNumber, phoneType, isDoNotCall, isAutoDial, False)
    End Function

    ''' <summary>
    ''' Builds the Phone from the given values and adds it through the Phone overload. The new
    ''' object is returned so the caller can keep a reference for later saves or removal.
    ''' </summary>
    Public Function AddTelephoneObject(ByVal phoneNumber As String, ByVal phoneType As Lookup.PhoneType, ByVal isDoNotCall As Boolean, ByVal isAutoDial As Boolean, setPrimary As Boolean) As Phone

        Dim phone As New Phone()
        phone.Number = phoneNumber
        phone.Type = phoneType
        phone.IsDoNotCall = isDoNotCall
        phone.IsAutoDial = isAutoDial
        AddTelephoneObject(phone, setPrimary)
        Return phone
    End Function

    ''' <summary>
    ''' Finds the phone by Contains first and then by IsValueSameAs, so a value-equal copy removes
    ''' the listed instance. When the removed phone was primary, assigning Nothing clears both
    ''' PrimaryTelephone and PrimaryTelephoneID. Nothing, or a phone with no match, changes nothing.
    ''' </summary>
    Public Sub RemoveTelephoneObject(ByVal phone As Phone)
        If phone IsNot Nothing Then
            Dim item As Phone = Nothing
            If Me.Telephones.Contains(phone) Then
                item = phone
            Else
                item = Me.Telephones.Where(Function(_Ph) _Ph.IsValueSameAs(phone)).FirstOrDefault()
            End If
            If Not item Is Nothing Then
                m_Telephones.Remove(item)
                If Me.PrimaryTelephone Is item Then
                    Me.PrimaryTelephone = Nothing
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Assigning Nothing after the clear takes the setter's Nothing branch, which clears the
    ''' primary ID too. The list object itself is kept, so references to it stay valid.
    ''' </summary>
    Public Sub ClearTelephones()
        m_Telephones.Clear()
        PrimaryTelephone = Nothing
    End Sub

    ''' <summary>
    ''' Goes through the PrimaryTelephone setter. A phone that is not listed and has no value match
    ''' therefore leaves the primary unchanged.
    ''' </summary>
    Public Sub SetPrimaryTelephoneObject(ByVal phone As Phone)
        Me.PrimaryTelephone = phone
    End Sub
    ''' <summary>
    ''' Uses the MailingAddress setter, which ignores an address with the same full text and
    ''' otherwise marks the mailing address as different.
    ''' </summary>
    Public Sub AddMailingAddressObject(ByVal mailingAddress As Address)
        Me.MailingAddress = mailingAddress
    End Sub

    ''' <summary>
    ''' The new Address is only held locally; AddMailingAddress or UpdateMailingAddress stores it.
    ''' </summary>
    Public Sub AddMailingAddressObject(ByVal streetAddress1 As String, ByVal streetAddress2 As String, ByVal city As String, ByVal state As State, ByVal zipCode As String)
        Dim Address As New Address(streetAddress1, streetAddress2, city, state, zipCode)
        MailingAddress = Address
    End Sub

    ''' <summary>
    ''' Reorders m_AllIndividuals and returns the first member, or Nothing when there is none. The
    ''' base order is the one from LocalIndividuals. When IsActiveInActiveSeparationNeeded is set,
    ''' members with WicStatus A or N then move ahead of all others, keeping their order within
    ''' each group.
    ''' </summary>
    Public Function SetSelectedIndividual(Optional ByVal IsActiveInActiveSeparationNeeded As Boolean = True) As Individual
        ' Reading AllIndividuals first reloads m_AllIndividuals from Cache when ID is nonzero, so
        ' the sort below works on fresh data. An empty list skips everything, and FirstOrDefault
        ' then returns Nothing.
        If AllIndividuals IsNot Nothing AndAlso Me.m_AllIndividuals.Count > 0 Then
            Dim l_allIndividuals = m_AllIndividuals.OrderByDescending(Function(x) x.DateOfBirth).Select(Function(x) x).ToList()
            Dim l_Selectedind = l_allIndividuals.LastOrDefault()
            If TypeOf l_Selectedind Is Woman Then
                l_allIndividuals.Remove(l_Selectedind)
                l_allIndividuals.Insert(0, l_Selectedind)
            End If
            ' Any status other than A or N goes to the second group. Example: woman (other), child
            ' X (A), child Y (N), child Z (other) becomes X, Y, woman, Z, and X is returned.
            If IsActiveInActiveSeparationNeeded Then
                Dim l_activeInd As New List(Of Individual)
                Dim l_inActiveInd As New List(Of Individual)
                For Each ind In l_allIndividuals
                    If ind.WicStatus = WicStatus.A OrElse ind.WicStatus = WicStatus.N Then
                        l_activeInd.Add(ind)
                    Else
                        l_inActiveInd.Add(ind)
                    End If
                Next
                l_activeInd.AddRange(l_inActiveInd)
                ' A later AllIndividuals read with a nonzero ID reloads and re-sorts the list,
                ' which drops this active-first order.
                Me.m_AllIndividuals = l_activeInd
            Else
                Me.m_AllIndividuals = l_allIndividuals
            End If
            ' Resets each back-reference, since the list was just replaced.
            For Each l_Ind In Me.m_AllIndividuals
                l_Ind.Family = Me
            Next
        End If
        Return Me.m_AllIndividuals.FirstOrDefault()
    End Function

    ''' <summary>
    ''' Replaces the cached signature with a fresh one from the certification data service. The
    ''' CertificationSignature getter still hides it if it was created before today.
    ''' </summary>
    Public Sub GetUpdatedCertificationSignature()
        m_CertificationSignature = DataServicesFactory.GetCertificationDataService().GetCertificationSignaturebyfamilyId(ID)
    End Sub
#Region "Care plan Export"
    ''' <summary>
    ''' Builds a CarePlan XML document with one Family element, then one Participant for each
    ''' pairing of a member with a previous certification that overlaps the range. A member with two
    ''' overlapping certifications therefore appears twice. Output reaches the StringBuilder only in
    ''' the final write, so an exception before it leaves the builder empty and the method returns
    ''' an empty string.
    ''' </summary>
    Public Function GetCarePlanExport(_StartDate As DateTime, _EndDate As DateTime) As String
        Dim CarePlan As New StringBuilder
        Dim XmlReaderSettings As XmlReaderSettings = Nothing
        Try
            Dim xmlDoc As New XmlDocument
            Dim ExportDate As String = String.Empty
            Dim CarePlanElement As XmlElement = xmlDoc.CreateElement("CarePlan")
            ' DocumentElement is still Nothing here, so the declaration is inserted at the end of
            ' the still empty document, becoming its first node, and CarePlan is appended after
            ' it.
            xmlDoc.InsertBefore(xmlDoc.CreateXmlDeclaration("1.0", "utf-8", Nothing), xmlDoc.DocumentElement)
            xmlDoc.AppendChild(CarePlanElement)
            ' The helpers use the passed element only for its OwnerDocument and Name. The Family
            ' element built here later steers the goals, nutrition education and statements
            ' queries to their family versions.
            Dim FamilyElement As XmlElement = BuildCarePlanFamilyElement(xmlDoc.DocumentElement)
            xmlDoc.DocumentElement.AppendChild(FamilyElement)

            Dim ParticipantsElement As XmlElement = xmlDoc.CreateElement("Participants")
            CarePlanElement.AppendChild(ParticipantsElement)
            For Individual As Integer = 0 To Me.AllIndividuals.Count - 1
                Dim l_Individual As Individual = Me.AllIndividuals(Individual)
                ' VB gives And priority over Or, so a certification is kept when the range start
                ' falls inside it, the range end falls inside it, or the range starts before it
                ' and ends after its start. Take a certification from day 10 to day 20: range
                ' 12–25 passes the first test, 5–15 the second and third, 5–30 only the third, and
                ' 5–8 or 21–30 none.
                Dim l_certs = l_Individual.GetAllPreviousCertificationsForIndividual().Where(Function(_certs) _StartDate >= _certs.StartDate And _StartDate <= _certs.EndDate Or _EndDate >= _certs.StartDate And _EndDate <= _certs.EndDate Or _StartDate < _certs.StartDate And _EndDate > _certs.StartDate).ToList()
                For Each Cert In l_certs
                    Dim l_Cert As Certification = Cert
                    If l_Cert IsNot Nothing Then
                        ' Attaches the member to a certification that arrived without one.
                        If Cert.Individual Is Nothing Then Cert.Individual = l_Individual
                    End If
                    'LOADING ALL THIS DATA IS EXPENSIVE, WE HAVE TO LOOK AT OTHER WAYS OF DOING THIS
                    Dim ParticipantElement As XmlElement = xmlDoc.CreateElement("Participant")
                    ParticipantsElement.AppendChild(ParticipantElement)
                    BuildCarePlanParticipantAttributes(ParticipantElement, l_Individual, l_Cert)
                    ' Participant children are appended in this order: Address, PhoneNumbers,
                    ' EcoSocial, Anthropometric, Biochemical, Dietary, Clinical, then nutrition
                    ' education, risk factors, food prescriptions, goals and statements. Moving a
                    ' call reorders the XML.
                    Dim AddressElement As XmlElement = BuildCarePlanAddressElement(ParticipantElement, l_Individual.ID)
                    If AddressElement IsNot Nothing Then
                        ParticipantElement.AppendChild(AddressElement)
                    End If
                    ' These are the family's telephones, repeated for each participant.
                    Dim PhoneElement As XmlElement = BuildCarePlanPhoneNumbersElement(ParticipantElement, l_Individual.ID)
                    If PhoneElement IsNot Nothing Then
                        ParticipantElement.AppendChild(PhoneElement)
                    End If
                    ' The helper takes the latest social contact dated on or before the
                    ' certification end date.
                    Dim EcoSocialElement As XmlElement = BuildCarePlanEcoSocialElement(ParticipantElement, l_Individual.ID, l_Cert.EndDate)
                    If EcoSocialElement IsNot Nothing Then
                        ParticipantElement.AppendChild(EcoSocialElement)
                    End If

                    Dim AnthropometricElement As XmlElement = BuildCarePlanAnthropometricElement(ParticipantElement, l_Cert)
                    If AnthropometricElement IsNot Nothing Then
                        ParticipantElement.AppendChild(AnthropometricElement)
                    End If

                    Dim BiochemicalElement As XmlElement = BuildCarePlanBiochemicalElement(ParticipantElement, l_Cert)
                    If BiochemicalElement IsNot Nothing Then
                        ParticipantElement.AppendChild(BiochemicalElement)
                    End If

                    Dim DietaryElement As XmlElement = BuildCarePlanDietaryElement(ParticipantElement, l_Individual.ID, l_Cert.EndDate)
                    If DietaryElement IsNot Nothing Then
                        ParticipantElement.AppendChild(DietaryElement)
                    End If

                    ' Clinical is appended for every participant and then filled with a Woman or
                    ' Child element below.
                    Dim ClinicalElement As XmlElement = xmlDoc.CreateElement("Clinical")
                    ParticipantElement.AppendChild(ClinicalElement)

                    ' Women child
                    If l_Individual.IsWoman Then
                        ' Members flagged by IsWoman take this branch; every other member is
                        ' handled as a Child in the Else branch.
                        Dim l_Woman As Woman = CType(l_Individual, Woman)
                        If l_Woman IsNot Nothing Then
                            Dim WomanElement As XmlElement = xmlDoc.CreateElement("Woman")
                            Dim CigNum As String = String.Empty
                            Dim DrinksNum As String = String.Empty
                            Dim PreBMI As String = String.Empty
                            ' Tobacco and alcohol amounts are written only when the certification
                            ' has a pregnancy. The postpartum cigarette count wins when the woman
                            ' is postpartum and that count is set; otherwise the pre-pregnancy
                            ' count is used. A Nullable without a value gives an empty string from
                            ' ToString. PrepregnancyBMI is written only for a value above 0.
                            If l_Cert IsNot Nothing AndAlso l_Cert.Pregnancy IsNot Nothing Then
                                With l_Cert.Pregnancy
                                    If .IsWomanPostPartum AndAlso .CigarettePostpartum.HasValue Then
                                        CigNum = .CigarettePostpartum.ToString()
                                    End If
                                    If CigNum = String.Empty Then
                                        CigNum = .CigarettePrePregnancy.ToString()
                                    End If
                                    If .DrinksPrePregnancy.HasValue Then
                                        DrinksNum = .DrinksPrePregnancy.ToString()
                                    End If
                                    If .PrePregnancyBMI.HasValue AndAlso .PrePregnancyBMI.Value > 0 Then
                                        PreBMI = .PrePregnancyBMI.ToString()
                                    End If
                                End With
                                WomanElement.SetAttribute("TobaccoUseAmount", CigNum)
                                WomanElement.SetAttribute("AlcoholUseAmount", DrinksNum)
                                If PreBMI <> String.Empty Then WomanElement.SetAttribute("PrepregnancyBMI", PreBMI)
                            End If

                            ' The Woman element joins Clinical even without a pregnancy, in which
                            ' case it has none of the attributes above.
                            ClinicalElement.AppendChild(WomanElement)
                            If l_Cert IsNot Nothing AndAlso l_Cert.Pregnancy IsNot Nothing Then
                                If l_Cert.Pregnancy.WomanMedicalHealthConditions.Count > 0 Then
                                    Dim WomanMedicalConditionsElement As XmlElement = xmlDoc.CreateElement("MedicalConditions")
                                    WomanElement.AppendChild(WomanMedicalConditionsElement)
                                    Dim WMHC = l_Cert.Pregnancy.WomanMedicalHealthConditions
                                    For Each wmhcItem In WMHC
                                        Dim MedCondtion As XmlElement = xmlDoc.CreateElement("MedicalCondition")
                                        MedCondtion.SetAttribute("Name", wmhcItem.HealthCondition.Name)
                                        WomanMedicalConditionsElement.AppendChild(MedCondtion)
                                    Next
                                End If
                            End If
                            ' Counts breastfed children across past pregnancies delivered before
                            ' the certification end, and later the current pregnancy. More than
                            ' one sets IsBreastfeedingMultiples to true. Example: one past
                            ' pregnancy and the current one both marked as breastfeeding give 2,
                            ' so true.
                            Dim NumberOfChildren As Integer = 0
                            If l_Woman.Pregnancies.Count > 0 Then
                                ' Created as soon as the woman has any pregnancy, so it stays
                                ' empty when none was delivered before the certification end.
                                Dim WomanPregnancyHistoryElement As XmlElement = xmlDoc.CreateElement("PregnancyHistory")
                                WomanElement.AppendChild(WomanPregnancyHistoryElement)
                                Dim l_Pregnancies As ReadOnlyCollection(Of Pregnancy) = l_Woman.Pregnancies
                                For Each l_PastPregnancy In l_Pregnancies
                                    Dim l_DeliveryDate As String = String.Empty
                                    If l_PastPregnancy.DeliveryDate.HasValue Then
                                        ' The date is formatted to text here and parsed back with
                                        ' CDate for the comparison below.
                                        l_DeliveryDate = Format(l_PastPregnancy.DeliveryDate, "yyyy-MM-dd")
                                    End If
                                    If l_DeliveryDate.Length > 0 Then

                                        ' Only deliveries strictly before the certification end
                                        ' date count as history.
                                        If CDate(l_DeliveryDate) < l_Cert.EndDate Then
                                            Dim PastPreg As XmlElement = xmlDoc.CreateElement("PastPregnancy")
                                            PastPreg.SetAttribute("DateOfOutcome", l_DeliveryDate)
                                            If l_PastPregnancy.WeightAtDelivery IsNot Nothing Then
                                                PastPreg.SetAttribute("BirthWeight", l_PastPregnancy.WeightAtDelivery.TotalWeightInKiloGrams.ToString)
                                            End If
                                            WomanPregnancyHistoryElement.AppendChild(PastPreg)
                                            If l_PastPregnancy.WomanPregnancyInducedHealthConditions.Count > 0 Then
                                                Dim PreventElem As XmlElement = xmlDoc.CreateElement("PregnancyHistoryComplications")
                                                PastPreg.AppendChild(PreventElem)
                                                Dim WPIHC = l_PastPregnancy.WomanPregnancyInducedHealthConditions
                                                For Each wpihcItem In WPIHC
                                                    Dim WPIHealthCondition As XmlElement = xmlDoc.CreateElement("PregnancyHistoryComplication")
                                                    WPIHealthCondition.SetAttribute("Name", wpihcItem.HealthCondition.Name)
                                                    PreventElem.AppendChild(WPIHealthCondition)
                                                Next
                                            End If

                                            If l_PastPregnancy.IsCurrentlyBreastFeeding.HasValue AndAlso l_PastPregnancy.IsCurrentlyBreastFeeding = True Then
                                                NumberOfChildren = NumberOfChildren + 1
                                            End If
                                        End If
                                    End If
                                Next
                            End If

                            If l_Cert IsNot Nothing Then
                                If l_Cert.Pregnancy IsNot Nothing Then
                                    Dim l_pregnancy As Pregnancy = l_Cert.Pregnancy

                                    Dim PregnancyElement As XmlElement = xmlDoc.CreateElement("Pregnancy")
                                    ' The values come from the certification's pregnancy. EDD uses
                                    ' LatestEDD and falls back to the delivery date when that is
                                    ' Nothing.
                                    PregnancyElement.SetAttribute("LMP", Format(l_pregnancy.LMP, "yyyy-MM-dd"))
                                    Dim l_EDD As Date? = If(l_pregnancy.LatestEDD IsNot Nothing, l_pregnancy.LatestEDD, l_pregnancy.DeliveryDate)
                                    PregnancyElement.SetAttribute("EDD", Format(l_EDD, "yyyy-MM-dd"))
                                    PregnancyElement.SetAttribute("WeeksGestation", l_pregnancy.CurrentWeeksInGestation.ToString)
                                    Dim PregnancyProof As String = String.Empty
                                    If l_pregnancy.ProofOfPregnancy IsNot Nothing Then
                                        PregnancyProof = l_pregnancy.ProofOfPregnancy.Name
                                    End If
                                    PregnancyElement.SetAttribute("ProofOfPregnancy", PregnancyProof)
                                    Dim PrePregnancyWeight As String = String.Empty
                                    If l_pregnancy.PrePregnancyWeight IsNot Nothing Then
                                        PrePregnancyWeight = l_pregnancy.PrePregnancyWeight.TotalWeightInKiloGrams.ToString()
                                    End If
                                    PregnancyElement.SetAttribute("PrePregnancyWeight", PrePregnancyWeight)
                                    ' The attribute is left out when the helper returns an empty
                                    ' string, that is, for no usable pregnancy or a gap of 0
                                    ' months.
                                    Dim l_interConceptionVal As String = GetInterConceptionTimeinMonths(l_Individual.ID)
                                    If l_interConceptionVal <> String.Empty Then
                                        PregnancyElement.SetAttribute("InterConceptionTime", l_interConceptionVal)
                                    End If
                                    WomanElement.AppendChild(PregnancyElement)
                                    If l_pregnancy.WomanPregnancyInducedHealthConditions.Count > 0 Then
                                        Dim PregnancyInducedComplicationsElement As XmlElement = xmlDoc.CreateElement("PregnancyInducedComplications")
                                        PregnancyElement.AppendChild(PregnancyInducedComplicationsElement)
                                        Dim WPIHC = l_pregnancy.WomanPregnancyInducedHealthConditions
                                        For Each wpihcItem In WPIHC
                                            Dim WPIHealthCondition As XmlElement = xmlDoc.CreateElement("PregnancyInducedComplication")
                                            Dim WPIHName As String = String.Empty
                                            Dim wpihComment As String = String.Empty
                                            If wpihcItem.HealthCondition IsNot Nothing Then
                                                WPIHName = wpihcItem.HealthCondition.Name
                                                ' GetCommentString flattens each complication's
                                                ' comment thread to plain text; an empty result
                                                ' leaves out the Comment attribute.
                                                wpihComment = GetCommentString(wpihcItem.HealthCondition.CommentThreadID)
                                            End If
                                            WPIHealthCondition.SetAttribute("Name", WPIHName)
                                            If wpihComment <> String.Empty Then WPIHealthCondition.SetAttribute("Comment", wpihComment)
                                            PregnancyInducedComplicationsElement.AppendChild(WPIHealthCondition)
                                        Next
                                    End If
                                    ' PostPartum is written only for a postpartum pregnancy whose
                                    ' delivery date falls on or before the certification end date.
                                    If l_pregnancy.IsWomanPostPartum Then
                                        Dim l_DeliveryDate As String = String.Empty
                                        If l_pregnancy.DeliveryDate.HasValue Then
                                            l_DeliveryDate = Format(l_pregnancy.DeliveryDate, "yyyy-MM-dd")
                                        End If
                                        If l_DeliveryDate <> String.Empty AndAlso CDate(l_DeliveryDate) <= l_Cert.EndDate Then
                                            Dim l_PostpartumElement As XmlElement = xmlDoc.CreateElement("PostPartum")
                                            l_PostpartumElement.SetAttribute("ADD", l_DeliveryDate)
                                            l_PostpartumElement.SetAttribute("WeeksGestation", l_pregnancy.CurrentWeeksInGestation.ToString)
                                            l_PostpartumElement.SetAttribute("TotalWeightGain", l_pregnancy.TotalWeightGain.TotalWeightInKiloGrams.ToString)
                                            WomanElement.AppendChild(l_PostpartumElement)
                                            If l_pregnancy.PregnancyOutcomes IsNot Nothing Then
                                                Dim l_pregnancyoutcomelist = l_pregnancy.PregnancyOutcomes
                                                Dim pregnancyoutcomesElement As XmlElement = xmlDoc.CreateElement("PregnancyOutcomes")
                                                l_PostpartumElement.AppendChild(pregnancyoutcomesElement)

                                                For Each l_pregnancyoutcome In l_pregnancyoutcomelist
                                                    Dim pregnancyoutcomeElement As XmlElement = xmlDoc.CreateElement("PregnancyOutcome")
                                                    Dim BirthWeight As String = String.Empty
                                                    If l_pregnancyoutcome.BirthWeight IsNot Nothing Then
                                                        BirthWeight = l_pregnancyoutcome.BirthWeight.TotalWeightInKiloGrams.ToString()
                                                    End If
                                                    pregnancyoutcomeElement.SetAttribute("BirthWeight", BirthWeight)
                                                    Dim birthLength As String = String.Empty
                                                    If l_pregnancyoutcome.BirthLength IsNot Nothing Then
                                                        birthLength = l_pregnancyoutcome.BirthLength.TotalCentimeters.ToString()
                                                    End If
                                                    pregnancyoutcomeElement.SetAttribute("BirthLength", birthLength)
                                                    ' WasLiveBirth stays false unless a birth result
                                                    ' exists and it is not a death result.
                                                    Dim IsLiveBirth As Boolean = False
                                                    If l_pregnancyoutcome.PregnancyBirthResult IsNot Nothing Then
                                                        IsLiveBirth = Not (l_pregnancyoutcome.PregnancyBirthResult.IsResultDeath)
                                                    End If
                                                    pregnancyoutcomeElement.SetAttribute("WasLiveBirth", IsLiveBirth.ToString().ToLower)
                                                    Dim delType As String = String.Empty
                                                    If l_pregnancyoutcome.DeliveryType IsNot Nothing Then
                                                        delType = l_pregnancyoutcome.DeliveryType.Name
                                                    End If
                                                    pregnancyoutcomeElement.SetAttribute("OutcomeDescription", delType)
                                                    pregnancyoutcomesElement.AppendChild(pregnancyoutcomeElement)
                                                Next
                                            End If
                                            ' Breastfeeding is appended under PostPartum whenever
                                            ' PostPartum is written. Its attributes, its
                                            ' complications and the breast pump issuances below
                                            ' all need a breastfeeding contact for the woman.
                                            Dim BreastfeedingElement As XmlElement = xmlDoc.CreateElement("Breastfeeding")
                                            l_PostpartumElement.AppendChild(BreastfeedingElement)
                                            Dim l_BFContact As BreastFeedingContact = BreastFeedingContact.GetBreastFeedingContactForWoman(l_Woman.ID)
                                            If l_BFContact IsNot Nothing Then
                                                ' The status is the name of GetFormulaGivenAmount's
                                                ' result, calculated for this member and this
                                                ' certification.
                                                Dim l_FoodClassificationCalculation As New FoodClassificationCalculation(l_Individual, l_Cert)
                                                Dim breastStatus As String = l_FoodClassificationCalculation.GetFormulaGivenAmount().Name
                                                BreastfeedingElement.SetAttribute("Status", breastStatus)
                                                Dim bFFrequency As String = String.Empty
                                                If l_BFContact.Frequency IsNot Nothing Then
                                                    bFFrequency = l_BFContact.Frequency.Name
                                                End If
                                                BreastfeedingElement.SetAttribute("Frequency", bFFrequency)
                                                ' The current pregnancy adds to the count from past
                                                ' pregnancies, so IsBreastfeedingMultiples is true
                                                ' only when at least two pregnancies are marked as
                                                ' breastfeeding.
                                                If l_pregnancy.IsCurrentlyBreastFeeding.HasValue AndAlso l_pregnancy.IsCurrentlyBreastFeeding = True Then
                                                    NumberOfChildren = NumberOfChildren + 1
                                                End If
                                                BreastfeedingElement.SetAttribute("IsBreastfeedingMultiples", (NumberOfChildren > 1).ToString().ToLower())
                                                Dim suppAgeName As String = String.Empty
                                                If l_BFContact.SupplementGivenAge IsNot Nothing Then
                                                    suppAgeName = l_BFContact.SupplementGivenAge.Name.ToString
                                                End If
                                                BreastfeedingElement.SetAttribute("SupplementationInitiatedAtAge", suppAgeName)
                                                Dim l_everBreastFed As String = String.Empty
                                                If l_BFContact.EverBreastfed.HasValue Then
                                                    l_everBreastFed = l_BFContact.EverBreastfed.ToString.ToLower
                                                Else
                                                    l_everBreastFed = "False"
                                                End If
                                                BreastfeedingElement.SetAttribute("EverBreastfed", l_everBreastFed)
                                                Dim bfReason As String = String.Empty
                                                If l_BFContact.StoppedReason IsNot Nothing Then
                                                    bfReason = l_BFContact.StoppedReason.Name
                                                End If
                                                BreastfeedingElement.SetAttribute("ReasonBreastfeedingStopped", bfReason)
                                                Dim bfstoppedAge As String = String.Empty
                                                If l_BFContact.BreastFeedingStoppedAge IsNot Nothing Then
                                                    bfstoppedAge = l_BFContact.BreastFeedingStoppedAge.Name
                                                End If
                                                BreastfeedingElement.SetAttribute("InfantAgeBreastfeedingStopped", bfstoppedAge)
                                                ' The wrapper is created on the first entry that has
                                                ' a Complication object, so an empty
                                                ' BreastfeedingComplications element is never
                                                ' written.
                                                Dim bfcomplications As List(Of BreastFeedingContactComplication) = BreastFeedingContact.GetBreastFeedingContactComplications(l_BFContact.ID)
                                                If bfcomplications.Count > 0 Then
                                                    Dim BreastfeedingComplicationsElement As XmlElement = Nothing
                                                    For Each bfcomp In bfcomplications
                                                        If bfcomp IsNot Nothing AndAlso bfcomp.Complication IsNot Nothing Then
                                                            If BreastfeedingComplicationsElement Is Nothing Then
                                                                BreastfeedingComplicationsElement = xmlDoc.CreateElement("BreastfeedingComplications")
                                                                BreastfeedingElement.AppendChild(BreastfeedingComplicationsElement)
                                                            End If
                                                            Dim BFComplicationElement As XmlElement = xmlDoc.CreateElement("BreastfeedingComplication")
                                                            Dim bcName As String = String.Empty
                                                            bcName = bfcomp.Complication.Name
                                                            BFComplicationElement.SetAttribute("Name", bcName)
                                                            BreastfeedingComplicationsElement.AppendChild(BFComplicationElement)
                                                        End If

                                                    Next
                                                End If

                                                'BREAST PUMP issuance
                                                Dim BreastPumpIssueContacts As List(Of BreastPumpIssuanceContact) = BreastPumpIssuanceContact.GetBreastPumpIssuanceContact(l_Individual.ID).ToList()
                                                ' Issuances are listed under PostPartum, beside
                                                ' Breastfeeding. A ContactDate of Date.MinValue
                                                ' leaves Date empty, and a missing product type or
                                                ' reason gives an empty attribute.
                                                If BreastPumpIssueContacts.Count > 0 Then
                                                    Dim BreastfeedingComplicationsElement As XmlElement = xmlDoc.CreateElement("BreastPumpIssuances")
                                                    l_PostpartumElement.AppendChild(BreastfeedingComplicationsElement)
                                                    For Each BPIC In BreastPumpIssueContacts
                                                        Dim BreastPumpIssuanceElement As XmlElement = xmlDoc.CreateElement("BreastPumpIssuance")
                                                        Dim contactDate As String = String.Empty
                                                        If BPIC.ContactDate > Date.MinValue Then
                                                            contactDate = BPIC.ContactDate.ToString("yyyy-MM-dd")
                                                        End If
                                                        BreastPumpIssuanceElement.SetAttribute("Date", contactDate)
                                                        Dim productType As String = String.Empty
                                                        If BPIC.ProductType IsNot Nothing Then
                                                            productType = BPIC.ProductType.Name
                                                        End If
                                                        BreastPumpIssuanceElement.SetAttribute("PumpOrSupply", productType)
                                                        Dim issuanceReason As String = String.Empty
                                                        If BPIC.IssuanceReason IsNot Nothing Then
                                                            issuanceReason = BPIC.IssuanceReason.Name
                                                        End If
                                                        BreastPumpIssuanceElement.SetAttribute("Reason", issuanceReason)
                                                        BreastfeedingComplicationsElement.AppendChild(BreastPumpIssuanceElement)
                                                    Next
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Else 'Child 

                        ' CType throws for an individual that is not a Child, so every member that
                        ' does not take the woman branch must be a Child.
                        Dim L_child As Child = CType(l_Individual, Child)
                        'PregnancyOutcome
                        Dim ChildElement As XmlElement = xmlDoc.CreateElement("Child")
                        If L_child IsNot Nothing Then
                            ' The Child element and everything under it are written only when the
                            ' child has a PregnancyOutcome; without one, Clinical stays empty.
                            If L_child.PregnancyOutcome IsNot Nothing Then
                                Dim PregnancyOutcome As PregnancyOutcome = L_child.PregnancyOutcome

                                Dim attr As String = String.Empty
                                If (PregnancyOutcome.WeeksGestation.HasValue) Then attr = PregnancyOutcome.WeeksGestation.ToString()
                                ChildElement.SetAttribute("WeeksGestation", attr)

                                attr = String.Empty
                                If (PregnancyOutcome.BirthWeight IsNot Nothing) Then attr = PregnancyOutcome.BirthWeight.Kilograms.ToString
                                ChildElement.SetAttribute("BirthWeight", attr)

                                attr = String.Empty
                                If (PregnancyOutcome.BirthLength IsNot Nothing) Then attr = PregnancyOutcome.BirthLength.TotalCentimeters.ToString
                                ChildElement.SetAttribute("BirthLength", attr)

                                attr = String.Empty
                                ' HospitalDischargeWeight is left out when missing, while the
                                ' other birth attributes above are written empty.
                                If (PregnancyOutcome.HospitalDischargeWeight IsNot Nothing) Then ChildElement.SetAttribute("HospitalDischargeWeight", PregnancyOutcome.HospitalDischargeWeight.Kilograms.ToString)

                                Dim l_AC As ChildAnthropometricContact = Nothing
                                If (l_Cert Is Nothing) Then
                                    Dim l_ACHistory As List(Of ChildAnthropometricContactHistoryItem) = L_child.GetAnthropometricContactHistory()
                                    If l_ACHistory IsNot Nothing Then
                                        If l_ACHistory.Count > 0 Then
                                            Dim ChildAntropometricContact = l_ACHistory.Where(Function(contact) contact.Contact.ContactDate <= l_Cert.EndDate).OrderBy(Function(contact) contact.Contact.ContactDate).LastOrDefault()
                                            l_AC = ChildAntropometricContact.Contact
                                        End If
                                    End If
                                Else
                                    ' The anthropometric contact tied to the exported
                                    ' certification supplies the parental BMIs and the
                                    ' percentiles.
                                    l_AC = l_Cert.AnthropometricContact
                                End If

                                If l_AC IsNot Nothing Then
                                    ' Each parental BMI is written only when that parent has both
                                    ' a height and a weight, and it is computed with the contact's
                                    ' measurement standard.
                                    If l_AC.Parent1Height IsNot Nothing AndAlso l_AC.Parent1Weight IsNot Nothing Then
                                        ChildElement.SetAttribute("Parental1BMI", AnthropometricContact.GetBMI(l_AC.Parent1Height, l_AC.Parent1Weight, l_AC.IsMeasurementStandard).ToString())
                                    End If

                                    If l_AC.Parent2Height IsNot Nothing AndAlso l_AC.Parent2Weight IsNot Nothing Then
                                        ChildElement.SetAttribute("Parental2BMI", AnthropometricContact.GetBMI(l_AC.Parent2Height, l_AC.Parent2Weight, l_AC.IsMeasurementStandard).ToString())
                                    End If
                                    Dim HeightAge As String = String.Empty
                                    Dim HeightAgeAdjusted As String = String.Empty
                                    Dim WeightAge As String = String.Empty
                                    Dim WeightAgeAdjusted As String = String.Empty
                                    With l_AC
                                        ' Exactly one pair of percentile strings is filled: the
                                        ' adjusted pair when the preterm adjustment applies and is
                                        ' valid, otherwise the plain pair. Empty strings leave
                                        ' their attributes out.
                                        If .IsPreTermAgeAdjusted AndAlso .IsValidAfterPreTermAgeAdjusted Then
                                            HeightAgeAdjusted = .LengthToAgePercentile.ToString()
                                            WeightAgeAdjusted = .WeightToAgePercentile.ToString()
                                        Else
                                            HeightAge = .LengthToAgePercentile.ToString()
                                            WeightAge = .WeightToAgePercentile.ToString()
                                        End If
                                    End With
                                    If HeightAge <> String.Empty Then ChildElement.SetAttribute("LengthOrHeightForAge", HeightAge)
                                    If WeightAge <> String.Empty Then ChildElement.SetAttribute("WeightForAge", WeightAge)
                                    If HeightAgeAdjusted <> String.Empty Then ChildElement.SetAttribute("AdjustedLengthOrHeightForAge", HeightAgeAdjusted)
                                    If WeightAgeAdjusted <> String.Empty Then ChildElement.SetAttribute("AdjustedWeightForAge", WeightAgeAdjusted)
                                End If
                                ClinicalElement.AppendChild(ChildElement)
                                If PregnancyOutcome.ChildMedicalHealthConditions.Count > 0 Then
                                    Dim ChildMedicalConditionsElement As XmlElement = xmlDoc.CreateElement("MedicalConditions")
                                    ChildElement.AppendChild(ChildMedicalConditionsElement)
                                    Dim CMHC = PregnancyOutcome.ChildMedicalHealthConditions
                                    For Each CmhcItem In CMHC
                                        Dim MedCondtion As XmlElement = xmlDoc.CreateElement("MedicalCondition")
                                        MedCondtion.SetAttribute("Name", CmhcItem.HealthCondition.Name)
                                        ChildMedicalConditionsElement.AppendChild(MedCondtion)
                                    Next
                                End If

                                Dim BreastfeedingElement As XmlElement = xmlDoc.CreateElement("Breastfeeding")
                                ChildElement.AppendChild(BreastfeedingElement)
                                Dim l_BFContact As BreastFeedingContact = BreastFeedingContact.GetBreastFeedingContactForChild(L_child.ID)
                                If l_BFContact IsNot Nothing Then
                                    Dim l_FoodClassificationCalculation As New FoodClassificationCalculation(l_Individual, l_Individual.ActiveCertification) 'uses active certification because measurement updates(for past certification) are not allowed.
                                    Dim breastStatus As String = l_FoodClassificationCalculation.GetFormulaGivenAmount().Name
                                    BreastfeedingElement.SetAttribute("Status", breastStatus)
                                    Dim bFFrequency As String = String.Empty
                                    If l_BFContact.Frequency IsNot Nothing Then bFFrequency = l_BFContact.Frequency.Name
                                    BreastfeedingElement.SetAttribute("Frequency", bFFrequency)
                                    ' For a child, IsBreastfeedingMultiples means a multiple
                                    ' birth. It stays false unless the linked pregnancy has a
                                    ' fetus count above 0, and then it is true for more than 1. A
                                    ' count of 2 gives true; 1, 0 or missing gives false.
                                    Dim IsMultipleBirth As Boolean? = False
                                    Dim childBreastFedAttr As String = String.Empty
                                    If PregnancyOutcome.Pregnancy IsNot Nothing Then
                                        Dim l_InfantFetusCount As Integer? = PregnancyOutcome.Pregnancy.InfantFetusCount
                                        If l_InfantFetusCount.HasValue AndAlso l_InfantFetusCount > 0 Then
                                            IsMultipleBirth = l_InfantFetusCount > 1
                                        End If
                                    End If
                                    ' EverBreastfed stays empty when the contact has no answer.
                                    If l_BFContact.EverBreastfed IsNot Nothing Then childBreastFedAttr = l_BFContact.EverBreastfed.ToString.ToLower()


                                    attr = String.Empty
                                    BreastfeedingElement.SetAttribute("IsBreastfeedingMultiples", IsMultipleBirth.ToString.ToLower())

                                    attr = String.Empty
                                    If l_BFContact.SupplementGivenAge IsNot Nothing Then attr = l_BFContact.SupplementGivenAge.Name.ToString
                                    BreastfeedingElement.SetAttribute("SupplementationInitiatedAtAge", attr)

                                    BreastfeedingElement.SetAttribute("EverBreastfed", childBreastFedAttr)

                                    attr = String.Empty
                                    If l_BFContact.StoppedReason IsNot Nothing Then attr = l_BFContact.StoppedReason.Name
                                    BreastfeedingElement.SetAttribute("ReasonBreastfeedingStopped", attr)

                                    attr = String.Empty
                                    If l_BFContact.BreastFeedingStoppedAge IsNot Nothing Then attr = l_BFContact.BreastFeedingStoppedAge.Name
                                    BreastfeedingElement.SetAttribute("InfantAgeBreastfeedingStopped", attr)


                                    'BF Complications
                                    Dim bfcomplications As List(Of BreastFeedingContactComplication) = BreastFeedingContact.GetBreastFeedingContactComplications(l_BFContact.ID)
                                    If bfcomplications.Count > 0 Then
                                        Dim BreastfeedingComplicationsElement As XmlElement = Nothing
                                        For Each bfcomp In bfcomplications
                                            If bfcomp IsNot Nothing AndAlso bfcomp.Complication IsNot Nothing Then
                                                If BreastfeedingComplicationsElement Is Nothing Then
                                                    BreastfeedingComplicationsElement = xmlDoc.CreateElement("BreastfeedingComplications")
                                                    BreastfeedingElement.AppendChild(BreastfeedingComplicationsElement)
                                                End If
                                                Dim BFComplicationElement As XmlElement = xmlDoc.CreateElement("BreastfeedingComplication")
                                                Dim bcName As String = String.Empty
                                                bcName = bfcomp.Complication.Name
                                                BFComplicationElement.SetAttribute("Name", bcName)
                                                BreastfeedingComplicationsElement.AppendChild(BFComplicationElement)
                                            End If

                                        Next
                                    End If
                                End If

                            End If
                        End If
                    End If


                    ' Nutrition education, risk factors, food prescriptions, goals and statements
                    ' follow Clinical for every participant, each skipped when its helper returns
                    ' Nothing.
                    Dim NECElement As XmlElement = BuildCarePlanNutritionEducationContactsElement(ParticipantElement, l_Individual.ID)
                    If NECElement IsNot Nothing Then
                        ParticipantElement.AppendChild(NECElement)
                    End If


                    ' The helper reads the certification's RiskContact, which must not be Nothing.
                    Dim NutritionRiskFactorsElement As XmlElement = BuildCarePlanNutritionRiskFactorsElement(ParticipantElement, l_Individual.ID, l_Cert)
                    If NutritionRiskFactorsElement IsNot Nothing Then
                        ParticipantElement.AppendChild(NutritionRiskFactorsElement)
                    End If

                    ' The prescription is looked up for this member as of the certification end
                    ' date.
                    Dim FoodPrescriptionElement As XmlElement = BuildCarePlanFoodPrescriptionsElement(ParticipantElement, l_Individual.ID, l_Cert.EndDate)
                    If FoodPrescriptionElement IsNot Nothing Then
                        ParticipantElement.AppendChild(FoodPrescriptionElement)
                    End If

                    ' Nothing for the family is enough here, because the Participant element name
                    ' selects the individual query.
                    Dim GoalsElement As XmlElement = BuildCarePlanGoalsElement(ParticipantElement, Nothing, l_Individual)
                    If GoalsElement IsNot Nothing Then
                        ParticipantElement.AppendChild(GoalsElement)
                    End If

                    Dim StatementsElement As XmlElement = BuildCarePlanStatementsElement(ParticipantElement, l_Individual.ID)
                    If StatementsElement IsNot Nothing Then
                        ParticipantElement.AppendChild(StatementsElement)
                    End If

                Next

            Next



            ' The StringBuilder receives output only here, after the whole document has been
            ' built.
            Using xmlwriter As XmlWriter = XmlWriter.Create(CarePlan)
                xmlDoc.WriteContentTo(xmlwriter)
            End Using

        Catch ex As Exception

        End Try
        Return CarePlan.ToString()
    End Function

    ''' <summary>
    ''' Takes the pregnancy with the latest delivery date among all of the woman's pregnancies and
    ''' returns, as text, the absolute month count between that delivery date and the same
    ''' pregnancy's LMP. DateDiff with Month counts calendar month boundaries crossed: an LMP late
    ''' in one month and a delivery early in the ninth month after it give 9. No delivered
    ''' pregnancy, a missing LMP or a count of 0 give an empty string.
    ''' </summary>
    Private Function GetInterConceptionTimeinMonths(_individualID As Integer) As String
        Dim l_months As String = String.Empty
        Dim l_allpregnancies As List(Of Pregnancy) = Woman.GetAllPregnancies(_individualID)
        Dim ActivePregnancy As Pregnancy = Nothing
        If l_allpregnancies.Count > 0 Then
            ActivePregnancy = l_allpregnancies.Where(Function(_Item) _Item.DeliveryDate.HasValue).OrderByDescending(Function(_Item) _Item.DeliveryDate).FirstOrDefault()
            If ActivePregnancy IsNot Nothing AndAlso ActivePregnancy.DeliveryDate.HasValue AndAlso ActivePregnancy.LMP.HasValue Then
                Dim l_DifferenceInMonths As Long = Math.Abs(DateDiff(Microsoft.VisualBasic.DateInterval.Month, ActivePregnancy.DeliveryDate.Value, ActivePregnancy.LMP.Value))
                If l_DifferenceInMonths > 0 Then
                    l_months = l_DifferenceInMonths.ToString()
                End If
            End If
        End If

        Return l_months
    End Function

    Private Sub BuildCarePlanParticipantAttributes(ByRef participantElement As XmlElement, indiv As Individual, cert As Certification)
        'Add name related attributes 
        participantElement.SetAttribute("WICID", Me.WicId)
        ' WICID is the family's value, so every participant of the family carries the same one.
        ' MiddleName is left out when it is empty.
        participantElement.SetAttribute("FirstName", indiv.FirstName)
        If indiv.MiddleName <> String.Empty Then
            participantElement.SetAttribute("MiddleName", indiv.MiddleName)
        End If
        participantElement.SetAttribute("LastName", indiv.LastName)
        participantElement.SetAttribute("DOB", indiv.DateOfBirth.ToString("yyyy-MM-dd"))
        Dim l_PrimaryLanguage As String = String.Empty
        ' PrimaryLanguage is the family's spoken language, or its read language when no spoken
        ' language is set. It is left out when neither resolves.
        If LanguageSpoken Is Nothing Then
            If LanguageRead IsNot Nothing Then
                l_PrimaryLanguage = LanguageRead.Name
            End If
        Else
            l_PrimaryLanguage = LanguageSpoken.Name
        End If
        If l_PrimaryLanguage <> String.Empty Then
            participantElement.SetAttribute("PrimaryLanguage", l_PrimaryLanguage)
        End If
        ' Category and Status are the enum member names returned by Enum.GetName.
        participantElement.SetAttribute("Category", [Enum].GetName(GetType(WicCategory), indiv.GetWICCategory()))
        participantElement.SetAttribute("Status", [Enum].GetName(GetType(WicStatus), indiv.WicStatus))

        Dim CertStartDate As Date = Date.MinValue
        Dim CertEndDate As Date = Date.MinValue
        ' The certification's own start and end dates, formatted yyyy-MM-dd.
        CertStartDate = cert.StartDate
        CertEndDate = cert.EndDate
        Dim stDate As String = String.Empty
        Dim endDate As String = String.Empty
        stDate = CertStartDate.ToString("yyyy-MM-dd")
        endDate = CertEndDate.ToString("yyyy-MM-dd")
        participantElement.SetAttribute("CertificationStartDate", stDate)
        participantElement.SetAttribute("CertificationEndDate", endDate)
        If indiv.Application IsNot Nothing Then
            If indiv.Application.ImmunizationContact IsNot Nothing Then
                ' Written only when the member's application has an immunization contact.
                participantElement.SetAttribute("ImmunizationStatus", indiv.Application.ImmunizationContact.ImmunizationStatus.Name)
            End If
        End If
        participantElement.SetAttribute("IsHighRisk", indiv.IsHighRisk.ToString.ToLower)
        Dim priorityLevel As String = String.Empty
        If cert IsNot Nothing Then
            If cert.PriorityLevel IsNot Nothing Then
                priorityLevel = cert.PriorityLevel.Name
            End If
        End If
        participantElement.SetAttribute("Priority", priorityLevel)
    End Sub

    ''' <summary>
    ''' The text is the family's current physical address, loaded from the data service on each
    ''' call. The element comes back with empty text when there is no address, so the caller always
    ''' appends it.
    ''' </summary>
    Private Function BuildCarePlanAddressElement(ByVal parentElement As XmlElement, ByVal parentID As Integer) As XmlElement
        Dim addressElement As XmlElement = parentElement.OwnerDocument.CreateElement("Address")
        Dim textNode As XmlText
        Dim attr As String = String.Empty
        Dim l_address As Address = Me.GetCurrentPhysicalAddress()
        attr = String.Empty
        If Not l_address Is Nothing Then
            attr = l_address.GetFullAddress()
        End If
        textNode = parentElement.OwnerDocument.CreateTextNode(attr)
        addressElement.AppendChild(textNode)
        Return addressElement
    End Function

    ''' <summary>
    ''' Lists every family telephone with its number and type name. A family with no phones gets
    ''' Nothing, so the caller skips the element.
    ''' </summary>
    Private Function BuildCarePlanPhoneNumbersElement(ByVal parentElement As XmlElement, ByVal parentID As Integer) As XmlElement
        Dim phoneElementChild As XmlElement = Nothing
        Dim phoneElementParent As XmlElement = Nothing

        If Me.Telephones IsNot Nothing AndAlso Me.Telephones.Count > 0 Then
            phoneElementParent = parentElement.OwnerDocument.CreateElement("PhoneNumbers")
            For Each l_Phone In Me.Telephones
                phoneElementChild = parentElement.OwnerDocument.CreateElement("PhoneNumber")
                phoneElementChild.SetAttribute("Text", l_Phone.Number)
                phoneElementChild.SetAttribute("Type", l_Phone.Type.Name)
                phoneElementParent.AppendChild(phoneElementChild)
            Next
        End If
        Return phoneElementParent
    End Function

    ''' <summary>
    ''' Finds the member by ID among AllIndividuals. Women fill the abuse, feeding, intellectual
    ''' disability and supplement attributes; children fill day care, activity, viewing and
    ''' mother-related attributes. PhysicalActivity and TvViewing are always written, and stay empty
    ''' for women; the others are left out when empty.
    ''' </summary>
    Private Function BuildCarePlanEcoSocialElement(ByVal parentElement As XmlElement, ByVal parentID As Integer, ByVal certenddate As Date) As XmlElement
        Dim RootElement As XmlElement = parentElement.OwnerDocument.CreateElement("EcoSocial")
        Dim attr_isParticipantAbused As String = String.Empty
        Dim attr_isParticipantLimitedInAbilityToFeed As String = String.Empty
        Dim attr_isMaternalIntellectualDisability As String = String.Empty
        Dim attr_isDietarySupplementTakenDuringPregnancy As String = String.Empty

        Dim attr_isParticipantInDayCare As String = String.Empty
        Dim attr_PhysicalActivity As String = String.Empty
        Dim attr_TVVideoViewing As String = String.Empty
        Dim attr_WasMotherWICEligibleButDidNotParticipate As String = String.Empty
        Dim attr_WasMotherWICParticipantDuringPregnancy As String = String.Empty
        Dim attr_DidMotherUseAlcoholDrugAbuseDuringRecentPregnancy As String = String.Empty

        Dim Individual As Individual = Nothing
        For iCount As Integer = 0 To AllIndividuals.Count - 1
            If AllIndividuals(iCount).ID = parentID Then
                Individual = AllIndividuals(iCount)
                Exit For
            End If
        Next
        If TypeOf Individual Is Woman Then
            ' OrderBy followed by LastOrDefault picks the latest contact not after the end date.
            ' Without such a contact, the attributes stay empty.
            Dim WomanSocialContact = Individual.GetWomanSocialContactHistory().Where(Function(contact) contact.ContactDate <= certenddate).OrderBy(Function(contact) contact.ContactDate).LastOrDefault()
            If WomanSocialContact IsNot Nothing Then

                With WomanSocialContact
                    attr_isParticipantAbused = .IsParticipantAbused.ToString.ToLower
                    attr_isParticipantLimitedInAbilityToFeed = .IsParticipantLimitedInAbilityToFeed.ToString.ToLower
                    attr_isMaternalIntellectualDisability = .IsMaternalIntellectualDisability.ToString.ToLower
                    attr_isDietarySupplementTakenDuringPregnancy = .IsDietarySupplementTakenDuringPregnancy.ToString.ToLower
                End With
            End If
        ElseIf TypeOf Individual Is Child Then
            Dim ChildSocialContact = Individual.GetChildSocialContactHistory().Where(Function(contact) contact.ContactDate <= certenddate).OrderBy(Function(contact) contact.ContactDate).LastOrDefault()
            If ChildSocialContact IsNot Nothing Then
                With ChildSocialContact
                    attr_isParticipantInDayCare = .IsParticipantInDayCare.ToString.ToLower
                    attr_PhysicalActivity = .PhysicalActivity.Name
                    attr_TVVideoViewing = .TVVideoViewing.Name
                    attr_WasMotherWICEligibleButDidNotParticipate = .WasMotherWICEligibleButDidNotParticipate.ToString.ToLower
                    attr_WasMotherWICParticipantDuringPregnancy = .WasMotherWICParticipantDuringPregnancy.ToString.ToLower
                    attr_DidMotherUseAlcoholDrugAbuseDuringRecentPregnancy = .DidMotherUseAlcoholDrugAbuseDuringRecentPregnancy.ToString.ToLower
                End With
            End If
        End If
        With RootElement
            If attr_isParticipantAbused <> String.Empty Then .SetAttribute("RecipientOfAbuse", attr_isParticipantAbused)
            If attr_isParticipantLimitedInAbilityToFeed <> String.Empty Then .SetAttribute("LimitedAbilityToFeed", attr_isParticipantLimitedInAbilityToFeed)
            If attr_isMaternalIntellectualDisability <> String.Empty Then .SetAttribute("MaternalIntellectualDisability", attr_isMaternalIntellectualDisability)
            If attr_isDietarySupplementTakenDuringPregnancy <> String.Empty Then .SetAttribute("DietarySupplementDuringPregancy", attr_isDietarySupplementTakenDuringPregnancy)


            If attr_isParticipantInDayCare <> String.Empty Then .SetAttribute("DayCareStatus", attr_isParticipantInDayCare)
            .SetAttribute("PhysicalActivity", attr_PhysicalActivity)
            .SetAttribute("TvViewing", attr_TVVideoViewing)
            If attr_WasMotherWICEligibleButDidNotParticipate <> String.Empty Then .SetAttribute("MotherWasWicEligible", attr_WasMotherWICEligibleButDidNotParticipate)
            If attr_WasMotherWICParticipantDuringPregnancy <> String.Empty Then .SetAttribute("MotherParticipatedDuringPregnancy", attr_WasMotherWICParticipantDuringPregnancy)
            If attr_DidMotherUseAlcoholDrugAbuseDuringRecentPregnancy <> String.Empty Then .SetAttribute("MotherAbusedAlcoholOrDrugsDuringPregnancy", attr_DidMotherUseAlcoholDrugAbuseDuringRecentPregnancy)
        End With
        Return RootElement
    End Function

    ''' <summary>
    ''' Height, Weight, BMI and DateOfMeasurement are always written, and are empty when the
    ''' certification has no anthropometric contact. BMI uses the contact's measurement standard.
    ''' </summary>
    Private Function BuildCarePlanAnthropometricElement(ByVal parentElement As XmlElement, ByVal cert As Certification) As XmlElement
        Dim AnthropometricElement As XmlElement = parentElement.OwnerDocument.CreateElement("Anthropometric")
        Dim attr_Height As String = String.Empty
        Dim attr_Weight As String = String.Empty
        Dim attr_BMI As String = String.Empty
        Dim attr_DateOfMeasurement As String = String.Empty
        If cert IsNot Nothing Then
            If cert.AnthropometricContact IsNot Nothing Then
                Dim AntroContact As AnthropometricContact = cert.AnthropometricContact
                With AntroContact
                    attr_Height = .Height.TotalCentimeters.ToString
                    attr_Weight = .Weight.TotalWeightInKiloGrams.ToString
                    attr_BMI = .BMI(.IsMeasurementStandard).ToString
                    attr_DateOfMeasurement = .MeasurementDate.ToString("yyyy-MM-dd")
                End With
            End If
        End If

        With AnthropometricElement
            .SetAttribute("Height", attr_Height)
            .SetAttribute("Weight", attr_Weight)
            .SetAttribute("BMI", attr_BMI)
            .SetAttribute("DateOfMeasurement", attr_DateOfMeasurement)
        End With
        Return AnthropometricElement
    End Function
    ''' <summary>
    ''' Hct and Hgb are skipped when missing or 0. Lead is written whenever a lead test contact
    ''' exists.
    ''' </summary>
    Private Function BuildCarePlanBiochemicalElement(ByVal parentElement As XmlElement, ByVal cert As Certification) As XmlElement
        Dim BiochemicalElement As XmlElement = parentElement.OwnerDocument.CreateElement("Biochemical")
        Dim attr_DateOfTest As String = String.Empty
        If cert IsNot Nothing Then
            If (cert.BloodworkContact IsNot Nothing) Then
                Dim BloodWorkContact As BloodworkContact = cert.BloodworkContact
                If BloodWorkContact.Hematocrit.HasValue AndAlso Not (BloodWorkContact.Hematocrit = 0) Then
                    BiochemicalElement.SetAttribute("Hct", BloodWorkContact.Hematocrit.ToString())
                End If
                If BloodWorkContact.Hemoglobin.HasValue AndAlso Not (BloodWorkContact.Hemoglobin = 0) Then
                    BiochemicalElement.SetAttribute("Hgb", BloodWorkContact.Hemoglobin.ToString())
                End If
                If BloodWorkContact.CollectedDate.HasValue AndAlso BloodWorkContact.CollectedDate > Date.MinValue Then
                    attr_DateOfTest = Format(BloodWorkContact.CollectedDate, "yyyy-MM-dd")
                End If
            End If
            If cert.LeadTestContact IsNot Nothing Then
                Dim leadTestContact As LeadTestContact = cert.LeadTestContact
                BiochemicalElement.SetAttribute("Lead", leadTestContact.LeadLevel.ToString())
                ' DateOfTest prefers the bloodwork collection date and falls back to the lead test
                ' date only when no bloodwork date was taken.
                If String.Empty = attr_DateOfTest Then
                    If leadTestContact.CollectedDate.HasValue AndAlso leadTestContact.CollectedDate > Date.MinValue Then
                        attr_DateOfTest = Format(leadTestContact.CollectedDate, "yyyy-MM-dd")
                    End If
                End If
            End If
            If attr_DateOfTest <> String.Empty Then BiochemicalElement.SetAttribute("DateOfTest", attr_DateOfTest)
        End If

        Return BiochemicalElement
    End Function

    ''' <summary>
    ''' Uses the latest dietary contact dated on or before the certification end. With no such
    ''' contact, the Dietary element is returned empty.
    ''' </summary>
    Private Function BuildCarePlanDietaryElement(ByVal parentElement As XmlElement, ByVal parentID As Integer, ByVal certenddate As Date) As XmlElement
        Dim DietaryElement As XmlElement = parentElement.OwnerDocument.CreateElement("Dietary")
        Dim Individual As Individual = Nothing
        For iCount As Integer = 0 To AllIndividuals.Count - 1
            If AllIndividuals(iCount).ID = parentID Then
                Individual = AllIndividuals(iCount)
                Exit For
            End If
        Next

        Dim l_certService As ICertificationDataService = DataServicesFactory.GetCertificationDataService()
        Dim dietaryContacts As List(Of DietaryContact) = l_certService.GetDietaryContactHistory(Individual.ID)
        Dim DietaryContact As DietaryContact = Nothing
        If dietaryContacts IsNot Nothing AndAlso dietaryContacts.Count > 0 Then
            ' OrderBy followed by LastOrDefault selects the most recent contact that is not after
            ' the end date.
            DietaryContact = dietaryContacts.Where(Function(contact) contact.ContactDate <= certenddate).OrderBy(Function(contact) contact.ContactDate).LastOrDefault()
        End If
        If DietaryContact IsNot Nothing Then

            'Inappropriate Nutrition Practices
            Dim dietaryQuestionsElement = parentElement.OwnerDocument.CreateElement("InnapropriateNutritionPractices")
            DietaryElement.AppendChild(dietaryQuestionsElement)
            ' The practices element is always added when a contact exists, so it can be empty.
            ' Each practice with a non-empty name becomes one child.
            If DietaryContact.InappropriateNutritionPractices IsNot Nothing Then
                For Each inp In DietaryContact.InappropriateNutritionPractices
                    If inp IsNot Nothing Then
                        If inp.InappropriateNutritionPractice.Name <> String.Empty Then
                            Dim inpElement As XmlElement = parentElement.OwnerDocument.CreateElement("InnapropriateNutritionPractice")
                            inpElement.SetAttribute("Name", inp.InappropriateNutritionPractice.Name)
                            dietaryQuestionsElement.AppendChild(inpElement)
                        End If
                    End If
                Next
            End If

            'Dietary Questions
            Dim dietaryQuestions As List(Of AssessmentQuestion) = DietaryContact.GetAssessmentQuestions(Individual.GetWICCategory(), Individual.DietaryAgeCategory.ID)


            If dietaryQuestions.Count > 0 Then
                Dim dietaryAnswersElement = parentElement.OwnerDocument.CreateElement("DietaryQuestions")
                DietaryElement.AppendChild(dietaryAnswersElement)

                For Each question In dietaryQuestions
                    If question IsNot Nothing Then
                        Dim dietaryQuestionElement = parentElement.OwnerDocument.CreateElement("DietaryQuestion")
                        dietaryAnswersElement.AppendChild(dietaryQuestionElement)
                        dietaryQuestionElement.SetAttribute("Question", question.QuestionText)
                        Dim dietaryAnswer As String = String.Empty
                        If (DietaryContact.AssessmentAnswers IsNot Nothing) Then
                            For Each answer In DietaryContact.AssessmentAnswers
                                If answer IsNot Nothing Then
                                    With answer
                                        If .AssessmentQuestionID = question.ID Then
                                            ' Free-form text wins whenever it exists; the chosen
                                            ' answer's text is used only when there is none. The
                                            ' first answer for the question ends the search, and a
                                            ' question with no answer gets an empty string.
                                            If .AssessmentQuestionAnswer IsNot Nothing And .FreeFormAnswerText IsNot Nothing Then
                                                dietaryAnswer = .FreeFormAnswerText
                                            ElseIf .AssessmentQuestionAnswer Is Nothing Then
                                                dietaryAnswer = .FreeFormAnswerText
                                            Else
                                                dietaryAnswer = .AssessmentQuestionAnswer.AnswerText
                                            End If
                                            Exit For
                                        End If
                                    End With
                                End If
                            Next
                        End If
                        dietaryQuestionElement.SetAttribute("Answer", dietaryAnswer)

                    End If
                Next
            End If
        End If


        Return DietaryElement
    End Function
    ''' <summary>
    ''' Returns Nothing unless the member has a prescription as of the end date with at least one
    ''' detail. A detail without a subcategory gets an empty Category and Subcategory but still
    ''' writes its quantity.
    ''' </summary>
    Private Function BuildCarePlanFoodPrescriptionsElement(ByVal parentElement As XmlElement, ByVal parentID As Integer, ByVal _certenddate As Date) As XmlElement
        Dim RootElement As XmlElement = Nothing
        Dim FoodPrescription As FoodPrescription = FoodPrescription.GetFoodPrescription(parentID, _certenddate)
        If FoodPrescription IsNot Nothing Then
            If FoodPrescription.GetFoodPrescriptionDetails() IsNot Nothing Then
                Dim FoodPrescriptionDetails As List(Of FoodPrescriptionDetail) = FoodPrescription.GetFoodPrescriptionDetails()

                If FoodPrescriptionDetails.Count > 0 Then
                    RootElement = parentElement.OwnerDocument.CreateElement("FoodPrescriptions")
                    Dim FoodPrescriptionElement As XmlElement = parentElement.OwnerDocument.CreateElement("FoodPrescription")
                    FoodPrescriptionElement.SetAttribute("PrescriptionDate", FoodPrescription.PrescriptionDate.ToString("yyyy-MM-dd"))
                    RootElement.AppendChild(FoodPrescriptionElement)

                    For Each FoodPrescriptionDetail As FoodPrescriptionDetail In FoodPrescriptionDetails
                        Dim FoodPrescriptionDetailElement As XmlElement = parentElement.OwnerDocument.CreateElement("FoodPrescriptionDetail")
                        Dim attr_Category As String = String.Empty
                        Dim attr_Subcategory As String = String.Empty
                        Dim attr_Quantity As String = String.Empty

                        If FoodPrescriptionDetail.FoodSubcategory IsNot Nothing Then
                            Dim FoodSubCategory As FoodSubcategory = FoodPrescriptionDetail.FoodSubcategory
                            If FoodSubCategory.FoodCategory IsNot Nothing Then
                                attr_Category = FoodSubCategory.FoodCategory.Description
                            End If
                            attr_Subcategory = FoodSubCategory.Description

                        End If

                        attr_Quantity = FoodPrescriptionDetail.Quantity.ToString()
                        FoodPrescriptionDetailElement.SetAttribute("Category", attr_Category)
                        FoodPrescriptionDetailElement.SetAttribute("Subcategory", attr_Subcategory)
                        FoodPrescriptionDetailElement.SetAttribute("Qty", attr_Quantity)
                        FoodPrescriptionElement.AppendChild(FoodPrescriptionDetailElement)
                    Next

                End If
            End If
        End If

        Return RootElement
    End Function

    ''' <summary>
    ''' Family carries the FamilyID attribute and then, when present, goals, referrals, nutrition
    ''' education, family eco-social data and statements, in that order.
    ''' </summary>
    Private Function BuildCarePlanFamilyElement(ByVal parentElement As XmlElement) As XmlElement
        Dim FamilyElement As XmlElement = parentElement.OwnerDocument.CreateElement("Family")
        FamilyElement.SetAttribute("FamilyID", Me.ID.ToString)
        Dim GoalsElement As XmlElement = BuildCarePlanGoalsElement(FamilyElement, Me, Nothing)
        If GoalsElement IsNot Nothing Then
            FamilyElement.AppendChild(GoalsElement)
        End If
        Dim ReferralsElement As XmlElement = BuildCarePlanReferralsElement(FamilyElement, Me.ID)
        If ReferralsElement IsNot Nothing Then
            FamilyElement.AppendChild(ReferralsElement)
        End If
        Dim NECElement As XmlElement = BuildCarePlanNutritionEducationContactsElement(FamilyElement, Me.ID)
        If NECElement IsNot Nothing Then
            FamilyElement.AppendChild(NECElement)
        End If
        Dim FamilyEcoSocialElement As XmlElement = BuildCarePlanFamilyEcoSocialElement(FamilyElement, Me.ID)
        If FamilyEcoSocialElement IsNot Nothing Then
            FamilyElement.AppendChild(FamilyEcoSocialElement)
        End If
        Dim StatementsElement As XmlElement = BuildCarePlanStatementsElement(FamilyElement, Me.ID)
        If StatementsElement IsNot Nothing Then
            FamilyElement.AppendChild(StatementsElement)
        End If
        Return FamilyElement
    End Function


    ''' <summary>
    ''' Picks the query from the parent element's name: Family asks for the family's goals,
    ''' Participant for the member's, and any other name yields Nothing. A goal that is not attached
    ''' is loaded by a positive CarePlanGoalID. A goal that still cannot be resolved is skipped.
    ''' </summary>
    Private Function BuildCarePlanGoalsElement(ByVal parentElement As XmlElement, ByVal family As Family, ByVal individual As Individual) As XmlElement
        Dim RootElement As XmlElement = Nothing
        Dim carePlanGoalAssigned As IList(Of CarePlanGoalAssigned) = Nothing
        Dim goalID As Integer = 0
        ' Goals is created on the first resolved goal, so Nothing comes back when none resolves.
        If parentElement.Name.Contains("Family") Then
            carePlanGoalAssigned = Global.Tormevo.Model.CarePlanGoalAssigned.GetCarePlanGoalAssignedForFamily(family)
        ElseIf parentElement.Name.Contains("Participant") Then
            carePlanGoalAssigned = Global.Tormevo.Model.CarePlanGoalAssigned.GetCarePlanGoalAssignedForIndividual(individual)
        End If
        If carePlanGoalAssigned IsNot Nothing AndAlso carePlanGoalAssigned.Count > 0 Then

            For Each carePlanGoalAssignedItem In carePlanGoalAssigned
                If carePlanGoalAssignedItem.CarePlanGoal Is Nothing Then
                    If carePlanGoalAssignedItem.CarePlanGoalID > 0 Then
                        carePlanGoalAssignedItem.CarePlanGoal = CarePlanGoal.GetCarePlanGoal(carePlanGoalAssignedItem.CarePlanGoalID)
                    End If

                End If
                If carePlanGoalAssignedItem.CarePlanGoal IsNot Nothing Then
                    If RootElement Is Nothing Then
                        RootElement = parentElement.OwnerDocument.CreateElement("Goals")
                    End If
                    Dim GoalElement As XmlElement = parentElement.OwnerDocument.CreateElement("Goal")
                    GoalElement.SetAttribute("Title", carePlanGoalAssignedItem.CarePlanGoal.Name)
                    GoalElement.SetAttribute("Status", carePlanGoalAssignedItem.CarePlanGoal.IsActive.ToString().ToLower())
                    RootElement.AppendChild(GoalElement)
                End If

            Next
        End If

        Return RootElement
    End Function

    ''' <summary>
    ''' Collects referral details across the referral history of living members only. Status and
    ''' RefusedReason are empty when missing, and Nothing comes back when there are no details.
    ''' </summary>
    Private Function BuildCarePlanReferralsElement(ByVal parentElement As XmlElement, ByVal parentID As Integer) As XmlElement
        Dim RootElement As XmlElement = Nothing
        Dim IDList As List(Of Integer) = LivingIndividuals.Select(Function(_ID) _ID.ID).ToList()
        Dim referralContacts = ReferralContact.GetFamilyReferralHistory(IDList)
        Dim referralDetailContact As IList(Of ReferralContactDetail) = New List(Of ReferralContactDetail)
        For Each referraContact As ReferralContact In referralContacts
            For Each referralDetail As ReferralContactDetail In referraContact.ReferralContactDetails
                referralDetailContact.Add(referralDetail)
            Next
        Next

        If referralDetailContact.Count > 0 Then
            RootElement = parentElement.OwnerDocument.CreateElement("Referrals")
            For iNum As Integer = 0 To referralDetailContact.Count - 1
                Dim ReferralElement As XmlElement = parentElement.OwnerDocument.CreateElement("Referral")
                Dim attr As String = String.Empty
                If referralDetailContact(iNum).Organization IsNot Nothing Then
                    If referralDetailContact(iNum).Organization IsNot Nothing Then
                        attr = referralDetailContact(iNum).Organization.Name
                    End If
                Else
                    ' Without an attached organization, the name is fetched from the care plan
                    ' data service when a positive OrganizationID is known; otherwise it stays
                    ' empty.
                    If referralDetailContact(iNum).OrganizationID > 0 Then
                        Dim l_Org As Organization = DataServicesFactory.GetCarePlanDataService().GetOrganization(referralDetailContact(iNum).OrganizationID)
                        attr = l_Org.Name
                    End If

                End If
                ReferralElement.SetAttribute("Organization", attr)

                attr = String.Empty
                If referralDetailContact(iNum).ReferralResult IsNot Nothing Then
                    attr = referralDetailContact(iNum).ReferralResult.Name
                End If
                ReferralElement.SetAttribute("Status", attr)

                attr = String.Empty
                If referralDetailContact(iNum).ReferralRefusedReason IsNot Nothing Then
                    attr = referralDetailContact(iNum).ReferralRefusedReason.Name
                End If
                ReferralElement.SetAttribute("RefusedReason", attr)

                RootElement.AppendChild(ReferralElement)
            Next
        End If
        Return RootElement
    End Function

    ''' <summary>
    ''' The Family element asks for classes across all members, deceased ones included; a
    ''' Participant element asks for that member only. Each class's subject comes from a separate
    ''' topic lookup. Nothing comes back when there are no classes.
    ''' </summary>
    Private Function BuildCarePlanNutritionEducationContactsElement(ByVal parentElement As XmlElement, ByVal parentID As Integer) As XmlElement
        Dim RootElement As XmlElement = Nothing
        Dim individualIDlist = New List(Of Integer)
        For Each iVidual In Me.AllIndividuals
            individualIDlist.Add(iVidual.ID)
        Next
        Dim necdList As IList(Of NutritionEducationContactDetail) = Nothing
        If parentElement.Name.Contains("Family") Then
            necdList = NutritionEducationContactDetail.GetNutritionEducationContactDetailsByFamily(individualIDlist)
        ElseIf parentElement.Name.Contains("Participant") Then
            necdList = NutritionEducationContactDetail.GetNutritionEducationContactDetailsByIndividual(parentID)
        End If
        If necdList IsNot Nothing AndAlso necdList.Count > 0 Then
            For Each necd In necdList
                If RootElement Is Nothing Then
                    RootElement = parentElement.OwnerDocument.CreateElement("NutritionEducationClasses")
                End If
                Dim necdElement As XmlElement = parentElement.OwnerDocument.CreateElement("NutritionEducationClass")
                Dim attr As String = String.Empty

                Dim nedt_Subject As NutritionEducationTopic = NutritionEducationContactDetail.GetNutritionEducationTopic(necd.ID)
                If nedt_Subject IsNot Nothing Then
                    attr = nedt_Subject.Subject
                End If
                necdElement.SetAttribute("Subject", attr)

                attr = String.Empty
                If necd.NutritionEducationTopicMethod IsNot Nothing Then
                    attr = necd.NutritionEducationTopicMethod.Method.Name
                End If
                necdElement.SetAttribute("Method", attr)

                attr = String.Empty
                If necd.NutritionEducationStatus IsNot Nothing Then
                    attr = necd.NutritionEducationStatus.Name
                End If
                necdElement.SetAttribute("Status", attr)

                RootElement.AppendChild(necdElement)
            Next
        End If
        Return RootElement
    End Function

    ''' <summary>
    ''' Always returns the element, with one NutritionRiskFactor per detail that has a risk factor.
    ''' Code and Description are empty when the factor has no risk code.
    ''' </summary>
    Private Function BuildCarePlanNutritionRiskFactorsElement(ByVal parentElement As XmlElement, ByVal parentID As Integer, ByVal _Certification As Certification) As XmlElement
        Dim RootElement As XmlElement = parentElement.OwnerDocument.CreateElement("NutritionRiskFactors")
        Dim riskDetailContacts As IList(Of RiskContactDetail) = _Certification.RiskContact.RiskContactDetails

        For Each riskDetail In riskDetailContacts
            If riskDetail IsNot Nothing AndAlso riskDetail.RiskFactor IsNot Nothing Then

                Dim CodeText As String = String.Empty
                Dim Description As String = String.Empty
                If riskDetail.RiskFactor.RiskCode IsNot Nothing Then
                    CodeText = riskDetail.RiskFactor.RiskCode.DisplayRiskCode
                    Description = riskDetail.RiskFactor.RiskCode.Description
                End If
                Dim riskCodeElement As XmlElement = parentElement.OwnerDocument.CreateElement("NutritionRiskFactor")
                riskCodeElement.SetAttribute("Code", CodeText)
                riskCodeElement.SetAttribute("Description", Description)
                RootElement.AppendChild(riskCodeElement)
            End If

        Next

        Return RootElement
    End Function

    ''' <summary>
    ''' HomelessStatus and MigrantStatus are always written, and are empty when unset. WaterSupply,
    ''' FosterCare and SmokerInHouseHold appear only when the family has assessment history, and
    ''' then come from its latest contact.
    ''' </summary>
    Private Function BuildCarePlanFamilyEcoSocialElement(ByVal parentElement As XmlElement, ByVal parentID As Integer) As XmlElement
        Dim FamilyEcoSocialElement As XmlElement = parentElement.OwnerDocument.CreateElement("FamilyEcoSocial")
        Dim attr As String = String.Empty
        If HomelessStatus IsNot Nothing Then
            attr = HomelessStatus.Name
        End If
        FamilyEcoSocialElement.SetAttribute("HomelessStatus", attr)

        attr = String.Empty
        If MigrantStatus IsNot Nothing Then
            attr = MigrantStatus.Name
        End If
        FamilyEcoSocialElement.SetAttribute("MigrantStatus", attr)

        Dim SourceOfDrinkingWater As String = String.Empty
        Dim isSmokerInHouse As Boolean? = False
        ' GetFamilyAssessmentContactHistory returns Nothing for a family whose ID is 0, so this
        ' needs a saved family.
        Dim l_AssesmentContactHistory As IList(Of FamilyAssessmentContact) = Me.GetFamilyAssessmentContactHistory()
        If l_AssesmentContactHistory.Count > 0 Then

            Dim FamilyAssessmentContact = l_AssesmentContactHistory.OrderBy(Function(contact) contact.ContactDate).LastOrDefault
            If FamilyAssessmentContact IsNot Nothing Then

                SourceOfDrinkingWater = String.Empty
                With FamilyAssessmentContact
                    ' The ID as text is the fallback; it is replaced by the name of the matching
                    ' configured water source when one exists. A missing smoker answer counts as
                    ' false.
                    SourceOfDrinkingWater = .SourceOfDrinkingWaterID.ToString()
                    For Each source As SourceOfDrinkingWater In Configuration.Current.SourcesOfDrinkingWater
                        If source.ID = .SourceOfDrinkingWaterID Then
                            SourceOfDrinkingWater = source.Name
                            Exit For
                        End If

                    Next


                    isSmokerInHouse = False 'Default to FALSE
                    If (.HasSmokerInHouse.HasValue) Then isSmokerInHouse = .HasSmokerInHouse

                End With
            End If
            FamilyEcoSocialElement.SetAttribute("WaterSupply", SourceOfDrinkingWater)
            FamilyEcoSocialElement.SetAttribute("FosterCare", Me.IsFoster.ToString().ToLower)
            FamilyEcoSocialElement.SetAttribute("SmokerInHouseHold", isSmokerInHouse.ToString.ToLower)
        End If
        Return FamilyEcoSocialElement
    End Function

    ''' <summary>
    ''' Chooses family or member statements by the parent element name, like the goals helper. Each
    ''' Statement holds the summary as text, plus Date and EnteredBy attributes. Nothing comes back
    ''' when there are no statements.
    ''' </summary>
    Private Function BuildCarePlanStatementsElement(ByVal parentElement As XmlElement, ByVal parentID As Integer) As XmlElement
        Dim RootElement As XmlElement = Nothing
        Dim statement As New CarePlanStatement
        Dim anCarePlanStatements As IList(Of CarePlanStatement) = Nothing
        If parentElement.Name.Contains("Family") Then
            anCarePlanStatements = statement.GetFamCarePlanStatements(parentID)
        ElseIf parentElement.Name.Contains("Participant") Then
            anCarePlanStatements = statement.GetIndCarePlanStatements(parentID)
        End If
        If anCarePlanStatements IsNot Nothing AndAlso anCarePlanStatements.Count > 0 Then
            RootElement = parentElement.OwnerDocument.CreateElement("CarePlanStatements")
            For Each c_Statement In anCarePlanStatements
                Dim StatementElement As XmlElement = parentElement.OwnerDocument.CreateElement("Statement")
                RootElement.AppendChild(StatementElement)
                Dim containerElement As XmlText = parentElement.OwnerDocument.CreateTextNode(c_Statement.SummaryStatement)
                StatementElement.AppendChild(containerElement)
                StatementElement.SetAttribute("Date", c_Statement.StatementDate.ToString("yyyy-MM-dd"))
                StatementElement.SetAttribute("EnteredBy", c_Statement.EnteredBy)
            Next
        End If
        Return RootElement
    End Function

#End Region

    ''' <summary>
    ''' Loads a family by numeric ID through the family data service; the overload below looks it up
    ''' by WICID.
    ''' </summary>
    Public Shared Function GetFamily(ByVal FamilyID As Integer) As Family
        Return DataServicesFactory.GetFamilyDataservice.GetFamily(FamilyID)
    End Function

    ''' <summary>
    ''' Gets a family based upon the WICID provided.
    ''' </summary>
    ''' <param name="WICID">The WICID to search for.</param>
    ''' <returns>Family or Nothing</returns>
    ''' <remarks></remarks>
    Public Shared Function GetFamily(ByVal WICID As String) As Family
        Return DataServicesFactory.GetFamilyDataservice.GetFamilyByWICID(WICID)
    End Function

    ''' <summary>
    ''' Gets the family currently associated with the app user passed in.
    ''' </summary>
    ''' <param name="AppUserID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFamilyByAppUserID(ByVal AppUserID As Integer) As Family
        Return DataServicesFactory.GetFamilyDataservice.GetFamilyByAppUserID(AppUserID)
    End Function

    Public Shared Function GetFamilyByIndividualId(ByVal IndividualId As Integer) As Family
        Return DataServicesFactory.GetFamilyDataservice.GetFamilyByIndividualId(IndividualId)
    End Function

    Public Shared Function IsFamilyAssociatedWithAppUser(ByVal FamilyID As Integer, ByRef AppUserName As String) As Boolean
        Return DataServicesFactory.GetFamilyDataservice.IsFamilyAssociatedWithAppUser(FamilyID, AppUserName)
    End Function

    Public Shared Function GetParentGuardianCareTaker(ByVal PGCID As Integer) As ParentGuardianCareTaker
        Return DataServicesFactory.GetFamilyDataservice.GetParentGuardianCareTaker(PGCID)
    End Function

    ''' <summary>
    ''' Assigning to the function name sets its return value.
    ''' </summary>
    Public Function GetFoodLastUseDateForFamily() As Date?
        Dim l_FamvilyID As Integer = Me.ID
        GetFoodLastUseDateForFamily = FoodInstrument.GetLastUseDateForFamily(l_FamvilyID)
    End Function

    Public Shared Function GetAddress(ByVal AddressID As Integer) As Address
        Return DataServicesFactory.GetFamilyDataservice.GetAddress(AddressID)
    End Function

    ''' <summary>
    ''' False asks for the physical address, the same flag UpdatePhysicalAddress passes;
    ''' GetCurrentMailingAddress passes True.
    ''' </summary>
    Public Function GetCurrentPhysicalAddress() As Address
        Dim phyAddress As Address = Nothing
        phyAddress = DataServicesFactory.GetFamilyDataservice().GetCurrentAddress(Me.ID, False)
        GetCurrentPhysicalAddress = phyAddress
    End Function
    Public Function GetCurrentMailingAddress() As Address
        Dim mailAddress As Address = Nothing
        mailAddress = DataServicesFactory.GetFamilyDataservice().GetCurrentAddress(Me.ID, True)
        GetCurrentMailingAddress = mailAddress
    End Function

    Public Shared Function GetProxy(ByVal ProxyID As Integer) As Proxy

        Return DataServicesFactory.GetFamilyDataservice.GetProxy(ProxyID)
    End Function

    Public Shared Function GetTelephone(ByVal PhoneID As Integer) As Phone
        Return DataServicesFactory.GetFamilyDataservice.GetTelephone(PhoneID)
    End Function

    Public Shared Function GetIndividuals(ByVal familyID As Integer) As IList(Of Individual)
        Return DataServicesFactory.GetFamilyDataservice.GetIndividuals(familyID)
    End Function

    Public Shared Function GetStateAgencyIDListByFamilyWICID(ByVal FamilyWICIDList As List(Of String)) As List(Of Tuple(Of String, Integer))
        Return DataServicesFactory.GetFamilyDataservice.GetStateAgencyIDListByFamilyWICID(FamilyWICIDList)
    End Function

    ''' <summary>
    ''' ID &lt;&gt; Nothing compares an Integer with 0, so a family with ID 0 gets Nothing rather
    ''' than an empty list.
    ''' </summary>
    Public Function GetFamilyAssessmentContactHistory() As List(Of FamilyAssessmentContact)
        If ID <> Nothing Then
            Dim l_FamilyContacts As ICertificationDataService = DataServicesFactory.GetCertificationDataService()
            Return l_FamilyContacts.GetFamilyAssessmentContactHistory(Me.ID)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Saves a new family to the database.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Each telephone object saved will have the ID set, and the auto-generated WICID for the family will be in the WicId variable, if successful.</remarks>
    Public Function SaveNew() As Boolean
        Dim PhoneIDs As New List(Of Int32)
        Dim WicId As String = Nothing
        ' ParentGuardian1 must be set, because its ID is read. A missing second guardian,
        ' caretaker or proxy is sent as 0. The service returns the new family ID, fills WicId and
        ' fills PhoneIDs through the ByRef arguments.
        Dim newFamilyId As Integer = DataServicesFactory.GetFamilyDataservice().CreateFamily(Me, WicId, m_ParentGuardian1.ID, If(m_ParentGuardian2 Is Nothing, 0, m_ParentGuardian2.ID), If(m_CareTaker Is Nothing, 0, m_CareTaker.ID), If(m_Proxy1 Is Nothing, 0, m_Proxy1.ID), If(m_Proxy2 Is Nothing, 0, m_Proxy2.ID), PhoneIDs)
        If newFamilyId > 0 Then

            Me.ID = newFamilyId
            Me.WicId = WicId

            If PhoneIDs.Count > 0 Then
                ' IDs are written by position, so PhoneIDs must follow the order of m_Telephones
                ' and hold at least as many entries. The primary ID is refreshed from the
                ' IsPrimary flags.
                For pCount As Integer = 0 To m_Telephones.Count - 1
                    m_Telephones(pCount).ID = PhoneIDs(pCount)
                    If m_Telephones(pCount).IsPrimary Then
                        m_PrimaryTelephoneID = m_Telephones(pCount).ID
                    End If
                Next
            End If
            ' The new family starts with an empty member list. Reads after this reload from Cache
            ' under the new ID.
            m_AllIndividuals = New List(Of Individual)
            ' Addresses are saved after ID is set, because AddPhysicalAddress and
            ' AddMailingAddress send this family's ID.
            If m_PhysicalAddress IsNot Nothing Then
                AddPhysicalAddress(m_PhysicalAddress)
            End If
            If m_MailingAddress IsNot Nothing Then
                AddMailingAddress(m_MailingAddress)
            End If
            Return True
        Else
            Return False
        End If


    End Function

    ''' <summary>
    ''' Saves a new family to the database from Phalcon messages.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Each telephone object saved will have the ID set, and the auto-generated WICID for the family will be in the WicId variable, if successful.</remarks>
    Public Function SaveNewFromPhalcon(ByVal MessageControlID As String,
                                       ByVal Individuals As List(Of Individual),
                                       ByVal IdentificationProofDocuments As Dictionary(Of String, Integer),
                                       ByRef IndividualIDsAddedToCallList As List(Of Integer),
                                       ByVal ChrNumber As String) As Boolean
        ' Packs the family, its addresses, the participants and the proof document IDs into one
        ' PhalconFamilyData for a single CreateFamilyFromPhalcon call.
        Dim PFD As New PhalconFamilyData
        PFD.Family = Me
        PFD.MessageControlID = MessageControlID
        PFD.PhysicalAddress = m_PhysicalAddress
        PFD.MailingAddress = m_MailingAddress
        PFD.Participants = Individuals
        PFD.IdentificationProofDocumentIDs = IdentificationProofDocuments
        PFD.CHRNumber = ChrNumber

        Dim familyData As PhalconNewFamilyDataResponse = DataServicesFactory.GetFamilyDataservice().CreateFamilyFromPhalcon(PFD)

        If familyData IsNot Nothing Then

            ' Response IDs are copied back: the family ID and WICID, the guardian IDs, and by
            ' position the phone IDs and each participant's individual ID, participant ID and
            ' application. The response lists must therefore follow the order of Telephones and
            ' Individuals.
            Me.ID = familyData.FamilyID
            Me.WicId = familyData.WICID
            m_ParentGuardian1.ID = familyData.ParentGuardian1ID
            If Me.m_ParentGuardian2 IsNot Nothing Then
                m_ParentGuardian2.ID = familyData.ParentGuardian2ID
            End If


            If familyData.TelephoneIDs.Count > 0 Then
                For pCount As Integer = 0 To m_Telephones.Count - 1
                    m_Telephones(pCount).ID = familyData.TelephoneIDs(pCount)
                    If m_Telephones(pCount).IsPrimary Then
                        m_PrimaryTelephoneID = m_Telephones(pCount).ID
                    End If
                Next
            End If
            ' The member list is rebuilt from the participants in response order, and each one
            ' gets this family's ID.
            m_AllIndividuals = New List(Of Individual)

            For i As Integer = 0 To familyData.IndividualIDs.Count - 1
                PFD.Participants(i).FamilyID = Me.ID
                PFD.Participants(i).ID = familyData.IndividualIDs(i)
                PFD.Participants(i).ParticipantID = familyData.ParticipantIDs(i)
                PFD.Participants(i).Application = familyData.Applications(i)
                m_AllIndividuals.Add(PFD.Participants(i))
            Next

            ' An address ID is written only when it is positive, and the matching address object
            ' must then exist.
            If familyData.PhysicalAddressID > 0 Then
                m_PhysicalAddress.ID = familyData.PhysicalAddressID
            End If

            If familyData.MailingAddressID > 0 Then
                m_MailingAddress.ID = familyData.MailingAddressID
            End If

            ' The IDs added to the call list go back to the caller through the ByRef argument.
            IndividualIDsAddedToCallList = familyData.IndividualIDsAddedToCallList

            Return True
        Else
            Return False
        End If


    End Function

    ''' <summary>
    ''' Builds one request per living foster child, keyed by the individual, and at most one
    ''' family-level request, keyed by the family ID, for all other living members. Example: a
    ''' foster child, a child and a woman give two requests, the foster one and one family request
    ''' raised at the child.
    ''' </summary>
    Public Sub CreateOrUpdateEBA()
        Dim OneChildAlreadyAdded = False
        Dim requests As List(Of EBTUpdateEBARequest) = New List(Of EBTUpdateEBARequest)
        If LivingIndividuals IsNot Nothing Then
            For Each individual As Individual In LivingIndividuals
                If individual.IsFosterChild Then
                    Dim request = DataServicesFactory.GetFoodDataService().CreateNewEBTUpdateEBARequest(ClinicID, True, Nothing, individual.ID, Nothing)
                    requests.Add(request)
                ElseIf Not (OneChildAlreadyAdded) Then
                    Dim request = DataServicesFactory.GetFoodDataService().CreateNewEBTUpdateEBARequest(ClinicID, True, ID, Nothing, Nothing)
                    requests.Add(request)
                End If
                ' The flag turns True at the first non-foster member, so later non-foster members
                ' add no request.
                OneChildAlreadyAdded = OneChildAlreadyAdded Or (Not individual.IsFosterChild)
            Next
        End If
        CreateOrUpdateEBA(requests)

    End Sub
    ''' <summary>
    ''' Passes each request to the single-request overload through the ParallelExecute extension and
    ''' returns the responses it gives back.
    ''' </summary>
    Public Shared Function CreateOrUpdateEBA(ByVal requests As List(Of EBTUpdateEBARequest)) As List(Of EBTResponseMessage)
        Return requests.ParallelExecute(Function(request) CreateOrUpdateEBA(request))
    End Function
    ''' <summary>
    ''' Sends one request through the food data service.
    ''' </summary>
    Public Shared Function CreateOrUpdateEBA(ByVal request As EBTUpdateEBARequest) As EBTResponseMessage
        Return DataServicesFactory.GetFoodDataService().CreateOrUpdateEBA(request)
    End Function

    ''' <summary>
    ''' Removes the current family from the database, and all records of its members (individual, woman, child, application, certification).
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DeleteFamily() As Boolean
        Return DataServicesFactory.GetFamilyDataservice.DeleteFamily(ID)
    End Function

    ''' <summary>
    ''' Adds the specified parent guardian 2 to the current family. 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>This will set the ID on the ParentGuardian2 object provided, as well as set the reference to that object. 
    ''' If unsuccessful, returns FALSE and does not set the on Family or ParentGuardian objects.</remarks>
    Public Function AddParentGaurdian2(ByVal ParentGuardian2 As ParentGuardianCareTaker) As Boolean
        Dim NewParentGuardian2ID As Integer = DataServicesFactory.GetFamilyDataservice.AddParentGaurdian2(Me.ID, ParentGuardian2)
        If NewParentGuardian2ID > 0 Then
            ParentGuardian2.ID = NewParentGuardian2ID
            Me.m_ParentGuardian2 = ParentGuardian2
            Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' Adds the specified care taker to the current family. 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>This will set the ID on the CareTaker object provided, as well as set the reference to that object. 
    ''' If unsuccessful, returns FALSE and does not set the on Family or CareTaker objects.</remarks>
    Public Function AddCareTaker(ByVal CareTaker As ParentGuardianCareTaker) As Boolean
        Dim NewCareTakerID As Integer = DataServicesFactory.GetFamilyDataservice.AddCareTaker(Me.ID, CareTaker)
        If NewCareTakerID > 0 Then
            CareTaker.ID = NewCareTakerID
            Me.m_CareTaker = CareTaker
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Adds the specified physical to the current family. 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>This will set the ID on the physical address object provided, as well as set the reference to that object. 
    ''' If unsuccessful, returns FALSE and does not set the PhysicalAddress object on this Family object.</remarks>
    Public Function AddPhysicalAddress(ByVal Address As Address) As Boolean
        ' Goes through the PhysicalAddress setter, which only stores the object.
        Dim NewAddressID As Integer = DataServicesFactory.GetFamilyDataservice.AddPhysicalAddress(Me.ID, Address)
        If NewAddressID > 0 Then
            Address.ID = NewAddressID
            Me.PhysicalAddress = Address
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Adds the specified mailing address to the current family. 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>This will set the ID on the mailing address object provided, as well as set the reference to that object. 
    ''' If unsuccessful, returns FALSE and does not set the MailingAddress object on this Family object.</remarks>
    Public Function AddMailingAddress(ByVal Address As Address) As Boolean
        Dim NewAddressID As Integer = DataServicesFactory.GetFamilyDataservice.AddMailingAddress(Me.ID, Address)
        If NewAddressID > 0 Then
            Address.ID = NewAddressID
            ' The MailingAddress setter here also sets IsMailingAddressDifferent to True.
            Me.MailingAddress = Address
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Adds a telephone to the current family, or updates the existing one if the telephone ID was previously set.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>This will set the ID on the telephone object provided. 
    ''' If unsuccessful, returns FALSE.</remarks>
    Public Function AddOrUpdateTelephone(ByVal Telephone As Phone) As Boolean
        ' Any positive result is taken as the phone's ID, whether the phone was added or updated.
        Dim result As Integer = DataServicesFactory.GetFamilyDataservice.AddOrUpdateTelephone(Me.ID, Telephone)
        If result > 0 Then
            Telephone.ID = result
            Return True
        End If
        Return False
    End Function

    Public Function GetAdjunctDetailsForAllIndividualsInFamily() As IList(Of AdjunctDetail)
        Return DataServicesFactory.GetCertificationDataService().GetAdjunctDetailsForAllIndividualsInFamily(Me.ID)
    End Function

    Public Function UpdateFamilyDetailsOnSaveNewParticipants() As Boolean
        Return DataServicesFactory.GetFamilyDataservice.UpdateFamilyDetailsOnSaveNewParticipants(Me.ID)
    End Function

    ''' <summary>
    ''' Updates the meta info for the family.
    ''' </summary>
    ''' <remarks>Returns TRUE if the update is aparently successful. FALSE means there was an error.</remarks>
    Public Function UpdateBasicInfo() As Boolean

        ' Sends the cached lookup objects, not the ID properties. A lookup set only through its ID
        ' is included once its object getter has been read or its object setter used.
        Return DataServicesFactory.GetFamilyDataservice.UpdateBasicInfo(Me.ID, m_WicId, m_HomelessStatus, m_MigrantStatus, m_MilitaryStatus, m_EmailAddress, m_IsConfidentiality, m_LanguageRead, m_LanguageSpoken, m_IsInterpreterNeeded, m_IsSignLanguageInterpreterNeeded, m_VoterRegistration, m_ResidenceProof, m_IsFoster, m_IsProxyRefused, Me.CommentThreadID, m_PreferredMethodOfContact)
    End Function
    Public Function UpdateResidenceProofforFamily() As Boolean
        ' Sends lkResidenceProofID, so no resolved ResidenceProof object is needed.
        Return DataServicesFactory.GetCertificationDataService().UpdateResidenceProofforFamily(Me.ID, Me.lkResidenceProofID)
    End Function
    ''' <summary>
    ''' Updates the meta info for parent guardian 1.
    ''' </summary>
    ''' <remarks>Returns TRUE if the update is aparently successful. FALSE means there was an error.</remarks>
    Public Function UpdateParentGuardian1() As Boolean
        Return DataServicesFactory.GetFamilyDataservice.UpdateParentGuardian(m_ParentGuardian1)
    End Function

    ''' <summary>
    ''' Updates the meta info for parent guardian 2.
    ''' </summary>
    ''' <remarks>Returns TRUE if the update is aparently successful. FALSE means there was an error.</remarks>
    Public Function UpdateParentGuardian2() As Boolean
        Return DataServicesFactory.GetFamilyDataservice.UpdateParentGuardian(m_ParentGuardian2)
    End Function

    ''' <summary>
    ''' Updates the meta info for a caretaker.
    ''' </summary>
    ''' <remarks>Returns TRUE if the update is aparently successful. FALSE means there was an error.</remarks>
    Public Function UpdateCareTaker() As Boolean
        Return DataServicesFactory.GetFamilyDataservice.UpdateParentGuardian(m_CareTaker)
    End Function

    ''' <summary>
    ''' Updates the meta info for the Physical Address.
    ''' </summary>
    ''' <remarks>Returns an integer representing the number of rows affected. Non-positive means there was an error.</remarks>
    Public Function UpdatePhysicalAddress() As Int32
        ' False selects the physical address here; UpdateMailingAddress passes True.
        Return DataServicesFactory.GetFamilyDataservice().UpdateAddress(Me.ID, False, m_PhysicalAddress)
    End Function

    ''' <summary>
    ''' Updates the meta info for the Mailing Address.
    ''' </summary>
    ''' <remarks>Returns an integer representing the number of rows affected. Non-positive means there was an error.</remarks>
    Public Function UpdateMailingAddress() As Int32
        Return DataServicesFactory.GetFamilyDataservice.UpdateAddress(Me.ID, True, m_MailingAddress)
    End Function

    ''' <summary>
    ''' Updates the meta info for all the telephone objects in this family's collection.
    ''' </summary>
    ''' <remarks>Returns TRUE if successful. FALSE otherwise. If TRUE, all Telephone objects in this family's list of telephones will have a valid ID.</remarks>
    Public Function UpdateTelephones() As Boolean
        ' Need to find the position of the Primary phone in the collection.
        Dim primaryPhoneIndex As Integer = -1
        ' The primary phone is located by reference. This gives its index in Telephones, or -1
        ' when there is no primary or it is not in the list.
        If PrimaryTelephone IsNot Nothing Then
            For phoneIndex As Integer = 0 To Telephones.Count - 1
                If Telephones(phoneIndex) Is PrimaryTelephone Then
                    primaryPhoneIndex = phoneIndex
                    Exit For
                End If
            Next
        End If

        Dim PhoneIDs As New List(Of Int32)
        Dim result As Boolean = DataServicesFactory.GetFamilyDataservice.UpdateTelephones(Me.ID, Telephones, primaryPhoneIndex, PhoneIDs)

        If result Then
            If PhoneIDs.Count > 0 Then
                For pCount As Integer = 0 To m_Telephones.Count - 1
                    ' Returned IDs are written by position, as in SaveNew.
                    m_Telephones(pCount).ID = PhoneIDs(pCount)
                Next
            End If
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Update the Primary Telephone ID for family
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>This sets the Primary Telephone Object on the family. 
    ''' If unsuccessful, returns FALSE and Primary Telephone object on family remains unchanged </remarks>
    Public Function UpdatePrimaryTelephone(ByVal PhoneID As Integer) As Boolean
        ' Once the store accepts the change, the listed phone with that ID becomes primary by
        ' writing the field directly, so PrimaryTelephoneID and the IsPrimary flags are left as
        ' they were. A phone missing from the local list gives False even though the store was
        ' updated.
        If DataServicesFactory.GetFamilyDataservice.UpdatePrimaryTelephone(Me.ID, PhoneID) Then
            Dim PhoneObj = m_Telephones.Where(Function(_Ph) _Ph.ID = PhoneID).FirstOrDefault()
            If PhoneObj IsNot Nothing Then
                Me.m_PrimaryTelephone = PhoneObj
                Return True
            End If
            Return False
        End If
        Return False
    End Function

    Public Function UpdateFamily(Optional ByVal UpdatePhoneNumbers As Boolean = True) As Boolean
        Return DataServicesFactory.GetFamilyDataservice.UpdateFamily(Me, UpdatePhoneNumbers)
    End Function

    Public Function UpdateFamilyFromPhalcon(familyData As PhalconFamilyData) As Boolean
        Return DataServicesFactory.GetFamilyDataservice.UpdateFamilyFromPhalcon(familyData)
    End Function

    Public Function DeletePhysicalAddress() As Boolean
        If DataServicesFactory.GetFamilyDataservice.DeletePhysicalAddress(Me.ID) Then
            ' The local value is cleared only after the store reports success; the guardian,
            ' caretaker and mailing address deletes below follow the same rule.
            PhysicalAddress = Nothing
            Return True
        End If
        Return False
    End Function

    Public Function DeleteMailingAddress() As Boolean
        If DataServicesFactory.GetFamilyDataservice.DeleteMailingAddress(Me.ID) Then
            ' Assigning Nothing takes the MailingAddress setter's Nothing branch, and
            ' IsMailingAddressDifferent keeps its value.
            MailingAddress = Nothing
            Return True
        End If
        Return False
    End Function

    Public Function DeleteParentGuardian2() As Boolean
        If DataServicesFactory.GetFamilyDataservice.DeleteParentGuardian2(Me.ID) Then
            ParentGuardian2 = Nothing
            Return True
        End If
        Return False
    End Function

    Public Function DeleteCareTaker() As Boolean
        If DataServicesFactory.GetFamilyDataservice.DeleteCareTaker(Me.ID) Then
            CareTaker = Nothing
            Return True
        End If
        Return False
    End Function

    Public Function DeleteTelephone(ByVal PhoneID As Integer) As Boolean
        ' Returns True once the store deletes the phone, whether or not a local phone had that ID.
        ' A local match is removed through RemoveTelephoneObject, which also clears the primary
        ' when needed.
        If DataServicesFactory.GetFamilyDataservice.DeleteTelephone(Me.ID, PhoneID) Then
            Dim PhoneObj = m_Telephones.Where(Function(_Ph) _Ph.ID = PhoneID).FirstOrDefault()
            If PhoneObj IsNot Nothing Then
                RemoveTelephoneObject(PhoneObj)
            End If
            Return True
        End If
        Return False
    End Function

    Public Function DeleteTelephones(ByVal PhoneIDs As IList(Of Integer)) As Boolean
        If DataServicesFactory.GetFamilyDataservice.DeleteTelephones(Me.ID, PhoneIDs) Then
            Dim PhoneObj As Phone
            ' Each ID is copied to a local inside the loop, so each iteration's query uses that
            ' iteration's value.
            For pCount As Integer = 0 To PhoneIDs.Count - 1
                Dim l_PhoneID As Integer = PhoneIDs(pCount)
                PhoneObj = m_Telephones.Where(Function(_Ph) _Ph.ID = l_PhoneID).FirstOrDefault()
                If PhoneObj IsNot Nothing Then
                    RemoveTelephoneObject(PhoneObj)
                End If
            Next
            Return True
        End If
        Return False
    End Function

    Public Function GetIncomeContactHistory() As List(Of IncomeHistoryItem)
        Return DataServicesFactory.GetCertificationDataService().GetIncomeContactHistoryByFamily(Me.ID)
    End Function
    Public Function GetFosterIncomeContactHistory(ByVal IndividualID As Integer) As List(Of IncomeHistoryItem)
        Return DataServicesFactory.GetCertificationDataService().GetFosterIncomeContactHistory(IndividualID)
    End Function
    Public Shared Function GetIndividual(ByVal IndividualID As Integer) As Individual
        Return DataServicesFactory.GetFamilyDataservice().GetIndividual(IndividualID)
    End Function

    Public Shared Function GetIndividualByParticipantID(ByVal ParticipantID As String) As Individual
        Return DataServicesFactory.GetFamilyDataservice().GetIndividualByParticipantId(ParticipantID)
    End Function
    Public Shared Function GetIndividualParticipantIDByID(IndividualID As Integer) As String
        Return DataServicesFactory.GetFamilyDataservice().GetIndividualParticipantIDByID(IndividualID)
    End Function

    Public Function UpdateFamilyIssuanceDay(ByVal isDisconnected As Boolean) As Boolean
        ' Needs IssuanceDay to be set; otherwise nothing is sent and False comes back.
        If IssuanceDay IsNot Nothing Then
            Return DataServicesFactory.GetFamilyDataservice.UpdateFamilyIssuanceDay(ID, IssuanceDay.Value, ClinicID, isDisconnected)
        End If
        Return False
    End Function
    Public Function UpdateFamilyIssuanceDay(ByVal UpdatedFamilyIssuanceDay As Integer, ByVal isDisconnected As Boolean) As Boolean

        ' Only a day from 1 to 31 that differs from the current IssuanceDay is stored and sent.
        ' With IssuanceDay 15, passing 15 or 32 returns False without a call, while passing 20
        ' stores 20 and sends it.
        If (UpdatedFamilyIssuanceDay >= 1 AndAlso UpdatedFamilyIssuanceDay <= 31) AndAlso (If(IssuanceDay Is Nothing, True, IssuanceDay <> UpdatedFamilyIssuanceDay)) Then
            IssuanceDay = UpdatedFamilyIssuanceDay
            Return UpdateFamilyIssuanceDay(isDisconnected)

        End If
        Return False
    End Function


    Public Shared Function UpdateOnlineFamilyStatusAndClinic(ByVal FamilyID As Integer, ByVal IndividualIDs As List(Of Integer), ByVal Mode As String, ByVal IsClinicDiferrent As Boolean, ByVal ClinicId As Integer?) As Boolean
        Return DataServicesFactory.GetFamilyDataservice.UpdateOnlineFamilyStatusAndClinic(FamilyID, IndividualIDs, Mode, IsClinicDiferrent, ClinicId)
    End Function
    Public Function UpdateIssuanceFrequency() As Boolean
        If IssuanceFrequencyID IsNot Nothing Then
            ' Refreshes the cached frequency through the setter, which reads the ID of the match.
            ' The stored ID must therefore match a configured entry before it is sent.
            IssuanceFrequency = Configuration.Current.IssuanceFrequency.Where(Function(_Item) _Item.ID = IssuanceFrequencyID).FirstOrDefault()
            Return DataServicesFactory.GetFamilyDataservice.UpdateFamilyIssuanceFrequency(ID, IssuanceFrequencyID.Value)
        End If
        Return False
    End Function
    Public Shared Function GetIndividualorNothingByParticipantId(participantId As String) As Individual
        Return DataServicesFactory.GetFamilyDataservice().GetIndividualorNothingByParticipantId(participantId)
    End Function

    Public Shared Function GetFamilyHeaderDetails(ByVal FamilyID As Integer) As FamilyHeaderDetails
        Return DataServicesFactory.GetFamilyDataservice().GetFamilyHeaderDetails(FamilyID)
    End Function

    Public Sub UpdateFamilyAuditFields()
        DataServicesFactory.GetFamilyDataservice().UpdateFamilyAuditFields(Me.ID)
    End Sub

    Public Function GetFamilyAuditDetails(ByVal FamilyID As Integer) As Tuple(Of Date, String)
        Return DataServicesFactory.GetFamilyDataservice().GetFamilyAuditDetails(FamilyID)
    End Function

    Public Function GetNextPossibleAppointmentsForIndividuals(Optional ClinicObj As Clinic = Nothing) As List(Of Tuple(Of Int32, DateTime, DateTime, Int32))
        ' Uses the current clinic when none is passed.
        Return GetNextPossibleAppointments(If(ClinicObj Is Nothing, Tormevo.Model.Clinic.Current.ID, ClinicObj.ID), Me.ID)
    End Function

    ''' <summary>
    ''' Return the scheduled appts of a Family
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetScheduledAppointmentsForIndividuals() As List(Of Appointment)
        ' Only living members are included; the same holds for the nutrition education query
        ' below.
        Dim l_IDs = Me.LivingIndividuals().Select(Function(_I) _I.ID).ToList
        Return DataServicesFactory.GetAppointmentDataService().GetScheduledAppointmentsForIndividuals(l_IDs)
    End Function

    ''' <summary>
    ''' Return the scheduled nutrition education classes of a Family
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetScheduledNutritionEducationClassForIndividuals() As List(Of NutritionEducationClass)
        Dim l_IDs = Me.LivingIndividuals().Select(Function(_I) _I.ID).ToList
        Return DataServicesFactory.GetAppointmentDataService().GetScheduledNutritionEducationClassForIndividuals(l_IDs)
    End Function

    Public Shared Function GetNextPossibleAppointments(ByVal ClinicID As Integer, ByVal FamilyID As Integer) As List(Of Tuple(Of Int32, DateTime, DateTime, Int32))
        Return DataServicesFactory.GetAppointmentDataService().GetNextPossibleAppointments(ClinicID, FamilyID)
    End Function
    Public Shared Function LookupFamilies(ByVal FamilyID As String, ByVal FirstName As String, ByVal LastName As String) As List(Of Family)
        Return DataServicesFactory.GetFamilyDataservice().LookupFamilies(FamilyID, FirstName, LastName)
    End Function
    Public Shared Function LookupWICStaff(ByVal Username As String, ByVal FirstName As String, ByVal LastName As String) As List(Of AppUser)
        Return DataServicesFactory.GetFamilyDataservice().LookupWICStaff(Username, FirstName, LastName)
    End Function
    Public Shared Function GetFamilyDataByPhalconMessageControlID(MessageControlID As String) As PhalconFamilyData
        Return DataServicesFactory.GetCommonDataservice().GetFamilyDataByPhalconMessageControlID(MessageControlID)
    End Function
    Public Shared Function SendIndividualDataToPhalcon(ByVal userName As String, ByVal Individuals As List(Of Individual), ByVal ClinicID As Integer, ByVal IndividualPhalconIDAssociation As Dictionary(Of String, String), ByVal IndividualChrNumberAssociation As Dictionary(Of String, String)) As Boolean
        Return DataServicesFactory.GetCommonDataservice().SendIndividualDataToPhalcon(userName, Individuals, ClinicID, IndividualPhalconIDAssociation, IndividualChrNumberAssociation)
    End Function
    Public Shared Function GetWicID(ByVal ID As Integer) As String
        Return DataServicesFactory.GetFamilyDataservice().GetFamilyWICID(ID)

    End Function

    Public Shared Function GetParentGuardian1FullName(ByVal FamilyID As Integer) As String
        Return DataServicesFactory.GetFamilyDataservice().GetParentGuardian1FullName(FamilyID)
    End Function

    Public Shared Function GetIDByWicID(ByVal wicID As String) As Integer
        Return DataServicesFactory.GetFamilyDataservice().GetFamilyIDByWicID(wicID)

    End Function

    Public Shared Function GetRedeemedFoodCostsByFamily(ByVal FamilyID As Integer, ByVal Individuals As List(Of Integer)) As Decimal
        Return DataServicesFactory.GetFoodDataService().CalculateTotalFoodCostInIndividualsMostRecentCertification(FamilyID, Individuals)
    End Function

    Public Shared Function SaveDuplicateIndividualStaffDecision(ByVal SelectedIndividualID As Int32?, ByVal CreatedIndividualID As Int32?, ByVal DecisionMade As String, ByVal WICStaffID As Integer) As Boolean
        Return DataServicesFactory.GetFamilyDataservice().SaveDuplicateIndividualStaffDecision(SelectedIndividualID, CreatedIndividualID, DecisionMade, WICStaffID)
    End Function

#Region " ModelBase Overrides "

#Region " Relationships "
    ''' <summary>
    ''' Created on first read as a FixupCollection wired to FixupCaseFiles, so files added to it
    ''' point back at this family. The setter moves the handler from the old collection to the new
    ''' one. A plain ICollection is stored without the handler, and assigning the same instance
    ''' changes nothing.
    ''' </summary>
    Private _CaseFiles As ICollection(Of CaseFile)
    <DataMember()> Public Overridable Property CaseFiles() As ICollection(Of CaseFile)
        Get
            If Me._CaseFiles Is Nothing Then
                Dim newCollection = New FixupCollection(Of CaseFile)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupCaseFiles
                Me._CaseFiles = newCollection
            End If
            Return Me._CaseFiles
        End Get

        Set(value As ICollection(Of CaseFile))
            If (Not ReferenceEquals(Me._CaseFiles, value)) Then
                Dim previousValue = TryCast(Me._CaseFiles, FixupCollection(Of CaseFile))

                If (previousValue IsNot Nothing) Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupCaseFiles
                End If

                Me._CaseFiles = value

                Dim newValue = TryCast(value, FixupCollection(Of CaseFile))

                If (newValue IsNot Nothing) Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupCaseFiles
                End If
            End If
        End Set
    End Property
    Private _Communications As ICollection(Of Communication)
    ''' <summary>
    ''' Same wiring as CaseFiles, using FixupCommunications.
    ''' </summary>
    Public Overridable Property Communications() As ICollection(Of Communication)
        Get

            If Me._Communications Is Nothing Then
                Dim newCollection = New FixupCollection(Of Communication)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupCommunications
                Me._Communications = newCollection
            End If
            Return Me._Communications

        End Get

        Set(value As ICollection(Of Communication))
            If (Not ReferenceEquals(Me._Communications, value)) Then
                Dim previousValue = TryCast(Me._Communications, FixupCollection(Of Communication))

                If (previousValue IsNot Nothing) Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupCommunications
                End If

                Me._Communications = value

                Dim newValue = TryCast(value, FixupCollection(Of Communication))

                If (newValue IsNot Nothing) Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupCommunications
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Added files get this family as owner. Removed files are detached only when they still point
    ''' at this family, so a file that already moved elsewhere keeps its new owner.
    ''' </summary>
    Private Sub FixupCaseFiles(ByVal sender As Object, ByVal e As Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As CaseFile In e.NewItems
                item.Family = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As CaseFile In e.OldItems
                If ReferenceEquals(item.Family, Me) Then
                    item.Family = Nothing
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same rule as FixupCaseFiles, for communications.
    ''' </summary>
    Private Sub FixupCommunications(ByVal sender As Object, ByVal e As Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each newCommunication As Communication In e.NewItems
                newCommunication.Family = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each oldCommunication As Communication In e.OldItems
                If ReferenceEquals(oldCommunication.Family, Me) Then
                    oldCommunication.Family = Nothing
                End If
            Next
        End If
    End Sub

    Public Shared Function GetAllFamiliesWithIDs(ByVal familyIds As IList(Of Integer)) As IList(Of Family)
        Return DataServicesFactory.GetFamilyDataservice().GetAllFamiliesWithIDs(familyIds)
    End Function
#End Region

#End Region

#Region " Post'00 - Additions "

    ''' <summary>
    ''' Loads the thread's comments when the ID is positive and joins their plain text with
    ''' vbNewLine. Nothing, 0 or an empty thread give an empty string.
    ''' </summary>
    Private Function GetCommentString(ByVal commentThreadID As Integer?) As String
        Dim l_commentString As String = String.Empty
        If commentThreadID.HasValue AndAlso commentThreadID.Value > 0 Then
            Dim l_Threads As List(Of Comment) = DataServicesFactory.GetCommonDataservice().GetComments(commentThreadID.Value)
            If l_Threads IsNot Nothing AndAlso l_Threads.Count > 0 Then
                l_commentString = String.Join(vbNewLine, l_Threads.Select(Function(c) c.GetPlainTextFromFlowDocument(c.Content)).ToArray())
            End If
        End If
        Return l_commentString
    End Function
#End Region

#Region " EB-4356 Convert Email Note Popup to Needs-Attention Comments"
    ''' <summary>
    ''' Returns the comment threads grouped by comment type, as the common data service supplies
    ''' them.
    ''' </summary>
    Public Shared Function GetParticipantComments(ByVal FamilyID As Integer, ByVal IndividualID As Integer, ByVal IsFosterChild As Boolean, ByVal IsIndividualChild As Boolean, ByVal CommentType As ParticipantCommentType) As Dictionary(Of ParticipantCommentType, List(Of CommentThread))
        Return DataServicesFactory.GetCommonDataservice().GetParticipantComments(FamilyID, IndividualID, IsFosterChild, IsIndividualChild, CommentType)

    End Function
#End Region

    ''' <summary>
    ''' Forwards the member IDs, each paired with an optional date, and the family ID to the
    ''' certification data service.
    ''' </summary>
    Public Shared Function GetAllIndividualHeaderDetails(ByVal IndividualIDs As List(Of Tuple(Of Integer, Date?)), ByVal FamilyID As Integer) As List(Of IndividualHeaderDetails)
        Dim l_allIndivi = DataServicesFactory.GetCertificationDataService().GetAllIndividualsHeaderDetails(IndividualIDs, FamilyID)
        Return l_allIndivi
    End Function
End Class
