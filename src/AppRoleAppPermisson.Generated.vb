Imports System.Runtime.Serialization

''' <summary>
''' Links one role to one permission with a normal and an after-hours access level. Each ID and its
''' object are separate serialized members and are not kept in step here.
''' </summary>
<DataContract()>
Public Class AppRoleAppPermissionAccessLevel
	Inherits ModelBase

#Region "Properties"

	''' <summary>
	''' References Model.AppRole ID
	''' </summary>
	<DataMember()>
	Public Overridable Property AppRoleID As Integer
  ''' <summary>
  '''  AppRole
  ''' </summary>
  <DataMember()>
  Public Overridable Property AppRole As AppRole
	''' <summary>
	''' References Model.AppPermission ID
	''' </summary>
	<DataMember()>
	Public Overridable Property AppPermissionID As Integer
  ''' <summary>
  '''  AppPermission
  ''' </summary>
  <DataMember()>
  Public Overridable Property AppPermission As AppPermission
	''' <summary>
	''' References Model.AccessLevel ID
	''' </summary>
	<DataMember()>
	Public Overridable Property AccessLevelID As Integer
  ''' <summary>
  '''  AccessLevel
  ''' </summary>
  <DataMember()>
  Public Overridable Property AccessLevel As AccessLevel
	''' <summary>
	''' Holds the access level to use based on whether 'After Hours Security Filtering' application configuration is set to true
	''' </summary>
	<DataMember()>
	Public Overridable Property AfterHoursAccessLevelID As Integer
  ''' <summary>
  '''  AfterHoursAccessLevel
  ''' </summary>
  <DataMember()>
  Public Overridable Property AfterHoursAccessLevel As AccessLevel
  <DataMember()>
  Public Overridable Property AllowLockedFieldOverride As Boolean

#End Region

#Region "Methods"

#End Region

End Class
