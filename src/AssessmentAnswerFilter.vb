' Narrows a set of assessment answers to those whose ID columns match given lists. The array and
' enumerable overloads of Search convert their input with AsSafeQueryable and pass it to the
' IQueryable overload, which does all the filtering. Each ID list that is set adds one Where
' clause, so criteria that are set combine with AND. A list left as Nothing leaves its column
' unfiltered, whereas an empty list matches no rows.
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
    ''' ParamArray lets callers pass answers as separate arguments, as in Search(a, b).
    ''' </summary>
    Public Overloads Function Search(ParamArray values As AssessmentAnswer()) As IQueryable(Of AssessmentAnswer)
        Return Search(values.AsSafeQueryable())
    End Function

    Public Overloads Function Search(values As IEnumerable(Of AssessmentAnswer)) As IQueryable(Of AssessmentAnswer)
        Return Search(values.AsSafeQueryable())
    End Function

    ''' <summary>
    ''' Applies the criteria that are set to the query; Nothing gives Nothing.
    ''' </summary>
    Public Overloads Function Search(values As IQueryable(Of AssessmentAnswer)) As IQueryable(Of AssessmentAnswer)
        If values Is Nothing Then Return Nothing
        Dim result As IQueryable(Of AssessmentAnswer) = values
        ' For example, IDs {3, 5} with VendorAuthorizationIDs {9} keeps only answers whose ID is 3
        ' or 5 and whose VendorAuthorizationID is 9.
        If IDs IsNot Nothing Then
            ' Copying into a local List fixes the IDs at the moment Search runs, so changing the
            ' IDs property afterwards does not alter the returned query; the other blocks below
            ' work the same way.
            Dim idList As List(Of Integer) = IDs.ToList()
            result = result.Where(Function(a) idList.Contains(a.ID))
        End If
        If DietaryContactIDs IsNot Nothing Then
            Dim dietaryContactIDList As List(Of Integer) = DietaryContactIDs.ToList()
            result = result.Where(Function(a) dietaryContactIDList.Contains(a.DietaryContactID))
        End If
        If FamilyAssessmentContactIDs IsNot Nothing Then
            Dim familyAssessmentContactIDList As List(Of Integer) = FamilyAssessmentContactIDs.ToList()
            result = result.Where(Function(a) familyAssessmentContactIDList.Contains(a.FamilyAssessmentContactID))
        End If
        If AssessmentQuestionIDs IsNot Nothing Then
            Dim assessmentQuestionIDList As List(Of Integer) = AssessmentQuestionIDs.ToList()
            result = result.Where(Function(a) assessmentQuestionIDList.Contains(a.AssessmentQuestionID))
        End If
        If AssessmentQuestionAnswerIDs IsNot Nothing Then
            Dim assessmentQuestionAnswerIDList As List(Of Integer) = AssessmentQuestionAnswerIDs.ToList()
            result = result.Where(Function(a) assessmentQuestionAnswerIDList.Contains(a.AssessmentQuestionAnswerID))
        End If
        If VendorAuthorizationIDs IsNot Nothing Then
            Dim vendorAuthorizationIDList As List(Of Integer) = VendorAuthorizationIDs.ToList()
            result = result.Where(Function(a) vendorAuthorizationIDList.Contains(a.VendorAuthorizationID))
        End If
        ' The query stays deferred, so no rows are read until the caller enumerates it.
        Return result
    End Function

End Class
