' Holds one vendor's recorded violation and the penalty actually assessed for it, with properties
' marked DataMember, and keeps the Violation and ViolationPenalty references in step with their ID
' properties. Setting a parent reference runs a fixup that copies the parent's ID into the foreign
' key, while changing ViolationID to another ID drops a Violation that no longer matches it.
' Read-only properties compare the assessed penalty with the suggested ViolationPenalty and render
' both as text. Shared methods pass IDs plus SystemConfiguration.Current settings to the vendor
' data service for loading, deleting and totals, and Save and Assess write the instance back
' through that same service.
Imports System.Runtime.Serialization

Public Class VendorViolation
    Inherits ModelBase

    ''' <summary>
    ''' Foreign key of the vendor; GetNavigationAfterVendorViolationAssessment reads it from the
    ''' first list item to look up sanction points and the vendor record.
    ''' </summary>
    <DataMember()>
    Public Overridable Property VendorID As Integer = 0

    ''' <summary>
    ''' Backing field for ViolationID, written only inside the setter below after deciding whether
    ''' the Violation reference survives the change.
    ''' </summary>
    Private m_ViolationID As Integer
    <DataMember()>
    Public Overridable Property ViolationID As Integer
        Get
            Return m_ViolationID
        End Get
        Set
            ' Same-value writes are ignored, which ends the round trip Violation setter ->
            ' FixupViolation -> ViolationID setter after one pass.
            If Not Object.Equals(m_ViolationID, Value) Then
                ' Clear out the reference if ID changed
                If (Not (Violation) Is Nothing) Then
                    ' The reference is kept when it already carries the new ID, which is always so
                    ' when FixupViolation writes the key; for example, assigning a Violation with
                    ' ID 7 arrives here with Value 7 and leaves it in place.
                    If Not Object.Equals(Violation.ID, Value) Then
                        ' Clearing goes through the Violation setter, whose fixup does nothing for
                        ' Nothing, so the key is then stored below without a second round.
                        Violation = Nothing
                    End If
                End If

                ' Set the FK
                m_ViolationID = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date is not nullable, so Nothing here means Date.MinValue until set;
    ''' VendorViolationExpiresDate adds the review period to this value and
    ''' PopulateSuggestedPenalties sets it to today.
    ''' </summary>
    <DataMember()>
    Public Overridable Property [Date] As Date = Nothing

    ''' <summary>
    ''' As with Date, Nothing stores Date.MinValue.
    ''' </summary>
    <DataMember()>
    Public Overridable Property DateofAdverseAction As Date = Nothing

    ''' <summary>
    ''' The penalty fields are nullable so that unset differs from zero or False; IsOverridden
    ''' depends on that difference and both summaries skip null values.
    ''' </summary>
    <DataMember()>
    Public Overridable Property Fine As Decimal?

    <DataMember()>
    Public Overridable Property DisqualificationPeriod As Integer?

    <DataMember()>
    Public Overridable Property SanctionPoints As Integer?

    <DataMember()>
    Public Overridable Property Comments As String

    <DataMember()>
    Public Overridable Property WarningLetter As Boolean?

    <DataMember()>
    Public Overridable Property MandatoryTraining As Boolean?

    <DataMember()>
    Public Overridable Property PermanentDisqualification As Boolean?

    <DataMember()>
    Public Overridable Property Overturned As Boolean?

    <DataMember()>
    Public Overridable Property OverrideReason As String

    <DataMember()>
    Public Overridable Property OverrideByUserId As Integer?

    ''' <summary>
    ''' Nothing is False for a Boolean, so new instances start unassessed; Assess sets it to True
    ''' and GetVendorViolationsNotAssessedNotoverturnedNotCMP filters on it.
    ''' </summary>
    <DataMember()>
    Public Overridable Property IsAssessed As Boolean = Nothing

    ''' <summary>
    ''' Also starts False and is one of the three filters in
    ''' GetVendorViolationsNotAssessedNotoverturnedNotCMP.
    ''' </summary>
    <DataMember()>
    Public Overridable Property IsCMP As Boolean = Nothing


    ''' <summary>
    ''' Filled from ViolationPenalty by FixupViolationPenalty; unlike ViolationID, changing this key
    ''' does not clear the ViolationPenalty reference.
    ''' </summary>
    <DataMember()>
    Public Overridable Property ViolationPenaltyID As Integer?

    <DataMember()>
    Public Overridable Property InvestigationID As Integer?

    <DataMember()>
    Public Overridable Property StaffEventID As Integer?
    ''' <summary>
    ''' CaseNumber, OpenDate and CloseDate carry no DataMember attribute, unlike the properties
    ''' above.
    ''' </summary>
    Public Property CaseNumber As String
    Public Property OpenDate As DateTime
    Public Property CloseDate As DateTime


