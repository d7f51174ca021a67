Imports Tormevo.Model.Lookup
Imports Tormevo.Model.ValidationExceptions
<System.Runtime.Serialization.DataContract()> _
Partial Public Class BreastFeedingPeerCounseling
    Inherits ModelBase

    ''' <summary>
    ''' The lists start empty so items can be added without null checks. DataContract
    ''' deserialization does not run constructors, so a missing list element stays Nothing.
    ''' </summary>
    Public Sub New()
        m_BreastFeedingPeerCounselingTolkBreastfeedingTopics = New List(Of BreastFeedingPeerCounselingTolkBreastfeedingTopic)
        m_BreastFeedingPeerCounselingTolkMaterialsGiven = New List(Of BreastFeedingPeerCounselingTolkMaterialGiven)
    End Sub

    Private _IndividualID As Integer
    <System.Runtime.Serialization.DataMember()> _
    Public Property IndividualID() As Integer
        Get
            Return _IndividualID
        End Get
        Set(value As Integer)
            _IndividualID = value
        End Set
    End Property

    ''' <summary>
    ''' Stored ID behind ContactLocation. A value of 0 counts as no location, so the getter returns
    ''' Nothing without a configuration lookup unless an object was already cached.
    ''' </summary>
    Private _BreastFeedingPeerCounselingContactLocationID As Integer
    <System.Runtime.Serialization.DataMember()> _
    Public Property BreastFeedingPeerCounselingContactLocationID() As Integer
        Get
            Return _BreastFeedingPeerCounselingContactLocationID
        End Get
        Set(value As Integer)
            _BreastFeedingPeerCounselingContactLocationID = value
        End Set
    End Property

    ''' <summary>
    ''' Stored ID behind ContactType. It follows the same rule as the location ID: 0 means none has
    ''' been chosen.
    ''' </summary>
    Private _BreastFeedingPeerCounselingContactTypeID As Integer
    <System.Runtime.Serialization.DataMember()> _
    Public Property BreastFeedingPeerCounselingContactTypeID() As Integer
        Get
            Return _BreastFeedingPeerCounselingContactTypeID
        End Get
        Set(value As Integer)
            _BreastFeedingPeerCounselingContactTypeID = value
        End Set
    End Property

    Private _CommentThreadID As Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()> _
    Public Property CommentThreadID() As Nullable(Of Integer)
        Get
            Return _CommentThreadID
        End Get
        Set(value As Nullable(Of Integer))
            _CommentThreadID = value
        End Set
    End Property

    ''' <summary>
    ''' Nullable, so Nothing stands for a contact with no date recorded.
    ''' </summary>
    Private m_ContactDate As Nullable(Of Date)
    <System.Runtime.Serialization.DataMember()> _
    Public Property ContactDate() As Nullable(Of Date)
        Get
            Return m_ContactDate
        End Get
        Set(ByVal value As Nullable(Of Date))
            m_ContactDate = value
        End Set
    End Property

    Private m_Instruction As String
    <System.Runtime.Serialization.DataMember()> _
    Public Property Instruction() As String
        Get
            Return m_Instruction
        End Get
        Set(ByVal value As String)
            m_Instruction = value
        End Set
    End Property

    Private m_BreastFeedingPeerCounselingTolkBreastfeedingTopics As List(Of BreastFeedingPeerCounselingTolkBreastfeedingTopic)
    <System.Runtime.Serialization.DataMember()> _
    Public Property BreastFeedingPeerCounselingTolkBreastfeedingTopics() As List(Of BreastFeedingPeerCounselingTolkBreastfeedingTopic)
        Get
            Return m_BreastFeedingPeerCounselingTolkBreastfeedingTopics
        End Get
        Set(ByVal value As List(Of BreastFeedingPeerCounselingTolkBreastfeedingTopic))
            ' Only assigning a whole list sets the back-references; items added later through Add
            ' do not get one. Each child copies this record's ID at this moment, so children
            ' assigned before an ID exists keep 0.
            m_BreastFeedingPeerCounselingTolkBreastfeedingTopics = value

            ' Assigning Nothing stores Nothing and replaces the empty list made by the
            ' constructor, so later readers of this property must check for Nothing.
            If m_BreastFeedingPeerCounselingTolkBreastfeedingTopics IsNot Nothing Then
                For Each counselingTopic In m_BreastFeedingPeerCounselingTolkBreastfeedingTopics
                    counselingTopic.BreastFeedingPeerCounseling = Me
                Next
            End If
        End Set
    End Property

    Private m_BreastFeedingPeerCounselingTolkMaterialsGiven As List(Of BreastFeedingPeerCounselingTolkMaterialGiven)
    <System.Runtime.Serialization.DataMember()> _
    Public Property BreastFeedingPeerCounselingTolkMaterialsGiven() As List(Of BreastFeedingPeerCounselingTolkMaterialGiven)
        Get
            Return m_BreastFeedingPeerCounselingTolkMaterialsGiven
        End Get
        Set(ByVal value As List(Of BreastFeedingPeerCounselingTolkMaterialGiven))
            ' This setter mirrors the topics setter. Every item in a newly assigned list gets this
            ' record as its parent, and a Nothing list is kept as Nothing.
            m_BreastFeedingPeerCounselingTolkMaterialsGiven = value

            If m_BreastFeedingPeerCounselingTolkMaterialsGiven IsNot Nothing Then
                For Each counselingMaterialsGiven In m_BreastFeedingPeerCounselingTolkMaterialsGiven
                    counselingMaterialsGiven.BreastFeedingPeerCounseling = Me
                Next
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cache for the resolved location object. Setting BreastFeedingPeerCounselingContactLocationID
    ''' directly does not clear it. For example, if location 3 has been read and the ID is then set
    ''' to 5, ContactLocation still returns location 3.
    ''' </summary>
    Private m_ContactLocation As BreastFeedingPeerCounselingContactLocation
    ''' <summary>
    ''' This property is not a DataMember, so only the ID travels when the record is serialized.
    ''' After deserialization the cache is empty and the getter rebuilds it from the ID.
    ''' </summary>
    Public Property ContactLocation() As BreastFeedingPeerCounselingContactLocation
        Get
            ' For an Integer, "<> Nothing" means "<> 0". Single throws if the configuration has no
            ' matching location or more than one.
            If (m_ContactLocation Is Nothing AndAlso BreastFeedingPeerCounselingContactLocationID <> Nothing) Then
                ' Configuration.Current is read only when the cache is empty and the ID is not 0.
                ' Later reads reuse the cached object.
                m_ContactLocation = Configuration.Current.BreastFeedingPeerCounselingContactLocations.Single(Function(_Item) _Item.ID = BreastFeedingPeerCounselingContactLocationID)
            End If

            Return m_ContactLocation
        End Get
        Set(value As BreastFeedingPeerCounselingContactLocation)
            ' Nothing is rejected, so the location cannot be cleared through this property.
            If value IsNot Nothing Then
                m_ContactLocation = value
                ' The ID is copied from the object so that the serialized ID matches the location
                ' chosen here.
                BreastFeedingPeerCounselingContactLocationID = value.ID
            Else
                Throw New DataElementRequired()
            End If
        End Set
    End Property

    Private m_ContactType As BreastFeedingPeerCounselingContactType
    ''' <summary>
    ''' This property is not a DataMember. It resolves its object from
    ''' BreastFeedingPeerCounselingContactTypeID on demand, and the cache is not cleared when that
    ''' ID is changed directly.
    ''' </summary>
    Public Property ContactType() As BreastFeedingPeerCounselingContactType
        Get
            ' For an Integer, "<> Nothing" means "<> 0". Single throws unless exactly one contact
            ' type matches.
            If (m_ContactType Is Nothing AndAlso BreastFeedingPeerCounselingContactTypeID <> Nothing) Then
                m_ContactType = Configuration.Current.BreastFeedingPeerCounselingContactTypes.Single(Function(_Item) _Item.ID = BreastFeedingPeerCounselingContactTypeID)
            End If

            Return m_ContactType
        End Get
        Set(value As BreastFeedingPeerCounselingContactType)
            ' Nothing is rejected, so the contact type cannot be cleared through this property.
            If value IsNot Nothing Then
                m_ContactType = value
                ' Keeps the serialized ID in step with the chosen contact type.
                BreastFeedingPeerCounselingContactTypeID = value.ID
            Else
                Throw New DataElementRequired()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Each shared method asks DataServicesFactory for the care plan data service on every call, so
    ''' this class holds no service instance.
    ''' </summary>
    Public Shared Function GetBreastFeedingPeerCounselingContacts(ByVal IndividualID As Integer) As IList(Of BreastFeedingPeerCounseling)
        Return DataServicesFactory.GetCarePlanDataService().GetPeerCounselingContacts(IndividualID)
    End Function
    ''' <summary>
    ''' The record and the individual's ID are passed as separate arguments. The Integer returned is
    ''' whatever SaveOrUpdatePeerCounseling yields.
    ''' </summary>
    Public Shared Function SaveOrUpdateBreastFeedingPeerCounseling(ByVal PeerCounseling As BreastFeedingPeerCounseling, ByVal IndividualID As Integer) As Integer
        Return DataServicesFactory.GetCarePlanDataService().SaveOrUpdatePeerCounseling(PeerCounseling, IndividualID)
    End Function
    ''' <summary>
    ''' Takes only an ID, not a record. The Boolean result comes straight from DeletePeerCounseling.
    ''' </summary>
    Public Shared Function DeleteBreastFeedingPeerCounseling(ByVal PeerCounselingID As Integer) As Boolean
        Return DataServicesFactory.GetCarePlanDataService().DeletePeerCounseling(PeerCounselingID)
    End Function
End Class
