' Turns vendor-related records of many kinds (monitoring visits, compliance buys, investigations,
' authorizations, communications, high-risk flags and more) into one uniform,
' data-contract-serializable event, so they can be merged and sorted on a single timeline. Each
' constructor takes one source record and fills ID, EventType, EventDate, Status, Type and a
' readable LongDescription sentence from it. Several constructors query the security data service
' or the vendor data service while building the text, so creating an event can perform data
' lookups. EventDate is kept in a private backing field and read back as local time. Only the
' termination and communication constructors fill ShortDescription; the others leave it unset.
Imports System.Runtime.Serialization
Imports Tormevo.Framework
Imports Tormevo.Framework.ExtensionMethods

''' <summary>
''' Allows us to combine terminations, compliance buys, inventory audits and the like and sort them in one timeline.
''' </summary>
<DataContract>
Public Class VendorEvent

    ''' <summary>
    ''' The ID of the vendor event from the database.
    ''' </summary>
    <DataMember>
    Public Property ID() As Integer

    ''' <summary>
    ''' Type of event. Used to sort the event list.
    ''' </summary>
    <DataMember>
    Public Property EventType() As VendorEventType

    ''' <summary>
    ''' Represents what kind of event it is.
    ''' </summary>
    <DataMember>
    Public Property ShortDescription() As String

    ''' <summary>
    ''' Describes the actual event itself.
    ''' </summary>
    <DataMember>
    Public Property LongDescription() As String

    ''' <summary>
    ''' Backed by m_EventDate. Because the getter is what the data-contract serializer reads,
    ''' serialized dates always carry the Local kind, whatever kind was assigned.
    ''' </summary>
    <DataMember>
    Public Property EventDate() As DateTime
        Get
            ' SpecifyKind changes only the Kind flag, not the clock value. A UTC or Unspecified
            ' value of 10:00 comes back as 10:00 Local, not shifted by the time-zone offset.
            Return DateTime.SpecifyKind(m_EventDate, DateTimeKind.Local)
        End Get
        Set(value As DateTime)
            m_EventDate = value
        End Set
    End Property

    ''' <summary>
    ''' Such as Effective or In Progress
    ''' </summary>
    <DataMember>
    Public Property Status() As String

    ''' <summary>
    ''' This is for displaying a secondary status for certain columns. Could be the type of the event or the like.
    ''' </summary>
    <DataMember>
    Public Property Type() As String

#Region " Peer Group Constructor "

    ''' <summary>
    ''' Uses the assignment's VendorOperationID as the event ID. PeerGroup and EffectiveDate must
    ''' both be set, because the description reads PeerGroup.Name and EffectiveDate.Value without
    ''' checking them.
    ''' </summary>
    Public Sub New(PeerGroupAssignment As PeerGroupAssignment)

        ID = PeerGroupAssignment.VendorOperationID
        EventType = VendorEventType.PeerGroupAssignment
        EventDate = PeerGroupAssignment.CreatedDate
        Status = ""
        Type = ""
        ' The first date is when the assignment was created; the second is when it takes effect,
        ' and the two can differ.
        LongDescription = $"Vendor assigned to Peer Group {PeerGroupAssignment.PeerGroup.Name} on {PeerGroupAssignment.CreatedDate.ToShortDateString}: Effective Date {PeerGroupAssignment.EffectiveDate.Value.ToShortDateString}."

    End Sub

#End Region