#Region " Parent Properties "

    Private m_Violation As Violation
    Public Overridable Property Violation As Violation
        Get
            Return m_Violation
        End Get
        Set
            ' Reference identity test: assigning the same instance again skips the fixup, while a
            ' different instance with the same ID still runs it.
            If Not (m_Violation Is Value) Then
                Dim previousValue As Violation = m_Violation
                m_Violation = Value
                ' The fixup copies the new parent's ID into ViolationID so the key follows the
                ' reference; assigning Nothing leaves the key unchanged.
                FixupViolation(previousValue)
            End If
        End Set
    End Property

#End Region


#Region " Children Properties "

    Private m_MonitoringVisitToVendorViolations As IList(Of MonitoringVisitToVendorViolation)
    Public Overridable Property MonitoringVisitToVendorViolations() As IList(Of MonitoringVisitToVendorViolation)
        Get
            ' Created on first read as a FixupCollection wired to
            ' FixupMonitoringVisitToVendorViolations, so items added through this getter get their
            ' VendorViolation back-reference set.
            If m_MonitoringVisitToVendorViolations Is Nothing Then
                Dim newCollection = New FixupCollection(Of MonitoringVisitToVendorViolation)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupMonitoringVisitToVendorViolations
                m_MonitoringVisitToVendorViolations = newCollection
            End If
            Return m_MonitoringVisitToVendorViolations
        End Get
        Set(ByVal value As IList(Of MonitoringVisitToVendorViolation))
            If Not (m_MonitoringVisitToVendorViolations Is value) Then
                ' The old collection is unhooked so that changes to it after replacement no longer
                ' touch this object's children.
                Dim oldCollection = TryCast(m_MonitoringVisitToVendorViolations, FixupCollection(Of MonitoringVisitToVendorViolation))
                If Not (oldCollection Is Nothing) Then
                    RemoveHandler oldCollection.CollectionChanged, AddressOf FixupMonitoringVisitToVendorViolations
                End If
                m_MonitoringVisitToVendorViolations = value
                ' Only a FixupCollection gets the handler; a plain IList assigned here is stored
                ' as is, and adding to or removing from it sets no back-references.
                Dim newCollection = TryCast(value, FixupCollection(Of MonitoringVisitToVendorViolation))
                If Not (newCollection Is Nothing) Then
                    AddHandler newCollection.CollectionChanged, AddressOf FixupMonitoringVisitToVendorViolations
                End If
            End If
        End Set
    End Property

    Private _VendorAppealViolationsReverseds As List(Of VendorAppealViolationsReversed)
    Public Overridable Property VendorAppealViolationsReverseds As List(Of VendorAppealViolationsReversed)
        Get
            ' Created lazily as a plain List with no fixup; the setter accepts Nothing, which the
            ' next read replaces with a new empty list.
            If _VendorAppealViolationsReverseds Is Nothing Then _VendorAppealViolationsReverseds = New List(Of VendorAppealViolationsReversed)
            Return _VendorAppealViolationsReverseds
        End Get
        Set(ByVal value As List(Of VendorAppealViolationsReversed))
            _VendorAppealViolationsReverseds = value
        End Set
    End Property

