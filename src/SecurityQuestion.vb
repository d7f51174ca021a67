Imports System.Runtime.Serialization

<DataContract()> _
Public Class SecurityQuestion : Inherits ModelBase

    Public Sub New()
    End Sub

    <DataMember()> _
    Public Property Question As String

    <DataMember()> _
    Public Property IsActive As Boolean


    ''' <summary>
    ''' ToList copies the service's sequence into a new List, so callers get a list they can change
    ''' independently.
    ''' </summary>
    Public Shared Function GetAllSecurityQuestions() As List(Of SecurityQuestion)
        Dim DataService As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()

        Return DataService.GetAllSecurityQuestions().ToList
    End Function

    ''' <summary>
    ''' Returns the questions the data service gives for the user type ID, also materialized with
    ''' ToList behind the IList return type.
    ''' </summary>
    Public Shared Function GetUserSecurityQuestions(UserTypeID As Integer) As IList(Of SecurityQuestion)
        Dim DataService As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()

        Return DataService.GetSecurityQuestions(UserTypeID).ToList

    End Function

End Class
