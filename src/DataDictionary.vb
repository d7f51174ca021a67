' Builds the token dictionaries used to fill vendor notice templates. Each class derives from
' CommonDataDictionary and takes a vendor ID plus, in most cases, an optional record ID. Its
' PopulateExtendedValues override loads that record through model lookups and maps keys such as
' "<V_MV_DATE>" to display strings, mostly dates formatted with ToShortDateString. Monitoring
' visits and investigations first gather their assessed violations into InvestigationSummeryDetail
' and DetailViolation holders, then flatten them into one multi-line text value. The two
' overpayment classes override PopulateValues instead, running the base fill first and then
' appending their own tokens.
Imports System
Imports System.Data
Imports System.Collections.Generic
Imports System.Text
Imports Tormevo.Utility

''' <summary>
''' Supplies the tokens for a monitoring visit notice: the closing date, the visit date and a
''' plain-text list of the visit's assessed violations.
''' </summary>
Public Class MonitoringVisitDataDictionary

    Inherits CommonDataDictionary

    ''' <summary>
    ''' The visit to load; when it is Nothing, PopulateExtendedValues adds none of its tokens.
    ''' </summary>
    Protected m_MonitoringVisitID As Integer?

    Public Sub New(ByVal VendorID As Integer, _
        ByVal MonitoringVisitID As Integer?)
        MyBase.New(VendorID)

        m_MonitoringVisitID = MonitoringVisitID

    End Sub

    ''' <summary>
    ''' Every insertion uses Add, so a key the base class already placed in the dictionary would
    ''' raise an exception rather than be overwritten.
    ''' </summary>
    Protected Overrides Sub PopulateExtendedValues(ByVal Dictionary As IDictionary(Of String, String))

        If m_MonitoringVisitID.HasValue Then
            Dim mvID As Integer = m_MonitoringVisitID.Value
            Dim mv As MonitoringVisit

            'get corresponding monitoring visit to paased in id
            'add to add to the email
            mv = Model.MonitoringVisit.GetMonitoringVisitByID(mvID)

            ' The closed-date token is added in both branches; a visit not yet completed reports
            ' today's date, so templates never see the token missing.
            If mv.CompletedDate.HasValue Then
                Dictionary.Add("<V_MV_CLOSED>", mv.CompletedDate.Value.ToShortDateString())
            Else
                Dictionary.Add("<V_MV_CLOSED>", Today.ToShortDateString())
            End If

            Dictionary.Add("<V_MV_DATE>", mv.DateOfVisit.Value.ToShortDateString())


            ' for the monitoring visit - nothing actionable
            ' at this time - so we can simply handle the 
            ' build of the investigatio violation list here
            ' Not what we should be doing.

            'Build the Investigations
            Dim assessedviolations As List(Of VendorViolation) = VendorViolation.GetAssessedVendorViolationsForMonitorVisit(m_MonitoringVisitID.Value)

            ' Only the single summary built below is ever placed in this list, so the text loop
            ' further down runs exactly once.
            Dim investigationdetails As New List(Of InvestigationSummeryDetail)
            Dim investigationsummery As New InvestigationSummeryDetail
            investigationsummery.Action = "Monitoring Visit"

            If mv.MonitoringVisitAssessment IsNot Nothing Then
                investigationsummery.Assessment = mv.MonitoringVisitAssessment.Name
            End If

            ' Completion fields fall back to empty strings rather than Nothing, so later string
            ' concatenation has a value to join.
            If mv.CompletedDate.HasValue Then
                investigationsummery.CompletedDate = mv.CompletedDate.Value.ToShortDateString()
            Else
                investigationsummery.CompletedDate = String.Empty
            End If

            ' The completing user's ID is resolved to a user name through a separate user lookup.
            If mv.CompletedByAppUserID.HasValue Then
                Dim MvUser As AppUser = AppUser.GetUser(mv.CompletedByAppUserID.Value)
                investigationsummery.CompletedBy = MvUser.UserName
            Else
                investigationsummery.CompletedBy = String.Empty
            End If

            'Get the investigations violations
            Dim vv As List(Of VendorViolation) = mv.GetAssessedVendorViolations()

            ' Each assessed violation becomes one DetailViolation, and its readable text needs one
            ' Violation lookup per item.
            For Each assessedViolation As VendorViolation In vv
                Dim detail As New DetailViolation
                detail.ActionDate = assessedViolation.Date.ToShortDateString()
                detail.Actions = assessedViolation.AssessmentSummary
                detail.Overturned = assessedViolation.OverrideReason

                'get the violation description
                Dim vl As Violation = Model.Violation.GetViolation(assessedViolation.ViolationID)
                detail.Violation = vl.ShortDescription

                investigationsummery.DetailViolations.Add(detail)
            Next

            investigationdetails.Add(investigationsummery)

            Dim investigationstring As New StringBuilder

            ' Only the Violation and Penalties lines are written here; the summary's action, dates
            ' and assessment are not. Two violations give four lines plus a trailing blank line,
            ' while none gives a single line break.
            For Each summary As InvestigationSummeryDetail In investigationdetails
                ' add the violations to the Investigation list, if 
                ' any exist.

                If summary.DetailViolations.Count > 0 Then
                    For Each detail As DetailViolation In summary.DetailViolations
                        investigationstring.Append("Violation: " + detail.Violation).AppendLine()
                        investigationstring.Append("Penalties Assessed: " + detail.Actions).AppendLine()
                    Next
                End If
                investigationstring.AppendLine()
            Next
            ' V_VLIST is still added when the visit has no violations, holding only that line
            ' break.
            Dictionary.Add("<V_VLIST>", investigationstring.ToString)
        End If
    End Sub

End Class
''' <summary>
''' Supplies the date on which the vendor's current peer group assignment was made.
''' </summary>
Public Class PeerGroupAssignmentDataDictionary

    Inherits CommonDataDictionary

    Protected m_PeerGroupID As Integer?


    ''' <summary>
    ''' Initializes a new instance of the PeerGroupAssignmentDataDictionary
    ''' class.
    ''' </summary>

    Public Sub New(ByVal VendorID As Integer, _
        ByVal PeerGroupID As Integer?)
        MyBase.New(VendorID)

        m_PeerGroupID = PeerGroupID

    End Sub

    Protected Overrides Sub PopulateExtendedValues(ByVal Dictionary As IDictionary(Of String, String))

        ' The peer group ID only decides whether the lookup runs; the lookup itself uses the base
        ' class's vendor ID.
        If m_PeerGroupID.HasValue Then

            ' Special fields to add include:
            ' V_PEER_ASSIGNED_DATE - Date of peer group assignment - date passed by call earlier may be sufficient
            Dim pgAssign As PeerGroupAssignment = Vendor.GetCurrentPeerGroupAssignment(m_VendorID)
            ' With no current assignment, the date token is left out entirely rather than set to
            ' an empty string.
            If pgAssign IsNot Nothing Then
                Dictionary.Add("<V_PEER_ASSIGNED_DATE>", pgAssign.AssignedDate.ToShortDateString())
            End If
        End If

    End Sub