#End Region

#Region " Parent Properties "

    Private _ViolationPenalty As ViolationPenalty
    Public Overridable Property ViolationPenalty As ViolationPenalty
        Get
            Return _ViolationPenalty
        End Get
        Set
            ' Same identity test and fixup pattern as the Violation setter, but
            ' FixupViolationPenalty writes a plain auto-property, so there is no round trip.
            If Not (_ViolationPenalty Is Value) Then
                Dim previousValue As ViolationPenalty = _ViolationPenalty
                _ViolationPenalty = Value
                FixupViolationPenalty(previousValue)
            End If
        End Set
    End Property

#End Region

    Public Property TriggeringEvent As TriggeringEvent

    ''' <summary>
    ''' Builds text from the assessed values in a fixed order, each part ending in ". ". Null, zero
    ''' and False parts are left out, so a violation with no penalty gives an empty string. Example:
    ''' Fine 50 and SanctionPoints 2 give "Fined: " plus 50 in the current culture's currency
    ''' format, then ". Sanction Points: 2. ".
    ''' </summary>
    Public ReadOnly Property AssessmentSummary As String
        Get
            Dim retVal As String = String.Empty

            ' Comparing a Decimal? with 0 yields a Boolean?, so HasValue is tested first and
            ' AndAlso never reaches the comparison for a null Fine.
            If Fine.HasValue AndAlso Fine > 0 Then
                retVal &= String.Format("Fined: {0:C}", Fine) & ". "
            End If

            If DisqualificationPeriod.HasValue AndAlso DisqualificationPeriod > 0 Then
                retVal &= String.Format("Disqualified: {0} months", DisqualificationPeriod) & ". "
            End If

            If SanctionPoints.HasValue AndAlso SanctionPoints > 0 Then
                retVal &= String.Format("Sanction Points: {0}", SanctionPoints) & ". "
            End If

            If WarningLetter.HasValue AndAlso WarningLetter Then
                retVal &= "Warning. "
            End If

            If MandatoryTraining.HasValue AndAlso MandatoryTraining Then
                retVal &= "Mandatory Training. "
            End If

            If PermanentDisqualification.HasValue AndAlso PermanentDisqualification Then
                retVal &= "Permanently Disqualified. "
            End If

            ' Only the assessed summary reports an overturn; SuggestedAssessmentSummary has no
            ' counterpart.
            If Overturned.HasValue AndAlso Overturned Then
                retVal &= "Violation assessment was overturned. "
            End If

            Return retVal
        End Get
    End Property

    ''' <summary>
    ''' Same layout as AssessmentSummary but read from the suggested ViolationPenalty with
    ''' imperative labels; it dereferences ViolationPenalty directly, so that reference must be
    ''' loaded before this is read.
    ''' </summary>
    Public ReadOnly Property SuggestedAssessmentSummary As String
        Get
            Dim retVal As String = String.Empty

            If ViolationPenalty.Fine.HasValue AndAlso ViolationPenalty.Fine > 0 Then
                retVal &= String.Format("Fine: {0:C}", ViolationPenalty.Fine) & ". "
            End If

            If ViolationPenalty.DisqualificationPeriod.HasValue AndAlso ViolationPenalty.DisqualificationPeriod > 0 Then
                retVal &= String.Format("Disqualify: {0} months", ViolationPenalty.DisqualificationPeriod) & ". "
            End If

            If ViolationPenalty.SanctionPoints.HasValue AndAlso ViolationPenalty.SanctionPoints > 0 Then
                retVal &= String.Format("Sanction Points: {0}", ViolationPenalty.SanctionPoints) & ". "
            End If

            If ViolationPenalty.WarningLetter.HasValue AndAlso ViolationPenalty.WarningLetter Then
                retVal &= "Warning Letter. "
            End If

            If ViolationPenalty.MandatoryTraining.HasValue AndAlso ViolationPenalty.MandatoryTraining Then
                retVal &= "Mandatory Training. "
            End If

            If ViolationPenalty.PermanentDisqualification.HasValue AndAlso ViolationPenalty.PermanentDisqualification Then
                retVal &= "Permanent Disqualification. "
            End If

            Return retVal
        End Get
    End Property

    ''' <summary>
    ''' True when any of the six penalty values differs from the suggested penalty, which must be
    ''' loaded. Each field needs two tests: with nullable operands &lt;&gt; yields Nothing when
    ''' either side is null, and the If treats Nothing as not true, so the HasValue comparison
    ''' catches a value set on one side only. Example: Fine Nothing against a suggested 100 makes
    ''' &lt;&gt; Nothing, but HasValue False against True makes the whole condition True. Two nulls
    ''' count as equal.
    ''' </summary>
    Public ReadOnly Property IsOverridden As Boolean
        Get
            If (Fine <> ViolationPenalty.Fine OrElse (Not (Fine.HasValue.Equals(ViolationPenalty.Fine.HasValue))) OrElse DisqualificationPeriod <> ViolationPenalty.DisqualificationPeriod OrElse (Not (DisqualificationPeriod.HasValue.Equals(ViolationPenalty.DisqualificationPeriod.HasValue))) OrElse SanctionPoints <> ViolationPenalty.SanctionPoints OrElse (Not (SanctionPoints.HasValue.Equals(ViolationPenalty.SanctionPoints.HasValue))) OrElse WarningLetter <> ViolationPenalty.WarningLetter OrElse (Not (WarningLetter.HasValue.Equals(ViolationPenalty.WarningLetter.HasValue))) OrElse MandatoryTraining <> ViolationPenalty.MandatoryTraining OrElse (Not (MandatoryTraining.HasValue.Equals(ViolationPenalty.MandatoryTraining.HasValue))) OrElse PermanentDisqualification <> ViolationPenalty.PermanentDisqualification OrElse (Not (PermanentDisqualification.HasValue.Equals(ViolationPenalty.PermanentDisqualification.HasValue)))) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    'Expiration hybrid logic
    Public ReadOnly Property VendorViolationExpiresDate As Date?
        Get
            ' Starts as an empty Date?; only the setting value 2 can fill it, so any other
            ' setting, including 1, returns Nothing.
            Dim expiresDate As Date? = New Date?()

            If SystemConfiguration.Current.ViolationReviewPeriodDefinitionId = 2 Then
                ' Requires a loaded Violation with a positive ReviewPeriod in months. AddMonths
                ' clamps the day, so a Date on day 31 plus a one-month period lands on the last
                ' day of a shorter month; an unset Date of MinValue yields MinValue plus that
                ' period.
                If (Violation IsNot Nothing) AndAlso (Violation.ReviewPeriod.HasValue AndAlso Violation.ReviewPeriod > 0) Then
                    expiresDate = [Date].AddMonths(Violation.ReviewPeriod.Value)
                End If
            ElseIf SystemConfiguration.Current.ViolationReviewPeriodDefinitionId = 1 Then
                expiresDate = New Date?()
            End If

            Return expiresDate

        End Get
    End Property

    Public ReadOnly Property VendorViolationExpiresDateDisplay As String
        Get
            ' Null is tested before comparing with Date.MinValue, and an expiry equal to MinValue
            ' also shows "N/A"; otherwise the date is shown in the current culture's short date
            ' pattern.
            If VendorViolationExpiresDate IsNot Nothing AndAlso VendorViolationExpiresDate > Date.MinValue Then
                Return VendorViolationExpiresDate.Value.ToString("d")
            Else
                Return "N/A"
            End If
        End Get
    End Property


#Region " Fixup Code "

    ' Fixup Parent property 'Violation' when the foreign key property 'ViolationID' changes.
    Private Sub FixupViolation(ByVal previousValue As Violation)
        ' References cannot be fixed up if the foriegn key is null.
        If (Not (Violation) Is Nothing) Then
            ' Repopulate the foreign key if necessary.
            If Not Object.Equals(ViolationID, Violation.ID) Then
                ' Writes through the ViolationID property; its setter finds that Violation already
                ' has this ID, keeps the reference and only stores the key.
                ViolationID = Violation.ID
            End If
        End If
    End Sub

    ' Fixup Parent property 'ViolationPenalty' when the foreign key property 'ViolationPenaltyID' changes.
    Private Sub FixupViolationPenalty(ByVal previousValue As ViolationPenalty)
        ' References cannot be fixed up if the foriegn key is null.
        If (Not (ViolationPenalty) Is Nothing) Then
            ' Repopulate the foreign key if necessary.
            If Not Object.Equals(ViolationPenaltyID, ViolationPenalty.ID) Then
                ' ViolationPenaltyID is a plain auto-property, so this write has no further side
                ' effects.
                ViolationPenaltyID = ViolationPenalty.ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles CollectionChanged on the children FixupCollection: added items get this object as
    ''' their VendorViolation, and removed items are cleared only if they still point here, so an
    ''' item already moved to another VendorViolation keeps its new parent.
    ''' </summary>
    Private Sub FixupMonitoringVisitToVendorViolations(ByVal sender As Object, ByVal e As Specialized.NotifyCollectionChangedEventArgs)
        If (e.NewItems IsNot Nothing) Then
            For Each item As MonitoringVisitToVendorViolation In e.NewItems
                item.VendorViolation = Me
            Next
        End If

        If (e.OldItems IsNot Nothing) Then
            For Each item As MonitoringVisitToVendorViolation In e.OldItems
                If (item.VendorViolation Is Me) Then item.VendorViolation = Nothing
            Next
        End If
    End Sub

