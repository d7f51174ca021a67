' Holds one request to grant a user a role at a clinic, local agency or state agency, and turns
' approved requests into standing role assignments. It carries both the related objects and their
' IDs. Approval relies on the IDs, because only those are copied into the new assignment. The
' shared methods pass lookups, saves and deletes to the security data service. ApproveAppRoles is
' the workflow path: it registers clinic staff, saves assignments, clears the matching approval
' tasks and then deletes the approvals, in that order.
Imports System.Runtime.Serialization
Imports Tormevo.Framework.Helper

<DataContract()>
Public Class AppUserAppRoleClinicApproval
    Inherits ModelBase

#Region "Data Members"
    Private m_AppUser As AppUser
    Private m_AppRole As AppRole
    Private m_Clinic As Clinic
    Private m_LocalAgency As LocalAgency
    Private m_StateAgency As StateAgency
    ''' <summary>
    ''' The three scope IDs are nullable, so any of them may be empty; the conversion method copies
    ''' them unchanged, empty values included, into the new assignment.
    ''' </summary>
    Private m_StateAgencyID As Integer?
    Private m_LocalAgencyID As Integer?
    Private m_ClinicID As Integer?
    Private m_AppRoleID As Integer
    Private m_AppUserID As Integer
    ''' <summary>
    ''' Nullable; an empty FTE stays empty through the getter and through the conversion into an
    ''' assignment.
    ''' </summary>
    Private m_FTE As Decimal?
    Private m_IsDenied As Boolean
    Private m_DenialReason As String
#End Region

#Region "Properties"
    <DataMember()>
    Public Property AppUser() As AppUser
        Get
            Return m_AppUser
        End Get
        Set(ByVal value As AppUser)
            m_AppUser = value
        End Set
    End Property

    <DataMember()>
    Public Property AppRole() As AppRole
        Get
            Return m_AppRole
        End Get
        Set(ByVal value As AppRole)
            m_AppRole = value
        End Set
    End Property

    <DataMember()>
    Public Property Clinic() As Clinic
        Get
            Return m_Clinic
        End Get
        Set(ByVal value As Clinic)
            m_Clinic = value
        End Set
    End Property

    <DataMember()>
    Public Property LocalAgency() As LocalAgency
        Get
            Return m_LocalAgency
        End Get
        Set(ByVal value As LocalAgency)
            m_LocalAgency = value
        End Set
    End Property

    <DataMember()>
    Public Property StateAgency() As StateAgency
        Get
            Return m_StateAgency
        End Get
        Set(ByVal value As StateAgency)
            m_StateAgency = value
        End Set
    End Property

    <DataMember()>
    Public Property StateAgencyID() As Integer?
        Get
            Return m_StateAgencyID
        End Get
        Set(ByVal value As Integer?)
            m_StateAgencyID = value
        End Set
    End Property

    <DataMember()>
    Public Property LocalAgencyID() As Integer?
        Get
            Return m_LocalAgencyID
        End Get
        Set(ByVal value As Integer?)
            m_LocalAgencyID = value
        End Set
    End Property

    <DataMember()>
    Public Property ClinicID() As Integer?
        Get
            Return m_ClinicID
        End Get
        Set(ByVal value As Integer?)
            m_ClinicID = value
        End Set
    End Property

    <DataMember()>
    Public Property AppRoleID() As Integer
        Get
            Return m_AppRoleID
        End Get
        Set(ByVal value As Integer)
            m_AppRoleID = value
        End Set
    End Property

    <DataMember()>
    Public Property AppUserID() As Integer
        Get
            Return m_AppUserID
        End Get
        Set(ByVal value As Integer)
            m_AppUserID = value
        End Set
    End Property

    <DataMember()>
    Public Property FTE() As Decimal?
        Get
            ' Each read sends the stored value through Double and back and writes the result into
            ' the field, so the getter itself changes state. For example, 1.500 becomes 1.5, and
            ' any digits beyond Double's precision are dropped.
            If m_FTE.HasValue Then
                m_FTE = CDec(Convert.ToDouble(m_FTE.Value))
            End If
            Return m_FTE
        End Get
        Set(ByVal value As Decimal?)
            m_FTE = value
        End Set
    End Property

    <DataMember()>
    Public Property IsDenied As Boolean
        Get
            Return m_IsDenied
        End Get
        Set(ByVal value As Boolean)
            m_IsDenied = value
        End Set
    End Property

    <DataMember()>
    Public Property DenialReason As String
        Get
            Return m_DenialReason
        End Get
        Set(ByVal value As String)
            m_DenialReason = value
        End Set
    End Property

    ''' <summary>
    ''' Derived from IsDenied alone, so any request that is not denied reads as Pending. It has no
    ''' DataMember attribute, so data-contract serialization leaves it out.
    ''' </summary>
    Public ReadOnly Property Status As String
        Get
            If IsDenied Then Return "Denied"
            Return "Pending"
        End Get
    End Property
#End Region