End Class


''' <summary>
''' Supplies an investigation's case number, open and close dates, assessment and a text summary of
''' its inventory audits and compliance buys.
''' </summary>
Public Class InvestigationDataDictionary

    Inherits CommonDataDictionary

    Protected m_InvestigationID As Integer?


    ''' <summary>
    ''' Initializes a new instance of the InvestigationDataDictionary
    ''' class.
    ''' </summary>

    Public Sub New(ByVal VendorID As Integer, _
        ByVal InvestigationID As Integer?)
        MyBase.New(VendorID)

        m_InvestigationID = InvestigationID

    End Sub

    ''' <summary>
    ''' The summaries list is created before the ID check, but it is only filled and written when an
    ''' investigation ID is present.
    ''' </summary>
    Protected Overrides Sub PopulateExtendedValues(ByVal Dictionary As IDictionary(Of String, String))

        'Build the Investigations
        Dim investigationdetails As New List(Of InvestigationSummeryDetail)

        If m_InvestigationID.HasValue Then
            Dim inv As Investigation = Investigation.GetInvestigation(m_InvestigationID.Value)
            Dictionary.Add("<V_INVESTIGATION_ID>", inv.CaseNumber)
            Dictionary.Add("<V_INVESTIGATION_OPENDATE>", inv.OpenedDate.ToShortDateString())
            ' The close date and assessment tokens are always added, holding empty strings when
            ' there is no value, so templates can rely on them whenever an ID was given.
            If inv.ClosedDate.HasValue Then
                Dictionary.Add("<V_INVESTIGATION_CLOSEDATE>", inv.ClosedDate.Value.ToShortDateString())
            Else
                Dictionary.Add("<V_INVESTIGATION_CLOSEDATE>", String.Empty)
            End If
            If inv.InvestigationAssessment IsNot Nothing Then
                Dictionary.Add("<V_INVESTIGATION_ASSESSMENT>", inv.InvestigationAssessment.Name)
            Else
                Dictionary.Add("<V_INVESTIGATION_ASSESSMENT>", String.Empty)
            End If

            ' Inventory audits are summarised first and compliance buys after them, and that order
            ' carries into the final text.
            For Each insp As InventoryAudit In inv.InventoryAudits
                Dim investigationsummery As New InvestigationSummeryDetail

                investigationsummery.Action = "Inventory Audit"
                If insp.InventoryAuditAssessment IsNot Nothing Then
                    investigationsummery.Assessment = insp.InventoryAuditAssessment.Name
                End If

                If insp.CompletedDate.HasValue Then
                    investigationsummery.CompletedDate = insp.CompletedDate.Value.ToShortDateString()
                Else
                    investigationsummery.CompletedDate = String.Empty
                End If

                ' The user ID is turned into a user name; an empty string stands in when no
                ' completing user is recorded.
                If insp.CompletedByAppUserID.HasValue Then
                    Dim inspUser As AppUser = AppUser.GetUser(insp.CompletedByAppUserID.Value)
                    investigationsummery.CompletedBy = inspUser.UserName
                Else
                    investigationsummery.CompletedBy = String.Empty
                End If

                Dim vv As List(Of VendorViolation) = insp.GetAssessedVendorViolations()

                For Each assessedViolation As VendorViolation In vv
                    Dim detail As New DetailViolation
                    detail.ActionDate = assessedViolation.Date.ToShortDateString()
                    detail.Actions = assessedViolation.AssessmentSummary
                    detail.Overturned = assessedViolation.OverrideReason

                    'get the violation description
                    Dim vl As Violation = Violation.GetViolation(assessedViolation.ViolationID)
                    detail.Violation = vl.ShortDescription

                    investigationsummery.DetailViolations.Add(detail)
                Next
                investigationdetails.Add(investigationsummery)
            Next
            ' Compliance buys are summarised in the same way as the audits above, with "Compliance
            ' Buy" as the action label.
            For Each cb As ComplianceBuy In inv.ComplianceBuys
                Dim investigationsummery As New InvestigationSummeryDetail
                investigationsummery.Action = "Compliance Buy"
                If cb.ComplianceBuyAssessment IsNot Nothing Then
                    investigationsummery.Assessment = cb.ComplianceBuyAssessment.Name
                End If

                If cb.CompletedDate.HasValue Then
                    investigationsummery.CompletedDate = cb.CompletedDate.Value.ToShortDateString()
                Else
                    investigationsummery.CompletedDate = String.Empty
                End If

                If cb.CompletedByAppUserID.HasValue Then
                    Dim cbUser As AppUser = AppUser.GetUser(cb.CompletedByAppUserID.Value)
                    investigationsummery.CompletedBy = cbUser.UserName
                Else
                    investigationsummery.CompletedBy = String.Empty
                End If

                Dim vv As List(Of VendorViolation) = cb.GetAssessedVendorViolations()
                For Each assessedViolation As VendorViolation In vv
                    Dim detail As New DetailViolation
                    detail.Actions = assessedViolation.AssessmentSummary
                    detail.ActionDate = assessedViolation.Date.ToShortDateString()
                    detail.Overturned = assessedViolation.OverrideReason

                    'get the violation description                        
                    Dim vl As Violation = Violation.GetViolation(assessedViolation.ViolationID)
                    detail.Violation = vl.ShortDescription

                    investigationsummery.DetailViolations.Add(detail)
                Next
                investigationdetails.Add(investigationsummery)
            Next

            ' Each summary writes four header lines (action, Completed, By, Assessment), then two
            ' lines per violation, then a blank line. One audit with one violation therefore gives
            ' seven lines in all.
            Dim investigationstring As New StringBuilder
            For Each summary As InvestigationSummeryDetail In investigationdetails
                investigationstring.Append(summary.Action).AppendLine()
                investigationstring.Append("Completed: " + summary.CompletedDate).AppendLine()
                investigationstring.Append("By: " + summary.CompletedBy).AppendLine()
                investigationstring.Append("Assessment: " + summary.Assessment).AppendLine()

                If summary.DetailViolations.Count > 0 Then
                    For Each detail As DetailViolation In summary.DetailViolations
                        investigationstring.Append("Violation: " + detail.Violation).AppendLine()
                        investigationstring.Append("Penalties Assessed: " + detail.Actions).AppendLine()
                    Next
                End If
                investigationstring.AppendLine()
            Next
            ' When the investigation has neither audits nor compliance buys, this token holds an
            ' empty string.
            Dictionary.Add("<V_INVESTIGATION_DETAILS>", investigationstring.ToString)
        End If

    End Sub