#Region " Monitoring Visit Constructor "

    ''' <summary>
    ''' Builds the longest sentence of any constructor. Its wording depends on whether the visit is
    ''' open, closed or reopened, and it may look up one or two user names.
    ''' </summary>
    Public Sub New(MonitoringVisit As MonitoringVisit)

        ID = MonitoringVisit.ID
        EventType = VendorEventType.MonitoringVisit
        ' Nested If coalescing picks the first date that is present: the visit date, then the
        ' completion date, then the creation date. A visit that was never held but was completed
        ' is placed on the timeline at its completion.
        EventDate = If(MonitoringVisit.DateOfVisit, If(MonitoringVisit.CompletedDate, MonitoringVisit.CreatedDate))

        ' Any completion date forces the status to "Closed", whatever the status record says. Open
        ' visits use the status name, or an empty string when no status record is loaded.
        If MonitoringVisit.CompletedDate Is Nothing Then
            If MonitoringVisit.MonitoringVisitStatus IsNot Nothing Then
                Status = MonitoringVisit.MonitoringVisitStatus.Name
            Else
                Status = String.Empty
            End If
        Else
            Status = "Closed"
        End If

        If MonitoringVisit.MonitoringVisitType IsNot Nothing Then
            Type = MonitoringVisit.MonitoringVisitType.Name
        Else
            Type = ""
        End If

        ' Type, which is blank when no visit type is loaded, is mentioned only when it is
        ' non-empty.
        LongDescription = $"Monitoring Visit was created."
        If Not String.IsNullOrEmpty(Type) Then
            LongDescription += $" The type is {Type}."
        End If

        ' FinalAssessment is only filled in the closed branch. For a visit that was reopened
        ' without a completion date, the reopen sentence below therefore carries no assessment.
        Dim FinalAssessment As String = String.Empty
        If MonitoringVisit.CompletedDate Is Nothing Then
            If String.IsNullOrEmpty(Status) Then
                LongDescription += " It is currently still open."
            Else
                LongDescription += $" It is currently still open with a status of {Status}."
            End If
        Else
            ' The closer's name comes from a security-service lookup. When the user has no Person,
            ' the text ends with "by user" followed by an empty name.
            If MonitoringVisit.ClosedByAppUserID.HasValue Then
                Dim Person As Person = DataServicesFactory.GetSecurityDataservice.GetUser(MonitoringVisit.ClosedByAppUserID.Value).Person
                LongDescription += $" It was closed on {MonitoringVisit.CompletedDate.Value.ToShortDateString} by user {If(Person Is Nothing, String.Empty, Person.FullName)}"
            Else
                LongDescription += $" It was closed on {MonitoringVisit.CompletedDate.Value.ToShortDateString}"
            End If
            If MonitoringVisit.MonitoringVisitAssessment IsNot Nothing Then
                FinalAssessment = $" with a final assessment of {MonitoringVisit.MonitoringVisitAssessment.Name}"
            End If
            ' For a reopened visit the assessment is held back here and appended after the reopen
            ' date instead. Closed 3/1 with assessment A and reopened 3/5 reads "It was closed on
            ' 3/1. It was reopened on 3/5 by P with a final assessment of A."
            If MonitoringVisit.ReopenedDate Is Nothing Then
                LongDescription += FinalAssessment
            End If
            LongDescription += "."
        End If
        ' Runs whether or not the visit is currently completed, so a reopened record that is still
        ' open gets the "still open" sentence followed by the reopen sentence.
        If MonitoringVisit.ReopenedDate IsNot Nothing Then
            Dim ReopenedBy As String = String.Empty
            If MonitoringVisit.ReopenedByAppUserID.HasValue Then
                Dim Person As Person = DataServicesFactory.GetSecurityDataservice.GetUser(MonitoringVisit.ReopenedByAppUserID.Value).Person
                If Person IsNot Nothing Then
                    ReopenedBy = $" by {Person.FullName}"
                End If
            End If
            LongDescription += $" It was reopened on {MonitoringVisit.ReopenedDate.Value.ToShortDateString}{ReopenedBy}{FinalAssessment}."
        End If

    End Sub

#End Region

#Region " Compliance Buy Constructor "

    ''' <summary>
    ''' Status has three outcomes. It is the status name while open, "Closed" once CompletedDate is
    ''' set, and "Unknown" when the buy is open but has no status record.
    ''' </summary>
    Public Sub New(ComplianceBuy As ComplianceBuy)

        ID = ComplianceBuy.ID
        EventType = VendorEventType.ComplianceBuy
        EventDate = ComplianceBuy.CreatedDate

        If ComplianceBuy.CompletedDate Is Nothing AndAlso ComplianceBuy.ComplianceBuyStatus IsNot Nothing Then
            Status = ComplianceBuy.ComplianceBuyStatus.Name
        ElseIf ComplianceBuy.CompletedDate IsNot Nothing Then
            Status = "Closed"
        Else
            Status = "Unknown"
        End If
        Type = ""

        ' The trailing space separates the next sentence, which every branch appends.
        LongDescription = $"Compliance Buy was created. "
        If ComplianceBuy.CompletedDate Is Nothing Then
            LongDescription += $"It is currently still open with a status of {Status}."
        Else
            ' The closer and the assessment are named only when both are present. A closed buy
            ' with a closer but no assessment gets the plain "It was closed on" sentence, so the
            ' user is not shown.
            If ComplianceBuy.CompletedByAppUserID.HasValue And ComplianceBuy.ComplianceBuyAssessment IsNot Nothing Then
                Dim CompletedBy As String = DataServicesFactory.GetSecurityDataservice.GetUser(ComplianceBuy.CompletedByAppUserID.Value).Person.FullName
                LongDescription += $"It was closed on {ComplianceBuy.CompletedDate.Value.ToShortDateString} by user {CompletedBy} with a final assessment of {ComplianceBuy.ComplianceBuyAssessment.Name}."
            Else
                LongDescription += $"It was closed on {ComplianceBuy.CompletedDate.Value.ToShortDateString}."
            End If
        End If
        ' Trim removes any leading or trailing spaces left by the concatenation above.
        LongDescription = Trim(LongDescription)

    End Sub

