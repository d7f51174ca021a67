' Represents a work-queue task that can be linked to a vendor, agency, clinic, expense report,
' transfer request or customer service issue, and supplies shared factory methods that build each
' kind of task and hand it to the common data service. The Create methods fill a new instance with
' a hard-coded task type, a priority that is usually fixed, status 1 and today's assignment date,
' then compose a description from their inputs. Most of them persist the task through
' CreateNewTask; the monitoring-visit assessment task goes through AddOrUpdateVendorWicTask and is
' returned to the caller. The linked expense report, status and priority objects are loaded on
' first read and cached in private fields, while the ID properties hold the stored values. The
' query methods read the signed-in user, permissions and location from AppUser and pass them to
' the data service.
Imports System.Runtime.Serialization

<Serializable()>
Public Class WICTask
    Inherits ModelBase


    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property Description As String

    ''' <summary>
    ''' Each factory method below assigns a fixed number here, and CloseCustomerServiceIssueWICTask
    ''' reuses 29 so the data service can find the task it clears.
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property WICTaskTypeID As Integer
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property VendorID As Integer?    'nullable - only set for vendor tasks which are now deprecated
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property VendorRelatedID As Integer? 'nullable --- set for vendor tasks only
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property WarehouseID As Integer?
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property StateAccountingExpenseReportID As Integer?  'nullable
    ''' <summary>
    ''' A value of 0 counts as no priority: the WICTaskPriorityLevel getter then returns Nothing
    ''' without a lookup, which happens when a customer service issue carries no priority.
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property WICTaskPriorityLevelID As Integer
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property StateAgencyID As Integer?   'nullable
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property LocalAgencyID As Integer?   'nullable
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property ClinicID As Integer?       'nullable - only set for Clinic Assigned tasks
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property DueDate As Date?
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property WICTaskStatusID As Integer
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property AssignmentDate As Date
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property CompletionDate As Date?
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property CommentThreadID As Integer?
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property UnderReviewedByUserID As Integer?
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property StaffEducationID As Integer?            'nullable
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property StaffTrainingHistoryID As Integer?            'nullable
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property AppUserAppRoleClinicApprovalID As Integer? 'nullable
    <DataMember(EmitDefaultValue:=False)>
    Public Property InventoryTransferRequestID As Integer? 'nullable
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property AppUserID As Integer? 'nullable --- may be useful to report on "assigned to" tasks
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property Staff As Integer? 'nullable --- will allow status/assigned to reporting
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property CustomerServiceIssueID As Integer? 'nullable
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property AppRoleID As Integer? 'nullable - only set for role based tasks... Used in combination with the LA, Clinic, or SA IDs

    ''' <summary>
    ''' Cache for the StateAccountingExpenseReport property, filled on its first successful read.
    ''' </summary>
    Private m_StateAccountingExpenseReport As StateAccountingExpenseReport

    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property ParticipationMonthID As Integer? 'nullable

#Region "Model Links"

    Public ReadOnly Property StateAccountingExpenseReport As StateAccountingExpenseReport
        Get
            ' The report is fetched only while the cache is empty, so a GetByID result of Nothing
            ' is retried on the next read. Changing StateAccountingExpenseReportID after a
            ' successful load does not refresh the cached report.
            If m_StateAccountingExpenseReport Is Nothing AndAlso StateAccountingExpenseReportID.HasValue Then
                m_StateAccountingExpenseReport = StateAccountingExpenseReport.GetByID(StateAccountingExpenseReportID.Value)
            End If

            Return m_StateAccountingExpenseReport
        End Get
    End Property

    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property AppUser As AppUser
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property AppStaff As AppUser
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property StateAgency As StateAgency
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property LocalAgency As LocalAgency
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property Clinic As Clinic
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property StaffEducation As StaffEducation
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property StaffTrainingHistory As StaffTrainingHistory
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property WICTaskType As WICTaskType
    <DataMember(EmitDefaultValue:=False)>
    Public Overridable Property AppUserAppRoleClinicApproval As AppUserAppRoleClinicApproval

#Region "Lookup Links"

    ''' <summary>
    ''' Caches for the lookup properties below. Assigning the ID properties directly does not clear
    ''' them, so after a first read the getters keep returning the earlier object until their
    ''' setters run.
    ''' </summary>
    Private m_WICTaskStatus As Lookup.WICTaskStatus
    Private m_WICTaskPriorityLevel As Lookup.WICTaskPriorityLevel

    Public Property WICTaskStatus As Lookup.WICTaskStatus
        Get
            If m_WICTaskStatus Is Nothing AndAlso WICTaskStatusID <> 0 Then
                ' Single throws if the configured status list holds no entry, or more than one
                ' entry, with this ID, so an ID missing from configuration fails here rather than
                ' returning Nothing.
                m_WICTaskStatus = Configuration.Current.WICTaskStatuses.Single(Function(_Item) _Item.ID = Me.WICTaskStatusID)
            End If

            Return m_WICTaskStatus
        End Get
        Set(value As Lookup.WICTaskStatus)
            ' The cache and the ID are updated together so that later reads and saves agree, and
            ' Nothing maps back to the unset value 0.
            m_WICTaskStatus = value
            If value IsNot Nothing Then
                WICTaskStatusID = value.ID
            Else
                WICTaskStatusID = 0
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same pattern as WICTaskStatus: lazy lookup by ID with Single, skipped when the ID is 0, and
    ''' the setter keeps the ID and the cache in step.
    ''' </summary>
    Public Property WICTaskPriorityLevel As Lookup.WICTaskPriorityLevel
        Get
            If m_WICTaskPriorityLevel Is Nothing AndAlso WICTaskPriorityLevelID <> 0 Then
                m_WICTaskPriorityLevel = Configuration.Current.WICTaskPriorityLevels.Single(Function(_Item) _Item.ID = Me.WICTaskPriorityLevelID)
            End If

            Return m_WICTaskPriorityLevel
        End Get
        Set(value As Lookup.WICTaskPriorityLevel)
            m_WICTaskPriorityLevel = value
            If value IsNot Nothing Then
                WICTaskPriorityLevelID = value.ID
            Else
                WICTaskPriorityLevelID = 0
            End If
        End Set
    End Property

