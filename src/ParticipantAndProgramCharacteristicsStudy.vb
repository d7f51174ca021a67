Imports Tormevo.Framework.Services.Logging
Imports Tormevo.Framework.Validators
Imports System.Runtime.Serialization
Imports System.ServiceModel

<DataContract()>
Partial Public Class ParticipantAndProgramCharacteristicsStudy
    Inherits ModelBase

    ''' <summary>
    ''' This method adds or updates the Assessment Answers for Study and returns true if successful otherwise false
    ''' </summary>
    Public Shared Function AddOrUpdateAssessmentAnswers(_AssessmentAnswer As List(Of AssessmentAnswer)) As Boolean
        ' The whole list is sent in one call. There is no exception handling here, so service
        ' faults reach the caller instead of returning False.
        Return DataServicesFactory.GetCertificationDataService().AddOrUpdateAssessmentAnswers(_AssessmentAnswer)
    End Function


    ''' <summary>
    ''' This method returns AssessmentAnswers for Study
    ''' </summary>
    Public Shared Function GetAssessmentAnswers() As List(Of AssessmentAnswer)
        ' No filter is passed, so the service decides which answers come back.
        Return DataServicesFactory.GetCertificationDataService().GetAssessmentAnswers()
    End Function


End Class
