' Links a dietary contact to one inappropriate nutrition practice from the configured lookup,
' stored as two IDs with the lookup object resolved lazily.
Imports System.Runtime.Serialization

<DataContract()> _
Public Class DietaryContactInappropriateNutritionPractice
  Inherits ModelBase

  Private _DietaryContactID As Integer
  Private _InappropriateNutritionPracticesID As Integer
  Private m_InappropriateNutritionPractice As Lookup.InappropriateNutritionPractice

  Public Sub New()

  End Sub

  Public Sub New(ByVal DietaryContactID As Integer, ByVal InappropriateNutritionPracticeID As Integer)
    Me.DietaryContactID = DietaryContactID
    Me.InappropriateNutritionPracticesID = InappropriateNutritionPracticeID
  End Sub

  <DataMember()>
  Public Property DietaryContactID As Integer
    Get
      Return _DietaryContactID
    End Get
    Set(ByVal value As Integer)
      _DietaryContactID = value
    End Set
  End Property
  <DataMember()>
  Public Property InappropriateNutritionPracticesID As Integer
    Get
      Return _InappropriateNutritionPracticesID
    End Get
    Set(ByVal value As Integer)
      _InappropriateNutritionPracticesID = value
    End Set
  End Property

  Public Property InappropriateNutritionPractice As Lookup.InappropriateNutritionPractice
    Get
      ' A zero ID skips the lookup. FirstOrDefault yields Nothing when no configured practice
      ' matches, and since nothing is cached in that case, each later read searches again.
      If Me.m_InappropriateNutritionPractice Is Nothing AndAlso Me.InappropriateNutritionPracticesID <> Nothing Then
        Me.m_InappropriateNutritionPractice = (From _Item As Lookup.InappropriateNutritionPractice In Configuration.Current.InappropriateNutritionPractices
                             Where _Item.ID = Me.InappropriateNutritionPracticesID).FirstOrDefault
      End If
      Return Me.m_InappropriateNutritionPractice
    End Get
    Set(ByVal value As Lookup.InappropriateNutritionPractice)
      Me.m_InappropriateNutritionPractice = value
      ' value.ID is read unconditionally, so assigning Nothing throws after the cached object has
      ' already been cleared.
      Me.InappropriateNutritionPracticesID = value.ID
    End Set
  End Property

End Class
