' Holds one application's record: serialized ID fields for its category, status, pregnancy,
' outcome and each contact, plus unserialized navigation properties that rebuild those objects on
' demand from configuration lookups, the cache or the certification data service. Only members
' marked DataMember are serialized, so after deserialization the objects are rebuilt from the IDs.
' Most object setters copy the object's ID into its ID field, and several getters refetch from the
' cache on every read, so the ID field is what decides what a read returns. The private Process
' functions each grade one section as a Contact_Status, and NewFamilyContactStatuses gathers them
' into the dictionary exposed by NewFamilyContactStatus. Persistence goes through the AddOrUpdate,
' Save and Update methods, but ProcessBiochemical and ClearInValidBloodworkContact can also save
' the application while a status is being computed.
Imports Tormevo.Framework.Core
Imports Tormevo.Model.Lookup
Imports System.Runtime.Serialization
Imports System.Collections.Generic
<Serializable()>
<DataContract>
Partial Public Class Application
    Inherits ModelBase

#Region " Declaration "

    ''' <summary>
    ''' Zero means no individual is linked; the Individual getter loads nothing then, and the
    ''' AddOrUpdate methods compare each incoming contact's individual ID against this value.
    ''' </summary>
    Private m_IndividualID As Integer
    <DataMember()> _
    Public Property IndividualID As Integer
        Get
            Return m_IndividualID
        End Get
        Set(value As Integer)
            m_IndividualID = value
        End Set
    End Property

    ''' <summary>
    ''' Null means no category. Besides the WICCategory lookup, IsPregnant compares it with 1, and
    ''' UpdateApplicationAndWomanWICCategory reads its Value, which throws when it is null.
    ''' </summary>
    Private m_WICCategoryID As Nullable(Of Integer)
    <DataMember()> _
    Public Property WICCategoryID As Nullable(Of Integer)
        Get
            Return m_WICCategoryID
        End Get
        Set(value As Nullable(Of Integer))
            m_WICCategoryID = value
        End Set
    End Property

    Private m_WICCategory As Lookup.WICCategory
    Public Property WICCategory As Lookup.WICCategory
        Get
            ' Loads the lookup once, only when the ID is present and nonzero, since the nullable
            ' converts to True for any nonzero value. Single throws if the configured categories
            ' hold no entry, or more than one, with that ID. Changing WICCategoryID directly does
            ' not refresh an object already cached here.
            If WICCategoryID.HasValue AndAlso WICCategoryID AndAlso m_WICCategory Is Nothing Then
                m_WICCategory = (From x In Configuration.Current.WICCategories
                                Where x.ID = WICCategoryID).Single
            End If
            Return Me.m_WICCategory
        End Get
        Set(ByVal value As Lookup.WICCategory)
            Me.m_WICCategory = value
            ' A null category also clears the ID, so the getter will not reload it afterwards.
            Me.m_WICCategoryID = If(Me.m_WICCategory Is Nothing, CType(Nothing, Integer?), Me.m_WICCategory.ID)

            'Update CategoryID for individual
            If TypeOf m_Individual Is Woman AndAlso m_WICCategoryID.HasValue Then
                ' Keeps a loaded Woman's own category in step by casting the numeric ID to the
                ' WicCategory enumeration, so the lookup IDs must match the enumeration's values.
                ' Nothing happens when the individual has not been loaded yet or is not a Woman.
                CType(m_Individual, Woman).WicCategory = CType(m_WICCategoryID.Value, Model.WicCategory)
            End If
        End Set
    End Property

    Private m_PregnancyOutcomeID As Nullable(Of Integer)
    <DataMember()> _
    Public Property PregnancyOutcomeID As Nullable(Of Integer)
        Get
            Return m_PregnancyOutcomeID
        End Get
        Set(value As Nullable(Of Integer))
            m_PregnancyOutcomeID = value
        End Set
    End Property

    Private m_ApplicationDate As DateTime
    <DataMember()> _
    Public Property ApplicationDate As DateTime
        Get
            Return m_ApplicationDate
        End Get
        Set(value As DateTime)
            m_ApplicationDate = value
        End Set
    End Property

    ''' <summary>
    ''' Status ID 1 is the value the constructor gives new applications and the value ProcessIncome
    ''' and ProcessFamilyAssessment look for on family members' applications.
    ''' </summary>
    Private m_ApplicationStatusID As Integer
    <DataMember()> _
    Public Property ApplicationStatusID As Integer
        Get
            Return m_ApplicationStatusID
        End Get
        Set(value As Integer)
            m_ApplicationStatusID = value
        End Set
    End Property

    Private m_ApplicationStatus As Lookup.ApplicationStatus
    Public Property ApplicationStatus As Lookup.ApplicationStatus
        Get
            ' Loaded once on first read. Single throws if ApplicationStatusID matches no
            ' configured status, and that includes the 0 the setter stores for a null status.
            If m_ApplicationStatus Is Nothing Then
                m_ApplicationStatus = (From x In Configuration.Current.ApplicationStatuses
                Where x.ID = ApplicationStatusID).Single
            End If
            Return Me.m_ApplicationStatus
        End Get
        Set(ByVal value As Lookup.ApplicationStatus)
            m_ApplicationStatus = value
            ' A null status stores 0, so a later read of ApplicationStatus looks up ID 0.
            m_ApplicationStatusID = If(m_ApplicationStatus Is Nothing, 0, m_ApplicationStatus.ID)
        End Set
    End Property

    Public ReadOnly Property ContactsStatus As Dictionary(Of String, Integer)
        Get
            ' Queried from the certification data service on every read by this application's ID;
            ' nothing is cached on the object.
            Dim contactStatuses As Dictionary(Of String, Integer) = DataServicesFactory.GetCertificationDataService.GetApplicationContactStatus(Me.ID)
            Return contactStatuses
        End Get
    End Property

    Public ReadOnly Property NewFamilyContactStatus As Dictionary(Of String, Integer)
        Get
            ' Computed locally on each read. For a child this runs the biochemical check, which
            ' can fetch bloodwork and save the application as a side effect.
            Return NewFamilyContactStatuses()
        End Get
    End Property

    ''' <summary>
    ''' Backs IdentityDocumentID; the IdentificationProof setter writes it either directly or
    ''' through that property.
    ''' </summary>
    Private m_IdentityProofID As Nullable(Of Integer)
    <DataMember()> _
    Public Property IdentityDocumentID As Nullable(Of Integer)
        Get
            Return m_IdentityProofID
        End Get
        Set(value As Nullable(Of Integer))
            m_IdentityProofID = value
        End Set
    End Property

    Private m_PregnancyID As Nullable(Of Integer)
    <DataMember()> _
    Public Property PregnancyID As Nullable(Of Integer)
        Get
            Return m_PregnancyID
        End Get
        Set(value As Nullable(Of Integer))
            m_PregnancyID = value
        End Set
    End Property

    Private m_AnthropometricContactID As Nullable(Of Integer)
    <DataMember()> _
    Public Property AnthropometricContactID As Nullable(Of Integer)
        Get
            Return m_AnthropometricContactID
        End Get
        Set(value As Nullable(Of Integer))
            m_AnthropometricContactID = value
        End Set
    End Property

    Private m_BloodworkContactID As Nullable(Of Integer)
    <DataMember()> _
    Public Property BloodworkContactID As Nullable(Of Integer)
        Get
            Return m_BloodworkContactID
        End Get
        Set(value As Nullable(Of Integer))
            m_BloodworkContactID = value
        End Set
    End Property

    Private m_LeadTestContactID As Nullable(Of Integer)
    <DataMember()> _
    Public Property LeadTestContactID As Nullable(Of Integer)
        Get
            Return m_LeadTestContactID
        End Get
        Set(value As Nullable(Of Integer))
            m_LeadTestContactID = value
        End Set
    End Property

    Private m_SocialContactID As Nullable(Of Integer)
    <DataMember()> _
    Public Property SocialContactID As Nullable(Of Integer)
        Get
            Return m_SocialContactID
        End Get
        Set(value As Nullable(Of Integer))
            m_SocialContactID = value
        End Set
    End Property

    Private m_DietaryContactID As Nullable(Of Integer)
    <DataMember()> _
    Public Property DietaryContactID As Nullable(Of Integer)
        Get
            Return m_DietaryContactID
        End Get
        Set(value As Nullable(Of Integer))
            m_DietaryContactID = value
        End Set
    End Property

    Private m_RiskContactID As Nullable(Of Integer)
    <DataMember()> _
    Public Property RiskContactID As Nullable(Of Integer)
        Get
            Return m_RiskContactID
        End Get
        Set(value As Nullable(Of Integer))
            m_RiskContactID = value
        End Set
    End Property

    Private m_ImmunizationContactID As Nullable(Of Integer)
    <DataMember()> _
    Public Property ImmunizationContactID As Nullable(Of Integer)
        Get
            Return m_ImmunizationContactID
        End Get
        Set(value As Nullable(Of Integer))
            m_ImmunizationContactID = value
        End Set
    End Property

    Private m_ReferralContactID As Nullable(Of Integer)
    <DataMember()> _
    Public Property ReferralContactID As Nullable(Of Integer)
        Get
            Return m_ReferralContactID
        End Get
        Set(value As Nullable(Of Integer))
            m_ReferralContactID = value
        End Set
    End Property

