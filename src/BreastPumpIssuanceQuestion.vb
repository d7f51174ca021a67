' Models a branching question set: each question has text, a type, an active flag, a sort order
' and an optional default next question, and each answer belongs to one question and may point to
' a next question and a product type. Linked objects are loaded through DataServicesFactory the
' first time they are read and then cached in backing fields, so later reads return the same
' instance. Shared methods persist through the care plan data service. The bulk save writes each
' question first, then stamps the returned ID on each of its answers before saving them, so
' answers always carry their parent's stored ID. Removing a question deletes its stored answers by
' ID before the question itself.
Imports System.Runtime.Serialization

''' <summary>
''' Under DataContract serialization only DataMember members travel, so QuestionType and
''' BreastPumpIssuanceQuestionAnswers are not serialized and are rebuilt by their getters on the
''' receiving side.
''' </summary>
<DataContract()>
Public Class BreastPumpIssuanceQuestion
    Inherits ModelBase

#Region "Construction"

    ''' <summary>
    ''' Create a new BreastPumpIssuanceQuestion
    ''' </summary>
    Public Sub New()

    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    '''  Get or set the QuestionText
    ''' </summary>
    <DataMember()>
    Public Property QuestionText As String

    ''' <summary>
    ''' DefaultNextBreastPumpIssuanceQuestionID as integer
    ''' </summary>
    <DataMember()>
    Public Property DefaultNextBreastPumpIssuanceQuestionID As Integer?

    ''' <summary>
    ''' A link to the Next Question
    ''' </summary>
    <DataMember()>
    Public Property DefaultNextBreastPumpIssuanceQuestion() As BreastPumpIssuanceQuestion
        Get
            ' Nothing or 0 in the ID means there is no next question, so the getter returns
            ' Nothing without a service call; once an object is cached, later changes to
            ' DefaultNextBreastPumpIssuanceQuestionID do not reload it.
            If _DefaultNextBreastPumpIssuanceQuestion Is Nothing AndAlso DefaultNextBreastPumpIssuanceQuestionID.HasValue AndAlso DefaultNextBreastPumpIssuanceQuestionID.Value <> 0 Then
                _DefaultNextBreastPumpIssuanceQuestion = DataServicesFactory.GetCarePlanDataService.GetDefaultNextQuestion(DefaultNextBreastPumpIssuanceQuestionID.Value)
            End If
            Return _DefaultNextBreastPumpIssuanceQuestion
        End Get
        Set(value As BreastPumpIssuanceQuestion)
            ' The setter stores only the object and leaves DefaultNextBreastPumpIssuanceQuestionID
            ' as it was.
            _DefaultNextBreastPumpIssuanceQuestion = value
        End Set
    End Property
    Private _DefaultNextBreastPumpIssuanceQuestion As BreastPumpIssuanceQuestion

    ''' <summary>
    '''  Get or set the QuestionTypeID
    ''' </summary>
    <DataMember()>
    Public Property QuestionTypeID As Integer

    ''' <summary>
    '''  Get or set the QuestionType
    ''' </summary>
    Public Property QuestionType() As Lookup.QuestionType
        Get
            ' QuestionTypeID 0 counts as unset and yields Nothing; Single throws unless exactly
            ' one configured type has the ID.
            If _QuestionType Is Nothing AndAlso QuestionTypeID <> 0 Then
                _QuestionType = Configuration.Current.QuestionTypes.Where(Function(_item) _item.ID = QuestionTypeID).[Single]()
            End If
            Return _QuestionType
        End Get
        Set(value As Lookup.QuestionType)
            _QuestionType = value
            ' value.ID is read unguarded, so the value assigned must not be Nothing.
            QuestionTypeID = value.ID
        End Set
    End Property
    Private _QuestionType As Lookup.QuestionType

    ''' <summary>
    '''  Get or set the IsActive
    ''' </summary>
    <DataMember()>
    Public Property IsActive As Boolean

    ''' <summary>
    '''  Get or set the SortOrder
    ''' </summary>
    <DataMember()>
    Public Property SortOrder As Integer

    ''' <summary>
    ''' Retrieve and/or set a list of the answers to this question
    ''' </summary>
    Public Property BreastPumpIssuanceQuestionAnswers() As IList(Of BreastPumpIssuanceQuestionAnswer)
        Get
            ' An unsaved question (ID 0) gets an empty list without querying; a saved one loads
            ' its answers once, and the same list is returned afterwards, so additions made
            ' through it stay visible.
            If _BreastPumpIssuanceQuestionAnswers Is Nothing Then
                If ID = 0 Then
                    _BreastPumpIssuanceQuestionAnswers = New List(Of BreastPumpIssuanceQuestionAnswer)
                Else
                    _BreastPumpIssuanceQuestionAnswers = DataServicesFactory.GetCarePlanDataService.GetBreastPumpIssuanceQuestionAnswersForQuestion(ID).ToList
                End If
            End If
            Return _BreastPumpIssuanceQuestionAnswers
        End Get
        Set(value As IList(Of BreastPumpIssuanceQuestionAnswer))
            _BreastPumpIssuanceQuestionAnswers = value
        End Set
    End Property
    Private _BreastPumpIssuanceQuestionAnswers As IList(Of BreastPumpIssuanceQuestionAnswer)

    ''' <summary>
    ''' Retrieve a list of the BreastPumpIssuanceQuestionAnswers for this question.
    ''' </summary>
    Private Property LocalBreastPumpIssuanceQuestionAnswers() As IList(Of BreastPumpIssuanceQuestionAnswer)
        Get
            ' Shares the backing field with BreastPumpIssuanceQuestionAnswers, so both properties
            ' always see one list and whichever is read first triggers the load.
            If _BreastPumpIssuanceQuestionAnswers Is Nothing Then
                If ID = 0 Then
                    _BreastPumpIssuanceQuestionAnswers = New List(Of BreastPumpIssuanceQuestionAnswer)
                Else
                    _BreastPumpIssuanceQuestionAnswers = DataServicesFactory.GetCarePlanDataService.GetBreastPumpIssuanceQuestionAnswersForQuestion(ID).ToList
                End If
            End If
            Return _BreastPumpIssuanceQuestionAnswers
        End Get
        Set(value As IList(Of BreastPumpIssuanceQuestionAnswer))
            _BreastPumpIssuanceQuestionAnswers = value
        End Set
    End Property

    ''' <summary>
    ''' The back-reference is set before the add; duplicates are not checked, and a Nothing argument
    ''' throws on the first statement.
    ''' </summary>
    Public Sub AddBreastPumpIssuanceQuestionAnswer(BreastPumpIssuanceQuestionAnswer As BreastPumpIssuanceQuestionAnswer)

        BreastPumpIssuanceQuestionAnswer.BreastPumpIssuanceQuestion = Me
        LocalBreastPumpIssuanceQuestionAnswers.Add(BreastPumpIssuanceQuestionAnswer)
    End Sub

    Public Sub RemoveBreastPumpIssuanceQuestionAnswer(BreastPumpIssuanceQuestionAnswer As BreastPumpIssuanceQuestionAnswer)
        ' A Nothing answer or one not found by the list's equality test is ignored; the removal
        ' changes only the in-memory list and deletes nothing from the store.
        If BreastPumpIssuanceQuestionAnswer IsNot Nothing AndAlso BreastPumpIssuanceQuestionAnswers.Contains(BreastPumpIssuanceQuestionAnswer) Then
            LocalBreastPumpIssuanceQuestionAnswers.Remove(BreastPumpIssuanceQuestionAnswer)
        End If
    End Sub

    ''' <summary>
    ''' Answers are read fresh from the service rather than from the cached list, so only stored
    ''' answers are deleted, each before the question they belong to.
    ''' </summary>
    Public Shared Sub RemoveBreastPumpIssuanceQuestion(Question As BreastPumpIssuanceQuestion)
        Dim AnswersToDelete As IList(Of BreastPumpIssuanceQuestionAnswer)
        AnswersToDelete = DataServicesFactory.GetCarePlanDataService.GetBreastPumpIssuanceQuestionAnswersForQuestion(Question.ID)
        For Each AnswerToBeDeleted In AnswersToDelete
            DataServicesFactory.GetCarePlanDataService().RemoveBreastPumpIssuanceQuestionAnswer(AnswerToBeDeleted.ID)
        Next
        DataServicesFactory.GetCarePlanDataService().RemoveBreastPumpIssuanceQuestion(Question.ID)
    End Sub

    ''' <summary>
    ''' Returns the service's integer result, which the bulk save below treats as the stored
    ''' question ID.
    ''' </summary>
    Public Shared Function AddOrUpdateBreastPumpIssuanceQuestion(_BreastPumpIssuanceQuestion As BreastPumpIssuanceQuestion) As Integer
        Return DataServicesFactory.GetCarePlanDataService.AddOrUpdateBreastPumpIssuanceQuestion(_BreastPumpIssuanceQuestion)
    End Function

    Public Shared Function AddOrUpdateBreastPumpIssuanceQuestionAnswer(_BreastPumpIssuanceQuestionAnswer As BreastPumpIssuanceQuestionAnswer) As Integer
        Return DataServicesFactory.GetCarePlanDataService.AddOrUpdateBreastPumpIssuanceQuestionAnswer(_BreastPumpIssuanceQuestionAnswer)
    End Function

    ''' <summary>
    ''' Questions and their answers are updated in place with their stored IDs; the returned list
    ''' holds one question ID per input question, in input order.
    ''' </summary>
    Public Shared Function AddOrUpdateAllBreastPumpIssuanceQuestions(ByRef BreastPumpIssuanceQuestions As List(Of BreastPumpIssuanceQuestion), DeletedBreastPumpIssuanceQuestionAnswers As List(Of BreastPumpIssuanceQuestionAnswer)) As List(Of Integer)
        Dim UserIDList = New List(Of Integer)
        For Each BreastPumpIssuanceQuestion In BreastPumpIssuanceQuestions
            Dim BreastPumpIssuanceQuestionID = DataServicesFactory.GetCarePlanDataService.AddOrUpdateBreastPumpIssuanceQuestion(BreastPumpIssuanceQuestion)
            UserIDList.Add(BreastPumpIssuanceQuestionID)
            ' Writing the ID back lets a new question (ID 0) pass its assigned ID on to its
            ' answers, for example 0 becomes 42 and every answer below gets
            ' BreastPumpIssuanceQuestionID 42.
            BreastPumpIssuanceQuestion.ID = BreastPumpIssuanceQuestionID
            ' When any deleted answers are passed in, each one is appended only to the answer
            ' list of the question whose ID it already holds, so it runs through the save loop
            ' below once. DeletedBreastPumpIssuanceQuestionAnswers must not be
            ' Nothing, because Count is read on every pass.
            If DeletedBreastPumpIssuanceQuestionAnswers.Count > 0 Then
                Dim NewItems = New List(Of BreastPumpIssuanceQuestionAnswer)
                ' Example: question 7 holds answers A and B while the deleted list holds C for
                ' question 7 and D for question 9, so the new list is A, B, C, and D is saved only
                ' if question 9 is in the input; reading the answers here may load them from the
                ' service now that the ID is non-zero.
                NewItems = BreastPumpIssuanceQuestion.BreastPumpIssuanceQuestionAnswers.Concat(DeletedBreastPumpIssuanceQuestionAnswers.Where(Function(_answer) _answer.BreastPumpIssuanceQuestionID = BreastPumpIssuanceQuestionID)).ToList
                BreastPumpIssuanceQuestion.BreastPumpIssuanceQuestionAnswers = NewItems
            End If
            For Each BreastPumpIssuanceQuestionAnswer In BreastPumpIssuanceQuestion.BreastPumpIssuanceQuestionAnswers
                BreastPumpIssuanceQuestionAnswer.BreastPumpIssuanceQuestionID = BreastPumpIssuanceQuestionID
                ' The stored ID is written back, so a newly added answer leaves with its assigned
                ' ID.
                BreastPumpIssuanceQuestionAnswer.ID = DataServicesFactory.GetCarePlanDataService.AddOrUpdateBreastPumpIssuanceQuestionAnswer(BreastPumpIssuanceQuestionAnswer)
            Next
        Next
        Return UserIDList
    End Function

