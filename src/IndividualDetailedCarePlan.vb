''' <summary>
''' The care plan for a given individual 
''' </summary>
<Runtime.Serialization.DataContract()>
Public Class IndividualDetailedCarePlan
    Inherits ModelBase

    ''' <summary>
    ''' A list of this womans nutrition evaluations 
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property WomanAnthropometricContactHistoryItems() As List(Of WomanAnthropometricContactHistoryItem)
        Get
            Return Me.m_WomanAnthropometricContactHistoryItem
        End Get
        Set(ByVal value As List(Of WomanAnthropometricContactHistoryItem))
            Me.m_WomanAnthropometricContactHistoryItem = value
        End Set
    End Property
    ''' <summary>
    ''' The list has no initializer, so it is Nothing until it is assigned. This holds for every
    ''' list on this class, so check for Nothing before iterating.
    ''' </summary>
    Private m_WomanAnthropometricContactHistoryItem As List(Of WomanAnthropometricContactHistoryItem)

    ''' <summary>
    ''' The individual being shown in the report 
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property Individual() As Individual
        Get
            Return Me.m_Individual
        End Get
        Set(ByVal value As Individual)
            Me.m_Individual = value
        End Set
    End Property
    Private m_Individual As Individual

    ''' <summary>
    ''' The family of the Individual represented in this care plan 
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property Family() As Family
        Get
            Return Me.m_Family
        End Get
        Set(ByVal value As Family)
            Me.m_Family = value
        End Set
    End Property
    Private m_Family As Family

    ''' <summary>
    ''' A list of breast feeding contacts that fall with the range of the report 
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property BreastFeedingContacts() As List(Of BreastFeedingContact)
        Get
            Return Me.m_BreastFeedingContacts
        End Get
        Set(ByVal value As List(Of BreastFeedingContact))
            Me.m_BreastFeedingContacts = value
        End Set
    End Property
    Private m_BreastFeedingContacts As List(Of BreastFeedingContact)


    ''' <summary>
    ''' A Single BreastFeedingContact of the most recent one.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property BreastFeedingContact() As BreastFeedingContact
        Get
            Return Me.m_BreastFeedingContact
        End Get
        Set(ByVal value As BreastFeedingContact)
            Me.m_BreastFeedingContact = value
        End Set
    End Property
    ''' <summary>
    ''' This is set separately from BreastFeedingContacts. Nothing here derives it from the
    ''' list, so the two can disagree if only one is assigned.
    ''' </summary>
    Private m_BreastFeedingContact As BreastFeedingContact

    ''' <summary>
    ''' A list of Assigned CarePlanGoals for the Individual. 
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property CarePlanGoalAssignedForIndividual() As List(Of CarePlanGoalAssigned)
        Get
            Return Me.m_CarePlanGoalAssignedForIndividual
        End Get
        Set(ByVal value As List(Of CarePlanGoalAssigned))
            Me.m_CarePlanGoalAssignedForIndividual = value
        End Set
    End Property
    ''' <summary>
    ''' The individual goals and the family goals are two separate lists of the same type.
    ''' Adding a goal to one does not touch the other.
    ''' </summary>
    Private m_CarePlanGoalAssignedForIndividual As List(Of CarePlanGoalAssigned)

    ''' <summary>
    ''' A list of Assigned CarePlanGoals for the Family. 
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property CarePlanGoalAssignedForFamily() As List(Of CarePlanGoalAssigned)
        Get
            Return Me.m_CarePlanGoalAssignedForFamily
        End Get
        Set(ByVal value As List(Of CarePlanGoalAssigned))
            Me.m_CarePlanGoalAssignedForFamily = value
        End Set
    End Property
    Private m_CarePlanGoalAssignedForFamily As List(Of CarePlanGoalAssigned)

    ''' <summary>
    ''' A list of the individuals BloodWorkContacts
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property BloodWorkContacts() As List(Of BloodworkContact)
        Get
            Return Me.m_BloodWorkContacts
        End Get
        Set(ByVal value As List(Of BloodworkContact))
            Me.m_BloodWorkContacts = value
        End Set
    End Property
    Private m_BloodWorkContacts As List(Of BloodworkContact)

    ''' <summary>
    ''' A list of the individuals Lead contacts.  
    ''' </summary>
    ''' <remarks>This will only return contacts where the Lead value is populated.</remarks>
    <Runtime.Serialization.DataMember()>
    Public Property LeadContacts() As List(Of LeadTestContact)
        Get
            Return Me.m_LeadContacts
        End Get
        Set(ByVal value As List(Of LeadTestContact))
            Me.m_LeadContacts = value
        End Set
    End Property
    Private m_LeadContacts As List(Of LeadTestContact)

    ''' <summary>
    ''' A list of Nutrition Education contacts for an individual 
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property NutritionEducationContacts() As List(Of NutritionEducationContact)
        Get
            Return Me.m_NutritionEducationContacts
        End Get
        Set(ByVal value As List(Of NutritionEducationContact))
            Me.m_NutritionEducationContacts = value
        End Set
    End Property
    Private m_NutritionEducationContacts As List(Of NutritionEducationContact)


    ''' <summary>
    ''' A list of CarePlanStatements from a previous care plan  
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property PreviousCarePlanStatements() As List(Of CarePlanStatement)
        Get
            Return Me.m_PreviousCarePlanStatements
        End Get
        Set(ByVal value As List(Of CarePlanStatement))
            Me.m_PreviousCarePlanStatements = value
        End Set
    End Property
    Private m_PreviousCarePlanStatements As List(Of CarePlanStatement)


    ''' <summary>
    ''' A list of Breast pump issuance contacts 
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property BreastPumpIssuanceContacts() As List(Of BreastPumpIssuanceContact)
        Get
            Return Me.m_BreastPumpIssuanceContacts
        End Get
        Set(ByVal value As List(Of BreastPumpIssuanceContact))
            Me.m_BreastPumpIssuanceContacts = value
        End Set
    End Property
    Private m_BreastPumpIssuanceContacts As List(Of BreastPumpIssuanceContact)

    ''' <summary>
    ''' Most recent child social contact. Might be null if there is no social contact within the date range. 
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property ChildSocialContact As ChildSocialContact

    ''' <summary>
    ''' The most recent Woman Social Contact. Might be null if there isn't one within the date range. 
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property WomanSocialContact As WomanSocialContact

    ''' <summary>
    ''' A list of the names of the inappropriate nutrition practices
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property InappropriateNutritionPracticeNames As List(Of String)

    ''' <summary>
    ''' A list of the individual referrals in the period (for the individual, not the family)
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Property Referrals As List(Of CarePlanReferralContact)

    ''' <summary>
    ''' The whole object comes back from the care plan data service, and Type is passed through
    ''' unchanged. Which members are filled depends on that call, not on this class.
    ''' </summary>
    Public Shared Function GetPregnantWomanDetailedCarePlanData(_individual As Individual, Type As CarePlanType) As IndividualDetailedCarePlan
        Return DataServicesFactory.GetCarePlanDataService().GetPregnantWomanDetailedCarePlanData(_individual, Type)

    End Function

End Class

''' <summary>
''' A flat row returned by a duplicate search. Only members marked DataMember are serialized.
''' FullName is not, so each side rebuilds it from FirstName and LastName.
''' </summary>
<Runtime.Serialization.DataContract()>
Public Class IndividualDuplicateSearchResult
    Inherits ModelBase
    '-- this is a set of denormalized values so we don't have 100+ columns in an IList that we traverse looking for duplicates
    '-- it doesn't really seem to be an object so much as a VIEW with rules
    <Runtime.Serialization.DataMember()>
    Public Property ParticipantId() As String
        Get
            Return Me.m_PartcipantId
        End Get
        Set(ByVal value As String)
            Me.m_PartcipantId = value
        End Set
    End Property
    Private m_PartcipantId As String

    <Runtime.Serialization.DataMember()>
    Public Property FirstName() As String
        Get
            Return Me.m_FirstName
        End Get
        Set(ByVal value As String)
            Me.m_FirstName = value
        End Set
    End Property
    Private m_FirstName As String
    <Runtime.Serialization.DataMember()>
    Public Property MiddleName() As String
        Get
            Return Me.m_MiddleName
        End Get
        Set(ByVal value As String)
            Me.m_MiddleName = value
        End Set
    End Property
    Private m_MiddleName As String

    <Runtime.Serialization.DataMember()>
    Public Property LastName() As String
        Get
            Return Me.m_LastName
        End Get
        Set(ByVal value As String)
            Me.m_LastName = value
        End Set
    End Property
    Private m_LastName As String

    <Runtime.Serialization.DataMember()>
    Public Property AliasName() As String
        Get
            Return Me.m_AliasName
        End Get
        Set(ByVal value As String)
            Me.m_AliasName = value
        End Set
    End Property
    Private m_AliasName As String

    <Runtime.Serialization.DataMember()>
    Public Property DateOfBirth() As DateTime
        Get
            Return Me.m_DateOfBirth
        End Get
        Set(ByVal value As DateTime)
            Me.m_DateOfBirth = value
        End Set
    End Property
    ''' <summary>
    ''' DateTime is not nullable here, so an unset date reads as DateTime.MinValue rather than
    ''' Nothing.
    ''' </summary>
    Private m_DateOfBirth As DateTime

    <Runtime.Serialization.DataMember()>
    Public Property SSN() As String
        Get
            Return Me.m_SSN
        End Get
        Set(ByVal value As String)
            Me.m_SSN = value
        End Set
    End Property
    Private m_SSN As String
    ''' <summary>
    ''' MiddleName is left out. String.Format renders Nothing as empty, so FirstName "Ann" with
    ''' LastName Nothing gives "Ann " with a trailing space.
    ''' </summary>
    Public ReadOnly Property FullName() As String
        Get
            Return String.Format("{0} {1}", FirstName, LastName)
        End Get
    End Property
    <Runtime.Serialization.DataMember()>
    Public Property ctEthnicityID() As Nullable(Of Integer)
        Get
            Return Me.m_EthnicityID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            Me.m_EthnicityID = value
        End Set
    End Property
    ''' <summary>
    ''' This is Nothing when not set, unlike FamilyID, which is a plain Integer and reads 0 when
    ''' unset.
    ''' </summary>
    Private m_EthnicityID As Nullable(Of Integer)

    <Runtime.Serialization.DataMember()>
    Public Property FamilyID() As Integer
        Get
            Return Me.m_familyID
        End Get
        Set(ByVal value As Integer)
            Me.m_familyID = value
        End Set
    End Property
    Private m_familyID As Integer

    <Runtime.Serialization.DataMember()>
    Public Property MaidenName() As String
        Get
            Return Me.m_MaidenName
        End Get
        Set(ByVal value As String)
            Me.m_MaidenName = value
        End Set
    End Property
    Private m_MaidenName As String

    <Runtime.Serialization.DataMember()>
    Public Property Gender() As String
        Get
            Return Me.m_Gender
        End Get
        Set(ByVal value As String)
            Me.m_Gender = value
        End Set
    End Property
    Private m_Gender As String

    <Runtime.Serialization.DataMember()>
    Public Property WicId() As String
        Get
            Return Me.m_WicId
        End Get
        Set(ByVal value As String)
            Me.m_WicId = value
        End Set
    End Property
    Private m_WicId As String
    '----------------------------------------------------------------------------------------
    Public Shared Function FindDuplicates(FirstName As String, LastName As String, MaidenName As String, DateOfBirth As Date, Address As String, ZipCode As String, SSN As String) As IList(Of IndividualDuplicateSearchResult)
        ' The search itself runs in the family data service, and its list is returned as is.
        Return DataServicesFactory.GetFamilyDataservice().FindDuplicates(FirstName, LastName, MaidenName, DateOfBirth, Address, ZipCode, SSN)
    End Function
End Class
