' Maps an application role to a staff training type and saves that pairing through the security
' data service. An instance saves itself and keeps the ID the service hands back. Delete only
' reaches the service for a record that already has a positive ID. The shared methods read the
' whole mapping or filter it by role or by training type. One of them also loads every
' StaffTrainingType so it can keep only the mappings whose type is active.
Option Explicit On
Imports Tormevo.Utilities.Enums
Imports Tormevo.Utilities.Functions
Imports Tormevo.Utilities.Interfaces
Imports Tormevo.Utilities.Services
Imports System.Runtime.Serialization
Imports System.Linq
<DataContract()>
Public Class AppRoletoStaffTrainingType
    Inherits ModelBase

#Region "Properties"

    <DataMember()>
    Public Property AppRoleID As Integer
    <DataMember()>
    Public Property StaffTrainingTypeID As Integer


#End Region

#Region "Methods"
    Public Sub Save()
        ' The returned value overwrites ID, so after a new pairing is saved the instance carries
        ' the key that Delete checks.
        Me.ID = DataServicesFactory.GetSecurityDataservice.AddOrUpdateAppRoletoStaffTrainingType(Me)
    End Sub
    Public Function Delete() As Boolean
        ' An ID of zero or less marks an unsaved pairing, so nothing is sent to the service and
        ' False is returned.
        If Me.ID > 0 Then
            Return DataServicesFactory.GetSecurityDataservice.DeleteAppRoletoStaffTrainingType(Me)
        End If
        Return False
    End Function
#End Region

#Region "SharedMethods"
    Public Shared Function GetAllAppRoleToActiveStaffTrainingTypes() As List(Of AppRoletoStaffTrainingType)
        Dim allAppRoleTrainingTypes = DataServicesFactory.GetSecurityDataservice.GetAllAppRoletoStaffTrainingTypes()
        Dim staffTrainingTypes = StaffTrainingType.GetAllStaffTrainingTypes()
        ' Example: type 3 active and type 4 inactive give activeIDs {3}, so the next line drops
        ' any mapping with StaffTrainingTypeID 4.
        Dim activeIDs = staffTrainingTypes.Where(Function(x) x.IsActive).Select(Function(x) x.ID).ToList()
        Dim result = allAppRoleTrainingTypes.Where(Function(x) activeIDs.Contains(x.StaffTrainingTypeID)).ToList()
        Return result
    End Function
    Public Shared Function GetAllAppRoletoStaffTrainingTypes() As IList(Of AppRoletoStaffTrainingType)
        Return DataServicesFactory.GetSecurityDataservice.GetAllAppRoletoStaffTrainingTypes()
    End Function
    Public Shared Function GetAllAppRoletoStaffTrainingTypesByAppRoleID(AppRoleID As Integer) As IList(Of AppRoletoStaffTrainingType)
        Return DataServicesFactory.GetSecurityDataservice.GetAllAppRoletoStaffTrainingTypesByAppRoleID(AppRoleID)
    End Function
    Public Shared Function GetAllAppRoletoStaffTrainingTypesByStaffTrainingTypeID(StaffTrainingTypeID As Integer) As IList(Of AppRoletoStaffTrainingType)
        Return DataServicesFactory.GetSecurityDataservice.GetAllAppRoletoStaffTrainingTypesByStaffTrainingTypeID(StaffTrainingTypeID)
    End Function
#End Region


End Class
