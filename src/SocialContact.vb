Imports System.Runtime.Serialization

''' <summary>
''' Abstract base adding social-assessment flags to Contact; only subclasses can be created.
''' </summary>
<DataContract()> Public MustInherit Class SocialContact
    Inherits Contact


#Region " Private Members "
    ''' <summary>
    ''' Data member names come from the property names, so renaming a property, even to correct
    ''' its spelling, changes the serialized contract. A Boolean flag cannot be left unanswered:
    ''' False covers both "no" and "not recorded".
    ''' </summary>
    Private m_IsParticipantAbused As Boolean
    Private m_IsMaternalIntellectualDisability As Boolean
    Private m_IsParticipantLimitedInAbilityTofeed As Boolean
    Private m_IsParentGaurdianLimitedInAbilityTofeed As Boolean
    Private m_IsCaretakerLimitedInAbilityTofeed As Boolean
    Private m_IsExposedTotobaccoSmoke As New Nullable(Of Boolean)

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Creates a new instance.
    ''' </summary>
    Protected Sub New()
        'Do not remove this. This is intentionally left blank.
    End Sub


#End Region

#Region " Public Properties "

    ''' <summary>
    ''' Gets/Sets whether the Participant has been abused.
    ''' </summary>
    ''' <remarks>This is needed for FamEligibility </remarks>
    <DataMember()> Public Property IsParticipantAbused() As Boolean
        Get
            Return m_IsParticipantAbused
        End Get
        Set(ByVal value As Boolean)
            m_IsParticipantAbused = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the comment thread IDs. Used in SocialAssessment
    ''' </summary>
    <DataMember> Public Property EcoSocialAssessmentCommentThreadID() As Integer?
    ''' <summary>
    ''' Nothing means no comment thread is linked.
    ''' </summary>
    <DataMember()> Public Property WICStaffEcoSocialDataRelatedCommentThreadID() As Integer?


    ''' <summary>
    ''' Gets/Sets whether the Mother possess intellectul disability
    ''' </summary>
    ''' <remarks>This is needed for Social Assessment </remarks>
    <DataMember()> Public Property IsMaternalIntellectualDisability() As Boolean
        Get
            Return m_IsMaternalIntellectualDisability
        End Get
        Set(ByVal value As Boolean)
            m_IsMaternalIntellectualDisability = value
        End Set
    End Property


    ''' <summary>
    ''' Gets/Sets whether the Participant is limited in ability to feed. Used in SocialAssessment
    ''' </summary>
    <DataMember()> Public Property IsParticipantLimitedInAbilityToFeed() As Boolean
        Get
            Return m_IsParticipantLimitedInAbilityTofeed
        End Get
        Set(ByVal value As Boolean)
            m_IsParticipantLimitedInAbilityTofeed = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets whether the parent gaurdian is limited in abilty to feed. Used in SocialAssessment
    ''' </summary>
    <DataMember()> Public Property IsParentGaurdianLimitedInAbilityToFeed() As Boolean
        Get
            Return m_IsParentGaurdianLimitedInAbilityTofeed
        End Get
        Set(ByVal value As Boolean)
            m_IsParentGaurdianLimitedInAbilityTofeed = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets whether the CareTaker is limited in ability to feed. Used in SocialAssessment
    ''' </summary>
    <DataMember()> Public Property IsCaretakerLimitedInAbilityToFeed() As Boolean
        Get

            Return m_IsCaretakerLimitedInAbilityTofeed
        End Get
        Set(ByVal value As Boolean)
            m_IsCaretakerLimitedInAbilityTofeed = value
        End Set
    End Property

#End Region

End Class
