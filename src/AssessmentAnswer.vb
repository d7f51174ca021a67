' Holds one recorded answer to an assessment question, with nullable keys that can tie it to a
' dietary contact, a family assessment contact or a vendor authorization. The question and the
' chosen predefined answer can be attached as objects. Attaching either one copies its ID into the
' matching key property, so the object and its key stay in step. Free-form text is kept
' separately.
Imports System.Runtime.Serialization

<DataContract()>
Public Class AssessmentAnswer
  Inherits ModelBase

  ''' <summary>
  ''' Nullable. DietaryContact.AddAssessmentAnswer and DietaryContact's save routine stamp this with
  ''' the owning contact's ID.
  ''' </summary>
  Private _DietaryContactID As Integer?
  Private _AssessmentQuestionID As Integer
  ''' <summary>
  ''' Stays Nothing until an AssessmentQuestionAnswer object is assigned or the ID is set directly.
  ''' </summary>
  Private _AssessmentQuestionAnswerID As Integer?
  Private _FamilyAssessmentContactID As Integer?
  Private _VendorAuthorizationID As Integer?
  Private m_AssessmentQuestion As AssessmentQuestion
  Private m_FreeFormAnswerText As String
  Private m_AssessmentQuestionAnswer As AssessmentQuestionAnswer

#Region "Properties"

  <DataMember()>
  Public Property DietaryContactID() As Integer?
    Get
      Return _DietaryContactID
    End Get
    Set(value As Integer?)
      _DietaryContactID = value
    End Set
  End Property

  <DataMember()>
  Public Property AssessmentQuestionID() As Integer
    Get
      Return _AssessmentQuestionID
    End Get
    Set(ByVal value As Integer)
      _AssessmentQuestionID = value
    End Set
  End Property

  <DataMember>
  Public Property AssessmentQuestionAnswerID() As Integer?
    Get
      Return _AssessmentQuestionAnswerID
    End Get
    Set(ByVal value As Integer?)
      _AssessmentQuestionAnswerID = value
    End Set
  End Property

  <DataMember()>
  Public Property FamilyAssessmentContactID() As Integer?
    Get
      Return _FamilyAssessmentContactID
    End Get
    Set(ByVal value As Integer?)
      _FamilyAssessmentContactID = value
    End Set
  End Property

  <DataMember()>
  Public Property VendorAuthorizationID() As Integer?
    Get
      Return _VendorAuthorizationID
    End Get
    Set(ByVal value As Integer?)
      _VendorAuthorizationID = value
    End Set
  End Property

#End Region

#Region "Associations"

  <DataMember>
  Public Property AssessmentQuestion As AssessmentQuestion
    Get
      Return Me.m_AssessmentQuestion
    End Get
    Set(value As AssessmentQuestion)
      ' Assigning Nothing is ignored: the cached question and AssessmentQuestionID keep their
      ' previous values, so a question link cannot be cleared through this property.
      If value IsNot Nothing Then
        Me.m_AssessmentQuestion = value
        If Me.m_AssessmentQuestion IsNot Nothing Then
          Me.AssessmentQuestionID = Me.m_AssessmentQuestion.ID
        End If
      End If
    End Set
  End Property

  <DataMember()>
  Public Property FreeFormAnswerText() As String
    Get
      Return m_FreeFormAnswerText
    End Get
    Set(ByVal value As String)
      m_FreeFormAnswerText = value
    End Set
  End Property

  <DataMember>
  Public Property AssessmentQuestionAnswer As AssessmentQuestionAnswer
    Get
      Return Me.m_AssessmentQuestionAnswer
    End Get
    Set(value As AssessmentQuestionAnswer)
      ' Same rule as AssessmentQuestion: Nothing leaves both the cached answer and
      ' AssessmentQuestionAnswerID untouched, while a real answer overwrites the ID with its own.
      If value IsNot Nothing Then
        Me.m_AssessmentQuestionAnswer = value
        If Me.m_AssessmentQuestionAnswer IsNot Nothing Then
          Me.AssessmentQuestionAnswerID = Me.m_AssessmentQuestionAnswer.ID
        End If
      End If
    End Set
  End Property

#End Region

End Class
