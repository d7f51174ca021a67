Imports System.Runtime.Serialization

''' <summary>
''' An access level that AppRoleAppPermissionAccessLevel grants for a permission (AccessLevelID
''' and AfterHoursAccessLevelID hold its ID).
''' </summary>
<DataContract()>
Public Class AccessLevel
    Inherits ModelBase
End Class