End Class


    ''' <summary>
    ''' Adds no tokens of its own, so its dictionary holds only what the base class supplies.
    ''' </summary>
    Public Class InventoryAuditDataDictionary

    Inherits CommonDataDictionary


    ''' <summary>
    ''' Initializes a new instance of the InventoryAuditDataDictionary
    ''' class.
    ''' </summary>

    Public Sub New(ByVal VendorID As Integer)
        MyBase.New(VendorID)

    End Sub

    Protected Overrides Sub PopulateExtendedValues(ByVal Dictionary As IDictionary(Of String, String))


    End Sub

End Class

''' <summary>
''' Adds no extra tokens; only the base class's values are filled.
''' </summary>
Public Class HighRiskDataDictionary

    Inherits CommonDataDictionary


    ''' <summary>
    ''' Initializes a new instance of the HighRiskDataDictionary
    ''' class.
    ''' </summary>

    Public Sub New(ByVal VendorID As Integer)
        MyBase.New(VendorID)

    End Sub

    Protected Overrides Sub PopulateExtendedValues(ByVal Dictionary As IDictionary(Of String, String))


    End Sub

End Class

''' <summary>
''' Supplies the date and amount of a single assessed civil money penalty.
''' </summary>
Public Class CMPAssessedDataDictionary

    Inherits CommonDataDictionary

    Protected m_VendorViolationCmpID As Integer?


    ''' <summary>
    ''' Initializes a new instance of the CMPAssessedDataDictionary
    ''' class.
    ''' </summary>

    Public Sub New(ByVal VendorID As Integer, ByVal VendorViolationCmpID As Integer?)
        MyBase.New(VendorID)

        m_VendorViolationCmpID = VendorViolationCmpID

    End Sub

    Protected Overrides Sub PopulateExtendedValues(ByVal Dictionary As IDictionary(Of String, String))

        ' The penalty record is loaded from the stored ID, with no HasValue check before Value is
        ' read.
        Dim vv As VendorViolation = VendorViolation.GetVendorViolation(m_VendorViolationCmpID.Value)

        ' nothing actionable on the CMP list, for the Type 2 violation.
        ' resulting in fields CMP Date and CMP Amount.  We could actually
        ' skip this, since all the values arrive at build time.  However,
        ' keep the logic in the Model layer at efficient as possible.
        Dictionary.Add("<V_CMP_DATE>", vv.Date.ToShortDateString())
        ' The amount token is left out when AssessmentSummary is Nothing, while the date token is
        ' always added.
        If vv.AssessmentSummary IsNot Nothing Then ' we should check for a null, but send if it isnt
            Dictionary.Add("<V_CMP_AMOUNT>", vv.AssessmentSummary)
        End If

    End Sub

End Class

''' <summary>
''' Supplies the start and end dates of a vendor disqualification as a single range string.
''' </summary>
Public Class DisqualificationDataDictionary

    Inherits CommonDataDictionary

    Protected m_VendorDisqualificationID As Integer?


    ''' <summary>
    ''' Initializes a new instance of the DisqualificationDataDictionary
    ''' class.
    ''' </summary>

    Public Sub New(ByVal VendorID As Integer, ByVal VendorDisqualificationID As Integer?)
        MyBase.New(VendorID)

        m_VendorDisqualificationID = VendorDisqualificationID

    End Sub

    Protected Overrides Sub PopulateExtendedValues(ByVal Dictionary As IDictionary(Of String, String))


        ' The disqualification is loaded from the stored ID, with no HasValue check before Value
        ' is read.
        Dim vd As VendorDisqualification = VendorDisqualification.GetDisqualification(m_VendorDisqualificationID.Value)

        ' the DQ date range requires an additional formating step
        If vd.EffectiveDate.HasValue Then

            Dim dtStart As DateTime = vd.EffectiveDate.Value
            ' The end date is the effective date moved forward by NumberOfMonth months: 1/15 plus
            ' 6 months gives 7/15. DateAdd keeps the result inside the target month, so 1/31 plus
            ' 1 month gives the last day of February.
            Dim dtEnd As DateTime = DateAdd(DateInterval.Month, vd.NumberOfMonth, dtStart)

            ' The token is added only when an effective date exists, formatted as "start - end".
            Dictionary.Add("<V_DQ_DATES>", dtStart.ToShortDateString + " - " + dtEnd.ToShortDateString)

        End If

    End Sub

