Imports System.Runtime.Serialization
Imports System.Data.Entity
Imports Tormevo.Framework.Model

''' <summary>
''' Group of dashboard navigation items. The data-access members are instance methods, so
''' callers need an instance even for lookups that do not use its state.
''' </summary>
<DataContract()> Public Class NavDashboardGroup
    Inherits ModelBase

    ''' <summary>
    ''' Backing field for CanDelete; no rule is applied on get or set.
    ''' </summary>
    Private _CanDelete As Boolean

#Region " Properties "

    ''' <summary>
    ''' DeleteNavDashboardItems works from the group ID and leaves this in-memory list
    ''' unchanged.
    ''' </summary>
    <DataMember()> Public Property NavDashboardItems As List(Of NavDashboardItem)

    <DataMember()> Public Property Title As String

    <DataMember()> Public Property DisplayOrder As Integer?

    <DataMember()> Public Property IsEditable As Boolean

    <DataMember()> Public Property Icon As String

    <DataMember()> Public Property DashboardTypeID As Integer?

    ''' <summary> Getter and setter for the CanDelete property </summary>
    <DataMember()> Public Property CanDelete As Boolean
        Get
            Return _CanDelete
        End Get
        Set
            _CanDelete = Value
        End Set
    End Property

#End Region

#Region " Methods "
    ''' <summary>
    ''' Get a list of all NavDashboardGroups that the user has access to
    ''' </summary>
    ''' <returns>List of NavDashboardGroups</returns>
    Function GetNavDashboardGroupsForUser(ByVal UserID As Integer, ByVal StateAgencyID As Integer?, ByVal LocalAgencyID As Integer?, ByVal ClinicID As Integer?) As IList(Of NavDashboardGroup)
        ' This function has no access modifier, so it is Public like the other members. The
        ' agency and clinic IDs are optional and passed to the service as given.
        Dim ds As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
        Return ds.GetNavDashboardGroupsForUser(UserID, StateAgencyID, LocalAgencyID, ClinicID)
    End Function

    ''' <summary>
    ''' Get a list of all NavDashboardGroups 
    ''' </summary>
    ''' <returns>List of NavDashboardGroups</returns>
    Public Function GetAllNavDashboardGroups() As IList(Of NavDashboardGroup)
        Dim ds As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
        Return ds.GetAllNavDashboardGroups()
    End Function

    ''' <summary>
    ''' Get a NavDashBoardGroup
    ''' </summary>
    ''' <returns>An active Navdashboard group</returns>
    Public Function GetNavDashboardGroup(ByVal DashboardGroupID As Integer) As NavDashboardGroup
        Dim ds As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
        Return ds.GetNavDashboardGroup(DashboardGroupID)
    End Function

    ''' <summary>
    ''' Add Or Update an NavDashboardGroup
    ''' </summary>
    ''' <returns>An active Navdashboard group</returns>
    Public Function AddOrUpdateNavDashboardGroup() As NavDashboardGroup
        ' Sends this instance to the service. The result is returned to the caller and not
        ' copied back onto Me.
        Dim ds As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
        Return ds.AddOrUpdateNavDashboardGroup(Me)
    End Function

    ''' <summary>
    ''' Delete a NavDashBoardGroup
    ''' </summary>
    ''' <returns>boolean, if success then true else false </returns>
    Public Function DeleteNavDashboardGroup() As Boolean
        ' Deletes by Me.ID only; no other property values are used.
        Dim ds As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
        Return ds.DeleteNavDashboardGroup(Me.ID)
    End Function

    ''' <summary>
    ''' Delete a NavDashBoardItems under a NavDashBoardGroup
    ''' </summary>
    ''' <returns>boolean, if success then true else false </returns>
    Public Function DeleteNavDashboardItems() As Boolean
        ' Goes by Me.ID, and the NavDashboardItems list on this instance is not changed.
        Dim ds As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
        Return ds.DeleteNavDashboardItems(Me.ID)
    End Function

#End Region

End Class
