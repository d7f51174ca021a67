' Links a breastfeeding peer counseling record to one breastfeeding topic. Each side is kept both
' as a serialized integer ID and as an object reference. Setting either reference also writes its
' ID, with 0 standing for Nothing, so the IDs stay the serialized truth. The topic reference is
' filled lazily from the configured topic list when only its ID is known, while the counseling
' reference is only returned as it was set.
Imports Tormevo.Model.Lookup

<System.Runtime.Serialization.DataContract()> _
Partial Public Class BreastFeedingPeerCounselingTolkBreastfeedingTopic
    Inherits ModelBase

    Private _BreastfeedingTopicID As Integer
    <System.Runtime.Serialization.DataMember()> _
    Public Property BreastfeedingTopicID() As Integer
        Get
            Return _BreastfeedingTopicID
        End Get
        Set(value As Integer)
            _BreastfeedingTopicID = value
        End Set
    End Property

    Private _BreastFeedingPeerCounselingID As Integer
    <System.Runtime.Serialization.DataMember()> _
    Public Property BreastFeedingPeerCounselingID() As Integer
        Get
            Return _BreastFeedingPeerCounselingID
        End Get
        Set(value As Integer)
            _BreastFeedingPeerCounselingID = value
        End Set
    End Property

    Private m_PeerCounseling As BreastFeedingPeerCounseling
    Public Property BreastFeedingPeerCounseling() As BreastFeedingPeerCounseling
        Get
            Return m_PeerCounseling
        End Get
        Set(ByVal value As BreastFeedingPeerCounseling)
            m_PeerCounseling = value
            ' Keeps the ID in step with the reference; assigning Nothing resets the ID to 0.
            BreastFeedingPeerCounselingID = If(m_PeerCounseling Is Nothing, 0, m_PeerCounseling.ID)
        End Set
    End Property

    Private m_BreastfeedingTopic As BreastfeedingTopic
    Public Property BreastfeedingTopic() As BreastfeedingTopic
        Get
            ' For example, after deserialization with ID 7 and no object, the first read picks the
            ' configured topic with ID 7 and caches it; an ID of 0 returns Nothing. Single throws
            ' unless exactly one topic has that ID.
            If BreastfeedingTopicID <> 0 AndAlso (BreastfeedingTopicID <> 0) AndAlso m_BreastfeedingTopic Is Nothing Then
                m_BreastfeedingTopic = Configuration.Current.BreastfeedingTopics.Single(Function(x) x.ID = BreastfeedingTopicID)
            End If
            Return m_BreastfeedingTopic
        End Get
        Set(ByVal value As BreastfeedingTopic)
            m_BreastfeedingTopic = value
            ' The reference is stored before the ID is set, so the getter's lookup is skipped for
            ' an assigned topic.
            BreastfeedingTopicID = If(m_BreastfeedingTopic Is Nothing, 0, m_BreastfeedingTopic.ID)
        End Set
    End Property
End Class