End Class

''' <summary>
''' Supplies a training event's date, start time, title, location, type name and list of trainers.
''' </summary>
Public Class TrainingNotificationDataDictionary

    Inherits CommonDataDictionary

    Protected m_VendorStaffEventID As Integer?


    ''' <summary>
    ''' Initializes a new instance of the TrainingNotificationDataDictionary
    ''' class.
    ''' </summary>

    Public Sub New(ByVal VendorID As Integer, ByVal VendorStaffEventID As Integer?)
        MyBase.New(VendorID)

        m_VendorStaffEventID = VendorStaffEventID

    End Sub

    Protected Overrides Sub PopulateExtendedValues(ByVal Dictionary As IDictionary(Of String, String))

        If m_VendorStaffEventID.HasValue Then
            Dim ev As StaffEvent = StaffEvent.GetTrainingEvent2(m_VendorStaffEventID.Value)


            ' We should get pretty much all the information
            ' needed from the query, except for the training
            ' event type and the list of staffers.
            Dictionary.Add("<V_EDU_SCHED_DATE>", ev.ScheduledDate.ToShortDateString())
            ' The start time is written with the default ToString of its type, not as a short
            ' date.
            Dictionary.Add("<V_EDU_SCHED_TIME>", ev.ScheduledStartTime.ToString())
            Dictionary.Add("<V_EDU_TITLE>", ev.Title)
            Dictionary.Add("<V_EDU_LOCATION>", ev.LocationText)

            ' first item from the type is the name and we dont call the NICC Baseline, so should
            ' be safe.  We have the same issue with the staff lit,t but keep it organized with the
            ' name above the description.  This should work properly in HTML as well
            Dim t1 As IList(Of Tormevo.Model.Lookup.TrainingEventType) = Configuration.Current.TrainingEventTypes
            ' Looks the type ID up in the configured training event types; FirstOrDefault returns
            ' Nothing when no entry matches, and the type token is then skipped.
            Dim t2 As Lookup.TrainingEventType = t1.Where(Function(_item) _item.ID = ev.ctTrainingEventTypeID).FirstOrDefault
            If t2 IsNot Nothing Then
                Dictionary.Add("<V_EDU_TYPE>", t2.Name)
            End If


            ' The trainer text always begins with a "Trainers:" header line, so an event with no
            ' staff still yields that one line.
            Dim trainers As New Text.StringBuilder
            trainers.Append("Trainers:").AppendLine()


            ' One line per staff member, in the order of the event's StaffEventStaffs collection.
            For Each s As StaffEventStaff In ev.StaffEventStaffs
                trainers.Append(s.WICStaff.Name).AppendLine()
            Next
            Dictionary.Add("<V_EDU_TRAINER>", trainers.ToString())

        End If

    End Sub

End Class


''' <summary>
''' Adds no tokens of its own; the dictionary holds only the base class's values.
''' </summary>
Public Class CaseFileAppealDataDictionary

    Inherits CommonDataDictionary

    Protected m_VendorAppealID As Integer?


    ''' <summary>
    ''' Initializes a new instance of the CaseFileAppealDataDictionary
    ''' class.
    ''' </summary>

    Public Sub New(ByVal VendorID As Integer, _
        ByVal VendorAppealID As Integer?)
        MyBase.New(VendorID)

    End Sub


    Protected Overrides Sub PopulateExtendedValues(ByVal Dictionary As IDictionary(Of String, String))


    End Sub

