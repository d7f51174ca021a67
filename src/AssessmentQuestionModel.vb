' Holds one assessment question with its answers, audience flags and links to other questions,
' marked for data-contract serialization. Every read and write is passed straight to the
' certification data service. The shared methods load question models, questions or answers, save
' lists of them, and delete answers by ID. There is no per-instance save, so callers edit
' instances and hand whole lists back to one of the save methods.
Option Explicit On
Imports Tormevo.Utilities.Interfaces
Imports Tormevo.Utilities.Services
Imports Tormevo.Utilities.Functions
Imports Tormevo.Utilities.Enums
Imports System.Runtime.Serialization

<DataContract()>
Public Class AssessmentQuestionModel
    Inherits ModelBase

#Region "Properties"
<DataMember()>
    Public Property ctAssessmentQuestionTypeID As Integer
<DataMember()>
    Public Property QuestionTypeID As Integer
''' <summary>
''' These nullable IDs hold Nothing when no value was set, which callers must tell apart from zero.
''' </summary>
<DataMember()>
    Public Property DietaryAgeCategoryID As Nullable(Of Integer)
<DataMember()>
    Public Property DietaryQuestionParentID As Nullable(Of Integer)
<DataMember()>
    Public Property WICCategoryID As Nullable(Of Integer)
<DataMember()>
    Public Property AssessmentQuestionType As String
<DataMember()>
    Public Property QuestionText As String
<DataMember()>
    Public Property IsApplicantQuestion As Boolean
<DataMember()>
    Public Property IsParticipantQuestion As Boolean
<DataMember()>
    Public Property IsEnrolleeQuestion As Boolean
<DataMember()>
    Public Property IsActive As Boolean
<DataMember()>
    Public Property IsRequired As Boolean
<DataMember()>
    Public Property SortOrder As Integer
''' <summary>
''' Each audience flag is an independent Boolean, so one question can be marked for several groups
''' at once or for none.
''' </summary>
<DataMember()>
    Public Property IsInfant0_4Months As Boolean
<DataMember()>
    Public Property IsInfant5_8Months As Boolean
<DataMember()>
    Public Property IsInfant9_12Months As Boolean
<DataMember()>
    Public Property IsChild As Boolean
<DataMember()>
    Public Property IsPregnantWoman As Boolean
<DataMember()>
    Public Property IsBreastfeedingWoman As Boolean
<DataMember()>
    Public Property IsNonBreastfeedingWoman As Boolean
<DataMember()>
    Public Property IsFamilyQuestion As Boolean
<DataMember()>
    Public Property QuestionID As Integer
''' <summary>
''' Both child lists start empty when an instance is constructed, so code adding links or answers to
''' a new model need not create them first.
''' </summary>
<DataMember()>
    Public Property AssessmentQuestionToAssessmentQuestionModel As New List(Of AssessmentQuestionToAssessmentQuestionModel)
<DataMember()>
    Public Property AssessmentQuestionsAnswers As New List(Of AssessmentQuestionAnswer)
<DataMember()>
    Public Property QuestionTypeName As String
<DataMember()>
    Public Property QuestionChanged As Boolean
#End Region

#Region "Shared Methods"
    ''' <summary>
    ''' The vendor flag is handed to the service unchanged, and the service decides which questions
    ''' it selects.
    ''' </summary>
    Public Shared Function GetAllAssessementQuestionModule(ByVal IsVendorAssessment As Boolean) As List(Of AssessmentQuestionModel)
        Return DataServicesFactory.GetCertificationDataService().GetAllAssessementQuestionModule(IsVendorAssessment)
    End Function

    Public Shared Function GetAllAssessmentQuestionAnswers() As List(Of AssessmentQuestionAnswer)
        Return DataServicesFactory.GetCertificationDataService().GetAllAssessmentQuestionAnswers
    End Function

    Public Shared Function GetAllAssessmentQuestions() As List(Of AssessmentQuestion)
        Return DataServicesFactory.GetCertificationDataService().GetAllAssessmentQuestions
    End Function

    ''' <summary>
    ''' Takes whole question models with their answers and links inside them. The overload below
    ''' takes plain questions and answers as two separate lists.
    ''' </summary>
    Public Shared Function AddOrUpdateAllAssessmentQuestions(_AssessmentQuestion As List(Of AssessmentQuestionModel)) As Boolean
        Return DataServicesFactory.GetCertificationDataService().AddOrUpdateAllAssessmentQuestions(_AssessmentQuestion)
    End Function
    Public Shared Function AddOrUpdateAssessmentQuestions(_AssessmentQuestions As List(Of AssessmentQuestion), _AssessmentQuestionAnswers As List(Of AssessmentQuestionAnswer)) As Boolean
        Return DataServicesFactory.GetCertificationDataService().AddOrUpdateAssessmentQuestions(_AssessmentQuestions, _AssessmentQuestionAnswers)
    End Function
    ''' <summary>
    ''' Answers are removed by ID only, and the Boolean result comes straight from the service.
    ''' </summary>
    Shared Function DeleteAssessmentQuestionAnswers(AssessmentQuestionAnswerIDs As IList(Of Integer)) As Boolean
        Return DataServicesFactory.GetCertificationDataService.DeleteAssessmentQuestionAnswers(AssessmentQuestionAnswerIDs)
    End Function

#End Region

End Class