#End Region

#Region " Inventory Audit Constructor "

    ''' <summary>
    ''' Follows the same pattern as the compliance buy constructor, except that an open audit
    ''' without a status record gets an empty Status instead of "Unknown".
    ''' </summary>
    Public Sub New(InventoryAudit As InventoryAudit)

        ID = InventoryAudit.ID
        EventType = VendorEventType.InventoryAudit
        EventDate = InventoryAudit.CreatedDate

        If InventoryAudit.CompletedDate Is Nothing Then
            If InventoryAudit.InventoryAuditStatus IsNot Nothing Then Status = InventoryAudit.InventoryAuditStatus.Name Else Status = ""
        Else
            Status = "Closed"
        End If
        Type = ""

        LongDescription = $"Inventory Audit was created. "
        If InventoryAudit.CompletedDate Is Nothing Then
            ' When Status is empty this yields "still open with a status of ." with nothing before
            ' the period.
            LongDescription += $"It is currently still open with a status of {Status}."
        Else
            ' As with compliance buys, the name and the assessment are shown together or not at
            ' all.
            If InventoryAudit.CompletedByAppUserID.HasValue And InventoryAudit.InventoryAuditAssessment IsNot Nothing Then
                Dim CompletedBy As String = DataServicesFactory.GetSecurityDataservice.GetUser(InventoryAudit.CompletedByAppUserID.Value).Person.FullName
                LongDescription += $"It was closed on {InventoryAudit.CompletedDate.Value.ToShortDateString} by user {CompletedBy} with a final assessment of {InventoryAudit.InventoryAuditAssessment.Name}."
            Else
                LongDescription += $"It was closed on {InventoryAudit.CompletedDate.Value.ToShortDateString}."
            End If
        End If
        LongDescription = Trim(LongDescription)

    End Sub

#End Region

#Region " Investigation Constructor "

    ''' <summary>
    ''' Status and wording depend on ClosedDate. lkInvestigationStatusID greater than zero is
    ''' treated as meaning a status record exists, and "On-going" is the fallback when it does not.
    ''' </summary>
    Public Sub New(Investigation As Investigation)

        ID = Investigation.ID
        EventType = VendorEventType.Investigation
        EventDate = Investigation.CreatedDate
        Type = ""

        If Investigation.ClosedDate Is Nothing Then
            If Investigation.lkInvestigationStatusID > 0 Then
                Status = Investigation.InvestigationStatus.Name
            Else
                Status = "On-going"
            End If
            LongDescription = $"On-going investigation opened on {Investigation.OpenedDate.ToShortDateString}."
        Else
            ' For closed investigations the assessment name takes priority over the status name.
            ' With neither set, a closed investigation still reports "On-going".
            If Investigation.ctInvestigationAssessmentID.HasValue Then
                Status = Investigation.InvestigationAssessment.Name
            ElseIf Investigation.lkInvestigationStatusID > 0 Then
                Status = Investigation.InvestigationStatus.Name
            Else
                Status = "On-going"
            End If
            If Investigation.ClosedByAppUserID.HasValue Then
                ' Names the closing user only when ClosedByAppUserID is set. The lookup reads
                ' Person.FullName directly.
                LongDescription = $"Closed investigation opened on {Investigation.OpenedDate.ToShortDateString} and closed on {Investigation.ClosedDate.Value.ToShortDateString} by {DataServicesFactory.GetSecurityDataservice.GetUser(Investigation.ClosedByAppUserID.Value).Person.FullName}."
            Else
                LongDescription = $"Closed investigation opened on {Investigation.OpenedDate.ToShortDateString} and closed on {Investigation.ClosedDate.Value.ToShortDateString}."
            End If
        End If

    End Sub

#End Region