End Class

''' <summary>
''' Adds an overpayment amount, a due date and the current date on top of the base values.
''' </summary>
Public Class VendorPriceSurveyOverpaymentDataDictionary
    Inherits CommonDataDictionary

    Protected m_OverpaymentAmount As Decimal


    ''' <summary>
    ''' Initializes a new instance of the VendorPriceSurveyOverpaymentDataDictionary
    ''' class.
    ''' </summary>

    Public Sub New(ByVal VendorID As Integer, _
        ByVal OverpaymentAmount As Decimal)
        MyBase.New(VendorID)

        m_OverpaymentAmount = OverpaymentAmount

    End Sub

    ''' <summary>
    ''' PopulateValues is overridden instead of the extended hook, and the base fill runs first; a
    ''' base key named like one added here would make Add throw.
    ''' </summary>
    Public Overrides Sub PopulateValues(ByVal Dictionary As IDictionary(Of String, String))

        MyBase.PopulateValues(Dictionary)

        ' The due date is today plus the configured OverPayDaysDue days, so a setting of 14 on 3/1
        ' gives 3/15.
        Dictionary.Add("<V_DUEDATE>", DateAdd(DateInterval.Day, SystemConfiguration.Current.OverPayDaysDue, Today).ToShortDateString)

        ' The amount uses Decimal's default ToString, with no currency formatting.
        Dictionary.Add("<V_OVERPAYMENT>", m_OverpaymentAmount.ToString)

        Dictionary.Add("<V_CURRENTDATE>", Today.ToShortDateString)

    End Sub


    Protected Overrides Sub PopulateExtendedValues(ByVal Dictionary As IDictionary(Of String, String))


    End Sub

End Class

''' <summary>
''' Adds an overpayment amount and a due date on top of the base values, using a fixed 30-day term.
''' </summary>
Public Class VendorPriceSurveyOverpaymentAllDataDictionary
    Inherits CommonDataDictionary

    Protected m_OverpaymentAmount As Decimal

    ''' <summary>
    ''' Initializes a new instance of the VendorPriceSurveyOverpaymentAllDataDictionary
    ''' class.
    ''' </summary>

    Public Sub New(ByVal VendorID As Integer, _
        ByVal OverpaymentAmount As Decimal)
        MyBase.New(VendorID)

        m_OverpaymentAmount = OverpaymentAmount

    End Sub

    Public Overrides Sub PopulateValues(ByVal Dictionary As IDictionary(Of String, String))

        MyBase.PopulateValues(Dictionary)

        ' The due date is today plus 30 days; it uses the full DateTime ToString, so the text also
        ' carries a time part of midnight, unlike the short date in the class above.
        Dictionary.Add("<V_DUEDATE>", DateAdd(DateInterval.Day, 30, Today).ToString)

        Dictionary.Add("<V_OVERPAYMENT>", m_OverpaymentAmount.ToString)

    End Sub


    Protected Overrides Sub PopulateExtendedValues(ByVal Dictionary As IDictionary(Of String, String))


    End Sub

