' Links a breastfeeding peer counseling record to one material given, holding each side as a
' serialized integer ID plus an object reference. Setting a reference also writes its ID, or 0 for
' Nothing. The material object is resolved lazily from the configured material list when only its
' ID is present. The counseling reference is returned only as assigned.
Imports Tormevo.Model.Lookup

<System.Runtime.Serialization.DataContract()> _
Partial Public Class BreastFeedingPeerCounselingTolkMaterialGiven
    Inherits ModelBase

    Private _MaterialGivenID As Integer
    <System.Runtime.Serialization.DataMember()> _
    Public Property MaterialGivenID() As Integer
        Get
            Return _MaterialGivenID
        End Get
        Set(value As Integer)
            _MaterialGivenID = value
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

    Private Shared m_DataService As ICarePlanDataService = DataServicesFactory.GetCarePlanDataService()

    Private m_PeerCounseling As BreastFeedingPeerCounseling
    Public Property BreastFeedingPeerCounseling() As BreastFeedingPeerCounseling
        Get
            Return m_PeerCounseling
        End Get
        Set(ByVal value As BreastFeedingPeerCounseling)
            m_PeerCounseling = value
            ' Assigning Nothing resets the counseling ID to 0 so the serialized link is cleared as
            ' well.
            BreastFeedingPeerCounselingID = If(m_PeerCounseling Is Nothing, 0, m_PeerCounseling.ID)
        End Set
    End Property

    Private m_MaterialGiven As MaterialGiven
    Public Property MaterialGiven() As MaterialGiven
        Get
            ' Loads the material only for a nonzero ID and only while nothing is cached. With ID 4
            ' and no object, the first read takes the single configured material with ID 4, and
            ' Single throws if none or several match.
            If MaterialGivenID <> 0 AndAlso (MaterialGivenID <> 0) AndAlso m_MaterialGiven Is Nothing Then m_MaterialGiven = Configuration.Current.MaterialGivens.Single(Function(x) x.ID = MaterialGivenID)

            Return m_MaterialGiven
        End Get
        Set(ByVal value As MaterialGiven)
            m_MaterialGiven = value
            ' Storing the object first means later reads return it directly instead of searching
            ' configuration.
            MaterialGivenID = If(m_MaterialGiven Is Nothing, 0, m_MaterialGiven.ID)
        End Set
    End Property

    Public Sub New()
    End Sub

End Class