#End Region

    Public Sub Save()
        ' The ID of the object returned by the data service is copied back, so a new task picks up
        ' its assigned key and repeated saves reuse it. Unlike the shared AddOrUpdateWICTask, this
        ' writes the result into the current instance.
        ID = DataServicesFactory.GetCommonDataservice().AddOrUpdateWICTask(Me).ID
    End Sub

#End Region

    ''' <summary>
    ''' The whole list is passed to the data service in one call; nothing is changed on the client
    ''' side first.
    ''' </summary>
    Public Shared Sub UpdateVendorTask(VendorTasks As List(Of WICTask))
        Dim _ds = DataServicesFactory.GetCommonDataservice()
        _ds.UpdateVendorTask(VendorTasks)
    End Sub
    ''' <summary>
    ''' Uses Vendor.ApplicationId directly instead of GetVendorDisplayText, so no exception is
    ''' raised when it is empty. Because VB concatenation treats Nothing as an empty string, the
    ''' text would then read "Vendor Applicant '' physical address has been updated."
    ''' </summary>
    Public Shared Sub CreateVendorPhysicalAddressChangedTask(Vendor As Vendor)

        Dim _WICTask As New WICTask

        _WICTask.WICTaskTypeID = 4
        _WICTask.VendorID = Vendor.ID
        _WICTask.WICTaskPriorityLevelID = 3
        _WICTask.WICTaskStatusID = 1 ' Not Started
        _WICTask.AssignmentDate = TormevoDate.Today
        _WICTask.Description = "Vendor Applicant '" & Vendor.ApplicationId & "' physical address has been updated."

        CreateNewTask(_WICTask)


    End Sub


    ''' <summary>
    ''' Differs from the physical-address task only in type, priority 2 and wording; it also quotes
    ''' ApplicationId directly.
    ''' </summary>
    Public Shared Sub CreateNewVendorApprovalTask(Vendor As Vendor)

        Dim _WICTask As New WICTask

        _WICTask.WICTaskTypeID = 8 ' NewVendorAuthorizationReview
        _WICTask.VendorID = Vendor.ID
        _WICTask.WICTaskPriorityLevelID = 2
        _WICTask.WICTaskStatusID = 1 ' Not Started
        _WICTask.AssignmentDate = TormevoDate.Today
        _WICTask.Description = "Vendor Applicant '" & Vendor.ApplicationId & "' has been suggested for authorization."

        CreateNewTask(_WICTask)


    End Sub

    ''' <summary>
    ''' The application and re-authorization submission tasks share priority 2 and the ApplicationId
    ''' wording, and differ only in task type and the final phrase.
    ''' </summary>
    Public Shared Sub CreateVendorPortalApplicationSubmittedTask(Vendor As Vendor)
        Dim _WICTask = New WICTask
        _WICTask.WICTaskTypeID = 2 ' ApplicationReview
        _WICTask.VendorID = Vendor.ID
        _WICTask.WICTaskPriorityLevelID = 2
        _WICTask.WICTaskStatusID = 1 ' Not Started
        _WICTask.AssignmentDate = TormevoDate.Today
        _WICTask.Description = "Vendor Applicant '" & Vendor.ApplicationId & "' has submitted an application for authorization."
        CreateNewTask(_WICTask)
    End Sub
    Public Shared Sub CreateVendorPortalReauthorizationSubmittedTask(Vendor As Vendor)
        Dim _WICTask = New WICTask
        _WICTask.WICTaskTypeID = 3
        _WICTask.VendorID = Vendor.ID
        _WICTask.WICTaskPriorityLevelID = 2
        _WICTask.WICTaskStatusID = 1 ' Not Started
        _WICTask.AssignmentDate = TormevoDate.Today
        _WICTask.Description = "Vendor Applicant '" & Vendor.ApplicationId & "' has submitted an application for re-authorization."
        CreateNewTask(_WICTask)
    End Sub

    ''' <summary>
    ''' Names the vendor by WicId alone. NumberOfDaysOpen is written as given, so 45 produces "has
    ''' had an investigation open for 45 days."
    ''' </summary>
    Public Shared Sub CreateInvestigationMaxExceeded(Vendor As Vendor, NumberOfDaysOpen As Integer)

        Dim _WICTask As New WICTask

        _WICTask.WICTaskTypeID = 11
        _WICTask.VendorID = Vendor.ID
        _WICTask.WICTaskPriorityLevelID = 2
        _WICTask.WICTaskStatusID = 1 ' Not Started
        _WICTask.AssignmentDate = TormevoDate.Today
        _WICTask.Description = "Vendor '" & Vendor.WicId & "' has had an investigation open for " & NumberOfDaysOpen.ToString & " days."

        CreateNewTask(_WICTask)

    End Sub

    ''' <summary>
    ''' VendorRelatedID links the task to the disqualification record, and EffectiveDate is
    ''' formatted with the current culture's short date pattern. GetVendorDisplayText throws before
    ''' anything is saved if the vendor has neither a WIC ID nor an application ID.
    ''' </summary>
    Public Shared Sub CreateVendorFinalDisqualificationNeededTask(Vendor As Vendor, VendorDisqualificationID As Integer, EffectiveDate As DateTime)
        Dim _WICTask As New WICTask

        _WICTask.WICTaskTypeID = 14
        _WICTask.VendorID = Vendor.ID
        _WICTask.WICTaskPriorityLevelID = 3
        _WICTask.WICTaskStatusID = 1 ' Not Started
        _WICTask.AssignmentDate = TormevoDate.Today
        _WICTask.VendorRelatedID = VendorDisqualificationID
        _WICTask.Description = "Vendor, " & GetVendorDisplayText(Vendor) & ", disqualification is set to begin " & EffectiveDate.ToShortDateString & " and needs finalization."

        CreateNewTask(_WICTask)
    End Sub
    ''' <summary>
    ''' Same shape as the final-disqualification task but uses type 33 and reports the date the
    ''' disqualification was applied.
    ''' </summary>
    Public Shared Sub CreateVendorDisqualificationDoneTask(Vendor As Vendor, VendorDisqualificationID As Integer, ActionDate As DateTime)
        Dim _WICTask As New WICTask

        _WICTask.WICTaskTypeID = 33
        _WICTask.VendorID = Vendor.ID
        _WICTask.WICTaskPriorityLevelID = 3
        _WICTask.WICTaskStatusID = 1 ' Not Started
        _WICTask.AssignmentDate = TormevoDate.Today
        _WICTask.VendorRelatedID = VendorDisqualificationID
        _WICTask.Description = "Vendor, " & GetVendorDisplayText(Vendor) & ", has been set disqualified on " & ActionDate.ToShortDateString & "."

        CreateNewTask(_WICTask)
    End Sub
    ''' <summary>
    ''' Works from raw IDs without loading the vendor, so Message becomes the whole description
    ''' verbatim, and VendorRelatedID carries the compliance buy ID.
    ''' </summary>
    Public Shared Sub CreateFoodInstrumentAssignedVendorsAlertTask(VendorID As Integer, ComplianceBuyID As Integer, Message As String, ActionDate As DateTime)
        Dim _WICTask As New WICTask

        _WICTask.WICTaskTypeID = 34
        _WICTask.WICTaskPriorityLevelID = 3
        _WICTask.WICTaskStatusID = 1 ' Not Started
        _WICTask.AssignmentDate = TormevoDate.Today
        _WICTask.VendorID = VendorID
        _WICTask.VendorRelatedID = ComplianceBuyID
        _WICTask.Description = Message

        CreateNewTask(_WICTask)
    End Sub
    ''' <summary>
    ''' The first and second probation alerts differ only in type (31 or 32) and wording, and both
    ''' end with the short date without a closing period.
    ''' </summary>
    Public Shared Sub CreateVendorFirstProbationAlertTask(Vendor As Vendor, EffectiveDate As DateTime)
        Dim _WICTask As New WICTask

        _WICTask.WICTaskTypeID = 31
        _WICTask.VendorID = Vendor.ID
        _WICTask.WICTaskPriorityLevelID = 3
        _WICTask.WICTaskStatusID = 1 ' Not Started
        _WICTask.AssignmentDate = TormevoDate.Today
        _WICTask.Description = "Vendor, " & GetVendorDisplayText(Vendor) & ", first probation alert is set to begin " & EffectiveDate.ToShortDateString

        CreateNewTask(_WICTask)
    End Sub
    Public Shared Sub CreateVendorSecondProbationAlertTask(Vendor As Vendor, EffectiveDate As DateTime)
        Dim _WICTask As New WICTask

        _WICTask.WICTaskTypeID = 32
        _WICTask.VendorID = Vendor.ID
        _WICTask.WICTaskPriorityLevelID = 3
        _WICTask.WICTaskStatusID = 1 ' Not Started
        _WICTask.AssignmentDate = TormevoDate.Today
        _WICTask.Description = "Vendor, " & GetVendorDisplayText(Vendor) & ", Second probation alert is set to begin " & EffectiveDate.ToShortDateString

        CreateNewTask(_WICTask)
    End Sub
    ''' <summary>
    ''' The description states that no re-authorization has been started, but this method only
    ''' builds and saves the task; it checks nothing itself.
    ''' </summary>
    Public Shared Sub CreateVendorContractExpirationNearingTask(Vendor As Vendor, ExpirationDate As DateTime)
        Dim _WICTask As New WICTask

        _WICTask.WICTaskTypeID = 13
        _WICTask.VendorID = Vendor.ID
        _WICTask.WICTaskPriorityLevelID = 3
        _WICTask.WICTaskStatusID = 1 ' Not Started
        _WICTask.AssignmentDate = TormevoDate.Today
        _WICTask.Description = "Vendor, " & GetVendorDisplayText(Vendor) & ", contract will expire on " & ExpirationDate.ToShortDateString & " and no re-authorization has been started."

        CreateNewTask(_WICTask)
    End Sub

    ''' <summary>
    ''' No date or related record is attached; the vendor ID and description are the only links.
    ''' </summary>
    Public Shared Sub CreateMonitoringVisitReminderTask(Vendor As Vendor)

        Dim _WICTask As New WICTask

        _WICTask.WICTaskTypeID = 9
        _WICTask.VendorID = Vendor.ID
        _WICTask.WICTaskPriorityLevelID = 3
        _WICTask.WICTaskStatusID = 1 ' Not Started
        _WICTask.AssignmentDate = TormevoDate.Today
        _WICTask.Description = "Vendor, " & GetVendorDisplayText(Vendor) & ", is due for a monitoring visit."

        CreateNewTask(_WICTask)

    End Sub
    ''' <summary>
    ''' Selects the prefix that CreateMonthEndCloseNotification puts in front of its shared
    ''' sentence.
    ''' </summary>
    Public Enum MonthEndCloseNotificationType
        ThirdParty
        FIRedemption
    End Enum
    ''' <summary>
    ''' Linked to a state agency rather than a vendor. For example, ThirdParty with a month whose
    ''' Description is "June" produces "Third Party Reimbursements were made against June and that
    ''' month is already closed."
    ''' </summary>
    Public Shared Sub CreateMonthEndCloseNotification(StateAgencyID As Integer, ParticipationMonth As ParticipationMonth, Type As MonthEndCloseNotificationType)

        Dim _WICTask As New WICTask

        _WICTask.WICTaskTypeID = 42
        _WICTask.StateAgencyID = StateAgencyID
        _WICTask.WICTaskPriorityLevelID = 3
        _WICTask.WICTaskStatusID = 1 ' Not Started
        _WICTask.AssignmentDate = TormevoDate.Today
        Dim _Description As String
        Select Case Type
            Case MonthEndCloseNotificationType.ThirdParty
                _Description = "Third Party Reimbursements"
            Case MonthEndCloseNotificationType.FIRedemption
                _Description = "Food Instrument Redemptions"
            ' An enum value not listed here leaves the prefix empty, so the description starts
            ' with " were made against".
            Case Else
                _Description = ""
        End Select
        _Description &= " were made against " & ParticipationMonth.Description & " and that month is already closed."
        _WICTask.Description = _Description

        CreateNewTask(_WICTask)

    End Sub

    ''' <summary>
    ''' Unlike the other creators, this one saves through AddOrUpdateVendorWicTask and returns the
    ''' saved task. VendorRelatedID holds the monitoring visit's ID.
    ''' </summary>
    Public Shared Function CreateMonitoringVisitReadyForAssessmentTask(MonitoringVisit As MonitoringVisit, WicID As String) As WICTask

        Dim _WICTask As New WICTask

        _WICTask.WICTaskTypeID = 5

        _WICTask.VendorID = MonitoringVisit.VendorID
        _WICTask.VendorRelatedID = MonitoringVisit.ID
        _WICTask.WICTaskPriorityLevelID = 3
        _WICTask.WICTaskStatusID = 1 ' Not Started
        _WICTask.AssignmentDate = TormevoDate.Today

        ' A visit with no vendor ID is looked up as vendor 0, and the result is then used for its
        ' Name or display text without a null check.
        Dim _Vendor = Vendor.GetVendor(If(MonitoringVisit.VendorID.HasValue, MonitoringVisit.VendorID.Value, 0))
        Dim _VendorIDText As String = String.Empty
        ' A WIC ID supplied by the caller takes precedence over the vendor's own, and this branch
        ' skips GetVendorDisplayText and its exception.
        If Not String.IsNullOrEmpty(WicID) Then
            _VendorIDText = _Vendor.Name & " (" & WicID & ")"
        Else
            _VendorIDText = GetVendorDisplayText(_Vendor)
        End If
        _WICTask.Description = "Vendor, " & _VendorIDText & ", has a monitoring visit ready for assessment."

        Return AddOrUpdateVendorWicTask(_WICTask)

    End Function

    ''' <summary>
    ''' Loads the vendor from the survey's VendorID only to build the description;
    ''' GetVendorDisplayText can throw here before the task is saved.
    ''' </summary>
    Public Shared Sub CreatePriceSurveySubmittedTask(PriceSurvey As PriceSurvey)
        Dim _WICTask As New WICTask

        _WICTask.WICTaskTypeID = 6
        _WICTask.VendorID = PriceSurvey.VendorID
        _WICTask.WICTaskPriorityLevelID = 3
        _WICTask.WICTaskStatusID = 1 ' Not Started
        _WICTask.AssignmentDate = TormevoDate.Today

        Dim _Vendor = Vendor.GetVendor(PriceSurvey.VendorID)
        _WICTask.Description = "Vendor, " & GetVendorDisplayText(_Vendor) & ", " & " has submitted a price survey."

        CreateNewTask(_WICTask)
    End Sub

    ''' <summary>
    ''' Sets only the report ID, not LocalAgencyID, and reads report.LocalAgency for the name, so
    ''' the report must be able to supply its agency.
    ''' </summary>
    Public Shared Sub CreateAgencyReportSubmittedTask(report As StateAccountingExpenseReport)
        Dim _WICTask As New WICTask() With {
            .WICTaskTypeID = 19,
            .StateAccountingExpenseReportID = report.ID,
            .WICTaskPriorityLevelID = 2,
            .WICTaskStatusID = 1,
            .AssignmentDate = TormevoDate.Today,
            .Description = "Expense Report Submitted from " & report.LocalAgency.LocalAgencyName
        }
        CreateNewTask(_WICTask)
    End Sub

    ''' <summary>
    ''' No vendor, agency or clinic is set; the transfer request ID is the task's only link.
    ''' </summary>
    Public Shared Sub CreateInventoryTransferRequestTask(request As InventoryTransferRequest)
        Dim task As New WICTask() With {
            .WICTaskTypeID = 28,
            .InventoryTransferRequestID = request.ID,
            .WICTaskPriorityLevelID = 2,
            .WICTaskStatusID = 1,
            .AssignmentDate = TormevoDate.Today,
            .Description = "Inventory transfer requested"
        }
        CreateNewTask(task)
    End Sub

    ''' <summary>
    ''' Unlike the submitted-report task, this also copies the report's LocalAgencyID. The "MMMM
    ''' yyyy" format gives the full month name in the current culture and a four-digit year, such as
    ''' "March 2021".
    ''' </summary>
    Public Shared Sub CreateAgencyReportDeniedTask(report As StateAccountingExpenseReport)
        Dim _WICTask As New WICTask() With {
            .WICTaskTypeID = 20,
            .StateAccountingExpenseReportID = report.ID,
            .LocalAgencyID = report.LocalAgencyID,
            .WICTaskPriorityLevelID = 2,
            .WICTaskStatusID = 1,
            .AssignmentDate = TormevoDate.Today,
            .Description = "Expense Report Dated " & report.ReportMonth.ToString("MMMM yyyy") & " was denied"
        }
        CreateNewTask(_WICTask)
    End Sub

    ''' <summary>
    ''' Priority and assignment come from the issue rather than constants, and the issue ID links
    ''' this task to CloseCustomerServiceIssueWICTask.
    ''' </summary>
    Public Shared Sub CreateCustomerServiceIssueAssignedToResolveTask(CustomerServiceIssue As CustomerServiceIssue)
        Dim _WICTask As New WICTask

        _WICTask.WICTaskTypeID = 29
        _WICTask.CustomerServiceIssueID = CustomerServiceIssue.ID
        _WICTask.WICTaskStatusID = 1 '- Not Started
        _WICTask.AssignmentDate = TormevoDate.Today
        ' When the issue has no priority, WICTaskPriorityLevelID stays 0.
        If CustomerServiceIssue.ctWICTaskPriorityLevelID IsNot Nothing Then _WICTask.WICTaskPriorityLevelID = CustomerServiceIssue.ctWICTaskPriorityLevelID.Value
        Dim _Assignment As CustomerServiceIssueAssignment = CustomerServiceIssue.CustomerServiceIssueAssignment
        If _Assignment IsNot Nothing Then
            With _Assignment
                ' Only the most specific location is copied: clinic first, then local agency, then
                ' state agency. An assignment that has both a clinic and an agency yields a task
                ' with only the ClinicID.
                If Not .ClinicID Is Nothing Then
                    _WICTask.ClinicID = .ClinicID
                ElseIf Not .LocalAgencyID Is Nothing Then
                    _WICTask.LocalAgencyID = .LocalAgencyID
                ElseIf Not .StateAgencyID Is Nothing Then
                    _WICTask.StateAgencyID = .StateAgencyID
                End If
                ' The role is copied independently of the location branch, so a role-based task
                ' can also carry one of the location IDs set above.
                If Not .AppRoleID Is Nothing Then
                    _WICTask.AppRoleID = .AppRoleID
                End If
            End With
        End If
        _WICTask.Description = "Customer Service Issue(" & CustomerServiceIssue.ID.ToString & ") was assigned and needs resolution."
        CreateNewTask(_WICTask)
    End Sub

    ''' <summary>
    ''' The clinic and local-agency caseload tasks share type 36 and priority 2 and differ only in
    ''' which location ID they set. Description is used verbatim.
    ''' </summary>
    Public Shared Sub CreateWICTaskForClinicCaseloadPublish(ClinicID As Integer, Description As String)

        Dim _WICTask As New WICTask

        _WICTask.ClinicID = ClinicID
        _WICTask.WICTaskTypeID = 36
        _WICTask.WICTaskPriorityLevelID = 2
        _WICTask.WICTaskStatusID = 1 ' Not Started
        _WICTask.AssignmentDate = TormevoDate.Today
        _WICTask.Description = Description

        CreateNewTask(_WICTask)

    End Sub

    Public Shared Sub CreateWICTaskForLocalAgencyCaseloadPublish(LocalAgencyID As Integer, Description As String)

        Dim _WICTask As New WICTask

        _WICTask.LocalAgencyID = LocalAgencyID
        _WICTask.WICTaskTypeID = 36
        _WICTask.WICTaskPriorityLevelID = 2
        _WICTask.WICTaskStatusID = 1 ' Not Started
        _WICTask.AssignmentDate = TormevoDate.Today
        _WICTask.Description = Description


        CreateNewTask(_WICTask)

    End Sub

    ''' <summary>
    ''' Creates nothing when VendorID is Nothing or not positive, or when the vendor search returns
    ''' Nothing. The caller gets no signal in either case.
    ''' </summary>
    Public Shared Sub CreateWICTaskForVendorLocalAgencyAssigned(VendorID As Integer?, LocalAgencyID As Integer?, FormatString As String)

        If VendorID.GetValueOrDefault(0) > 0 Then

            Dim _vendorResult As VendorSearchResult = Vendor.GetVendorSearchResult(VendorID)

            If _vendorResult IsNot Nothing Then

                Dim _WICTask As New WICTask

                _WICTask.VendorID = VendorID
                _WICTask.LocalAgencyID = LocalAgencyID
                _WICTask.WICTaskTypeID = 43
                _WICTask.WICTaskPriorityLevelID = 3
                _WICTask.WICTaskStatusID = 1 ' Not Started
                _WICTask.AssignmentDate = TormevoDate.Today
                ' FormatString receives {0} vendor name, {1} WIC ID and {2} the assignment date as
                ' a short date. For example "{0} ({1}) assigned {2}" yields the name, the ID in
                ' parentheses and today's date. A placeholder above {2} makes String.Format throw
                ' a FormatException.
                _WICTask.Description = String.Format(FormatString, _vendorResult.Name, _vendorResult.WicID, _WICTask.AssignmentDate.ToShortDateString())

                CreateNewTask(_WICTask)

            End If

        End If

    End Sub
