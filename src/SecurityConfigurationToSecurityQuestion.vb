Imports System.Runtime.Serialization

<DataContract()> _
Partial Public Class SecurityConfigurationToSecurityQuestion : Inherits ModelBase

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Together with m_SecurityQuestionID, this field pairs one security configuration with one
    ''' security question by their IDs.
    ''' </summary>
    Private m_SecurityConfigurationID As Integer
    <DataMember()> _
    Public Property SecurityConfigurationID As Integer
        Get
            Return m_SecurityConfigurationID
        End Get
        Set(value As Integer)
            m_SecurityConfigurationID = value
        End Set
    End Property

    Private m_SecurityQuestionID As Integer
    <DataMember()> _
    Public Property SecurityQuestionID As Integer
        Get
            Return m_SecurityQuestionID
        End Get
        Set(value As Integer)
            m_SecurityQuestionID = value
        End Set
    End Property


    ''' <summary>
    ''' Sends the whole list of question IDs and the configuration ID to the security data service
    ''' in one call and returns the service's Boolean result. The list is passed on as given, with
    ''' no filtering, deduplication or null check here.
    ''' </summary>
    Public Shared Function UpdateSecurityQuestions(SecurityQuestionIDs As List(Of Integer), SecurityConfigurationID As Integer) As Boolean

        Dim DataService As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()

        Return DataService.UpdateSecurityQuestions(SecurityQuestionIDs, SecurityConfigurationID)

    End Function

End Class
