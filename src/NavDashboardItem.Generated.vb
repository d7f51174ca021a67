' Dashboard tile model linking a group and an optional AppPermission, with title, tooltip, order,
' delete flags and an optional external command. View is not serialized; it resolves lazily to the
' navigation path of the page for AppPermissionID through the security data service. The methods
' pass this item or its ID to that service to fetch, save and delete, and return the service's
' result unchanged.
Imports System.Runtime.Serialization
Imports System.ServiceModel


<DataContract()> Public Class NavDashboardItem
	Inherits ModelBase

#Region "Properties"

	<DataMember()>
	Public Property NavDashboardGroup As NavDashboardGroup

	''' <summary>
	'''  AppPermission
	''' </summary>
	Public Property AppPermission As AppPermission

	<DataMember()>
	Public Property Title As String
	<DataMember()>
	Public Property Tooltip As String
	<DataMember()>
	Public Property DisplayOrder As Integer
	<DataMember()>
	Public Property IsDeletable As Boolean
	<DataMember()>
	Public Property IsExternalCommand As Boolean
	<DataMember()>
	Public Property ExternalNavCommand As String

	<DataMember()>
	Public Property NavDashboardGroupID As Integer

	<DataMember()>
	Public Property AppPermissionID As Integer?

	'Must be named this arbitrary name AND have the same type as that of NavPage.RelativeNavPath .
	Public Property View As String
		Get
			' When AppPermissionID is Nothing, Nothing <> 0 evaluates to Nothing, which If treats
			' as False, so no lookup runs. A nonzero ID triggers a lookup, and if the service
			' returns Nothing, every later read asks again.
			If m_View Is Nothing AndAlso AppPermissionID <> 0 Then
				GetNavPageByAppPermissionID()
			End If
			Return m_View
		End Get
		Set(value As String)
			m_View = value
		End Set
	End Property
	Private m_View As String

	<DataMember()>
	Public Property CanDelete As Boolean

#End Region

#Region "Methods"

	Public Function GetNavDashboardItem(DashboardItemID As Integer) As NavDashboardItem
		Dim dataservice As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
		Dim DashboardItem As NavDashboardItem = dataservice.GetNavDashboardItem(DashboardItemID)
		Return DashboardItem
	End Function
	''' <summary>
	''' Sends this whole item and returns whatever item the service gives back.
	''' </summary>
	Public Function AddOrUpdateNavDashboardItem() As NavDashboardItem
		Dim dataservice As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
		Dim DashboardItem As NavDashboardItem = dataservice.AddOrUpdateNavDashboardItem(Me)
		Return DashboardItem
	End Function

	''' <summary>
	''' Deletes by this item's ID and returns the service's success flag.
	''' </summary>
	Public Function DeleteNavDashboardItem() As Boolean
		Dim dataservice As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
		Dim deleted As Boolean = dataservice.DeleteNavDashboardItem(Me.ID)
		Return deleted
	End Function

	''' <summary>
	''' Can be called directly to refresh View. AppPermissionID.Value throws
	''' InvalidOperationException when the ID is Nothing, a case the View getter never reaches.
	''' </summary>
	Public Sub GetNavPageByAppPermissionID()
		m_View = DataServicesFactory.GetSecurityDataservice.GetNavPageByAppPermissionID(AppPermissionID.Value)
	End Sub

#End Region

End Class