#End Region

#Region " Static Methods "

    ''' <summary>
    ''' Gets List of Vendors with outstanding 10 Day Ntice Mandatory Training requirements by Training Event
    ''' </summary>
    ''' <param name="StaffEventID">The training event filtering the list of Vendors</param>
    ''' <returns></returns>
    Public Shared Function GetVendorsWithOutstandingMandatoryTrainingByTrainingEvent(StaffEventID As Integer) As List(Of MandatoryTrainingVendor)
        ' Like most shared methods below, this gets the vendor data service from
        ' DataServicesFactory and returns its result unchanged; filtering and deletion happen in
        ' the service unless the code here adds a step.
        Return DataServicesFactory.GetVendorDataservice().GetVendorsWithOutstandingMandatoryTrainingByTrainingEvent(StaffEventID)
    End Function

    Public Shared Function GetVendorViolation(VendorViolationId As Integer) As VendorViolation
        Return DataServicesFactory.GetVendorDataservice().GetVendorViolation(VendorViolationId)
    End Function

    Public Shared Function GetVendorViolations(VendorID As Integer) As List(Of VendorViolation)
        Return DataServicesFactory.GetVendorDataservice().GetVendorViolations(VendorID)
    End Function

    Public Shared Function GetVendorViolationsNotAssessedNotoverturnedNotCMP(VendorID As Integer) As List(Of VendorViolation)
        ' Filters in memory after loading all of the vendor's violations, keeping rows that are
        ' neither assessed nor CMP and not overturned; a null Overturned counts as not overturned.
        Return DataServicesFactory.GetVendorDataservice().GetVendorViolations(VendorID).Where(Function(_Item) Not _Item.IsAssessed AndAlso Not _Item.Overturned.GetValueOrDefault(False) AndAlso Not _Item.IsCMP).ToList()
    End Function

    Public Shared Function GetPriorVendorViolationsAssessed(VendorViolationId As Integer) As List(Of VendorViolation)
        ' Looks up prior assessed violations by one vendor violation ID; the overload below passes
        ' a current violation ID and vendor ID to a different service call.
        Return DataServicesFactory.GetVendorDataservice().GetPriorVendorViolationsAssessed(VendorViolationId)
    End Function

    Public Shared Function GetPriorVendorViolationsAssessed(CurrentViolationId As Integer, VendorId As Integer) As List(Of VendorViolation)
        Return DataServicesFactory.GetVendorDataservice().GetPriorVendorViolationsAssessedByViolation(CurrentViolationId, VendorId)
    End Function

    Public Shared Function GetAssessedVendorViolationsForMonitorVisit(MonitoringVisitId As Integer) As List(Of VendorViolation)
        Return DataServicesFactory.GetVendorDataservice().GetAssessedVendorViolationsForMonitorVisit(MonitoringVisitId)
    End Function

    Public Shared Sub DeleteUnassessedVendorViolationsForMonitorVisit(MonitoringVisitId As Integer)
        ' Deletion happens wholly in the service; the three DeleteUnassessed methods differ only
        ' in the triggering record they pass.
        DataServicesFactory.GetVendorDataservice().DeleteUnassessedVendorViolationsForMonitorVisit(MonitoringVisitId)
    End Sub

    Public Shared Sub DeleteVendorViolationForMonitorVisit(MonitoringVisitId As Integer, VendorViolationID As Integer)
        DataServicesFactory.GetVendorDataservice().DeleteVendorViolationForMonitorVisit(MonitoringVisitId, VendorViolationID)
    End Sub

    Public Shared Sub DeleteUnassessedVendorViolationsForInventoryAudit(InventoryAuditId As Integer)
        DataServicesFactory.GetVendorDataservice().DeleteUnassessedVendorViolationsForInventoryAudit(InventoryAuditId)
    End Sub

    Public Shared Sub DeleteUnassessedVendorViolationsForComplianceBuy(ComplianceBuyId As Integer)
        DataServicesFactory.GetVendorDataservice().DeleteUnassessedVendorViolationsForComplianceBuy(ComplianceBuyId)
    End Sub

    Public Shared Function GetUnassessedVendorViolationsForMonitorVisit(MonitoringVisitId As Integer) As List(Of VendorViolation)
        Return DataServicesFactory.GetVendorDataservice().GetUnassessedVendorViolationsForMonitorVisit(MonitoringVisitId)
    End Function

    Public Shared Function GetAssessedVendorViolationsForComplianceBuy(ComplianceBuyId As Integer) As List(Of VendorViolation)
        Return DataServicesFactory.GetVendorDataservice().GetAssessedVendorViolationsForComplianceBuy(ComplianceBuyId)
    End Function

    Public Shared Function GetUnassessedVendorViolationsForComplianceBuy(ComplianceBuyId As Integer) As List(Of VendorViolation)
        Return DataServicesFactory.GetVendorDataservice().GetUnassessedVendorViolationsForComplianceBuy(ComplianceBuyId)
    End Function

    Public Shared Function GetAssessedVendorViolationsForInventoryAudit(InventoryAuditId As Integer) As List(Of VendorViolation)
        Return DataServicesFactory.GetVendorDataservice().GetAssessedVendorViolationsForInventoryAudit(InventoryAuditId)
    End Function

    Public Shared Function GetUnassessedVendorViolationsForInventoryAudit(InventoryAuditId As Integer) As List(Of VendorViolation)
        Return DataServicesFactory.GetVendorDataservice().GetUnassessedVendorViolationsForInventoryAudit(InventoryAuditId)
    End Function

    Public Shared Function GetVendorViolationToAssessForNewVendorViolation(ViolationId As Integer, VendorId As Integer, TriggeringEventTypeId As Integer, TriggeringEventId As Integer, TriggeringEventDate As Date) As VendorViolation
        ' Adds the configured review-period definition and whether contract expiration expires
        ' violations, so the service applies the current system settings when building the
        ' violation to assess.
        Return DataServicesFactory.GetVendorDataservice().GetVendorViolationToAssessForNewVendorViolation(ViolationId, VendorId, TriggeringEventTypeId, TriggeringEventId, TriggeringEventDate, SystemConfiguration.Current.ViolationReviewPeriodDefinitionId, SystemConfiguration.Current.ContractExpirationExpiresViolations)
    End Function

    Public Shared Function GetVendorViolationToAssess(VendorViolationId As Integer) As VendorViolation
        ' Passes the same two system settings as the method above, but for an existing vendor
        ' violation ID.
        Return DataServicesFactory.GetVendorDataservice().GetVendorViolationToAssess(VendorViolationId, SystemConfiguration.Current.ViolationReviewPeriodDefinitionId, SystemConfiguration.Current.ContractExpirationExpiresViolations)
    End Function

    Public Shared Function GetVendorViolationsForVendorHistory(VendorId As Integer, SearchStartDate As Date) As List(Of VendorViolation)
        Return DataServicesFactory.GetVendorDataservice().GetVendorViolationsForVendorHistory(VendorId, SearchStartDate)
    End Function

    Public Shared Function GetVendorViolationsForInvestigation(InvestigationID As Integer) As List(Of VendorViolation)
        Return DataServicesFactory.GetVendorDataservice().GetVendorViolationsForInvestigation(InvestigationID)
    End Function

    Public Shared Function GetTotalCurrentSantionPoints(VendorId As Integer) As Integer
        ' Passes whether contract expiration expires violations and the sanction point lifetime in
        ' days, so which points count as current is decided by the service from these settings.
        Return DataServicesFactory.GetVendorDataservice().GetTotalCurrentSantionPoints(VendorId, SystemConfiguration.Current.ContractExpirationExpiresViolations, SystemConfiguration.Current.SanctionPointLifetimeDays)
    End Function

    Public Shared Function TotalSuggestedSanctionPointDisqualificationDays(VendorId As Integer) As Integer
        ' Adds the disqualification threshold to the settings used by
        ' GetTotalCurrentSantionPoints.
        Return DataServicesFactory.GetVendorDataservice().GetTotalSuggestedSanctionPointDisqualificationDays(VendorId, SystemConfiguration.Current.ContractExpirationExpiresViolations, SystemConfiguration.Current.SanctionPointLifetimeDays, SystemConfiguration.Current.SanctionPointDisqualificationThreshold)
    End Function

    Public Shared Function GetPersonByAppUserID(AppUserId As Integer) As Person
        ' Returns Nothing when the user is not found or has no positive PersonID; only then is the
        ' security data service skipped.
        Dim apuser As AppUser = AppUser.GetUser(AppUserId)
        If apuser IsNot Nothing AndAlso apuser.PersonID IsNot Nothing AndAlso apuser.PersonID > 0 Then
            Dim dsec As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
            Return dsec.GetPersonByID(apuser.PersonID.Value)
        End If
        Return Nothing
    End Function

    Public Shared Function GetNavigationAfterVendorViolationAssessment(VendorViolations As List(Of VendorViolation)) As NavigateAfterVendorViolationAssessment
        ' The vendor comes from the first list item only, so the list must hold at least one item
        ' and the other items' VendorIDs are not read.
        Dim vendorId As Integer = VendorViolations.Item(0).VendorID

        ' Checks run in priority order and the first match wins: sanction threshold, then
        ' disqualification, then vendor authorization status.
        If SystemConfiguration.Current.IsSanctionPoints Then
            ' The test is strictly greater: with a threshold of 10, a vendor holding exactly 10
            ' current points falls through to the later checks.
            If (GetTotalCurrentSantionPoints(vendorId) > SystemConfiguration.Current.SanctionPointDisqualificationThreshold) Then
                Return NavigateAfterVendorViolationAssessment.SanctionPointThresholdReached
            End If
        End If

        ' Any permanent disqualification, or any positive period, leads to the Disqualification
        ' screen; null values count as False and 0.
        If VendorViolations.Any(Function(_VendorViolation) _VendorViolation.PermanentDisqualification.GetValueOrDefault(False)) OrElse VendorViolations.Any(Function(_VendorViolation) _VendorViolation.DisqualificationPeriod.GetValueOrDefault(0) > 0) Then
            Return NavigateAfterVendorViolationAssessment.Disqualification
        End If

        Dim vendorRecord As New Tormevo.Model.Vendor
        vendorRecord = Vendor.GetVendor(vendorId)
        ' Requires the vendor to have a CurrentVendorAuthorization with a status; status ID 3
        ' leads to VendorAuthorization, and 1 or 4 to VendorFolder.
        Select Case vendorRecord.CurrentVendorAuthorization.VendorAuthorizationStatus.ID
            Case 3
                Dim va As New VendorAuthorization
                Return NavigateAfterVendorViolationAssessment.VendorAuthorization
            Case 1, 4
                Return NavigateAfterVendorViolationAssessment.VendorFolder
        End Select

        ' Any other status returns Nothing, which converts to 0 for this enum, a value none of its
        ' members uses.
        Return Nothing
    End Function

    ''' <summary>
    ''' With implementation 1 the highest period wins, otherwise periods add up; for example 3,
    ''' Nothing and 6 give 6 or 9. Max and Sum skip Nothing items. Max of a list that is empty or
    ''' all Nothing is Nothing, which is taken as 0; Sum returns 0 in that case.
    ''' </summary>
    Public Shared Function GetSuggestedMonthsOfDisqualification(_VendorViolations As List(Of VendorViolation)) As Integer
        Dim retval As Integer = 0
        ' The aggregation rule is read from SystemConfiguration.Current on every call; any value
        ' other than 1 selects the additive branch.
        If SystemConfiguration.Current.MultipleDisqualificationsImplementationId = 1 Then
            'aggregate method = Highest Disqualification
            retval = _VendorViolations.Select(Function(_Item) _Item.DisqualificationPeriod).Max.GetValueOrDefault(0)
        Else
            'aggregate method = all additive
            retval = _VendorViolations.Select(Function(_Item) _Item.DisqualificationPeriod).Sum.Value
        End If

        Return retval
    End Function

