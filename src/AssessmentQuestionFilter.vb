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

    ''' <summary>
    ''' Applies the criteria that are set to the query; Nothing gives Nothing.
    ''' </summary>
    Public Overloads Function Search(values As IQueryable(Of AssessmentQuestion)) As IQueryable(Of AssessmentQuestion)
        If values Is Nothing Then Return Nothing
        Dim result As IQueryable(Of AssessmentQuestion) = values
        If IDs IsNot Nothing Then
            Dim idList As List(Of Integer) = IDs.ToList()
            result = result.Where(Function(a) idList.Contains(a.ID))
        End If
        If ParentAssessmentQuestionIDs IsNot Nothing Then
            Dim parentAssessmentQuestionIDList As List(Of Integer) = ParentAssessmentQuestionIDs.ToList()
            result = result.Where(Function(a) a.DietaryQuestionParentID.HasValue AndAlso parentAssessmentQuestionIDList.Contains(a.DietaryQuestionParentID.Value))
        End If
        If ctWicCategoryIDs IsNot Nothing Then
            Dim ctWicCategoryIDList As List(Of Integer) = ctWicCategoryIDs.ToList()
            result = result.Where(Function(a) a.WICCategoryID.HasValue AndAlso ctWicCategoryIDList.Contains(a.WICCategoryID.Value))
        End If
        If ctDietaryAgeCategoryIDs IsNot Nothing Then
            Dim ctDietaryAgeCategoryIDList As List(Of Integer) = ctDietaryAgeCategoryIDs.ToList()
            result = result.Where(Function(a) a.DietaryAgeCategoryID.HasValue AndAlso ctDietaryAgeCategoryIDList.Contains(a.DietaryAgeCategoryID.Value))
        End If
        If ctAssessmentQuestionTypeIDs IsNot Nothing Then
            Dim ctAssessmentQuestionTypeIDList As List(Of Integer) = ctAssessmentQuestionTypeIDs.ToList()
            result = result.Where(Function(a) ctAssessmentQuestionTypeIDList.Contains(a.ctAssessmentQuestionTypeID))
        End If
        If IsRequired.HasValue Then
            Dim isRequiredValue = IsRequired.Value
            result = result.Where(Function(a) a.IsRequired = isRequiredValue)
        End If
        If IsApplicantQuestion.HasValue Then
            Dim isApplicantQuestionValue = IsApplicantQuestion.Value
            result = result.Where(Function(a) a.IsApplicantQuestion = isApplicantQuestionValue)
        End If
        If IsParticipantQuestion.HasValue Then
            Dim isParticipantQuestionValue = IsParticipantQuestion.Value
            result = result.Where(Function(a) a.IsParticipantQuestion = isParticipantQuestionValue)
        End If
        If IsEnrolleeQuestion.HasValue Then
            Dim isEnrolleeQuestionValue = IsEnrolleeQuestion.Value
            result = result.Where(Function(a) a.IsEnrolleeQuestion = isEnrolleeQuestionValue)
        End If
        If IsActive.HasValue Then
            Dim isActiveValue = IsActive.Value
            result = result.Where(Function(a) a.IsActive = isActiveValue)
        End If
        Return result
    End Function

End Class
