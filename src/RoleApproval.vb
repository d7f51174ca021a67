Imports System.Runtime.Serialization
Imports System.Linq
Imports System.Collections.Generic
Imports Tormevo.Framework

''' <summary>
''' Holds the search criteria for staff role approval requests, plus the role and location lists
''' used to pick them. It is sent over WCF as a data contract.
''' </summary>
<DataContract>
Public Class RoleApproval
    Inherits ModelBase

#Region "Constructors"

   ''' <summary>
   ''' The names start as empty strings rather than Nothing, so an unfilled search still passes
   ''' strings to the query. The constructor also calls the data service, so AppUser.LoggedInUser
   ''' must already be set.
   ''' </summary>
   Public Sub New()
      FirstName = String.Empty
      LastName = String.Empty

      UpdateLocatonLists()
   End Sub


#End Region


#Region "Public Properties - Database Fields"

   ''' <summary>
   ''' Approver staff ID number (5 alpha/numeric characters)
   ''' </summary>
   <DataMember>
   Public Property UserID As String

   ''' <summary>
   ''' Gets or sets the exact UserID.
   ''' </summary>
   ''' <value>The exact UserID.</value>
   <DataMember>
   Public Property ExactUserID As Boolean

   ''' <summary>
   ''' First name of stafff approver
   ''' </summary>
   <DataMember>
   Public Property FirstName As String

   ''' <summary>
   ''' Gets or sets the exact first name.
   ''' </summary>
   ''' <value>The exact first name.</value>
   <DataMember>
   Public Property ExactFirstName As Boolean

   ''' <summary>
   ''' Last name of staff approver
   ''' </summary>
   <DataMember>
   Public Property LastName As String

   ''' <summary>
   ''' Gets or sets the exact last name.
   ''' </summary>
   ''' <value>The exact last name.</value>
   <DataMember>
   Public Property ExactLastName As Boolean

   ''' <summary>
   ''' List of available app roles
   ''' </summary>
   <DataMember>
   Public Property Roles As IList(Of AppRole)


   ''' <summary>
   ''' List of locations
   ''' </summary>
   <DataMember>
   Public Property States As IList(Of StateAgency)

   ''' <summary>
   ''' List of local agencies
   ''' </summary>
   <DataMember>
   Public Property Locals As IList(Of LocalAgency)

   ''' <summary>
   ''' List of local clinics
   ''' </summary>
   <DataMember>
   Public Property Clinics As IList(Of Clinic)

#End Region

#Region "Public Methods"

   ''' <summary>
   ''' Passes the user ID and name criteria, each with its Exact flag, and the selected role,
   ''' location and clinic IDs to the security data service. The results come from that query.
   ''' </summary>
   Public Function GetList(ByVal SelectedLocations As IList(Of Integer), ByVal SelectedClinics As IList(Of Integer), ByVal SelectedRoles As IList(Of Integer), ByVal IncludeState As Boolean) As IList(Of AppUserAppRoleClinicApproval)

      Dim RoleID As Integer?
      If Roles Is Nothing Then
         RoleID = Nothing
      ElseIf Roles.Count > 0 Then
         RoleID = Roles.Item(0).ID
      End If

      'Updated to use appuser ids from app user approvals gathered previously.
      Return DataServicesFactory.GetSecurityDataservice.GetAppUserAppRoleClinicApprovalsByQuery(UserID, ExactUserID, FirstName, ExactFirstName, LastName, ExactLastName, SelectedRoles, SelectedLocations, SelectedClinics, IncludeState)

   End Function

   ''' <summary>
   ''' Reloads Locals for the logged-in user and Roles sorted by Name. States and Clinics are not
   ''' filled here.
   ''' </summary>
   Public Sub UpdateLocatonLists()

      'Changed to only receive returned states, the user is currently signed in state
      Locals = New ThreadSafeObservableCollection(Of LocalAgency)(DataServicesFactory.GetSecurityDataservice().GetLocalAgenciesForUser(AppUser.LoggedInUser.ID))

      Dim roleData As List(Of AppRole) = DataServicesFactory.GetSecurityDataservice.GetAppRoles
      Roles = New ThreadSafeObservableCollection(Of AppRole)(From _Roles In roleData Order By _Roles.Name)

   End Sub

   Public Function GetApprovalByID(ByVal ID As Integer) As AppUserAppRoleClinicApproval

      Return DataServicesFactory.GetSecurityDataservice.GetAppUserRoleClinicApprovalByID(ID)

   End Function

   ''' <summary>
   ''' Approval runs first, then trainings are assigned one service call per approved item. If
   ''' ApproveAppRoles throws, no trainings are assigned.
   ''' </summary>
   Public Sub ApproveRoles(ByVal ApprovedUsers As IList(Of AppUserAppRoleClinicApproval))

      Dim MissingTrainingApproved As IList(Of AppUserAppRoleClinic) = New List(Of AppUserAppRoleClinic)
      AppUserAppRoleClinicApproval.ApproveAppRoles(ApprovedUsers)
      ' 1/2016 add training records for this role assignment from previous role assignment
      For Each App In ApprovedUsers
         DataServicesFactory.GetSecurityDataservice.AssignNewStaffTrainingsByAppUserIDAppRoleID(App.AppUserID, App.AppRoleID)
      Next

   End Sub

#End Region

End Class

''' <summary>
''' Marks a set of approval requests as denied, all with the same reason.
''' </summary>
Public Class RoleApprovalDenial
   Inherits ModelBase

#Region "Public Properties"

   ''' <summary>
   ''' List of Denied Clinicians
   ''' </summary>
   <DataMember>
   Public Property DeniedItems As IList(Of AppUserAppRoleClinicApproval)

   ''' <summary>
   ''' Get or sets denial Reason
   ''' </summary>
   <DataMember>
   Public Property Reason As String

#End Region

#Region "Methods"

   ''' <summary>
   ''' The caller's items are changed in place before the save, so they stay flagged as denied even
   ''' if the save fails. DeniedItems must not be Nothing.
   ''' </summary>
   Public Function UpdateDeniedItems() As IList(Of UpdateRecordStatusMessage)

      For Each Item In DeniedItems
         Item.IsDenied = True
         Item.DenialReason = Reason
      Next

      Return DataServicesFactory.GetSecurityDataservice().SaveOrUpdateAppUserAppRoleClinicApprovals(DeniedItems.ToList)
   End Function

#End Region

End Class
