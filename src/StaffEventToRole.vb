Imports Tormevo.Framework.Services.Logging
Imports System.Runtime.Serialization

Public Class StaffEventToRole
    Inherits ModelBase
    ''' <summary>
    ''' Gets or sets the Staff Event.
    ''' </summary>
    <DataMember()>
    Public Property StaffEventID() As Integer
        Get
            Return _StaffEventID
        End Get
        Set(ByVal value As Integer)
            _StaffEventID = value
        End Set
    End Property
    Private _StaffEventID As Integer

    ''' <summary>
    ''' Gets or sets the Role.
    ''' </summary>
    <DataMember()>
    Public Property AppRoleID() As Integer
        Get
            Return _AppRoleID
        End Get
        Set(ByVal value As Integer)
            _AppRoleID = value
        End Set
    End Property
    Private _AppRoleID As Integer

    ''' <summary>
    ''' Get StaffEventToRoles by given StaffEventID
    ''' </summary>
    Public Shared Function GetStaffEventToRolesByStaffEventID(ByVal StaffEventID As Integer) As List(Of StaffEventToRole)
        ' ToList builds a new List from the service result, so callers can change it without
        ' affecting the source. A Nothing result fails here instead of being returned.
        Return DataServicesFactory.GetSecurityDataservice().GetStaffEventToRolesByStaffEventID(StaffEventID).ToList()
    End Function

End Class