#Region " Risk Analysis Constructor "

    ''' <summary>
    ''' The ID comes from VendorRiskAnalysisID, so it identifies the analysis rather than this
    ''' vendor-to-analysis link.
    ''' </summary>
    Public Sub New(RiskAnalysis As VendorToVendorRiskAnalysis)

        ID = RiskAnalysis.VendorRiskAnalysisID
        EventType = VendorEventType.RiskAnalysis
        EventDate = RiskAnalysis.CreatedDate
        Status = ""
        Type = ""

        ' TotalHighRiskAssessment is placed in the sentence as the risk score, formatted with its
        ' default ToString.
        LongDescription = $"Vendor Risk Analysis performed on {RiskAnalysis.CreatedDate.ToShortDateString}. Risk score was {RiskAnalysis.TotalHighRiskAssessment}."

    End Sub

#End Region

#Region " Termination Constructor "

    ''' <summary>
    ''' The only constructor besides the communication one that fills ShortDescription, here with
    ''' the fixed text "Termination".
    ''' </summary>
    Public Sub New(VendorTermination As VendorTermination)

        EventType = VendorEventType.VendorTermination
        Status = ""
        Type = ""
        EventDate = VendorTermination.CreatedDate
        ID = VendorTermination.ID
        ShortDescription = "Termination"

        ' Dates earlier than TormevoDate.Today plus one day read in the past tense, so a
        ' termination effective today says "has been terminated". One effective tomorrow says
        ' "will be terminated".
        If VendorTermination.EffectiveTerminationDate < TormevoDate.Today.AddDays(1) Then
            LongDescription = $"This vendor has been terminated effective {VendorTermination.EffectiveTerminationDate.ToShortDateString}."
        Else
            LongDescription = $"This vendor will be terminated effective {VendorTermination.EffectiveTerminationDate.ToShortDateString}."
        End If

    End Sub

#End Region

#Region " Authorization Constructor "

    ''' <summary>
    ''' The wording is chosen by casting the status ID to Vendor.VendorAuthorizationStatuses. Status
    ''' stays empty unless a status record is loaded.
    ''' </summary>
    Public Sub New(VendorAuthorization As VendorAuthorization)

        ID = VendorAuthorization.ID
        EventType = VendorEventType.Authorization
        ' When EffectiveDate has no value, the event is placed at the application date instead.
        EventDate = VendorAuthorization.EffectiveDate.GetValueOrDefault(VendorAuthorization.ApplicationDate)
        Type = ""
        Status = String.Empty

        If VendorAuthorization.VendorAuthorizationStatus IsNot Nothing Then
            Status = VendorAuthorization.VendorAuthorizationStatus.Name
        End If

        Select Case CType(VendorAuthorization.VendorAuthorizationStatusID, Vendor.VendorAuthorizationStatuses)
            Case Vendor.VendorAuthorizationStatuses.Pending
                ' For a pending authorization the effective date tells the three cases apart. No
                ' date means a first authorization; a date after today (time of day removed) means
                ' re-authorizing; today or earlier means reapplying. With today 5/10, an effective
                ' date of 5/11 8:00 gives "re-authorizing", and 5/10 gives "reapplying".
                If VendorAuthorization.EffectiveDate.IsEmpty Then
                    LongDescription = "Applicant is authorizing."
                ElseIf VendorAuthorization.EffectiveDate.Value.Subtract(VendorAuthorization.EffectiveDate.Value.TimeOfDay) > Date.Today Then
                    LongDescription = "Applicant is re-authorizing."
                Else
                    LongDescription = "Applicant is reapplying."
                End If
            ' Authorized, expired and terminated authorizations share one sentence, built from the
            ' contract period and the endorsing user.
            Case Vendor.VendorAuthorizationStatuses.Authorized, Vendor.VendorAuthorizationStatuses.Expired, Vendor.VendorAuthorizationStatuses.Terminated

                ' Takes the first step whose system-defined step ID matches the Endorse step. The
                ' endorser's name is that step's completing user.
                Dim VendorAuthorizationStep As VendorAuthorizationStep = VendorAuthorization.VendorAuthorizationSteps.Where(Function(_Item) _Item.SystemDefinedVendorAuthorizationStepID = VendorAuthorization.SystemVendorAuthorizationSteps.Endorse).FirstOrDefault

                Dim EndorsedByUserName As String = String.Empty

                ' Each null check leaves the name empty rather than failing, so a missing step,
                ' user ID, user or Person just drops the "by" clause.
                If VendorAuthorizationStep IsNot Nothing Then
                    If VendorAuthorizationStep.CompletedByAppUserID IsNot Nothing Then
                        Dim EndorsedByUser As AppUser = DataServicesFactory.GetSecurityDataservice.GetUser(VendorAuthorizationStep.CompletedByAppUserID.Value)
                        If EndorsedByUser IsNot Nothing Then
                            If EndorsedByUser.Person IsNot Nothing Then
                                EndorsedByUserName = EndorsedByUser.Person.FullName
                            End If
                        End If

                    End If
                End If

                ' Four variants come from two independent checks: is there an endorser name, and
                ' is there an expiration date. Without an expiration the period is open-ended
                ' ("starting on").
                If EndorsedByUserName.IsEmpty Then
                    If VendorAuthorization.ExpirationDate.IsEmpty Then
                        LongDescription = $"Applicant was authorized for a contract period starting on {CDate(VendorAuthorization.EffectiveDate).ToShortDateString}."
                    Else
                        LongDescription = $"Applicant was authorized for a contract period between {CDate(VendorAuthorization.EffectiveDate).ToShortDateString} and {CDate(VendorAuthorization.ExpirationDate).ToShortDateString}."
                    End If
                Else
                    If VendorAuthorization.ExpirationDate.IsEmpty Then
                        LongDescription = $"Applicant was authorized for a contract period starting on {CDate(VendorAuthorization.EffectiveDate).ToShortDateString} by {EndorsedByUserName}."
                    Else
                        LongDescription = $"Applicant was authorized for a contract period between {CDate(VendorAuthorization.EffectiveDate).ToShortDateString} and {CDate(VendorAuthorization.ExpirationDate).ToShortDateString} by {EndorsedByUserName}."
                    End If

                End If

            ' The status name is lowercased into the sentence, so a status named "Denied" reads
            ' "Applicant was denied.".
            Case Vendor.VendorAuthorizationStatuses.Denied
                LongDescription = $"Applicant was {Status.ToLower}."
                ' Finds the Deny step, excluding steps with no system-defined ID. Its comment,
                ' when present, is appended after "Denied comments:", leaving a trailing space.
                Dim VendorAuthorizationStep As VendorAuthorizationStep = VendorAuthorization.VendorAuthorizationSteps.Where(Function(_Item) _Item.SystemDefinedVendorAuthorizationStepID IsNot Nothing AndAlso _Item.SystemDefinedVendorAuthorizationStepID = VendorAuthorization.SystemVendorAuthorizationSteps.Deny).FirstOrDefault
                If VendorAuthorizationStep IsNot Nothing Then
                    If VendorAuthorizationStep.Comment IsNot Nothing Then LongDescription = $"{LongDescription} Denied comments: {VendorAuthorizationStep.Comment} "
                End If
            ' Any other status reuses the lowercased status name. With no status record, Status is
            ' empty and the sentence reads "Applicant was .".
            Case Else
                LongDescription = $"Applicant was {Status.ToLower}."

        End Select

    End Sub