#End Region

#Region " Instance Methods "

    Public Function Save() As VendorViolation
        ' Sends this instance to the service's insert-or-update call and returns the object the
        ' service gives back rather than Me.
        Return DataServicesFactory.GetVendorDataservice().InsertOrUpdateVendorViolation(Me)
    End Function

    Public Function Assess() As VendorViolation
        ' The flag is set before saving so the stored record is marked assessed; it stays True on
        ' this instance even if Save throws.
        IsAssessed = True
        Return Save()
    End Function

    Public Sub PopulateSuggestedPenalties()
        ' Does nothing unless ViolationPenalty is loaded; otherwise it copies the six suggested
        ' values over the assessed ones, so IsOverridden reads False right after, and leaves
        ' Overturned, Comments and the override fields as they are.
        If ViolationPenalty IsNot Nothing Then
            Fine = ViolationPenalty.Fine
            DisqualificationPeriod = ViolationPenalty.DisqualificationPeriod
            SanctionPoints = ViolationPenalty.SanctionPoints
            WarningLetter = ViolationPenalty.WarningLetter
            MandatoryTraining = ViolationPenalty.MandatoryTraining
            PermanentDisqualification = ViolationPenalty.PermanentDisqualification
            ' Today carries no time part, so Date holds midnight of the current local day.
            [Date] = Today
        End If
    End Sub

#End Region

#Region " Enumerations "

    ''' <summary>
    ''' Explicit values start at 1, so the 0 that Nothing converts to matches no member.
    ''' </summary>
    Public Enum NavigateAfterVendorViolationAssessment
        VendorFolder = 1
        VendorAuthorization = 2
        Disqualification = 3
        SanctionPointThresholdReached = 4
    End Enum

#End Region

End Class