#End Region

End Class

''' <summary>
''' Answers keep their links as raw IDs; unlike the question class, neither the owning question nor
''' the next question is loaded from those IDs.
''' </summary>
<DataContract()>
Public Class BreastPumpIssuanceQuestionAnswer
    Inherits ModelBase

#Region "Construction"

    ''' <summary>
    ''' Create a new BreastPumpIssuanceQuestionAnswer
    ''' </summary>
    Public Sub New()

    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' BreastPumpIssuanceQuestionID as integer
    ''' </summary>
    <DataMember()>
    Public Property BreastPumpIssuanceQuestionID As Integer

    ''' <summary>
    ''' NextBreastPumpIssuanceQuestionID as integer
    ''' </summary>
    <DataMember()>
    Public Property NextBreastPumpIssuanceQuestionID As Integer?

    ''' <summary>
    ''' ProductTypeID as integer?
    ''' </summary>
    <DataMember()>
    Public Property ProductTypeID As Integer?

    ''' <summary>
    ''' A link to the BreastPumpIssuanceQuestion
    ''' </summary>
    <DataMember()>
    Public Property BreastPumpIssuanceQuestion() As BreastPumpIssuanceQuestion
        Get
            ' Set by AddBreastPumpIssuanceQuestionAnswer; otherwise it stays Nothing even when
            ' BreastPumpIssuanceQuestionID is set.
            Return _BreastPumpIssuanceQuestion
        End Get
        Set(value As BreastPumpIssuanceQuestion)
            _BreastPumpIssuanceQuestion = value
        End Set
    End Property
    Private _BreastPumpIssuanceQuestion As BreastPumpIssuanceQuestion

    ''' <summary>
    ''' ProductType as ProductType
    ''' </summary>
    <DataMember()>
    Public Property ProductType() As ProductType
        Get
            ' Any ID with a value triggers a load, including 0, unlike the non-zero check used for
            ' the default next question.
            If _ProductType Is Nothing AndAlso ProductTypeID.HasValue Then
                _ProductType = DataServicesFactory.GetInventoryDataservice.GetProductTypes(ProductTypeID.Value)
            End If
            Return _ProductType
        End Get
        Set(value As ProductType)
            _ProductType = value
            ' Assigning Nothing clears the cached object but keeps ProductTypeID, so the next read
            ' reloads the product type from that ID.
            If value IsNot Nothing Then
                ProductTypeID = New Integer?(_ProductType.ID)
            End If
        End Set
    End Property
    Private _ProductType As ProductType

    ''' <summary>
    ''' Get or set the AnswerText
    ''' </summary>
    <DataMember()>
    Public Property AnswerText As String

    ''' <summary>
    ''' A link to the Next Question
    ''' </summary>
    <DataMember()>
    Public Property NextBreastPumpIssuanceQuestion() As BreastPumpIssuanceQuestion
        Get
            ' Never filled from NextBreastPumpIssuanceQuestionID; it returns only what a caller
            ' has assigned.
            Return _NextBreastPumpIssuanceQuestion
        End Get
        Set(value As BreastPumpIssuanceQuestion)
            _NextBreastPumpIssuanceQuestion = value
        End Set
    End Property
    Private _NextBreastPumpIssuanceQuestion As BreastPumpIssuanceQuestion

    ''' <summary>
    '''  Get or set the IsActive
    ''' </summary>
    <DataMember()>
    Public Property IsActive As Boolean

    ''' <summary>
    '''  Get or set the SortOrder
    ''' </summary>
    <DataMember()>
    Public Property SortOrder As Integer

#End Region

End Class