#Region "Methods"
    Public Shared Sub GetAppUserAppRoleClinicApprovalByID(ByRef ID As Integer)


    End Sub


    ''' <summary>
    ''' Materialises the service result with ToList, so callers get a List.
    ''' </summary>
    Public Shared Function GetAppUserAppRoleClinicApprovalsByClinic(ClinicID As Integer) As List(Of Model.AppUserAppRoleClinicApproval)
        Return DataServicesFactory.GetSecurityDataservice().GetAppUserAppRoleClinicApprovalsByClinic(ClinicID).ToList()
    End Function

    Public Shared Function GetAppUserAppRoleClinicApprovalsByLocalAgency(LocalAgencyID As Integer) As List(Of Model.AppUserAppRoleClinicApproval)
        Return DataServicesFactory.GetSecurityDataservice().GetAppUserAppRoleClinicApprovalsByLocalAgency(LocalAgencyID).ToList()
    End Function
    Public Shared Function GetAppUserAppRoleClinicApprovalsByUserSystemID(UserSystemID As Integer) As IList(Of AppUserAppRoleClinicApproval)
        Return DataServicesFactory.GetSecurityDataservice().GetAppUserAppRoleClinicApprovalsByUserSystemID(UserSystemID)
    End Function

    ''' <summary>
    ''' Returns the service's Boolean outcome unchanged.
    ''' </summary>
    Public Shared Function DeleteAppUserAppRoleClinicApprovals(AppUserAppRoleClinicApprovals As List(Of Model.AppUserAppRoleClinicApproval)) As Boolean
        Return DataServicesFactory.GetSecurityDataservice().DeleteAppUserAppRoleClinicApprovals(AppUserAppRoleClinicApprovals)
    End Function

    ''' <summary>
    ''' Saves new and changed rows in one call and returns the service's per-record status messages.
    ''' </summary>
    Public Shared Function SaveOrUpdateAppUserAppRoleClinicApprovals(AppUserAppRoleClinicApprovals As List(Of Model.AppUserAppRoleClinicApproval)) As List(Of Model.UpdateRecordStatusMessage)
        Return DataServicesFactory.GetSecurityDataservice().SaveOrUpdateAppUserAppRoleClinicApprovals(AppUserAppRoleClinicApprovals)
    End Function

    ''' <summary>
    ''' Later steps do not undo earlier ones inside this method; if a step throws, the work already
    ''' done stays in place and the exception reaches the caller.
    ''' </summary>
    Public Shared Sub ApproveAppRoles(AppUserAppRoleClinicApprovals As IList(Of AppUserAppRoleClinicApproval))
        Dim ApppUserAppRoleClinics As IList(Of Model.AppUserAppRoleClinic) = New List(Of Model.AppUserAppRoleClinic)

        ' Only approvals with a loaded Clinic object register the user as clinic staff. An
        ' approval with just a ClinicID set is skipped here, yet its assignment is still saved
        ' below.
        For Each mbr In AppUserAppRoleClinicApprovals.Where(Function(_Item) _Item.Clinic IsNot Nothing)
            mbr.Clinic.AddOrUpdateWICStaff(mbr.AppUser)
        Next

        ' Every approval is converted, denied or not; nothing in this method checks IsDenied.
        For Each mbr As Model.AppUserAppRoleClinicApproval In AppUserAppRoleClinicApprovals
            ApppUserAppRoleClinics.Add(ConvertAppUserAppRoleClinicApprovaltoAppUserAppRoleClinic(mbr))
        Next

        ' All assignments are saved in a single call before any task is cleared or any approval
        ' deleted.
        AppUserAppRoleClinic.SaveOrUpdateAppUserAppRoleClinics(ApppUserAppRoleClinics.ToList())
        For Each mbr In AppUserAppRoleClinicApprovals
            ' Each approval's ID identifies the ApproveStaff task to clear, so the approvals
            ' passed in must carry the IDs of stored records.
            Dim task As New WICTask() With {.WICTaskTypeID = WICTaskTypes.ApproveStaff, .AppUserAppRoleClinicApprovalID = mbr.ID}
            WICTask.ClearTask(task)
        Next
        Try
            ' Deletion runs last, so the approvals still exist while assignments and tasks are
            ' handled; the catch rethrows the exception unchanged.
            DeleteAppUserAppRoleClinicApprovals(AppUserAppRoleClinicApprovals.ToList())

        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Copies only the role, the user, FTE and the three scope IDs; the object references, IsDenied
    ''' and DenialReason are not carried over. FTE is read through its getter, so the copied value
    ''' has already been through the Double round trip.
    ''' </summary>
    Private Shared Function ConvertAppUserAppRoleClinicApprovaltoAppUserAppRoleClinic(AppUserAppRoleClinicApprovals As Model.AppUserAppRoleClinicApproval) As AppUserAppRoleClinic
        Dim newAppUserAppRoleClinic = New AppUserAppRoleClinic
        With AppUserAppRoleClinicApprovals
            newAppUserAppRoleClinic.AppRoleID = .AppRoleID
            newAppUserAppRoleClinic.AppUserID = .AppUserID
            newAppUserAppRoleClinic.FTE = .FTE
            newAppUserAppRoleClinic.LocalAgencyID = .LocalAgencyID
            newAppUserAppRoleClinic.StateAgencyID = .StateAgencyID
            newAppUserAppRoleClinic.ClinicID = .ClinicID
        End With
        Return newAppUserAppRoleClinic
    End Function

#End Region

End Class