#Region "Ineligibility Properties"

    ''' <summary>
    ''' Plain auto-properties with no lookups. UpdateApplicationAsInEligible requires the reason and
    ''' user IDs, and the InEligibilityReason property resolves the reason ID.
    ''' </summary>
    <DataMember()>
    Public Property InEligibilityDeterminationDate As Nullable(Of Date)

    <DataMember()>
    Public Property lkInEligibilityReasonID As Nullable(Of Integer)

    <DataMember()>
    Public Property InEligibilityDeterminedByAppUserID As Nullable(Of Integer)

#End Region

    Private m_BloodworkContact As BloodworkContact
    Public Property BloodworkContact As BloodworkContact
        Get
            ' A null ID compares as Nothing, which If treats as False. With a positive ID the
            ' object is fetched from the cache on every read, replacing whatever the setter
            ' stored.
            If BloodworkContactID > 0 Then
                m_BloodworkContact = Cache.Retrieve(Of BloodworkContact)(m_BloodworkContactID.Value)
            End If
            Return Me.m_BloodworkContact
        End Get
        Set(ByVal value As BloodworkContact)
            m_BloodworkContact = value
            ' Setting Nothing leaves the ID unchanged, so the next read fetches the old contact
            ' again; ClearInValidBloodworkContact clears the ID first for that reason.
            If Not m_BloodworkContact Is Nothing Then
                m_BloodworkContactID = m_BloodworkContact.ID
            End If
        End Set
    End Property

    Private m_Individual As Individual
    Public Property Individual As Individual

        Get
            ' With a zero ID the last set value is returned, possibly Nothing. The first read
            ' loads through the family data service. Later reads refetch from the cache using the
            ' subtype of the object already held, so a Woman is fetched as a Woman and anything
            ' else as a Child.
            If Not m_IndividualID = 0 Then
                If m_Individual Is Nothing Then
                    m_Individual = DataServicesFactory.GetFamilyDataservice.GetIndividual(Me.m_IndividualID)
                ElseIf TypeOf (m_Individual) Is Woman Then
                    m_Individual = Cache.Retrieve(Of Woman)(m_IndividualID)
                Else
                    m_Individual = Cache.Retrieve(Of Child)(m_IndividualID)
                End If
                If m_Individual IsNot Nothing Then
                    ' Resets the back-reference on every read so the returned individual's
                    ' Application points at this instance.
                    m_Individual.Application = Me
                End If
            End If
            Return m_Individual
        End Get

        Set(value As Individual)
            m_Individual = value
            If m_Individual IsNot Nothing Then
                ' Setting Nothing leaves the ID unchanged, so the next read reloads the
                ' individual.
                m_IndividualID = m_Individual.ID
            End If
        End Set

    End Property


    Private m_SocialContact As SocialContact
    Public Property SocialContact As SocialContact

        Get
            ' The subtype to fetch follows the individual's type, and reading Individual may
            ' itself load the individual. The contact is refetched from the cache on each read.
            If SocialContactID.HasValue AndAlso SocialContactID.Value > 0 Then
                If TypeOf (Me.Individual) Is Child Then
                    m_SocialContact = Cache.Retrieve(Of ChildSocialContact)(m_SocialContactID.Value)
                Else
                    m_SocialContact = Cache.Retrieve(Of WomanSocialContact)(m_SocialContactID.Value)
                End If
            End If
            Return m_SocialContact
        End Get

        Set(value As SocialContact)
            m_SocialContact = value
            If Not m_SocialContact Is Nothing Then
                m_SocialContactID = m_SocialContact.ID
            End If

        End Set

    End Property

    Private m_DietaryContact As DietaryContact
    Public Property DietaryContact As DietaryContact

        Get
            If DietaryContactID.HasValue AndAlso DietaryContactID.Value > 0 Then
                ' Refetched from the cache on every read while the ID is positive.
                m_DietaryContact = Cache.Retrieve(Of DietaryContact)(DietaryContactID.Value)
            End If
            Return m_DietaryContact
        End Get

        Set(value As DietaryContact)
            m_DietaryContact = value
            If Not m_DietaryContact Is Nothing Then
                m_DietaryContactID = m_DietaryContact.ID
            End If
        End Set

    End Property

    Private m_PregnancyOutcome As PregnancyOutcome
    Public Property PregnancyOutcome As PregnancyOutcome
        Get
            ' Refetched on each read, then the outcome and the application's individual, cast to
            ' Child, are linked in both directions.
            If PregnancyOutcomeID.HasValue AndAlso PregnancyOutcomeID.Value > 0 Then
                m_PregnancyOutcome = Cache.Retrieve(Of PregnancyOutcome)(m_PregnancyOutcomeID.Value)
                If Not m_PregnancyOutcome Is Nothing Then
                    m_PregnancyOutcome.Child = CType(Individual, Child)
                    m_PregnancyOutcome.Child.PregnancyOutcome = m_PregnancyOutcome
                End If
            End If
            Return m_PregnancyOutcome
        End Get
        Set(value As PregnancyOutcome)
            m_PregnancyOutcome = value
            If Not m_PregnancyOutcome Is Nothing Then
                m_PregnancyOutcomeID = m_PregnancyOutcome.ID
            End If
        End Set
    End Property

    Private m_RiskContact As RiskContact
    Public Property RiskContact As RiskContact
        Get
            If RiskContactID.HasValue AndAlso RiskContactID.Value > 0 Then
                ' On each read the contact is refetched, and each detail's back-reference and the
                ' contact's Individual are reset, so the returned graph points at this contact and
                ' at this application's individual.
                m_RiskContact = Cache.Retrieve(Of RiskContact)(m_RiskContactID.Value)
                If Not m_RiskContact.RiskContactDetails Is Nothing AndAlso m_RiskContact.RiskContactDetails.Count > 0 Then
                    For Each _RiskContactDetail In m_RiskContact.RiskContactDetails
                        _RiskContactDetail.RiskContact = m_RiskContact
                    Next
                End If
                m_RiskContact.Individual = Me.Individual
            End If
            Return m_RiskContact
        End Get

        Set(value As RiskContact)
            ' The setter does the same linking as the getter and records the ID only for a
            ' non-null contact.
            m_RiskContact = value
            If Not m_RiskContact Is Nothing Then
                m_RiskContactID = m_RiskContact.ID
                If Not m_RiskContact.RiskContactDetails Is Nothing AndAlso m_RiskContact.RiskContactDetails.Count > 0 Then
                    For Each _RiskContactDetail In m_RiskContact.RiskContactDetails
                        _RiskContactDetail.RiskContact = m_RiskContact
                    Next
                End If
                m_RiskContact.Individual = Me.Individual
            End If
        End Set
    End Property

    Public ReadOnly Property IsHighRisk As Nullable(Of Boolean)
        Get
            ' Three-state result: Nothing when no risk contact is linked, False when it has no
            ' details, otherwise True if any detail is flagged high risk. Example: details flagged
            ' False and True give True.
            If RiskContactID.HasValue AndAlso RiskContactID.Value > 0 Then
                Return If(Me.RiskContact.RiskContactDetails.Count > 0, Me.RiskContact.RiskContactDetails.Any(Function(_RD) _RD.IsHighRisk), False)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Private m_ImmunizationContact As ImmunizationContact
    Public Property ImmunizationContact As ImmunizationContact
        Get
            ' Unlike the cache-backed contacts, this is loaded once from the data service and kept
            ' in the field until replaced.
            If m_ImmunizationContact Is Nothing AndAlso _
                ImmunizationContactID.HasValue AndAlso _
                ImmunizationContactID > 0 Then
                m_ImmunizationContact = DataServicesFactory.GetCertificationDataService.GetImmunizationContactByID(ImmunizationContactID.Value)
            End If
            Return Me.m_ImmunizationContact
        End Get
        Set(value As ImmunizationContact)
            m_ImmunizationContact = value
            If Not m_ImmunizationContact Is Nothing Then
                m_ImmunizationContactID = m_ImmunizationContact.ID
            End If
        End Set
    End Property

    Private m_Pregnancy As Pregnancy
    Public Property Pregnancy As Pregnancy
        Get
            ' A null ID compares as Nothing and skips the fetch; a positive ID refetches from the
            ' cache on each read.
            If PregnancyID > 0 Then
                m_Pregnancy = Cache.Retrieve(Of Pregnancy)(m_PregnancyID.Value)
            End If
            Return m_Pregnancy
        End Get

        Set(value As Pregnancy)
            m_Pregnancy = value
            If Not value Is Nothing Then
                PregnancyID = value.ID
            End If
        End Set

    End Property
    Public Sub ReloadPregnancy()
        ' The nullable converts to Boolean, so the reload runs only for a present, nonzero ID. The
        ' fresh copy from the data service goes through the setter, which keeps the ID in step.
        If PregnancyID Then
            Me.Pregnancy = DataServicesFactory.GetCertificationDataService().GetPregnancyByPregnancyID(Me.PregnancyID.Value)
        End If
    End Sub

    Private m_IdentificationProof As Lookup.IdentityDocument
    Public Property IdentificationProof As Lookup.IdentityDocument
        Get
            ' Loaded once; Single throws when the ID has no configured match or more than one.
            If IdentityDocumentID.HasValue AndAlso IdentityDocumentID > 0 AndAlso m_IdentificationProof Is Nothing Then
                m_IdentificationProof = (From x In Configuration.Current.IdentityDocuments
                                Where x.ID = IdentityDocumentID).Single
            End If
            Return m_IdentificationProof
        End Get
        Set(value As Lookup.IdentityDocument)
            m_IdentificationProof = value
            If Not m_IdentificationProof Is Nothing Then
                m_IdentityProofID = m_IdentificationProof.ID
            Else
                ' Clearing the object also clears the ID, so the getter makes no lookup
                ' afterwards.
                IdentityDocumentID = Nothing
            End If
        End Set
    End Property

    Private m_PregnancyProof As Lookup.ProofOfPregnancy
    Public Property ProofOfPregnancy As Lookup.ProofOfPregnancy
        Get
            ' The pregnancy's own proof takes precedence and overwrites the field; the locally set
            ' value is returned only when there is no pregnancy or it has no proof. Each read
            ' refetches the pregnancy.
            If Not Me.Pregnancy Is Nothing AndAlso Not Me.Pregnancy.ProofOfPregnancy Is Nothing Then
                Me.m_PregnancyProof = Me.Pregnancy.ProofOfPregnancy
            End If
            Return m_PregnancyProof
        End Get
        Set(value As Lookup.ProofOfPregnancy)
            m_PregnancyProof = value
        End Set
    End Property

    Private m_LeadTestContact As LeadTestContact
    Public Property LeadTestContact As LeadTestContact
        Get
            ' A null ID compares as Nothing and skips the fetch; otherwise the contact is
            ' refetched from the cache on each read.
            If LeadTestContactID > 0 Then
                m_LeadTestContact = Cache.Retrieve(Of LeadTestContact)(m_LeadTestContactID.Value)
            End If
            Return Me.m_LeadTestContact
        End Get
        Set(ByVal value As LeadTestContact)
            m_LeadTestContact = value
            If m_LeadTestContact IsNot Nothing Then
                m_LeadTestContactID = m_LeadTestContact.ID
            End If
        End Set
    End Property

    Private m_AnthropometricContact As AnthropometricContact
    Public Property AnthropometricContact As AnthropometricContact
        Get
            ' As with SocialContact, the subtype follows the individual's type and the contact is
            ' refetched on every read.
            If AnthropometricContactID.HasValue AndAlso AnthropometricContactID.Value > 0 Then
                If TypeOf (Me.Individual) Is Child Then
                    m_AnthropometricContact = Cache.Retrieve(Of ChildAnthropometricContact)(m_AnthropometricContactID.Value)
                Else
                    m_AnthropometricContact = Cache.Retrieve(Of WomanAnthropometricContact)(m_AnthropometricContactID.Value)
                End If
            End If
            Return m_AnthropometricContact
        End Get

        Set(value As AnthropometricContact)
            m_AnthropometricContact = value
            If Not m_AnthropometricContact Is Nothing Then
                m_AnthropometricContactID = m_AnthropometricContact.ID
            End If
        End Set
    End Property


    Public ReadOnly Property IsPregnant As Boolean
        Get
            ' True only when a category ID is present and equals 1.
            Return WICCategoryID.HasValue AndAlso WICCategoryID.Value = 1
        End Get
    End Property

    Public ReadOnly Property HasIDProof As Boolean
        Get
            ' Requires an identity document ID, then passes when the family has a homeless or
            ' migrant status, or when the document is not flagged as a no-proof option; an unset
            ' flag counts as proof. Example: a document flagged IsNoProof = True with neither
            ' status set gives False.
            Return IdentityDocumentID.HasValue AndAlso (Me.Individual.Family.HomelessStatus IsNot Nothing OrElse Me.Individual.Family.MigrantStatus IsNot Nothing OrElse If(Me.IdentificationProof.IsNoProof.HasValue, Not Me.IdentificationProof.IsNoProof, True))
        End Get
    End Property

    Public ReadOnly Property HasResidenceProof As Boolean
        Get
            ' The same rule applied to the family's residence proof: a recorded proof ID, then a
            ' homeless or migrant status or a proof not flagged as no-proof.
            Return Me.Individual.Family.lkResidenceProofID.HasValue AndAlso (Me.Individual.Family.HomelessStatus IsNot Nothing OrElse Me.Individual.Family.MigrantStatus IsNot Nothing OrElse If(Me.Individual.Family.ResidenceProof.IsNoProof.HasValue, Not Me.Individual.Family.ResidenceProof.IsNoProof, True))
        End Get
    End Property

    Private m_InEligibilityReason As ApplicationInEligibilityReason
    Public Property InEligibilityReason As Lookup.ApplicationInEligibilityReason
        Get
            ' Resolved only for a saved application (ID > 0) with a positive reason ID.
            ' SingleOrDefault leaves Nothing when no configured reason matches, and a found reason
            ' is kept.
            If ID > 0 AndAlso _
               m_InEligibilityReason Is Nothing AndAlso _
               lkInEligibilityReasonID IsNot Nothing AndAlso _
               lkInEligibilityReasonID > 0 Then

                m_InEligibilityReason = (From _InEligibilityReason In Configuration.Current.ApplicationInEligibilityReasons
                                         Where _InEligibilityReason.ID = lkInEligibilityReasonID.Value).SingleOrDefault
            End If
            Return m_InEligibilityReason
        End Get
        Set(ByVal value As ApplicationInEligibilityReason)
            m_InEligibilityReason = value
            ' A null reason leaves lkInEligibilityReasonID unchanged.
            If value IsNot Nothing Then
                lkInEligibilityReasonID = m_InEligibilityReason.ID
            End If
        End Set
    End Property

