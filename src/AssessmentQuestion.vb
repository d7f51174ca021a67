' Holds an assessment question and its answers. The lookup objects for the question's category,
' age category and question type are taken from the configuration on first read and cached beside
' their raw IDs. Each answer points back to its question: the list setter and
' AddAssessmentQuestionAnswer both set each answer's AssessmentQuestion to this question, so the
' link holds however the list is filled. The two shared methods save a question or a single answer
' by handing it to the certification data service and return that service's integer result.
Imports System.Runtime.Serialization

<DataContract>
Public Class AssessmentQuestion
    Inherits ModelBase

    <DataMember()> Public Property ctAssessmentQuestionTypeID As Int32
    <DataMember()> Public Property QuestionTypeID As Int32
    <DataMember()> Public Property DietaryAgeCategoryID As Int32?
    <DataMember()> Public Property DietaryQuestionParentID As Int32?
    <DataMember()> Public Property WICCategoryID As Int32?
    <DataMember()> Public Property QuestionText As String
    <DataMember()> Public Property IsApplicantQuestion As Boolean
    <DataMember()> Public Property IsParticipantQuestion As Boolean
    <DataMember()> Public Property IsEnrolleeQuestion As Boolean
    <DataMember()> Public Property IsActive As Boolean
    <DataMember()> Public Property IsRequired As Boolean
    <DataMember()> Public Property SortOrder As Int32


    Public Property DietaryAgeCategory As Model.Lookup.DietaryAgeCategory
        Get
            ' GetValueOrDefault turns a missing ID into zero, so both Nothing and 0 skip the
            ' lookup. When no category has the ID, FirstOrDefault leaves the cache Nothing, so
            ' every later read searches again.
            If m_DietaryAgeCategory Is Nothing AndAlso DietaryAgeCategoryID.GetValueOrDefault() <> 0 Then
                m_DietaryAgeCategory = Configuration.Current.DietaryAgeCategories.Where(Function(_Item As Model.Lookup.DietaryAgeCategory) _Item.ID = DietaryAgeCategoryID).FirstOrDefault
            End If
            Return m_DietaryAgeCategory
        End Get
        Set(ByVal value As Model.Lookup.DietaryAgeCategory)
            m_DietaryAgeCategory = value
            ' Assigning a category sets the ID as well, which keeps the two in step.
            DietaryAgeCategoryID = value.ID
        End Set
    End Property
    Dim m_DietaryAgeCategory As Model.Lookup.DietaryAgeCategory

    Public Property WICCategory As Model.Lookup.WICCategory
        Get
            ' A missing or non-positive ID leaves the category Nothing. Single throws when the ID
            ' matches no configured category or matches more than one.
            If m_WICCategory Is Nothing AndAlso WICCategoryID.HasValue AndAlso WICCategoryID > 0 Then
                m_WICCategory = Configuration.Current.WICCategories.Where(Function(_Category As Model.Lookup.WICCategory) _Category.ID = WICCategoryID.Value).Single
            End If
            Return m_WICCategory
        End Get
        Set(ByVal value As Model.Lookup.WICCategory)
            m_WICCategory = value
            ' Assigning Nothing also clears the ID, so the getter does not look up the old
            ' category again.
            If Not value Is Nothing Then
                WICCategoryID = value.ID
            Else
                WICCategoryID = Nothing
            End If
        End Set
    End Property
    Dim m_WICCategory As Model.Lookup.WICCategory

    Public Property DefaultNextAssessmentQuestion As AssessmentQuestion
        Get
            Throw New NotImplementedException
        End Get
        Set(ByVal value As AssessmentQuestion)
            Throw New NotImplementedException
        End Set
    End Property

    Public Property QuestionType As Model.Lookup.QuestionType
        Get
            ' Comparing an Int32 with Nothing compares it with 0, so an ID of 0 skips the lookup.
            ' Single throws unless exactly one configured type has the ID.
            If m_QuestionType Is Nothing AndAlso Not QuestionTypeID = Nothing Then
                m_QuestionType = Configuration.Current.QuestionTypes.Where(Function(_Item As Model.Lookup.QuestionType) _Item.ID = QuestionTypeID).Single
            End If
            Return m_QuestionType
        End Get
        Set(ByVal value As Model.Lookup.QuestionType)
            m_QuestionType = value
            QuestionTypeID = value.ID
        End Set
    End Property
    Dim m_QuestionType As Model.Lookup.QuestionType

    <DataMember()>
    Public Property AssessmentQuestionAnswers As List(Of AssessmentQuestionAnswer)
        Get
            Return m_AssessmentQuestionAnswers
        End Get
        Set(ByVal value As List(Of AssessmentQuestionAnswer))
            ' The given list is kept as is, not copied, so later changes made through it show
            ' here. Each answer in it is pointed at this question.
            m_AssessmentQuestionAnswers = value
            If Not m_AssessmentQuestionAnswers Is Nothing Then
                For Each AssessmentQuestionAnswer In m_AssessmentQuestionAnswers
                    AssessmentQuestionAnswer.AssessmentQuestion = Me
                Next
            End If
        End Set
    End Property
    ''' <summary>
    ''' Starts as Nothing, so Remove throws until a list has been assigned or an answer added.
    ''' </summary>
    Private m_AssessmentQuestionAnswers As List(Of AssessmentQuestionAnswer)

    Public Sub AddAssessmentQuestionAnswer(ByVal AssessmentQuestionAnswer As AssessmentQuestionAnswer)
        ' The list is created on the first add, so adding works on a new question.
        AssessmentQuestionAnswer.AssessmentQuestion = Me
        If m_AssessmentQuestionAnswers Is Nothing Then
            m_AssessmentQuestionAnswers = New List(Of AssessmentQuestionAnswer)
        End If
        AssessmentQuestionAnswers.Add(AssessmentQuestionAnswer)
    End Sub

    Public Sub RemoveAssessmentQuestionAnswer(ByVal AssessmentQuestionAnswer As AssessmentQuestionAnswer)
        ' An answer that is Nothing or not in the list is ignored. List.Remove drops only the
        ' first matching entry, so an answer added twice stays in the list once.
        If Not AssessmentQuestionAnswer Is Nothing AndAlso AssessmentQuestionAnswers.Contains(AssessmentQuestionAnswer) Then
            AssessmentQuestionAnswers.Remove(AssessmentQuestionAnswer)
        End If
    End Sub

#Region "Service Methods"

    Public Shared Function AddOrUpdateAssessmentQuestion(ByVal _AssessmentQuestion As AssessmentQuestion) As Integer
        Return DataServicesFactory.GetCertificationDataService().AddOrUpdateAssessmentQuestion(_AssessmentQuestion)
    End Function

    Public Shared Function AddOrUpdateAssessmentQuestionAnswer(ByVal _AssessmentQuestionAnswer As AssessmentQuestionAnswer) As Integer
        Return DataServicesFactory.GetCertificationDataService().AddOrUpdateAssessmentQuestionAnswer(_AssessmentQuestionAnswer)
    End Function
#End Region


End Class

<DataContract>
Public Class AssessmentQuestionAnswer
    Inherits ModelBase

    <DataMember()> Public Property AssessmentQuestionID As Integer
    <DataMember()> Public Property IsFreeForm As Boolean
    <DataMember()> Public Property ShowChildrenOnResponse As Boolean

    ''' <summary>
    ''' This link is not a data member, so it is not serialized, and setting it does not change
    ''' AssessmentQuestionID.
    ''' </summary>
    Public Property AssessmentQuestion As AssessmentQuestion
        Get
            Return m_AssessmentQuestion
        End Get
        Set(ByVal value As AssessmentQuestion)
            m_AssessmentQuestion = value
        End Set
    End Property
    Private m_AssessmentQuestion As AssessmentQuestion
    <DataMember()> Public Property AnswerText As String
        Get
            Return m_AnswerText
        End Get
        Set(ByVal value As String)
            m_AnswerText = value
        End Set
    End Property
    Private m_AnswerText As String
    <DataMember()> Public Property IsActive As Boolean
        Get
            Return m_IsActive
        End Get
        Set(ByVal value As Boolean)
            m_IsActive = value
        End Set
    End Property
    Private m_IsActive As Boolean
    <DataMember()> Public Property SortOrder As Int32
        Get
            Return m_SortOrder
        End Get
        Set(ByVal value As Int32)
            m_SortOrder = value
        End Set
    End Property
    Private m_SortOrder As Int32
End Class
