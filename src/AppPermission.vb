' Serializable model of an application permission: its code, description, optional parent, task
' type, navigation page and module links, and a permission type ID. The matching type object is
' looked up lazily from Configuration.Current.AppPermissionTypes and cached in a private field.
' Each query method gets the security data service from DataServicesFactory and returns its result
' unchanged, using no state of the instance it is called on.
Imports System.ServiceModel
Imports System.Runtime.Serialization

<DataContract()>
Public Class AppPermission
	Inherits ModelBase

#Region "Properties"

	<DataMember()>
	Public Overridable Property AppPermissionCode As Integer
  <DataMember()>
  Public Overridable Property Description As String
	<DataMember()>
	Public Overridable Property AppPermissionParentID As Integer?
	<DataMember()>
	Public Overridable Property WicTaskTypeID As Integer?
	<DataMember()>
	Public Overridable Property NavPageID As Integer?
	<DataMember()>
	Public Overridable Property NavPage As NavPage
  <DataMember()>
  Public Overridable Property NavModuleID As Integer?
  <DataMember()>
  Public Overridable Property ctNavModuleID As Integer?
  <DataMember()>
  Public Overridable Property AppPermissionTypeID As Integer

	Private m_AppPermissionType As Lookup.AppPermissionType
	Public ReadOnly Property AppPermissionType As Lookup.AppPermissionType
		Get
			' The lookup runs only when nothing is cached and the ID is positive. Single throws
			' unless exactly one configured type has that ID.
			If m_AppPermissionType Is Nothing AndAlso AppPermissionTypeID > 0 Then
				m_AppPermissionType = (From _C In Configuration.Current.AppPermissionTypes Where _C.ID = AppPermissionTypeID).Single
			ElseIf AppPermissionTypeID <= 0 Then
				m_AppPermissionType = Nothing
			End If
			Return m_AppPermissionType
		End Get
	End Property

#End Region

#Region "Methods"

  Public Function GetAllAppPermissions() As IList(Of Model.AppPermission)

    Dim dataservice As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()

    Dim appPermissions = dataservice.GetAllAppPermissions()

    Return appPermissions

  End Function

	''' <summary>
	''' Gets all AppPermissions and returns List for Datagrid usage
	''' </summary>
  Public Function GetAllAppPermissionsAndSystemTasks() As List(Of AppPermission)

    Dim dataservice As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
    Dim appPermissions = dataservice.GetAllAppPermissionsAndSystemTasks()
    Return appPermissions

  End Function

  ''' <summary>
  ''' The parameter shadows the AppPermissionCode property, so the argument is what gets sent, not
  ''' this instance's code.
  ''' </summary>
  Public Function GetAllAppPermissionsByParentCode(ByVal AppPermissionCode As Integer) As List(Of AppPermission)

    Dim dataservice As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
    Dim appPermissions = dataservice.GetAllAppPermissionsByParentCode(AppPermissionCode)
    Return appPermissions

  End Function

#End Region

End Class
