Imports System.Linq.Expressions
Imports System.Runtime.Serialization
Imports Tormevo.Framework

''' <summary>
''' Filters the result of a search of the AssessmentQuestion table.
''' </summary>
<Serializable()>
<DataContract>
Partial Public Class AssessmentQuestionFilter

    ''' <summary>
    ''' Identifier(s) of assessment question.
    ''' </summary>
    <DataMember()>
    Public Property IDs As IEnumerable(Of Integer)

    ''' <summary>
    ''' Identifier(s) of parent assessment question.
    ''' </summary>
    <DataMember()>
    Public Property ParentAssessmentQuestionIDs As IEnumerable(Of Integer)

    ''' <summary>
    ''' Identifier(s) of WIC category.
    ''' </summary>
    <DataMember()>
    Public Property ctWicCategoryIDs As IEnumerable(Of Integer)

    ''' <summary>
    ''' Identifier(s) of age category.
    ''' </summary>
    <DataMember()>
    Public Property ctDietaryAgeCategoryIDs As IEnumerable(Of Integer)

    ''' <summary>
    ''' Identifier(s) of question types.
    ''' </summary>
    <DataMember()>
    Public Property ctAssessmentQuestionTypeIDs As IEnumerable(Of Integer)


    ''' <summary>
    ''' Boolean value of required question.
    ''' </summary>
    <DataMember()>
    Public Property IsRequired As Boolean?

    ''' <summary>
    ''' Boolean value of applicant question.
    ''' </summary>
    <DataMember()>
    Public Property IsApplicantQuestion As Boolean?

    ''' <summary>
    ''' Boolean value of participant question.
    ''' </summary>
    <DataMember()>
    Public Property IsParticipantQuestion As Boolean?

    ''' <summary>
    ''' Boolean value of enrollee question.
    ''' </summary>
    <DataMember()>
    Public Property IsEnrolleeQuestion As Boolean?

    ''' <summary>
    ''' Boolean value of active question.
    ''' </summary>
    <DataMember()>
    Public Property IsActive As Boolean?

    ''' <summary>
    ''' Applies this filter to questions already in memory. ParamArray allows Search(q1, q2) or
    ''' Search(). The empty call gives an empty array, not Nothing, and an array argument is passed
    ''' through as is.
    ''' </summary>
    Public Overloads Function Search(ParamArray values As AssessmentQuestion()) As IQueryable(Of AssessmentQuestion)
        Return Search(values.AsSafeQueryable())
    End Function

    ''' <summary>
    ''' Any sequence, such as a List(Of AssessmentQuestion), binds here rather than to the
    ''' ParamArray form, because a List is not an AssessmentQuestion. Both forms end in the
    ''' IQueryable overload.
    ''' </summary>
    Public Overloads Function Search(values As IEnumerable(Of AssessmentQuestion)) As IQueryable(Of AssessmentQuestion)
        Return Search(values.AsSafeQueryable())
    End Function

End Class
