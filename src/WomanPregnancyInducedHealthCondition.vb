' Records that a pregnancy induced a health condition, serializing only the two IDs and an
' optional comment thread ID. The Pregnancy and HealthCondition objects are looked up from those
' IDs on first read and kept in backing fields, while setting either object also updates its ID.
Imports System.Runtime.Serialization
<Serializable, DataContract> Partial Public Class WomanPregnancyInducedHealthCondition
  Inherits ModelBase

  <DataMember> Public Property PregnancyID As Integer
  <DataMember> Public Property HealthConditionID As Integer

  Private m_Pregnancy As Pregnancy
  Public Property Pregnancy As Pregnancy
    Get
      ' An ID of 0 counts as unset, so the getter returns Nothing without querying the cache.
      If m_Pregnancy Is Nothing AndAlso Not PregnancyID = 0 Then m_Pregnancy = Cache.Retrieve(Of Pregnancy)(PregnancyID)
      Return m_Pregnancy
    End Get
    Set(value As Pregnancy)
      If value IsNot Nothing Then
        PregnancyID = value.ID
        m_Pregnancy = value
      Else
        Throw New ArgumentException()
      End If
    End Set
  End Property
  Private m_HealthCondition As Lookup.HealthCondition
  Public Property HealthCondition As Lookup.HealthCondition
    Get
      ' Single throws unless exactly one configured condition has this ID.
      If m_HealthCondition Is Nothing AndAlso Not HealthConditionID = 0 Then m_HealthCondition = Configuration.Current.HealthConditions.Where(Function(_Item) _Item.ID = HealthConditionID).Single()
      Return m_HealthCondition
    End Get
    Set(value As Lookup.HealthCondition)
      If value IsNot Nothing Then
        HealthConditionID = value.ID
        m_HealthCondition = value
      Else
        Throw New ArgumentException()
      End If
    End Set
  End Property

  Private m_CommentThreadID As Integer?
  <DataMember> Public Property CommentThreadID As Integer?
    Get
      Return m_CommentThreadID
    End Get
    Set(value As Integer?)
      ' If either side is Nothing the comparison is not True, so the assignment still runs.
      If m_CommentThreadID = value Then Return
      m_CommentThreadID = value
    End Set
  End Property
  Public ReadOnly Property CommentTitle As String
    Get
      ' Reading HealthCondition may trigger the configuration lookup, and this throws when no
      ' condition is set.
      Return HealthCondition.Name
    End Get
  End Property

  Public Sub New()
  End Sub
  Public Sub New(HealthCondition As Lookup.HealthCondition)
    m_HealthCondition = HealthCondition
    HealthConditionID = HealthCondition.ID
    Me.CommentThreadID = HealthCondition.CommentThreadID
  End Sub

End Class