#End Region

#Region " Disqualification Constructor "

    ''' <summary>
    ''' FinalNotificationComplete alone decides between "Finalized" and "Pending". The effective
    ''' date is mentioned only when it has a value.
    ''' </summary>
    Public Sub New(VendorDisqualification As VendorDisqualification)

        ID = VendorDisqualification.ID
        EventType = VendorEventType.Disqualification
        Type = ""

        If VendorDisqualification.FinalNotificationComplete Then
            Status = "Finalized"
            If VendorDisqualification.EffectiveDate.HasValue Then
                LongDescription = $"Vendor finalized disqualification effective date is {VendorDisqualification.EffectiveDate.Value.ToShortDateString}."
            Else
                LongDescription = "Vendor finalized disqualification."
            End If
        Else
            Status = "Pending"
            If VendorDisqualification.EffectiveDate.HasValue Then
                LongDescription = $"Vendor pending disqualification effective date is {VendorDisqualification.EffectiveDate.Value.ToShortDateString}."
            Else
                LongDescription = "Vendor pending disqualification."
            End If
        End If
        EventDate = VendorDisqualification.CreatedDate

    End Sub

#End Region

#Region " Price Survey Constructor "

    ''' <summary>
    ''' Status comes straight from PriceSurveyStatusDisplay. Status ID 1 is the only one described
    ''' as a non-submitted survey; every other ID is worded as submitted with an effective date.
    ''' </summary>
    Public Sub New(PriceSurvey As PriceSurvey)

        ID = PriceSurvey.ID
        EventType = VendorEventType.PriceSurvey
        Status = PriceSurvey.PriceSurveyStatusDisplay
        Type = ""
        EventDate = PriceSurvey.CreatedDate
        If PriceSurvey.PriceSurveyStatusID = 1 Then
            LongDescription = $"Non submitted price survey."
        Else
            LongDescription = $"Price survey submitted with effective date of {PriceSurvey.EffectiveDate.ToShortDateString}."
        End If

    End Sub

