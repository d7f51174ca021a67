' Attaches an alert to a family and, optionally, to one individual in it. The work goes through
' data services from DataServicesFactory: the common service for alert queries and saves, the
' family service for individuals, and the security service for users. The three list functions
' differ only in the status filter they pass. CreatedBy overrides the base so that it yields a
' user name.
Imports Tormevo.Utilities
Imports Tormevo.Utilities.Services

Public Class AlertFamily
    Inherits Alert

    Private m_FamilyID As Integer
    Private m_IndividualID As Integer?

#Region "Properties"

    Public Property FamilyID As Integer
        Get
            Return m_FamilyID
        End Get
        Set(ByVal value As Integer)
            m_FamilyID = value
        End Set
    End Property

    Public Property IndividualID As Integer?
        Get
            Return m_IndividualID
        End Get
        Set(ByVal value As Integer?)
            m_IndividualID = value
        End Set
    End Property
#End Region

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The loaded creator object is used first. Without it, a positive CreatedByAppUserID makes the
    ''' code fetch the user from the security service on every read. With neither, an empty string
    ''' is returned.
    ''' </summary>
    Public Overrides ReadOnly Property CreatedBy As String
        Get
            If CreatedByAppUser IsNot Nothing Then
                Return CreatedByAppUser.UserName
            Else
                If CreatedByAppUser Is Nothing AndAlso CreatedByAppUserID > 0 Then
                    Return GetAppUserbyID(CreatedByAppUserID).UserName
                End If
            End If
            Return String.Empty
        End Get

    End Property

    ' Get Active Alerts
    Public Shared Function GetActiveAlertsforFamily(ByVal familyId As Integer) As List(Of AlertFamily)
        ' Passes the ACTIVE filter; the next function passes INACTIVE and the one after passes
        ' ACTIVEORINACTIVE.
        Return DataServicesFactory.GetCommonDataservice.GetAlertsforFamily(familyId, AlertStatus.ACTIVE)
    End Function
    ' Get InActive Alerts
    Public Shared Function GetInActiveAlertsforFamily(ByVal familyId As Integer) As List(Of AlertFamily)
        Return DataServicesFactory.GetCommonDataservice.GetAlertsforFamily(familyId, AlertStatus.INACTIVE)
    End Function

    Public Shared Function GetAlertsforFamily(ByVal familyId As Integer) As List(Of AlertFamily)
        Return DataServicesFactory.GetCommonDataservice.GetAlertsforFamily(familyId, AlertStatus.ACTIVEORINACTIVE)
    End Function
    ' Save an AlertFamily record
    Public Shared Function SaveAlertFamily(ByVal alertFamily As AlertFamily) As AlertFamily
        Return DataServicesFactory.GetCommonDataservice.SaveAlertFamily(alertFamily)
    End Function
    ''' <summary>
    ''' Uses the same service call as the shared SaveAlertFamily. It returns the object the service
    ''' hands back rather than this instance.
    ''' </summary>
    Public Function Save() As AlertFamily
        Return DataServicesFactory.GetCommonDataservice.SaveAlertFamily(Me)
    End Function
    ' Update an AlertFamily
    Public Function Update() As AlertFamily
        ' Calls the service's update operation, not its save, and returns the service result.
        Return DataServicesFactory.GetCommonDataservice.UpdateAlertFamily(Me)
    End Function
    ' Get Individual Name
    Public Function GetIndividualName() As String
        ' With no IndividualID the result is empty. Otherwise the individual is loaded on every
        ' call, and its first, middle and last names are joined by Individual.FormatName.
        If (Me.IndividualID.HasValue) Then
            Dim foundIndividual = DataServicesFactory.GetFamilyDataservice().GetIndividual(Me.IndividualID.Value)
            Return Individual.FormatName(foundIndividual.FirstName, foundIndividual.MiddleName, foundIndividual.LastName)
        End If
        Return String.Empty
    End Function
    Public Shared Function GetAllIndividuals(familyId As Integer) As List(Of Individual)

        ' ToList turns the service's sequence into a List.
        Return DataServicesFactory.GetFamilyDataservice().GetIndividuals(familyId).ToList
    End Function

    Public Shared Function GetAppUserbyID(id As Integer) As AppUser
        Return DataServicesFactory.GetSecurityDataservice.GetUser(id)
    End Function
End Class
