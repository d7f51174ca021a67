' A dietary contact for one individual, carrying assessment answers and inappropriate nutrition
' practices alongside the scanned documents inherited from Contact. The add methods stamp each
' child with the contact's current ID. Both save methods send the contact, the individual's
' application ID and two empty ID lists to the certification data service. ProcessAfterSave then
' copies the new contact ID onto every answer and the returned IDs onto the documents and
' practices by position. The removed-answer list is sent with the answer-aware save and then
' reset.
Imports System.Runtime.Serialization
Imports Tormevo.Model.Lookup

<DataContract()>
Public Class DietaryContact
  Inherits Contact

  Private _IndividualID As Integer
  Private m_Individual As Individual

#Region "Properties"

  <DataMember()>
  Public Property IndividualID As Integer
    Get
      Return _IndividualID
    End Get
    Set(ByVal value As Integer)
      _IndividualID = value
    End Set
  End Property

  Public Property Individual As Individual
    Get
      ' A zero IndividualID means nothing is loaded. The first read fetches from the family data
      ' service. Later reads replace the cached object with the Woman or Child held in Cache,
      ' chosen by IsWoman on the current object.
      If Me.IndividualID <> Nothing Then
        If Me.m_Individual Is Nothing Then
          Me.m_Individual = DataServicesFactory.GetFamilyDataservice.GetIndividual(Me.IndividualID)
        ElseIf Me.m_Individual.IsWoman Then
          Me.m_Individual = Cache.Retrieve(Of Woman)(Me.IndividualID)
        Else
          Me.m_Individual = Cache.Retrieve(Of Child)(Me.IndividualID)
        End If
      End If
      Return Me.m_Individual
    End Get
    Set(value As Individual)
      Me.m_Individual = value
      If value IsNot Nothing Then
        Me.IndividualID = value.ID
      End If
    End Set
  End Property

  <DataMember()>
  Public Property AssessmentAnswers As List(Of AssessmentAnswer) = New List(Of AssessmentAnswer)

  ''' <summary>
  ''' Sent to the answer-aware save as the answers to remove, then replaced with an empty list so
  ''' the same IDs are not sent again.
  ''' </summary>
  Private m_RemovedAssessmentAnswerIDs As List(Of Integer) = New List(Of Integer)

  Private m_InappropriateNutritionPractices As List(Of DietaryContactInappropriateNutritionPractice) = New List(Of DietaryContactInappropriateNutritionPractice)

  <DataMember()>
  Public Property InappropriateNutritionPractices As List(Of DietaryContactInappropriateNutritionPractice)
    Get
      If (Me.m_InappropriateNutritionPractices Is Nothing) Then
        Me.m_InappropriateNutritionPractices = New List(Of DietaryContactInappropriateNutritionPractice)
      End If
      Return Me.m_InappropriateNutritionPractices
    End Get
    Private Set(ByVal value As List(Of DietaryContactInappropriateNutritionPractice))
      Me.m_InappropriateNutritionPractices = value
    End Set
  End Property

  <DataMember()>
  Public Property CommentThreadID As Integer?

#End Region

#Region "Methods"

  Public Sub AddAssessmentAnswer(ByVal AssessmentAnswer As AssessmentAnswer)

    AssessmentAnswer.DietaryContactID = Me.ID

    Me.AssessmentAnswers.Add(AssessmentAnswer)

  End Sub

  Public Sub AddInappropriateNutritionPractice(ByVal InappropriateNutritionPractice As DietaryContactInappropriateNutritionPractice)

    ' Uses the contact's ID at call time; ProcessAfterSave restamps answers but not practices
    ' after a save.
    InappropriateNutritionPractice.DietaryContactID = Me.ID

    Me.m_InappropriateNutritionPractices.Add(InappropriateNutritionPractice)

  End Sub

  Public Sub RemoveInappropriateNutritionPractice(ByVal InappropriateNutritionPractice As DietaryContactInappropriateNutritionPractice)
    If (InappropriateNutritionPractice IsNot Nothing) AndAlso (Me.InappropriateNutritionPractices.Contains(InappropriateNutritionPractice) = True) Then
      Me.m_InappropriateNutritionPractices.Remove(InappropriateNutritionPractice)
    End If
  End Sub

  Public Function GetAssessmentQuestions(ByVal category As WicCategory, ByVal DietaryAgeCategoryId As Integer) As List(Of AssessmentQuestion)
    Return DataServicesFactory.GetCertificationDataService().GetAssessmentQuestions(category, DietaryAgeCategoryId, 1)
  End Function

  Public Shared Function GetAllActiveAssessmentQuestions() As List(Of AssessmentQuestion)
    Return DataServicesFactory.GetCertificationDataService().GetAllActiveAssessmentQuestions()
  End Function

  Public Overloads Function AddorUpdateDietaryContact() As Integer
    Dim scannedDocIDs As New List(Of Integer)
    Dim inpIDs As New List(Of Integer)


    ' The service fills scannedDocIDs and inpIDs with the saved IDs. Reading
    ' Individual.Application requires Individual to resolve to an object here.
    Me.ID = DataServicesFactory.GetCertificationDataService().AddOrUpdateDietaryContact(Me, Individual.Application.ID, scannedDocIDs, inpIDs)
    ProcessAfterSave(scannedDocIDs, inpIDs)
    Return Me.ID
  End Function

  Public Function AddorUpdateDietaryContactWithAssessmentAnswers() As Integer
    Dim scannedDocIDs As New List(Of Integer)
    Dim inpIDs As New List(Of Integer)

    Me.ID = DataServicesFactory.GetCertificationDataService().AddOrUpdateDietaryContactWithAssessmentAnswers(Me, Me.AssessmentAnswers, m_RemovedAssessmentAnswerIDs, Individual.Application.ID, scannedDocIDs, inpIDs)
    Me.ProcessAfterSave(scannedDocIDs, inpIDs)
    m_RemovedAssessmentAnswerIDs = New List(Of Integer)
    Return Me.ID
  End Function

  Private Sub ProcessAfterSave(ByVal ScannedDocIDs As List(Of Integer), ByVal INPIDs As List(Of Integer))
    ' Restamps every answer with the ID returned by the save, so answers added before the contact
    ' had its ID point at it afterwards.
    For Each answer In Me.AssessmentAnswers
      answer.DietaryContactID = Me.ID
    Next

    If ScannedDocIDs.Count > 0 Then
      ' IDs are matched by position: with three documents and returned IDs 41, 42 and 43, document
      ' 0 gets 41. Each list must hold at least as many IDs as there are items, or indexing
      ' throws. An empty list skips the loop.
      For i As Integer = 0 To Me.ScannedDocuments.Count - 1
        Me.ScannedDocuments.Item(i).ID = ScannedDocIDs(i)
      Next
    End If
    If INPIDs.Count > 0 Then
      For i As Integer = 0 To Me.InappropriateNutritionPractices.Count - 1
        Me.InappropriateNutritionPractices.Item(i).ID = INPIDs(i)
      Next
    End If
  End Sub

#End Region

End Class
