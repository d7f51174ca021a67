Imports System.Linq.Expressions
Imports System.Runtime.Serialization
Imports Tormevo.Framework

''' <summary>
''' Filters the result of a search of the AssessmentAnswer table.
''' </summary>
<Serializable()>
<DataContract>
Partial Public Class AssessmentAnswerFilter

    ''' <summary>
    ''' Identifier(s) of assessment answer.
    ''' </summary>
    <DataMember()>
    Public Property IDs As IEnumerable(Of Integer)


    ''' <summary>
    ''' Identifier(s) of dietary contact.
    ''' </summary>
    <DataMember()>
    Public Property DietaryContactIDs As IEnumerable(Of Integer)


    ''' <summary>
    ''' Identifier(s) of family assessment contact.
    ''' </summary>
    <DataMember()>
    Public Property FamilyAssessmentContactIDs As IEnumerable(Of Integer)

    ''' <summary>
    ''' Identifier(s) of assessment question.
    ''' </summary>
    <DataMember()>
    Public Property AssessmentQuestionIDs As IEnumerable(Of Integer)

    ''' <summary>
    ''' Identifier(s) of assessment question answers.
    ''' </summary>
    <DataMember()>
    Public Property AssessmentQuestionAnswerIDs As IEnumerable(Of Integer)

    ''' <summary>
    ''' Identifier(s) of vendor authorization.
    ''' </summary>
    <DataMember()>
    Public Property VendorAuthorizationIDs As IEnumerable(Of Integer)

    ''' <summary>
    ''' ParamArray lets callers pass answers one by one. With no arguments, values is an empty
    ''' array, not Nothing. The answers are wrapped by AsSafeQueryable and passed to the IQueryable
    ''' overload of Search.
    ''' </summary>
    Public Overloads Function Search(ParamArray values As AssessmentAnswer()) As IQueryable(Of AssessmentAnswer)
        Return Search(values.AsSafeQueryable())
    End Function

    ''' <summary>
    ''' A List or other sequence binds here instead of the ParamArray overload, then takes the same
    ''' AsSafeQueryable path.
    ''' </summary>
    Public Overloads Function Search(values As IEnumerable(Of AssessmentAnswer)) As IQueryable(Of AssessmentAnswer)
        Return Search(values.AsSafeQueryable())
    End Function

End Class