End Class


''' <summary>
''' Holds the display strings for one assessed violation while a summary is being built.
''' </summary>
Public Class DetailViolation

    Private m_Violation As String
    Private m_Actions As String
    Private m_ActionDate As String
    Private m_Overturned As String

    Public Sub New()
    End Sub

    Public Property Violation As String
        Get
            Return m_Violation
        End Get
        Set(value As String)
            m_Violation = value
        End Set
    End Property

    Public Property Actions As String
        Get
            Return m_Actions
        End Get
        Set(value As String)
            m_Actions = value
        End Set
    End Property


    Public Property ActionDate As String
        Get
            Return m_ActionDate
        End Get
        Set(value As String)
            m_ActionDate = value
        End Set
    End Property

    Public Property Overturned As String
        Get
            Return m_Overturned
        End Get
        Set(value As String)
            m_Overturned = value
        End Set
    End Property

End Class

''' <summary>
''' Holds one inspection-style action with its completion details and assessed violations, ready to
''' be written out as text.
''' </summary>
Public Class InvestigationSummeryDetail

    Private m_Action As String
    Private m_CompletedDate As String
    Private m_CompletedBy As String
    Private m_Assessment As String
    ''' <summary>
    ''' Starts as an empty list, so violations can be added without any setup.
    ''' </summary>
    Private m_DetailViolations As New List(Of DetailViolation)


    Public Sub New()
    End Sub

    Public Property Action As String
        Get
            Return m_Action
        End Get
        Set(value As String)
            m_Action = value
        End Set
    End Property

    Public Property CompletedDate As String
        Get
            Return m_CompletedDate
        End Get
        Set(value As String)
            m_CompletedDate = value
        End Set
    End Property

    Public Property CompletedBy As String
        Get
            Return m_CompletedBy
        End Get
        Set(value As String)
            m_CompletedBy = value
        End Set
    End Property


    Public Property Assessment As String
        Get
            Return m_Assessment
        End Get
        Set(value As String)
            m_Assessment = value
        End Set
    End Property

    Public Property DetailViolations As List(Of DetailViolation)
        Get
            Return m_DetailViolations
        End Get
        Set(value As List(Of DetailViolation))
            m_DetailViolations = value
        End Set
    End Property


End Class
