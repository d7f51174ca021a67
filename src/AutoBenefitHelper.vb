''' <summary>
''' Carries per-participant data for an automatic benefit run: participant, family and clinic
''' identifiers, a list of family aggregation entries, and a frequency-of-issuance count. Every
''' property reads or writes its backing field directly, and the full constructor routes each
''' argument through the matching property. The parameterless constructor leaves the integers at
''' zero and the aggregation list as Nothing.
''' </summary>
Public Class AutoBenefitHelper
    Private m_ParticipantID As Integer
    Private m_FamilyID As Integer
    Private m_ClinicID As Integer
    Private m_FamilyAggregations As IList(Of FamilyAggregationHelper)
    Private m_ctFrequencyIssuance As Integer 'Total frequency of issuance by primary (Frequency of issuance)

    Property ParticipantID() As Integer
        Get
            Return m_ParticipantID
        End Get
        Set(ByVal value As Integer)
            m_ParticipantID = value
        End Set
    End Property

    Property FamilyID() As Integer
        Get
            Return m_FamilyID
        End Get
        Set(ByVal value As Integer)
            m_FamilyID = value
        End Set
    End Property

    Property FamilyAggregations() As IList(Of FamilyAggregationHelper)
        Get
            Return m_FamilyAggregations
        End Get
        Set(ByVal value As IList(Of FamilyAggregationHelper))
            m_FamilyAggregations = value
        End Set
    End Property

    Public Property CtFrequencyIssuance() As Integer
        Get
            Return m_ctFrequencyIssuance
        End Get
        Set(ByVal value As Integer)
            m_ctFrequencyIssuance = value
        End Set
    End Property


    Property ClinicID() As Integer
        Get
            Return m_ClinicID
        End Get
        Set(ByVal value As Integer)
            m_ClinicID = value
        End Set
    End Property

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Accepts a concrete List but stores it through the IList-typed property, so the helper holds
    ''' the caller's list by reference rather than a copy, and later changes the caller makes to
    ''' that list show through FamilyAggregations.
    ''' </summary>
    Public Sub New(ByVal participantID As Integer, ByVal familyID As Integer, ByVal familyAggregation As List(Of FamilyAggregationHelper), ByVal ctFrequencyIssuance As Integer, ByVal clinicID As Integer)
        Me.ParticipantID = participantID
        Me.FamilyID = familyID
        Me.FamilyAggregations = familyAggregation
        Me.CtFrequencyIssuance = ctFrequencyIssuance
        Me.ClinicID = clinicID
    End Sub


End Class