#Region "Data Access Methods"

    ''' <summary>
    ''' Passes the given task to the data service, which decides from its fields which stored task
    ''' to clear; see CloseCustomerServiceIssueWICTask for a stub built only for this call.
    ''' </summary>
    Public Shared Sub ClearTask(theTask As WICTask)
        Dim _ds = DataServicesFactory.GetCommonDataservice()
        _ds.ClearTask(theTask)
    End Sub

    ''' <summary>
    ''' All the Create methods except the monitoring-visit one route through here, including tasks
    ''' that have no vendor, and most of them ignore the returned task.
    ''' </summary>
    Public Shared Function CreateNewTask(Task As WICTask) As WICTask
        Dim _ds = DataServicesFactory.GetCommonDataservice()
        Return _ds.CreateNewVendorTask(Task)
    End Function

    ''' <summary>
    ''' Used only by CreateMonitoringVisitReadyForAssessmentTask among the factories, and its result
    ''' is returned to that method's caller.
    ''' </summary>
    Public Shared Function AddOrUpdateVendorWicTask(Task As WICTask) As WICTask
        Return DataServicesFactory.GetCommonDataservice().AddOrUpdateVendorWICTask(Task)
    End Function

    Public Shared Function GetTasksVisibleToUserByID(UserID As Integer) As List(Of WICTask)
        Dim _ds = DataServicesFactory.GetCommonDataservice()
        Return _ds.GetTasksVisibleToUserByID(UserID)
    End Function

    ''' <summary>
    ''' Depends on AppUser.LoggedInUser being set; the lookup itself happens in
    ''' GetTasksVisibleToUserByID.
    ''' </summary>
    Public Shared Function GetTasksVisibleToCurrentUser() As List(Of WICTask)
        Return GetTasksVisibleToUserByID(AppUser.LoggedInUser.ID)
    End Function

    Public Shared Function GetWICTasksByPriorityCount() As Tuple(Of Integer, Integer, Integer)
        Dim _UnknownErrorMessage As String = "AppUser.SelectedLocalAgency Is Nothing"
        Try
            Dim _ds = DataServicesFactory.GetCommonDataservice()

            'by exiting on state - we avoid loading tasks twice... otherwise FCO, Nutritionist and maybe other roles could get two lists of tasks when switching between state and LA
            If AppUser.LocationContext = LocationContext.StateAgency OrElse AppUser.SelectedLocalAgency Is Nothing Then Return New Tuple(Of Integer, Integer, Integer)(-1, 0, 0)

            ' Reached only in local agency context with an agency selected; otherwise the check
            ' above returns (-1, 0, 0), so callers can read a first item of -1 as skipped.
            Return _ds.GetTasksVisibleToUserByIDAndPriorityLevels(AppUser.LoggedInUser.ID, AppUser.SelectedLocalAgency.ID)

        Catch _ex As Exception
            ' Any exception, including one from the data service, becomes (-9, 0, 0) instead of
            ' propagating, so -9 in the first item marks a failed count.
            Return New Tuple(Of Integer, Integer, Integer)(-9, 0, 0)
        End Try
    End Function

    Public Shared Function GetWICTasksByTaskType(TaskTypeID As Integer) As List(Of WICTask)
        ' Only permission levels tied to a task type are passed on, and ToList materializes them
        ' before the data service receives them. GetWICTasksByStatus applies the same filter.
        Dim _appPermissionAccessLevels = AppUser.WorkingHoursAppPermissionAccessLevels.Where(Function(x) x.AppPermission.WicTaskTypeID.HasValue).ToList
        Dim _ds = DataServicesFactory.GetCommonDataservice()
        Return _ds.GetWICTasksByTaskType(TaskTypeID, _appPermissionAccessLevels)
    End Function

    Public Shared Function GetWICTasksByStatus(StatusID As Integer) As List(Of WICTask)
        Dim _appPermissionAccessLevels = AppUser.WorkingHoursAppPermissionAccessLevels.Where(Function(x) x.AppPermission.WicTaskTypeID.HasValue).ToList
        Dim _ds = DataServicesFactory.GetCommonDataservice()
        Return _ds.GetWICTasksByStatus(StatusID, _appPermissionAccessLevels)
    End Function

    ''' <summary>
    ''' Prefers the WIC ID, falls back to the application ID, and throws when both are empty. For
    ''' example, a vendor named "Corner Market" with no WIC ID and application ID "A12" gives
    ''' "Corner Market (A12)".
    ''' </summary>
    Private Shared Function GetVendorDisplayText(Vendor As Vendor) As String
        Dim _VendorIDText As String = String.Empty
        If Not String.IsNullOrEmpty(Vendor.WicId) Then
            _VendorIDText = Vendor.WicId
        ElseIf Not String.IsNullOrEmpty(Vendor.ApplicationId) Then
            _VendorIDText = Vendor.ApplicationId
        Else
            ' Every caller builds its description before saving, so this exception stops the task
            ' from being created at all.
            Throw New Exception("Unable to determine _VendorIDDisplay to create Task.")
        End If

        Return Vendor.Name & " (" & _VendorIDText & ")"
    End Function

    ''' <summary>
    ''' Shared form of Save that returns the stored task without changing the passed instance's ID.
    ''' </summary>
    Public Shared Function AddOrUpdateWICTask(Task As WICTask) As WICTask
        Dim _ds = DataServicesFactory.GetCommonDataservice()
        Return _ds.AddOrUpdateWICTask(Task)
    End Function

    ''' <summary>
    ''' Builds a stub task carrying only the issue ID and type 29, the same type
    ''' CreateCustomerServiceIssueAssignedToResolveTask gives these tasks, and hands it to
    ''' ClearTask. All other fields are left at their defaults.
    ''' </summary>
    Public Shared Sub CloseCustomerServiceIssueWICTask(CustomerServiceIssueID As Integer)
        Dim Task As New WICTask
        Task.CustomerServiceIssueID = CustomerServiceIssueID
        Task.WICTaskTypeID = 29
        ClearTask(Task)
    End Sub

#End Region

End Class