#End Region

#Region " Vendor Violation Constructor "

    ''' <summary>
    ''' Status and description are delegated to the two shared helpers below, which read only the
    ''' violation passed in.
    ''' </summary>
    Public Sub New(VendorViolation As VendorViolation)

        ID = VendorViolation.ID
        EventType = VendorEventType.VendorViolation
        Status = BuildVendorViolationStatusDisplay(VendorViolation)
        Type = ""
        EventDate = VendorViolation.CreatedDate
        LongDescription = BuildVendorViolationLongDescription(VendorViolation)

    End Sub

    ''' <summary>
    ''' Order of checks: an assessed violation is "Overturned" when Overturned is true, and a
    ''' missing Overturned value counts as false. An unassessed one is "Observation" when its
    ''' violation type ID is 3, else "Not Assessed". Unlike the description helper, this reads
    ''' Violation without a null check.
    ''' </summary>
    Private Shared Function BuildVendorViolationStatusDisplay(VendorViolation As VendorViolation) As String
        If VendorViolation.IsAssessed Then
            If VendorViolation.Overturned.GetValueOrDefault Then
                Return "Overturned"
            Else
                Return "Assessed"
            End If
        Else
            If VendorViolation.Violation.ctViolationTypeID = 3 Then
                Return "Observation"
            Else
                Return "Not Assessed"
            End If
        End If

    End Function

    ''' <summary>
    ''' Joins up to two parts with ": ". For ID display V12, short description "Late delivery" and
    ''' summary "Upheld", the result is "V12: Late delivery: Upheld". Without a usable violation it
    ''' starts with ": Upheld", and with neither part it is empty.
    ''' </summary>
    Private Shared Function BuildVendorViolationLongDescription(VendorViolation As VendorViolation) As String
        Dim LongDescription As String = String.Empty

        If VendorViolation.Violation IsNot Nothing AndAlso VendorViolation.Violation.ShortDescription IsNot Nothing AndAlso VendorViolation.Violation.ShortDescription.Length > 0 Then
            LongDescription += $"{VendorViolation.Violation.IdDisplay}: {VendorViolation.Violation.ShortDescription}"
        End If

        If Not String.IsNullOrEmpty(VendorViolation.AssessmentSummary) Then
            LongDescription += $": {VendorViolation.AssessmentSummary}"
        End If

        Return LongDescription
    End Function

#End Region

#Region " Educational Buy Constructor "

    ''' <summary>
    ''' Every educational buy is reported the same way, with the fixed status "Printed" and fixed
    ''' text.
    ''' </summary>
    Public Sub New(EducationalBuy As EducationalBuy)

        ID = EducationalBuy.ID
        EventType = VendorEventType.EducationalBuy
        Status = "Printed"
        Type = ""
        EventDate = EducationalBuy.CreatedDate
        LongDescription = "Educational Buy Food Instrument was printed for this vendor."

    End Sub

#End Region

#Region " Appeal Constructor "

    ''' <summary>
    ''' Status starts as the appeal status name, so VendorAppealStatus must be loaded. Any outcome
    ''' date overrides it with "Closed".
    ''' </summary>
    Public Sub New(VendorAppeal As VendorAppeal)

        ID = VendorAppeal.ID
        EventType = VendorEventType.Appeal
        Status = VendorAppeal.VendorAppealStatus.Name
        Type = ""
        LongDescription = $"Appeal submitted with requested date of {VendorAppeal.RequestedDate.ToShortDateString}."
        If VendorAppeal.OutcomeDate.HasValue Then
            Status = "Closed"
            ' The outcome is appended without a closing period, and VendorAppealOutcome is read
            ' whenever OutcomeDate has a value.
            LongDescription = $"{LongDescription} Appeal outcome: {VendorAppeal.VendorAppealOutcome.Name}"
        End If
        EventDate = VendorAppeal.CreatedDate

    End Sub

#End Region

#Region " Communication Constructor "

    ''' <summary>
    ''' The file's archive name becomes ShortDescription. LongDescription is worded by
    ''' DeliveryTypeID: 1 as an email, 2 as a printed letter, 3 as an export.
    ''' </summary>
    Public Sub New(VendorCommunication As VendorCommunication)

        ID = VendorCommunication.ID
        EventType = VendorEventType.Communication
        Type = ""
        Dim CommunicationTemplate As VendorCommunicationTemplate = Nothing
        EventDate = VendorCommunication.CreatedDate
        ' The template is looked up only when a TemplateID is present. Its Description, when
        ' found, prefixes the email or letter sentence.
        If VendorCommunication.TemplateID.HasValue Then CommunicationTemplate = DataServicesFactory.GetVendorDataservice.GetCommunicationTemplateByID(VendorCommunication.TemplateID.Value)
        ' A missing status falls back to the string value of VendorCommunicationStatus.Unknown.
        If VendorCommunication.Status Is Nothing Then
            Status = VendorCommunicationStatus.Unknown.StringValue
        Else
            Status = VendorCommunication.Status
        End If

        ShortDescription = VendorCommunication.ArchiveFileName

        ' Sender and recipient details are built only for emails. When FromList is absent but
        ' ToList is present, the detail starts with " To:", so the final text has two spaces
        ' before "To:".
        Dim addRecDetail As String = String.Empty
        If VendorCommunication.DeliveryTypeID = 1 Then
            If Not IsNothing(VendorCommunication.FromList) Then
                addRecDetail = $"From: {VendorCommunication.FromList}"
            End If
            If Not IsNothing(VendorCommunication.ToList) Then
                addRecDetail = $"{addRecDetail} To: {VendorCommunication.ToList}"
            End If
            If CommunicationTemplate IsNot Nothing Then
                LongDescription = $"{CommunicationTemplate.Description} email was sent. Subject: {VendorCommunication.Subject}."
            Else
                LongDescription = $"Email was sent. Subject: {VendorCommunication.Subject}."
            End If
            If Not String.IsNullOrEmpty(addRecDetail) Then
                LongDescription = $"{LongDescription} {addRecDetail}"
            End If
        ElseIf VendorCommunication.DeliveryTypeID = 2 Then
            If CommunicationTemplate IsNot Nothing Then
                LongDescription = $"{CommunicationTemplate.Description} letter was printed. Subject: {VendorCommunication.Subject}."
            Else
                LongDescription = $"Letter was printed. Subject: {VendorCommunication.Subject}."
            End If
        ElseIf VendorCommunication.DeliveryTypeID = 3 Then
            LongDescription = $"Export was created."
        End If

    End Sub

#End Region

#Region " High Risk Constructor "

    ''' <summary>
    ''' One high-risk record produces two timeline entries. The caller passes True for the start
    ''' entry, dated at the effective date, and False for the end entry, dated at expiration or
    ''' removal.
    ''' </summary>
    Public Sub New(HighRisk As VendorHighRisk, IsStartRecord As Boolean)

        ID = HighRisk.ID
        EventType = VendorEventType.HighRisk
        Type = ""

        ' Both dates are pre-formatted as month/day/year strings. expiresDate is later tested for
        ' blank text to choose the sentence without an expiry.
        Dim effectiveDate As String = HighRisk.EffectiveDate.ToString("MM/dd/yyyy")
        Dim expiresDate As String = HighRisk.ExpirationDate.ToString("MM/dd/yyyy")

        ' A non-blank removal comment makes the status "Removed" regardless of dates. Otherwise
        ' the flag is "Expired" once today is past a set expiration date, and "Effective" before
        ' that or when there is no expiration.
        If String.IsNullOrWhiteSpace(HighRisk.RemovalComment) Then
            Status = If(HighRisk.ExpirationDate IsNot Nothing AndAlso TormevoDate.Today > HighRisk.ExpirationDate.Value, "Expired", "Effective")
        Else
            Status = "Removed"
        End If

        If IsStartRecord Then

            EventDate = HighRisk.EffectiveDate
            ' The creator's name comes from AppUser.GetFullName rather than the security data
            ' service used elsewhere in this class.
            Dim creationPerson As String = AppUser.GetFullName(HighRisk.CreatedByAppUserID)
            If String.IsNullOrWhiteSpace(expiresDate) Then
                LongDescription = $"Vendor marked as high risk effective {effectiveDate}.  Performed by {creationPerson}."
            Else
                LongDescription = $"Vendor marked as high risk effective {effectiveDate} and expiring {expiresDate}.  Performed by {creationPerson}."
            End If

        Else

            ' Only "Expired" and "Removed" have end entries. For an "Effective" status this leaves
            ' EventDate and LongDescription unassigned, so EventDate keeps DateTime's default
            ' value.
            Select Case Status
                Case "Expired"
                    EventDate = HighRisk.ExpirationDate.Value
                    LongDescription = "Vendor high risk has expired."
                Case "Removed"
                    ' A removed flag is dated at its expiration date when one is set; otherwise it
                    ' is dated at the last modification, and the last modifier is named as the
                    ' remover.
                    EventDate = If(HighRisk.ExpirationDate, HighRisk.LastModifiedDate)
                    Dim expirationPerson As String = AppUser.GetFullName(HighRisk.LastModifiedByAppUserID)
                    LongDescription = $"Vendor high risk was removed.  Performed by {expirationPerson}."
            End Select

        End If

    End Sub

