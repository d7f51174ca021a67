' Links a pregnancy outcome to a health condition from the configured lookup list, optionally with
' a comment thread. Both related objects load lazily from their IDs on first read and are then
' cached. Their setters reject Nothing and keep the ID and the object together.
Imports System.Runtime.Serialization

<Serializable(), DataContract()>
Public Class ChildMedicalHealthCondition
  Inherits ModelBase

  Private _PregnancyOutcomeID As Integer
  Private _HealthConditionID As Integer
  Private m_PregnancyOutcome As PregnancyOutcome
  Private m_HealthCondition As Lookup.HealthCondition
  Private m_CommentThreadID As Integer?

  <DataMember()>
  Public Property PregnancyOutcomeID() As Integer
    Get
      Return _PregnancyOutcomeID
    End Get
    Set(value As Integer)
      _PregnancyOutcomeID = value
    End Set
  End Property

  <DataMember()>
  Public Property HealthConditionID() As Integer
    Get
      Return _HealthConditionID
    End Get
    Set(value As Integer)
      _HealthConditionID = value
    End Set
  End Property

  Public Property PregnancyOutcome() As PregnancyOutcome
    Get
      ' For an Integer, comparing with Nothing means comparing with 0. The outcome is therefore
      ' fetched from the certification data service only when an ID is set and nothing is cached
      ' yet.
      If (m_PregnancyOutcome Is Nothing) AndAlso (PregnancyOutcomeID <> Nothing) Then
        m_PregnancyOutcome = DataServicesFactory.GetCertificationDataService().GetPregnancyOutcomeByID(PregnancyOutcomeID)
      End If
      Return m_PregnancyOutcome
    End Get
    Set(value As PregnancyOutcome)
      ' Nothing is rejected with ArgumentException. The ID is recorded and the outcome is cached.
      If value IsNot Nothing Then
        PregnancyOutcomeID = value.ID
        m_PregnancyOutcome = value
      Else
        Throw New ArgumentException
      End If
    End Set
  End Property

  Public Property HealthCondition() As Lookup.HealthCondition
    Get
      If (m_HealthCondition Is Nothing) AndAlso (HealthConditionID <> Nothing) Then
        ' Single throws if the configured list has no condition with this ID, or has more than
        ' one.
        m_HealthCondition = (From _Item As Lookup.HealthCondition In Configuration.Current.HealthConditions
                             Where _Item.ID = HealthConditionID).Single
      End If
      Return m_HealthCondition
    End Get
    Set(value As Lookup.HealthCondition)
      If value IsNot Nothing Then
        HealthConditionID = value.ID
        m_HealthCondition = value
      Else
        Throw New ArgumentException
      End If
    End Set
  End Property

  <DataMember()>
  Public Property CommentThreadID As Integer?
    Get
      Return m_CommentThreadID
    End Get
    Set(value As Integer?)
      ' If either side is Nothing the comparison is not True, so the assignment still runs; only
      ' equal non-null values return early.
      If m_CommentThreadID = value Then Return
      m_CommentThreadID = value
    End Set
  End Property

  Public ReadOnly Property CommentTitle As String
    Get
      Return HealthCondition.Name
    End Get
  End Property

  Public Sub New()
  End Sub

  Public Sub New(ByVal HealthCondition As Lookup.HealthCondition)
    ' A Nothing condition throws ArgumentException here, before CommentThreadID is read. Otherwise
    ' the new record takes the condition's comment thread.
    Me.HealthCondition = HealthCondition
    Me.CommentThreadID = HealthCondition.CommentThreadID
  End Sub

End Class