#End Region

#Region " Properties "

    Public ReadOnly Property Priority As PriorityLevel
        Get
            ' Picks the PriorityLevel with the smallest Priority value across the details' risk
            ' factors. Example: levels with Priority 3 and 1 yield the level with 1. Each
            ' RiskContact read here refetches the contact from the cache.
            If RiskContact IsNot Nothing AndAlso RiskContact.RiskContactDetails IsNot Nothing AndAlso RiskContact.RiskContactDetails.Count > 0 Then
                Return (From _RCD In RiskContact.RiskContactDetails
                        Order By _RCD.RiskFactor.PriorityLevel.Priority
                        Select _RCD.RiskFactor.PriorityLevel).FirstOrDefault
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Gets the total risk score of the individual.
    ''' </summary>
    Public ReadOnly Property TotalRiskScore As Nullable(Of Integer)
        Get
            If Not RiskContact Is Nothing AndAlso Not RiskContact.RiskContactDetails Is Nothing AndAlso Not RiskContact.RiskContactDetails.Count = 0 Then
                ' Details without a risk factor are skipped, and if none remain the sum is 0. No
                ' risk contact or an empty detail list gives Nothing instead.
                Return (From _Rcd In RiskContact.RiskContactDetails Where Not _Rcd.RiskFactor Is Nothing Select _Rcd.RiskFactor.RiskScore).Sum()
            Else
                Return Nothing
            End If
        End Get
    End Property

#End Region

#Region " Public Methods "

    Public Sub New()
        ' New objects get status ID 1 through the setter, so ApplicationStatusID is set too;
        ' Single throws if configuration lacks that status. CopyValuesToNew runs this constructor
        ' and then replaces the status.
        If ID = 0 Then
            ApplicationStatus = (From _AppStatus In Configuration.Current.ApplicationStatuses
                                         Where _AppStatus.ID = 1).Single
        End If
    End Sub

    Private Function NewFamilyContactStatuses() As Dictionary(Of String, Integer)
        Dim contactStatuses As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)()
        ' Keys are the section names callers look up, and values are the Contact_Status members
        ' cast to Integer. Add throws on a repeated key, so each section appears once.
        contactStatuses.Add("Family", CType(Me.ProcessFamily(), Integer))
        ' These sections are reported as Required without any evaluation.
        contactStatuses.Add("FamilyAssessment", CType(Contact_Status.Required, Integer))
        contactStatuses.Add("Anthropometrics", CType(Contact_Status.Required, Integer))
        contactStatuses.Add("Risk Factors", CType(Contact_Status.Required, Integer))
        contactStatuses.Add("Participant Demographics", CType(Contact_Status.Required, Integer))
        contactStatuses.Add("Income", CType(Contact_Status.Required, Integer))
        contactStatuses.Add("CertificationSignature", CType(Contact_Status.Required, Integer))
        contactStatuses.Add("Eco-Social", CType(Me.ProcessEcosocial(), Integer))
        contactStatuses.Add("Dietary", CType(Me.ProcessDietary(), Integer))

        ' Reading Individual here also loads m_Individual, which ProcessHealth reads directly.
        If TypeOf (Me.Individual) Is Child Then
            contactStatuses.Add("Health", CType(Me.ProcessHealth(), Integer))
            ' The biochemical check gets this application's bloodwork contact and pregnancy and
            ' the individual's earlier certifications in category I, and runs as not presumptive.
            ' It may relink or clear bloodwork and save the application.
            contactStatuses.Add("BioChemical", CType(Me.ProcessBiochemical(Me, Me.Individual, Me.BloodworkContact, Me.Pregnancy, False, Certification.GetCertificationsByIndividual(IndividualID, Model.WicCategory.I, Nothing)), Integer))
        Else
            ' Women get Required for both sections without evaluation.
            contactStatuses.Add("Health", CType(Contact_Status.Required, Integer))
            contactStatuses.Add("BioChemical", CType(Contact_Status.Required, Integer))
        End If

        Return contactStatuses
    End Function

    Private Function ProcessIncome() As Contact_Status

        Dim _Income As IncomeContact

        ' A foster child is judged on its own foster income contact; everyone else uses the
        ' family's.
        If Me.Individual.IsFosterChild Then
            _Income = Me.Individual.FosterIncomeContact
        Else
            _Income = Me.Individual.Family.IncomeContact
        End If

        ' The checks below run in order, and the first one that matches returns.
        If _Income IsNot Nothing Then
            'Exclude foster child applications from further if condition.
            If (Not Me.Individual.IsFosterChild) AndAlso _Income.Family.LivingIndividuals.Any(Function(_I) Not _I.IsFosterChild AndAlso _I.Application.ApplicationStatusID = 1 AndAlso _I.Application.ApplicationDate > _Income.ContactDate) Then
                ' Reached when a non-foster family member has a status-1 application dated after
                ' the income contact. The contact is then Required unless it is locked after
                ' certification and at least one income detail has a proof flagged as no-proof.
                If Not _Income.IsLockedAfterCertification OrElse Not _Income.IncomeDetails.Any(Function(_ICD) If(_ICD.IncomeProof IsNot Nothing AndAlso _ICD.IncomeProof.IsNoProof.HasValue, _ICD.IncomeProof.IsNoProof.Value, False)) Then Return Contact_Status.Required
            End If

            'Handles the split family scenario in which the foster child keeps the income and stays with the old family. In this case the foster child application is more recent than the mother's, which requires the foster income contact to be replaced as per application date.
            If Me.Individual.IsFosterChild AndAlso Me.ApplicationStatusID = 1 AndAlso Me.ApplicationDate > _Income.ContactDate Then Return Contact_Status.Required

            ' A migrant family must have income inside its valid period before eligibility is
            ' considered.
            If _Income.Family.lkMigrantStatusID.HasValue AndAlso _Income.Family.lkMigrantStatusID.Value > 0 AndAlso Not _Income.CheckIsIncomeWithinValidPeriod() Then
                Return Contact_Status.Required
            Else
                ' An eligible family makes the section Valid. Otherwise only a verified adjunct
                ' detail for this individual makes it Valid, and without one it is Invalid.
                If _Income.IsFamilyEligible Then
                    Return Contact_Status.Valid
                Else
                    Return If(_Income.AdjunctDetails.Count > 0 AndAlso _Income.AdjunctDetails.Any(Function(_AD) _AD.IndividualID = m_IndividualID AndAlso _AD.IsVerified), Contact_Status.Valid, Contact_Status.Invalid)
                End If
            End If
        Else
            ' No income contact at all means the section still has to be done.
            Return Contact_Status.Required
        End If
    End Function
    Private Function ProcessHealth() As Contact_Status
        ' Tests the field rather than the property, so m_Individual should already be loaded. If
        ' it is Nothing, the child branch runs and loads the individual through the property.
        If TypeOf (m_Individual) Is Woman Then
            ' PregnancyID > 0 is Nothing for a null ID, which the If operator treats as False, so
            ' no pregnancy is read.
            Dim Pregnancy As Pregnancy = If(PregnancyID > 0, Me.Pregnancy, Nothing)
            If Pregnancy Is Nothing Then
                Return Contact_Status.Required
            Else
                ' Category code P needs both a latest estimated due date and a positive
                ' pre-pregnancy weight.
                If WICCategory.CategoryCode.CompareTo("P") = 0 Then
                    If Pregnancy.LatestEDD IsNot Nothing AndAlso Pregnancy.PrePregnancyWeightInGrams > 0 Then
                        Return Contact_Status.Valid
                    Else
                        Return Contact_Status.Required
                    End If
                Else
                    ' Codes B and N need a delivery date and a positive pre-pregnancy weight. With
                    ' both present, an individual who is not categorically eligible is Invalid and
                    ' anyone else is Valid.
                    If WICCategory.CategoryCode.CompareTo("B") = 0 OrElse WICCategory.CategoryCode.CompareTo("N") = 0 Then
                        ''Checking if Woman can get benefits for Infant
                        If Pregnancy.DeliveryDate IsNot Nothing AndAlso Pregnancy.PrePregnancyWeightInGrams > 0 AndAlso Not m_Individual.IsCategorilyEligible Then
                            Return Contact_Status.Invalid
                        ElseIf Pregnancy.DeliveryDate IsNot Nothing AndAlso Pregnancy.PrePregnancyWeightInGrams > 0 Then
                            Return Contact_Status.Valid
                        Else
                            Return Contact_Status.Required
                        End If
                    End If

                End If
            End If
        Else
            Dim _Child As Child = CType(Me.Individual, Child)
            If _Child.WicCategory = Model.WicCategory.I Then
                Return Contact_Status.Required
            Else
                If PregnancyOutcomeID > 0 Then
                    If Me.PregnancyOutcome.BirthLength IsNot Nothing OrElse Me.PregnancyOutcome.BirthWeight IsNot Nothing Then
                        Return Contact_Status.Valid
                    Else
                        Return Contact_Status.NotRequired
                    End If
                Else
                    Return Contact_Status.NotRequired
                End If
            End If
        End If
    End Function

    Private Function ProcessAnthropometrics() As Contact_Status
        ' The state can waive height and weight for an individual who is absent and has a recorded
        ' presence exception; all three conditions must hold.
        If Not SystemConfiguration.Current.RequireHtWtWhenNotPhysicalyPresent AndAlso _
            Not Me.Individual.IsPhysicalPresence AndAlso _
            Me.Individual.PhysicalPresenceExReason IsNot Nothing Then
            'If the state does not require height and weight when the individual is not physically present, it is not required by State.
            Return Contact_Status.NotRequiredByState
        Else
            ' The 60-day window from IsAnthroContactWithinValidPeriod: Nothing (no contact) means
            ' Required, True means Valid and False means Invalid.
            Dim isAnthroContactValidPeriod As Boolean? = IsAnthroContactWithinValidPeriod()
            If isAnthroContactValidPeriod.HasValue Then
                Return If(isAnthroContactValidPeriod.Value, Contact_Status.Valid, Contact_Status.Invalid)
            Else
                Return Contact_Status.Required
            End If
        End If
    End Function

    ''' <summary>
    ''' Shared so callers can pass the parts explicitly, yet the validity window is still read from
    ''' Application's own BloodworkContact, while the passed BloodworkContact and Pregnancy drive
    ''' the postpartum check. The result is Required unless a branch sets otherwise. Several
    ''' branches clear the application's bloodwork link or relink a newer sample, and both of those
    ''' save the application.
    ''' </summary>
    Public Shared Function ProcessBiochemical(ByVal Application As Application, ByVal Individual As Individual, ByVal BloodworkContact As BloodworkContact, ByVal Pregnancy As Pregnancy, ByVal IsPresumptive As Boolean, Certifications As List(Of Certification)) As Contact_Status
        ' The state switch overrides every other rule.
        If SystemConfiguration.Current.RequireBiochemical = False Then
            Return Contact_Status.NotRequiredByState
        Else
            ' Absence with a recorded presence exception waives bloodwork only when the state
            ' allows it.
            If (SystemConfiguration.Current.RequireBioWhenNotPresent = False) AndAlso _
              (Individual.IsPhysicalPresence = False) AndAlso _
              (Individual.PhysicalPresenceExReason IsNot Nothing) Then
                'If the state does not require BioChemical when not physically present and if the Individual is not physically present and if the physical present exception is given for the particular Individual.
                Return Contact_Status.NotRequiredByState
            Else
                ' This is only ever Nothing or True, because IsBloodworkContactWithinValidPeriod
                ' never assigns False.
                Dim isBloodContactValidPeriod As Boolean? = Application.IsBloodworkContactWithinValidPeriod()
                Dim _contactStatus As Contact_Status = Contact_Status.Required

                If TypeOf (Individual) Is Woman Then
                    ' A woman with a sample inside the window starts as Valid.
                    If isBloodContactValidPeriod IsNot Nothing AndAlso isBloodContactValidPeriod Then
                        _contactStatus = Contact_Status.Valid

                        ' For categories B and N, with a real sample (neither deferred nor exempt)
                        ' and a known pregnancy, the sample must be collected on or after the
                        ' delivery date. An earlier sample or a missing delivery date falls back
                        ' to Required, or NotRequired when presumptive. Example: delivery on the
                        ' 10th and collection on the 8th give Required.
                        If BloodworkContact.lkDeferredReasonID Is Nothing AndAlso _
                            BloodworkContact.lkExemptReasonID Is Nothing AndAlso _
                           (Application.WICCategory.CategoryCode = Model.WicCategory.B.ToString OrElse _
                            Application.WICCategory.CategoryCode = Model.WicCategory.N.ToString) Then
                            If Pregnancy IsNot Nothing Then
                                If Pregnancy.DeliveryDate IsNot Nothing AndAlso BloodworkContact.CollectedDate.Value.Date >= Pregnancy.DeliveryDate.Value.Date Then
                                    _contactStatus = Contact_Status.Valid
                                Else
                                    _contactStatus = If(IsPresumptive, Contact_Status.NotRequired, Contact_Status.Required)
                                End If
                            End If
                        End If

                    Else
                        ' With no sample inside the window the status falls back, and the stale
                        ' link is removed, which saves the application if one was linked.
                        _contactStatus = If(IsPresumptive, Contact_Status.NotRequired, Contact_Status.Required)

                        Application.ClearInValidBloodworkContact()
                    End If

                Else

                    ' A child with a sample inside the window is Valid straight away.
                    If (Not (isBloodContactValidPeriod Is Nothing)) AndAlso (Not (isBloodContactValidPeriod = False)) Then
                        _contactStatus = Contact_Status.Valid
                    Else
                        Dim birthDate As Date = Individual.DateOfBirth
                        ' The child's current age in months selects the band below. Children aged
                        ' 60 months or more match no band and stay Required.
                        Dim childAgeInMonths As Integer = New Age(Individual.DateOfBirth).AgeInMonths
                        Dim monthsOnCollectedDate As Integer

                        ' Category I: under 9 months nothing is needed yet. From 9 months, any
                        ' sample in the child's history taken between 9 and 12 months of age
                        ' inclusive makes it NotRequired, and otherwise it stays Required.
                        If Application.WICCategory.CategoryCode = Model.WicCategory.I.ToString Then
                            If childAgeInMonths < 9 Then
                                Application.ClearInValidBloodworkContact()
                                _contactStatus = Contact_Status.NotRequired
                            Else

                                ' Fetches every sample from birth to today.
                                Dim _bwContacts As List(Of BloodworkContact) = DataServicesFactory.GetCertificationDataService.GetBloodworkContacts(Application.IndividualID, New Date?(birthDate.Date), TormevoDate.Today)

                                For Each _Contact As BloodworkContact In _bwContacts

                                    If _Contact.CollectedDate.HasValue Then
                                        monthsOnCollectedDate = New Age(birthDate, _Contact.CollectedDate.Value).AgeInMonths

                                        ' Example: a sample collected when the child was 10 months
                                        ' old falls inside 9 to 12, so the link is cleared and the
                                        ' loop stops.
                                        If monthsOnCollectedDate >= 9 AndAlso monthsOnCollectedDate <= 12 Then
                                            Application.ClearInValidBloodworkContact()
                                            _contactStatus = Contact_Status.NotRequired
                                            Exit For

                                        End If
                                    End If
                                Next

                            End If
                        ElseIf childAgeInMonths < 24 Then
                            ' Other children under 24 months: the whole history since birth is
                            ' fetched.
                            Dim _bwContacts As List(Of BloodworkContact) = DataServicesFactory.GetCertificationDataService.GetBloodworkContacts(Application.IndividualID, New Date?(birthDate.Date), TormevoDate.Today)
                            ' The most recent sample collected within the last 90 days, if there
                            ' is one.
                            Dim bestBWContact As BloodworkContact = (From _BW In _bwContacts Where _BW.CollectedDate IsNot Nothing AndAlso _BW.CollectedDate.Value >= TormevoDate.AddDays(-90).Date Order By _BW.CollectedDate Descending Select _BW).FirstOrDefault

                            If Not bestBWContact Is Nothing AndAlso bestBWContact.ID > 0 Then
                                ' Relinks and saves only when the best sample differs from the
                                ' linked one, so repeated evaluations do not save each time.
                                If Application.BloodworkContactID Is Nothing OrElse Application.BloodworkContactID <> bestBWContact.ID Then
                                    Application.BloodworkContact = bestBWContact
                                    Application.SaveApplication()
                                End If
                                _contactStatus = Contact_Status.Valid
                            Else
                                'Only old bw contacts are checked for validity
                                Dim oldBWContacts = _bwContacts.FindAll(Function(_BW) _BW.CollectedDate IsNot Nothing AndAlso _BW.CollectedDate.Value >= Individual.DateOfBirth.AddMonths(9) AndAlso _BW.CollectedDate.Value <= Individual.DateOfBirth.AddMonths(12) AndAlso DateDiff(DateInterval.Month, _BW.CollectedDate.Value, TormevoDate.Today.Date) < 6)

                                ' The old samples are those taken between 9 and 12 months of age
                                ' whose collection month is fewer than 6 calendar months before
                                ' today; a month DateDiff counts month boundaries crossed, not
                                ' whole months. If an earlier certification used a sample, the
                                ' result is Required, otherwise the link is cleared and
                                ' NotRequired. The loop continues, so the last sample decides, but
                                ' with no certifications the first sample makes it Valid.
                                If oldBWContacts IsNot Nothing AndAlso oldBWContacts.Count > 0 Then
                                    For Each _Contact As BloodworkContact In oldBWContacts

                                        If Certifications.Count > 0 Then
                                            ' A sample that any earlier certification used needs a new one.
                                            If Certifications.Any(Function(_Certification) _Certification.BloodworkContactID.HasValue AndAlso _Contact.ID = _Certification.BloodworkContactID) Then
                                                _contactStatus = Contact_Status.Required
                                            Else
                                                Application.ClearInValidBloodworkContact()
                                                _contactStatus = Contact_Status.NotRequired
                                            End If
                                        Else
                                            _contactStatus = Contact_Status.Valid
                                            Exit For
                                        End If
                                    Next
                                ElseIf _bwContacts.Any(Function(_BW) _BW.CollectedDate IsNot Nothing AndAlso _BW.CollectedDate.Value >= Individual.DateOfBirth.AddMonths(12) AndAlso DateDiff(DateInterval.Day, _BW.CollectedDate.Value, TormevoDate.Today.Date) <= 182.625) Then
                                    ' Reached when no qualifying 9-to-12-month sample exists but
                                    ' some sample taken after the first birthday is at most
                                    ' 182.625 days old.
                                    Application.ClearInValidBloodworkContact()
                                    _contactStatus = Contact_Status.NotRequired
                                End If

                            End If
                        ElseIf childAgeInMonths < 60 Then
                            ' Children from 24 to 59 months: only samples collected within the
                            ' past year are fetched.
                            Dim _bwContacts As List(Of BloodworkContact) = DataServicesFactory.GetCertificationDataService.GetBloodworkContacts(Application.IndividualID, New Date?(TormevoDate.AddYears(-1)), TormevoDate.Today)
                            ' Same choice as in the younger band: the newest sample collected
                            ' within the last 90 days.
                            Dim bestBWContact As BloodworkContact = (From _BW In _bwContacts Where _BW.CollectedDate IsNot Nothing AndAlso _BW.CollectedDate.Value >= TormevoDate.AddDays(-90).Date Order By _BW.CollectedDate Descending Select _BW).FirstOrDefault

                            If Not bestBWContact Is Nothing AndAlso bestBWContact.ID > 0 Then
                                If Application.BloodworkContactID Is Nothing OrElse Application.BloodworkContactID <> bestBWContact.ID Then
                                    Application.BloodworkContact = bestBWContact
                                    Application.SaveApplication()
                                End If
                                _contactStatus = Contact_Status.Valid
                            Else
                                For Each _BW1 As BloodworkContact In _bwContacts
                                    If _BW1.CollectedDate IsNot Nothing Then
                                        monthsOnCollectedDate = New Age(birthDate, _BW1.CollectedDate.Value).AgeInMonths

                                        ' A sample taken within 12 months of the child's current
                                        ' age with hemoglobin or hematocrit above threshold
                                        ' satisfies the requirement. Example: a child of 40 months
                                        ' with an above-threshold sample at 30 months gives 40 −
                                        ' 30 = 10 ≤ 12, so NotRequired.
                                        If childAgeInMonths - monthsOnCollectedDate <= 12 AndAlso ((_BW1.Hemoglobin IsNot Nothing AndAlso _BW1.IsHemoglobinAboveThreshold) OrElse (_BW1.Hematocrit IsNot Nothing AndAlso _BW1.IsHematocritAboveThreshold)) Then
                                            Application.ClearInValidBloodworkContact()
                                            _contactStatus = Contact_Status.NotRequired
                                            Exit For
                                        End If

                                        ' Any hemoglobin or hematocrit value within 6 months also
                                        ' satisfies it, whatever its level.
                                        If childAgeInMonths - monthsOnCollectedDate <= 6 AndAlso (_BW1.Hemoglobin IsNot Nothing OrElse _BW1.Hematocrit IsNot Nothing) Then
                                            Application.ClearInValidBloodworkContact()
                                            _contactStatus = Contact_Status.NotRequired
                                            Exit For
                                        End If
                                    End If
                                Next

                                ' With no samples in the past year the link is cleared and the
                                ' status stays Required.
                                If _bwContacts Is Nothing OrElse _bwContacts.Count = 0 Then Application.ClearInValidBloodworkContact()
                            End If
                        End If
                    End If
                End If

                Return _contactStatus
            End If
        End If
    End Function

    Private Function ProcessRisk() As Contact_Status

        ' Valid only when a linked risk contact has at least one detail.
        Return If(Me.RiskContact IsNot Nothing AndAlso Me.RiskContact.RiskContactDetails.Count > 0, Contact_Status.Valid, Contact_Status.Required)

    End Function

    Private Function ProcessDemographics() As Contact_Status
        ' Race and ethnicity come first; without both the section is Required.
        If Me.m_Individual.IndividualRaces IsNot Nothing AndAlso Me.m_Individual.Ethnicity IsNot Nothing Then
            If SystemConfiguration.Current.PendingIdentityProof OrElse Me.HasIDProof Then
                ' When configuration offers a no-proof identity document option, a document must
                ' actually be chosen. Without such an option the ID may stay empty once proof is
                ' pending or HasIDProof holds.
                If Configuration.Current.IdentityDocuments.Any(Function(_RP) _RP.IsNoProof.HasValue AndAlso _RP.IsNoProof.Value) Then
                    If Not Me.IdentityDocumentID.HasValue Then
                        Return Contact_Status.Required
                    End If
                End If
            Else
                Return Contact_Status.Required
            End If
        Else
            'If IndividualRace or Ethnicity not available return the status as required
            Return Contact_Status.Required
        End If
        Return Contact_Status.Valid
    End Function
    Private Function ProcessFamilyAssessment() As Contact_Status
        ' The family assessment belongs to the family, so one contact serves every member's
        ' application.
        Dim _FamilyAssessmentContact As FamilyAssessmentContact = Me.m_Individual.Family.FamilyAssessmentContact
        Dim isFamilyAssessmentValid As Func(Of Individual, Boolean) = Function(_I As Individual) _I.Application.ApplicationStatusID = 1 AndAlso _I.Application.ApplicationDate > _FamilyAssessmentContact.ContactDate

        ' OrElse short-circuits, so the lambda, which reads the contact's date, runs only when a
        ' contact exists. Any living member with a status-1 application dated after the assessment
        ' makes it Required.
        If _FamilyAssessmentContact Is Nothing OrElse Me.m_Individual.Family.LivingIndividuals.Any(isFamilyAssessmentValid) Then
            Return Contact_Status.Required
        Else
            Return Contact_Status.Valid
        End If
    End Function
    Private Function ProcessFamily() As Contact_Status
        Dim ContactStatus As Contact_Status = Contact_Status.Required
        Dim personalInfo As Family = Me.m_Individual.Family
        ' ParentGuardian1 must be present; its birth date decides whether voter registration is
        ' needed.
        Dim parentGaurdian As ParentGuardianCareTaker = personalInfo.ParentGuardian1
        ' True when the guardian's birth date is unknown or the guardian is at least 18 today, and
        ' False only for a known birth date whose 18th birthday is still ahead. Example: an 18th
        ' birthday 10 days from now gives DateDiff −10, so registration is not required.
        Dim isVoterRegRequired As Boolean = If(parentGaurdian.DateOfBirth Is Nothing OrElse DateDiff(DateInterval.Day, parentGaurdian.DateOfBirth.Value.AddYears(18), TormevoDate.Today.Date) < 0, Not parentGaurdian.DateOfBirth.HasValue, True)
        ' Residence passes when proof is not pending and HasResidenceProof holds, or when a
        ' residence proof ID is recorded; And and Or do not short-circuit, so HasResidenceProof is
        ' evaluated in every case. Voter registration must also be recorded whenever it is
        ' required.
        If ((Not SystemConfiguration.Current.PendingResidencyProof And Me.HasResidenceProof) Or (personalInfo.lkResidenceProofID IsNot Nothing AndAlso CType(personalInfo.lkResidenceProofID, Integer) > 0)) AndAlso _
        (Not isVoterRegRequired OrElse (personalInfo.lkVoterRegistrationID IsNot Nothing AndAlso CType(personalInfo.lkVoterRegistrationID, Integer) > 0)) Then
            ContactStatus = Contact_Status.Valid
        End If

        Return ContactStatus
    End Function

    Private Function ProcessEcosocial() As Contact_Status
        ' An eco-social contact is optional: Valid when linked and NotRequired otherwise, never
        ' Required.
        Return If(SocialContactID IsNot Nothing, Contact_Status.Valid, Contact_Status.NotRequired)
    End Function

    Private Function ProcessDietary() As Contact_Status
        ' Dietary follows the same rule as eco-social: Valid when linked, NotRequired otherwise.
        Return If(DietaryContactID IsNot Nothing, Contact_Status.Valid, Contact_Status.NotRequired)
    End Function

    Private Function ProcessCertificationSignature() As Contact_Status
        Dim certSignature = m_Individual.Family.CertificationSignature
        ' The family's signature counts only with a positive rights-and-responsibilities signature
        ' ID.
        If certSignature IsNot Nothing AndAlso certSignature.RightsandResponsibilitiesSignatureID IsNot Nothing AndAlso certSignature.RightsandResponsibilitiesSignatureID > 0 Then
            Return Contact_Status.Valid
        End If
        Return Contact_Status.Required
    End Function

    Public Sub AddOrUpdateImmunizationContact(ByVal immunizationContact As ImmunizationContact)
        ' Only sets the property in memory; nothing is persisted here.
        Me.ImmunizationContact = immunizationContact
    End Sub

    Public Function AddOrUpdateBloodworkContact(ByVal BloodworkContactObj As BloodworkContact) As Boolean

        ' Throws ArgumentException when the contact belongs to another individual.
        If BloodworkContactObj.IndividualID = Me.IndividualID Then

            ' Only the ID is stored, so the next BloodworkContact read fetches the object from the
            ' cache; the data service then records the link for this application's ID.
            Me.m_BloodworkContactID = BloodworkContactObj.ID
            Return DataServicesFactory.GetCertificationDataService.AddOrUpdateBloodworkContactForApplication(Me.ID, BloodworkContactObj.ID)
        Else
            Throw New ArgumentException("Passed Param BloodworkContact does not belong to same individual as Application")
        End If

    End Function

    Public Function AddOrUpdateLeadTestContact(ByVal LeadTestContactObj As LeadTestContact) As Boolean

        If LeadTestContactObj.IndividualID = Me.IndividualID Then

            ' Same pattern as bloodwork: store the ID, then persist the link through the data
            ' service.
            Me.m_LeadTestContactID = LeadTestContactObj.ID
            Return DataServicesFactory.GetCertificationDataService.AddOrUpdateLeadTestContactForApplication(Me.ID, LeadTestContactObj.ID)
        Else
            Throw New ArgumentException("Passed Param LeadTestContact does not belong to same individual as Application")
        End If

    End Function

    Public Function AddOrUpdateAnthropometricContact(ByVal AnthropometricContactObj As AnthropometricContact) As Boolean
        ' The owner ID is read from the subtype: ChildID for a child contact, WomanID for a
        ' woman's.
        If TypeOf (AnthropometricContactObj) Is ChildAnthropometricContact Then
            Dim _ChildAnthropometricContact As ChildAnthropometricContact = CType(AnthropometricContactObj, ChildAnthropometricContact)
            If _ChildAnthropometricContact.ChildID = Me.IndividualID Then
                Me.m_AnthropometricContactID = _ChildAnthropometricContact.ID
                ' A mismatched ChildID or WomanID falls out of the If without a Return, so the
                ' function returns False and stores nothing.
                Return DataServicesFactory.GetCertificationDataService.AddOrUpdateAnthropometricContactForApplication(Me.ID, AnthropometricContactObj.ID)
            Else
                '' Child does not belong to the same Application
            End If
        ElseIf TypeOf (AnthropometricContactObj) Is WomanAnthropometricContact Then
            Dim _WomanAnthropometricContact As WomanAnthropometricContact = CType(AnthropometricContactObj, WomanAnthropometricContact)
            If _WomanAnthropometricContact.WomanID = Me.IndividualID Then

                Me.m_AnthropometricContactID = _WomanAnthropometricContact.ID
                Return DataServicesFactory.GetCertificationDataService.AddOrUpdateAnthropometricContactForApplication(Me.ID, AnthropometricContactObj.ID)
            Else
                '' Woman does not belong to the same Application
            End If
        Else
            Throw New ArgumentException("Passed param AnthropometricContact does not belong to the same individual as application")
        End If

    End Function

    Public Function AddOrUpdatePregnancyOutcome(ByVal PregnancyOutcomeObj As PregnancyOutcome) As Boolean

        ' The outcome is matched on its ChildID, and a mismatch throws ArgumentException.
        If PregnancyOutcomeObj.ChildID = IndividualID Then
            m_PregnancyOutcomeID = PregnancyOutcomeObj.ID
            Return DataServicesFactory.GetCertificationDataService.AddOrUpdatePregnancyOutcome(Me.ID, PregnancyOutcomeObj.ID)

        Else
            Throw New ArgumentException("Passed Param PregnancyOutcome does not belong to the same Application object")
        End If

    End Function

    Public Function AddOrUpdateDietaryContact(ByVal DietaryContactObj As DietaryContact) As Boolean
        ' Records the ID locally only, with no data service call, and returns False after any
        ' match.
        If DietaryContactObj.IndividualID = IndividualID Then
            m_DietaryContactID = DietaryContactObj.ID
        Else
            Throw New ArgumentException("Passed param Dietary Contact does not belong to the same applicaiton object")
        End If
        Return False
    End Function


    Public Function AddOrUpdateSocialContact(ByVal SocialContact As SocialContact) As Boolean
        ' A mismatched owner in either subtype falls through without a Return and yields False;
        ' any other subtype throws.
        If TypeOf (SocialContact) Is WomanSocialContact Then
            Dim _womansocialContact As WomanSocialContact = CType(SocialContact, WomanSocialContact)
            If _womansocialContact.WomanID = Me.IndividualID Then
                If _womansocialContact IsNot Nothing Then
                    m_SocialContactID = _womansocialContact.ID
                End If
                Return DataServicesFactory.GetCertificationDataService.AddOrUpdateSocialContactForApplication(Me.ID, _womansocialContact.ID)
            Else
                '' Woman doesnot belong to Application
            End If
        ElseIf TypeOf (SocialContact) Is ChildSocialContact Then
            Dim _childSocialContact As ChildSocialContact = CType(SocialContact, ChildSocialContact)
            ' A child contact is matched through its Child object against the loaded Individual
            ' rather than through an ID field.
            If _childSocialContact.Child.ID = Me.Individual.ID Then
                If _childSocialContact IsNot Nothing Then
                    m_SocialContactID = _childSocialContact.ID
                End If
                Return DataServicesFactory.GetCertificationDataService.AddOrUpdateSocialContactForApplication(Me.ID, _childSocialContact.ID)
            Else
                '' Child does not belong to the application
            End If
        Else
            Throw New ArgumentException("Passed param Social Contact does not belong to the same application object")
        End If
    End Function

    Public Function SaveApplication() As Integer
        ' Stores the ID the data service returns, so a new application receives its ID here.
        Me.ID = DataServicesFactory.GetCertificationDataService.SaveApplication(Me)
        Return Me.ID
    End Function

    Public Function UpdateApplicationAndWomanWICCategory() As Boolean
        ' WICCategoryID.Value throws InvalidOperationException when no category is set.
        Return DataServicesFactory.GetCertificationDataService.UpdateApplicationAndWomanWICCategory(Me.ID, Me.IndividualID, Me.WICCategoryID.Value)
    End Function

    Public Shared Function UpdateApplication(Application As Application) As Integer
        ' Unlike SaveApplication, the returned ID is not written back to the passed object.
        Return DataServicesFactory.GetCertificationDataService.SaveApplication(Application)
    End Function

    Public Function AddOrUpdatePregnancy(ByVal PregnancyObj As Pregnancy) As Boolean
        ' Only an already-saved pregnancy (ID > 0) is linked; otherwise nothing is stored and the
        ' function returns False.
        If PregnancyObj.ID > 0 Then
            m_PregnancyID = PregnancyObj.ID
            Return DataServicesFactory.GetCertificationDataService.AddOrUpdatePregnancy(Me.ID, PregnancyObj.ID)
        End If
    End Function
    Public Function AddOrUpdateRiskContact(ByVal riskContactObj As RiskContact) As Boolean
        ' The ID is recorded only after the data service reports success.
        Dim _Status = DataServicesFactory.GetCertificationDataService.AddOrUpdateRiskContactForApplication(Me.ID, riskContactObj.ID)
        If (_Status) Then
            m_RiskContactID = riskContactObj.ID
        End If
        Return _Status
    End Function

    Public Function UpdateIdentityDocumentforApplication() As Boolean
        Return DataServicesFactory.GetCertificationDataService.UpdateIdentityDocumentforApplication(Me.ID, Me.IdentityDocumentID)

    End Function

    Public Function UpdateApplicationWithWICCategoryChangeProcess() As Boolean
        Return DataServicesFactory.GetCertificationDataService().UpdateApplicationWithWICCategoryChangeProcess(Me)
    End Function

    Public Function UpdateApplicationAsInEligible() As Boolean
        ' Both the reason and the deciding user are mandatory; the determination date is not sent
        ' in this call.
        If lkInEligibilityReasonID Is Nothing OrElse InEligibilityDeterminedByAppUserID Is Nothing Then
            Throw New DataException("One of the mandatory column value is passed as null. Please enter InEligibility Reason, Determined by User.")
        End If

        Return DataServicesFactory.GetCertificationDataService().UpdateApplicationAsInEligible(Me.ID, lkInEligibilityReasonID.Value, InEligibilityDeterminedByAppUserID.Value)
    End Function

    Public Function UpdateApplicationAsExpired() As Boolean
        Return DataServicesFactory.GetCertificationDataService().UpdateApplicationAsExpired(Me.ID)
    End Function

    Public Function GetAnthroContactSummary() As AnthroContactSummary
        ' The summary query follows the individual's subtype, so the individual is loaded first.
        If TypeOf Me.Individual Is Child Then
            Return DataServicesFactory.GetCertificationDataService().GetChildAnthroContactSummary(Me.ID)
        Else
            Return DataServicesFactory.GetCertificationDataService().GetWomanAnthroContactSummary(Me.ID)
        End If
    End Function

    Public Function GetBioChemicalContactSummary() As BioChemicalContactSummary
        Return DataServicesFactory.GetCertificationDataService().GetBioChemicalContactSummary(Me.ID)
    End Function

    Public Function GetWomanHealthSummary() As WomanHealthSummary
        Return DataServicesFactory.GetCertificationDataService().GetWomanHealthSummary(Me.ID)
    End Function

    Public Function GetChildHealthSummary() As ChildHealthSummary
        Return DataServicesFactory.GetCertificationDataService().GetChildHealthSummary(Me.ID)
    End Function

    Public Sub UpdatePregnancyProofVerification(ProofOfPregnancyID As Integer?)
        DataServicesFactory.GetCertificationDataService.UpdatePregnanyProofVerification(Me.IndividualID, ProofOfPregnancyID)
    End Sub

    Public Function IsAnthroContactWithinValidPeriod() As Nullable(Of Boolean)
        Dim _Result As Nullable(Of Boolean)
        If AnthropometricContact IsNot Nothing Then
            ' With a deferral reason the contact date counts, otherwise the measurement date. The
            ' window is 60 days inclusive: 60 days ago gives True and 61 gives False. Reading the
            ' property first fills m_AnthropometricContact before the field is used.
            If AnthropometricContact.HeightWeightDeferredReason IsNot Nothing AndAlso AnthropometricContact.HeightWeightDeferredReason.ID > 0 Then
                _Result = DateDiff(DateInterval.Day, m_AnthropometricContact.ContactDate, TormevoDate.Today.Date) <= 60
            Else
                _Result = DateDiff(DateInterval.Day, m_AnthropometricContact.MeasurementDate, TormevoDate.Today.Date) <= 60
            End If
        End If
        Return _Result
    End Function

    Public Function IsBloodworkContactWithinValidPeriod() As Nullable(Of Boolean)
        Dim _Result As Nullable(Of Boolean)

        If BloodworkContact IsNot Nothing Then
            ' A collected date within 90 days, inclusive, is valid.
            If (m_BloodworkContact.CollectedDate IsNot Nothing AndAlso DateDiff(DateInterval.Day, m_BloodworkContact.CollectedDate.Value, TormevoDate.Today.Date) <= 90) Then
                _Result = True
            ElseIf m_BloodworkContact.lkDeferredReasonID IsNot Nothing OrElse (m_BloodworkContact.lkExemptReasonID IsNot Nothing AndAlso DateDiff(DateInterval.Day, m_BloodworkContact.ContactDate, TormevoDate.Today.Date) <= 90) Then
                ' A deferral reason is also valid regardless of age, as is an exemption whose
                ' contact date is within 90 days. Otherwise the result stays Nothing rather than
                ' False, and callers treat Nothing as not valid.
                _Result = True
            End If
        End If
        Return _Result
    End Function

    Public Function IsLeadTestContactWithinValidPeriod() As Nullable(Of Boolean)
        ' Nothing when no lead test contact is linked. Otherwise the collected date, falling back
        ' to the contact date, must lie within 90 days.
        If LeadTestContact IsNot Nothing Then

            Dim _ContactDateTime As DateTime
            If Me.m_LeadTestContact.CollectedDate IsNot Nothing Then
                _ContactDateTime = Me.m_LeadTestContact.CollectedDate.Value
            Else
                _ContactDateTime = Me.m_LeadTestContact.ContactDate
            End If

            Return DateDiff(DateInterval.Day, _ContactDateTime, TormevoDate.Today.Date) <= 90
        End If
    End Function


    Public Shared Function CopyValuesToNew(ApplicationSource As Application) As Application
        ' The constructor has already applied the default status, which the copied status then
        ' replaces.
        Dim _Destination As New Application
        With ApplicationSource
            _Destination.ID = ApplicationSource.ID
            _Destination.ApplicationDate = ApplicationSource.ApplicationDate
            _Destination.AnthropometricContactID = ApplicationSource.AnthropometricContactID
            ' Assigned through the object setter so the status ID follows; the same holds for
            ' WICCategory below, where the copy's unloaded individual means no Woman is updated.
            _Destination.ApplicationStatus = ApplicationSource.ApplicationStatus
            _Destination.BloodworkContactID = ApplicationSource.BloodworkContactID
            _Destination.CreatedByAppUser = ApplicationSource.CreatedByAppUser
            _Destination.CreatedByAppUserID = ApplicationSource.CreatedByAppUserID
            _Destination.CreatedByUser = ApplicationSource.CreatedByUser
            _Destination.CreatedDate = ApplicationSource.CreatedDate
            _Destination.DietaryContactID = ApplicationSource.DietaryContactID
            ' A source with no identity document clears IdentityDocumentID on the copy through the
            ' setter.
            _Destination.IdentificationProof = ApplicationSource.IdentificationProof
            _Destination.ImmunizationContactID = ApplicationSource.ImmunizationContactID
            _Destination.IndividualID = ApplicationSource.IndividualID
            _Destination.LeadTestContactID = ApplicationSource.LeadTestContactID
            _Destination.LastModifiedByAppUser = ApplicationSource.LastModifiedByAppUser
            _Destination.LastModifiedByAppUserID = ApplicationSource.LastModifiedByAppUserID
            _Destination.LastModifiedByUser = ApplicationSource.LastModifiedByUser
            _Destination.LastModifiedDate = ApplicationSource.LastModifiedDate
            _Destination.PregnancyID = ApplicationSource.PregnancyID
            _Destination.PregnancyOutcomeID = ApplicationSource.PregnancyOutcomeID
            _Destination.RiskContactID = ApplicationSource.RiskContactID
            _Destination.SocialContactID = ApplicationSource.SocialContactID
            _Destination.WICCategory = ApplicationSource.WICCategory
        End With
        ' The ineligibility properties and loaded contact objects are not copied; the copy fetches
        ' contacts again from their IDs.
        Return _Destination
    End Function

    Public Sub LockAllContactsAfterCertification()
        ' Flags are set on the objects the getters return; nothing is saved here, so the caller
        ' must persist them.
        If Me.AnthropometricContactID IsNot Nothing Then Me.AnthropometricContact.IsLockedAfterCertification = True
        If Me.BloodworkContactID IsNot Nothing Then Me.BloodworkContact.IsLockedAfterCertification = True
        If Me.LeadTestContactID IsNot Nothing Then Me.LeadTestContact.IsLockedAfterCertification = True
        If Me.SocialContactID IsNot Nothing Then Me.SocialContact.IsLockedAfterCertification = True
        If Me.DietaryContactID IsNot Nothing Then Me.DietaryContact.IsLockedAfterCertification = True
        ' RiskContactID > 0 is Nothing for a null ID, which skips this step.
        If Me.RiskContactID > 0 Then Me.RiskContact.IsLockedAfterCertification = True
        ' The family assessment belongs to the family rather than the application and is locked
        ' whenever present.
        Dim _FamilyAssessmentContact = Me.Individual.Family.FamilyAssessmentContact
        If _FamilyAssessmentContact IsNot Nothing Then _FamilyAssessmentContact.IsLockedAfterCertification = True
        If Me.PregnancyID IsNot Nothing Then Me.Pregnancy.IsLockedAfterCertification = True
        If Me.PregnancyOutcomeID IsNot Nothing Then Me.PregnancyOutcome.IsLockedAfterCertification = True
    End Sub
#End Region

#Region "Private Methods"
    Private Sub ClearInValidBloodworkContact()
        ' Does nothing unless a bloodwork contact can currently be resolved from the ID.
        If BloodworkContact IsNot Nothing Then
            ' The ID is cleared before the object because setting Nothing leaves the ID untouched,
            ' and a remaining ID would make the getter fetch the contact again. The save then
            ' persists the removed link.
            BloodworkContactID = Nothing
            BloodworkContact = Nothing
            SaveApplication()
        End If
    End Sub
#End Region

End Class
