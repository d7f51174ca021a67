Imports Tormevo.Framework.Services.Logging
Imports Tormevo.Framework.Validators
Imports System.Runtime.Serialization
Imports System.ServiceModel

<DataContract()>
Partial Public Class StaffTrainingHistory
    Inherits ModelBase


    ''' <summary>
    ''' Flag indicating whether the staff training history is active (Not Historical).
    ''' </summary>
    <DataMember()>
    Public Property IsActive() As Boolean
        Get
            Return _IsActive
        End Get
        Set(ByVal value As Boolean)
            _IsActive = value
        End Set
    End Property
    Private _IsActive As Boolean

    ''' <summary>
    ''' Flag indicating whether the staff training history is system assigned (due to consulting agency trainings).
    ''' </summary>
    <DataMember()>
    Public Property IsSystemAssigned() As Boolean
        Get
            Return _IsSystemAssigned
        End Get
        Set(ByVal value As Boolean)
            _IsSystemAssigned = value
        End Set
    End Property
    Private _IsSystemAssigned As Boolean

    ''' <summary>
    ''' Gets or sets the status ID.
    ''' </summary>
    <DataMember()>
    Public Property TrainingStatusID() As Integer
        Get
            Return _TrainingStatusID
        End Get
        Set(ByVal value As Integer)
            _TrainingStatusID = value
        End Set
    End Property
    Private _TrainingStatusID As Integer

    ''' <summary>
    ''' Gets or sets the user ID associated with this Staff Training History.
    ''' </summary>
    <DataMember()>
    Public Property AppUserID() As Integer
        Get
            Return _AppUserID
        End Get
        Set(ByVal value As Integer)
            _AppUserID = value
        End Set
    End Property
    Private _AppUserID As Integer

    ''' <summary>
    ''' Gets or sets the AppRoleID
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
    ''' Gets or sets the StaffTrainingTypeID
    ''' </summary>
    <DataMember()>
    Public Property StaffTrainingTypeID() As Integer
        Get
            Return _StaffTrainingTypeID
        End Get
        Set(ByVal value As Integer)
            _StaffTrainingTypeID = value
        End Set
    End Property
    Private _StaffTrainingTypeID As Integer

    ''' <summary>
    ''' Gets or sets the DueDate. 
    ''' </summary>
    <DataMember()>
    Public Property DueDate() As Date
        Get
            ' DueDate is not nullable, so an unset value is Date.MinValue rather than Nothing.
            ' CompletionDate is nullable, and Nothing means there is no completion date.
            Return _DueDate
        End Get
        Set(ByVal value As Date)
            _DueDate = value
        End Set
    End Property
    Private _DueDate As Date

    ''' <summary>
    ''' Gets or sets the CompletionDate.
    ''' </summary>
    <DataMember()>
    Public Property CompletionDate() As Nullable(Of System.DateTime)
        Get
            Return _CompletionDate
        End Get
        Set(ByVal value As Nullable(Of System.DateTime))
            _CompletionDate = value
        End Set
    End Property
    Private _CompletionDate As Nullable(Of System.DateTime)

    ''' <summary>
    ''' Gets or sets the StaffEventStaffID.
    ''' </summary>
    <DataMember()>
    Public Property StaffEventStaffID() As Nullable(Of Integer)
        Get
            Return _StaffEventStaffID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _StaffEventStaffID = value
        End Set
    End Property
    Private _StaffEventStaffID As Nullable(Of Integer)

    ''' <summary>
    ''' Gets or sets the CommentThreadID.
    ''' </summary>
    <DataMember()>
    Public Property CommentThreadID() As Nullable(Of Integer)
        Get
            Return _CommentThreadID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _CommentThreadID = value
        End Set
    End Property
    Private _CommentThreadID As Nullable(Of Integer)

    ''' <summary>
    ''' Gets or sets the StaffEventStaff.
    ''' </summary>
    <DataMember()>
    Public Property StaffEventStaff() As StaffEventStaff
        Get
            ' StaffEventStaff is serialised alongside StaffEventStaffID and is not
            ' synchronised with it. Setting one leaves the other unchanged.
            Return m_StaffEventStaff
        End Get
        Set(value As StaffEventStaff)
            m_StaffEventStaff = value
        End Set
    End Property

    Dim m_StaffEventStaff As StaffEventStaff

#Region "Methods"
    ''' <summary>
    ''' Invokes the service layer to save the current staff training history object.
    ''' </summary>
    Public Sub Save()
        ' ID is overwritten with whatever the service returns. If the service returns 0, a
        ' later Delete call skips the service and returns False.
        ID = DataServicesFactory.GetSecurityDataservice().AddOrUpdateStaffTrainingHistory(Me)
    End Sub

    ''' <summary>
    ''' Invokes the service layer to delete the staff training history object.
    ''' </summary>
    Public Function Delete() As Boolean

        Dim blnResult As Boolean

        ' Records with ID 0 or below are not sent for deletion. They return False just as a
        ' failed delete does, so False does not show which case happened.
        If ID > 0 Then
            blnResult = DataServicesFactory.GetSecurityDataservice().DeleteStaffTrainingHistory(Me)
        Else
            blnResult = False
        End If

        Return blnResult

    End Function


    ''' <summary>
    ''' Invokes the service layer to update the user's training status across all roles.
    ''' </summary>
    Public Shared Function UpdateUserTrainingStatusAcrossAllRoles(PreviousStaffTrainingHistory As StaffTrainingHistory, CurrentStaffTrainingHistory As StaffTrainingHistory) As Boolean
        ' Argument order matters: the first is the state before the change and the second the
        ' state after. Swapping them passes the wrong baseline to the service.
        Return DataServicesFactory.GetSecurityDataservice().UpdateUserTrainingStatusAcrossAllRoles(PreviousStaffTrainingHistory, CurrentStaffTrainingHistory)
    End Function

    ''' <summary>
    ''' Invokes the service layer to return all staff training history object.
    ''' </summary>
    Public Shared Function GetAllStaffTrainingHistorys() As IList(Of StaffTrainingHistory)
        ' No filter is applied, so every record is loaded in one call.
        Return DataServicesFactory.GetSecurityDataservice().GetAllStaffTrainingHistorys()
    End Function


    ''' <summary>
    ''' Invokes the service layer to return all staff training history objects associated with the given id.
    ''' </summary>
    Public Shared Function GetAllStaffTrainingHistorysByTrainingStatusID(ByVal TrainingStatusID As Integer) As IList(Of StaffTrainingHistory)
        ' Each of these lookups passes its single ID straight to the service, which does the
        ' filtering.
        Return DataServicesFactory.GetSecurityDataservice().GetAllStaffTrainingHistorysByTrainingStatusID(TrainingStatusID)
    End Function

    ''' <summary>
    ''' Invokes the service layer to return all staff training history objects associated with the given app user id.
    ''' </summary>
    Public Shared Function GetAllStaffTrainingHistorysByAppUserID(ByVal AppUserID As Integer) As IList(Of StaffTrainingHistory)
        Return DataServicesFactory.GetSecurityDataservice().GetAllStaffTrainingHistorysByAppUserID(AppUserID)
    End Function

    ''' <summary>
    ''' Invokes the service layer to return all staff training history objects associated with the given AppRoleID.
    ''' </summary>
    Public Shared Function GetAllStaffTrainingHistorysByAppRoleID(ByVal AppRoleID As Integer) As IList(Of StaffTrainingHistory)
        Return DataServicesFactory.GetSecurityDataservice().GetAllStaffTrainingHistorysByAppRoleID(AppRoleID)
    End Function

    ''' <summary>
    ''' Invokes the service layer to return all staff training history objects associated with the given StaffTrainingTypeID.
    ''' </summary>
    Public Shared Function GetAllStaffTrainingHistorysByStaffTrainingTypeID(ByVal StaffTrainingTypeID As Integer) As IList(Of StaffTrainingHistory)
        Return DataServicesFactory.GetSecurityDataservice().GetAllStaffTrainingHistorysByStaffTrainingTypeID(StaffTrainingTypeID)
    End Function

    ''' <summary>
    ''' Invokes the service layer to return all staff training history objects associated with the given StaffEventStaffID.
    ''' </summary>
    Public Shared Function GetAllStaffTrainingHistorysByStaffEventStaffID(ByVal StaffEventStaffID As Integer) As IList(Of StaffTrainingHistory)
        Return DataServicesFactory.GetSecurityDataservice().GetAllStaffTrainingHistorysByStaffEventStaffID(StaffEventStaffID)
    End Function
    ''' <summary>
    ''' Returns all or no Staff Training History objects including roles that are approved and their associated training objects using a local agency ID.
    ''' </summary>
    ''' <param name="LocalAgencyID">The current loaded local agency ID amid selection</param>
    ''' <returns>
    ''' Three lists inside a triple format...
    ''' Possible null Staff Training History objects based on given local agency ID.
    ''' </returns>
    Public Shared Function GetStaffTrainingHistoriesByLocalAgency(ByVal LocalAgencyID As Integer) As Tuple(Of List(Of Tuple(Of Integer, String, String, String, String, List(Of Integer))), List(Of Tuple(Of Integer, String, String, String, String, List(Of Integer))), List(Of StaffTrainingHistory))
        ' In the result, Item1 and Item2 are lists of six-part tuples (an integer, four
        ' strings and an integer list), and Item3 is the history list. The service decides
        ' what the strings hold.
        Return DataServicesFactory.GetSecurityDataservice().GetStaffTrainingHistoriesByLocalAgency(LocalAgencyID)
    End Function

    ''' <summary>
    ''' Returns all or no Staff Training Histories given a list of clinic IDs as a list of StaffTrainingHistory objects.
    ''' </summary>
    ''' <param name="ClinicIDs">The current possible list of clinic IDs amid selection</param>
    ''' <returns>
    ''' Four lists inside a quadruple format...
    ''' 1) User IDs &amp; appr. StaffTrainingHistoryIDs associated on all or no staff in a given set of clinic IDs to gain insight.
    ''' 2) Possible null user status roles associated based on given clinic ID set.
    ''' 3) Possible null other roles associated based on given clinic ID set.
    ''' 4) Possible null Staff Training History objects based on given set of clinic IDs.
    ''' </returns>
    Public Shared Function GetStaffTrainingHistoriesByClinics(ByVal ClinicIDs As List(Of Integer)) As Tuple(Of List(Of Tuple(Of Integer, List(Of Integer))), List(Of Tuple(Of Integer, String, String, String, String, List(Of Integer))), List(Of Tuple(Of Integer, String, String, String, String, List(Of Integer))), List(Of StaffTrainingHistory))
        ' Item1 pairs a user ID with a list of integers. Item2 and Item3 use the same six-part
        ' tuple as GetStaffTrainingHistoriesByLocalAgency, and Item4 holds the histories.
        Return DataServicesFactory.GetSecurityDataservice().GetStaffTrainingHistoriesByClinics(ClinicIDs)
    End Function

    ''' <summary>
    ''' Returns user roles [Status &amp; others] and staff training history objects associated with the passed in UserID.
    ''' </summary>
    ''' <param name="UserID"></param>
    ''' <returns>
    ''' Three lists inside a triple format...
    ''' Possible null user status roles associated based on given user ID.
    ''' Possible null other roles associated based on given user ID.
    ''' Possible null Staff Training History objects based on given user ID.
    ''' </returns>
    Public Shared Function GetUserStatusActiveRolesAndStaffTrainingHistories(ByVal UserID As Integer) As Tuple(Of List(Of Tuple(Of Integer, String, String, String, String, List(Of Integer))), List(Of Tuple(Of Integer, String, String, String, String, List(Of Integer))), List(Of StaffTrainingHistory))
        ' Same three-part shape as GetStaffTrainingHistoriesByLocalAgency, scoped to one user.
        Return DataServicesFactory.GetSecurityDataservice().GetUserStatusActiveRolesAndStaffTrainingHistories(UserID)
    End Function
    ''' <summary>
    ''' Get the common work location clinic ID set associated amid loggedIn user and staff.
    ''' </summary>
    ''' <param name="LoggedInUserID">the logged in user ID</param>
    ''' <param name="StaffID">the staff ID for a selected user</param>
    ''' <returns>an integer list of clinic IDs that may or may not be associated between the loggedInUserID and staffID.</returns>
    Public Shared Function GetCommonWorkLocationClinicIDsAmidLoggedInUserAndStaff(ByVal LoggedInUserID As Integer, ByVal StaffID As Nullable(Of Integer), ByVal StaffTrainingMasterCalendarAppPermissionID As Integer) As List(Of Integer)
        ' StaffID may be Nothing and is passed as is. The permission ID also goes straight to
        ' the service, which decides the clinic set.
        Return DataServicesFactory.GetSecurityDataservice().GetCommonWorkLocationClinicIDsAmidLoggedInUserAndStaff(LoggedInUserID, StaffID, StaffTrainingMasterCalendarAppPermissionID)
    End Function

    ''' <summary>
    ''' Invokes a service to retrieve a staff training history model object by the staff training history ID.
    ''' </summary>
    Public Shared Function GetStaffTrainingHistoryByID(ByVal StaffTrainingHistoryID As Integer) As StaffTrainingHistory
        Return DataServicesFactory.GetSecurityDataservice().GetStaffTrainingHistoryByID(StaffTrainingHistoryID)
    End Function

    ''' <summary>
    ''' Invokes the service layer to return all staff training history objects associated with the given list of app user IDs.
    ''' </summary>
    Public Shared Function GetAllStaffTrainingHistorysByAppUserIDs(ByVal AppUserIDs As List(Of Integer)) As List(Of StaffTrainingHistory)
        ' All user IDs go in one service call rather than one call per user.
        Return DataServicesFactory.GetSecurityDataservice().GetAllStaffTrainingHistorysByAppUserIDs(AppUserIDs)
    End Function

#End Region


End Class