#End Region

#Region " Inventory Survey Constructor "

    ''' <summary>
    ''' Status requires SurveyStatus to be loaded. The sentence uses the completion date when
    ''' present and the opening date otherwise.
    ''' </summary>
    Public Sub New(InventorySurvey As InventorySurvey)
        ' Very similar to the MonitoringVisit constructor

        ID = InventorySurvey.ID

        Type = ""
        EventType = VendorEventType.InventorySurvey
        Status = InventorySurvey.SurveyStatus.Name
        EventDate = InventorySurvey.CreatedDate

        Dim strCompletedDate As String = String.Empty

        If InventorySurvey.CompletedDate IsNot Nothing Then
            strCompletedDate = $"completed on {InventorySurvey.CompletedDate.Value.ToShortDateString}"
        Else
            strCompletedDate = $"opened on {InventorySurvey.OpenedDate.ToShortDateString}"
        End If

        ' The completing user is named only when both the user ID and the user's Person exist.
        Dim strCompletedBy As String = String.Empty
        If InventorySurvey.CompletedByAppUserID IsNot Nothing Then
            Dim UserPerson As Person = DataServicesFactory.GetSecurityDataservice.GetUser(InventorySurvey.CompletedByAppUserID.Value).Person
            If UserPerson IsNot Nothing Then
                strCompletedBy = $" by {UserPerson.FullName}"
            End If
        End If

        Dim FinalAssessment As String = String.Empty
        If InventorySurvey.InventorySurveyAssessment IsNot Nothing Then
            FinalAssessment = $" with a final assessment of {InventorySurvey.InventorySurveyAssessment.Name}"
        End If

        ' As in the monitoring visit, a reopened survey moves the assessment after the reopen
        ' date. Completed 4/2 with assessment A and reopened 4/9 reads "Inventory survey was
        ' completed on 4/2. It was reopened on 4/9 with a final assessment of A."
        If InventorySurvey.ReopenedDate Is Nothing Then
            LongDescription = $"Inventory survey was {strCompletedDate}{strCompletedBy}{FinalAssessment}."
        Else
            LongDescription = $"Inventory survey was {strCompletedDate}{strCompletedBy}."
        End If

        If InventorySurvey.ReopenedDate IsNot Nothing Then
            Dim strReopenedBy As String = String.Empty
            If InventorySurvey.ReopenedByAppUserID IsNot Nothing Then
                Dim UserPerson As Person = DataServicesFactory.GetSecurityDataservice.GetUser(InventorySurvey.ReopenedByAppUserID.Value).Person
                If UserPerson IsNot Nothing Then
                    strReopenedBy = $" by {UserPerson.FullName}"
                End If
            End If
            LongDescription &= $" It was reopened on {InventorySurvey.ReopenedDate.Value.ToShortDateString}{strReopenedBy}{FinalAssessment}."
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Backing store for EventDate. It has no DataMember attribute, so only the EventDate property
    ''' is serialized, with its Local kind applied.
    ''' </summary>
    Private m_EventDate As DateTime

    ''' <summary>
    ''' Returns the string value of the eventtype
    ''' </summary>
    Public ReadOnly Property EventTypeString As String
        Get
            ' Computed from EventType on each read, and not a DataMember, so it is not serialized
            ' with the event.
            Return EventType.StringValue
        End Get
    End Property

    ''' <summary>
    ''' Adds all possible Vendor Event Type entries as strings into a list.
    ''' </summary>
    Public Shared ReadOnly Property VendorEventTypesAsStrings() As List(Of String)
        Get
            ' A new list is built on every access, so callers can change it without affecting
            ' later reads.
            Dim _list As New List(Of String)
            Dim size As Integer = [Enum].GetValues(GetType(VendorEventType)).Length
            ' Casts the integers 1 through the member count back to VendorEventType. This relies
            ' on the members being numbered consecutively from 1: with 17 members, values 1 to 17
            ' are converted, and any member outside that range is left out.
            For i As Integer = 1 To size
                _list.Add(CType(i, VendorEventType).StringValue)
            Next i
            ' Sorted alphabetically by display string, not by enum value.
            _list.Sort()
            Return _list
        End Get
    End Property

End Class
