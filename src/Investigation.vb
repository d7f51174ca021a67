''' <summary>
''' Holds one investigation record with its serialized fields, child collections and lookup-backed
''' bindable properties, and loads and saves through data services obtained from
''' DataServicesFactory. The collection getters never return Nothing, because each one builds an
''' empty collection on first read; the risk-analysis collection also keeps each item's
''' Investigation back-reference in step through a change handler. The reminder task, assessment and
''' status objects are fetched on first read and cached in private fields. Most shared methods pass
''' straight through to a data service, but GetOpenInvestigationByVendorID chooses among the loaded
''' investigations before it reloads one. InvestigationAction is a plain data holder that is handed
''' to the action delete call.
''' </summary>
<System.Runtime.Serialization.DataContract()> _
Public Class Investigation
	Inherits ModelBase
	Implements IReminderTask

#Region "Constructor"

	Public Sub New()

	End Sub

#End Region

#Region "Properties"

	''' <summary>
	''' Not marked DataMember, so data-contract serialization leaves it out. GetReminderTask uses it
	''' together with ID to build the reminder criteria.
	''' </summary>
	Public Overridable Property VendorID As Integer

	Public Overrides Property ID As Integer

	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property CaseNumber As String

	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property OpenedDate As Date

	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property ClosedDate As Nullable(Of DateTime)

	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property ctInvestigationAssessmentID As Nullable(Of Integer)

	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property lkInvestigationStatusID As Integer

	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property ClosedByAppUserID As Nullable(Of Integer)

	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property VendorRiskAnalysisID As Nullable(Of Integer)

	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property CommentThreadID As Nullable(Of Integer)

	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property ctNonAnalysisOpenInvestigationReasonID As Nullable(Of Integer)

	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property MonitoringVisits As List(Of MonitoringVisit)
		Get
			' Created on first read so callers can Add without a null check. Assigning Nothing
			' only makes the next read build a fresh empty list, and ComplianceBuys,
			' InventoryAudits and VendorAppeals follow the same pattern.
			If m_MonitoringVisits Is Nothing Then m_MonitoringVisits = New List(Of MonitoringVisit)
			Return m_MonitoringVisits
		End Get
		Set(ByVal value As List(Of MonitoringVisit))
			m_MonitoringVisits = value
		End Set
	End Property
	Private m_MonitoringVisits As List(Of MonitoringVisit)

	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property ComplianceBuys As List(Of ComplianceBuy)
		Get
			If m_ComplianceBuys Is Nothing Then m_ComplianceBuys = New List(Of ComplianceBuy)
			Return m_ComplianceBuys
		End Get
		Set(ByVal value As List(Of ComplianceBuy))
			m_ComplianceBuys = value
		End Set
	End Property
	Private m_ComplianceBuys As List(Of ComplianceBuy)

	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property InventoryAudits As List(Of InventoryAudit)
		Get
			If m_InventoryAudits Is Nothing Then m_InventoryAudits = New List(Of InventoryAudit)
			Return m_InventoryAudits
		End Get
		Set(ByVal value As List(Of InventoryAudit))
			m_InventoryAudits = value
		End Set
	End Property
	Private m_InventoryAudits As List(Of InventoryAudit)

	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property VendorToVendorRiskAnalysis As ICollection(Of VendorToVendorRiskAnalysis)
		Get
			If m_VendorToVendorRiskAnalysis Is Nothing Then
				' The default collection is built only here, so this is where the back-reference
				' handler is first attached. Items added later are pointed at this investigation
				' by FixupVendorToVendorRiskAnalysis.
				Dim newCollection As New FixupCollection(Of VendorToVendorRiskAnalysis)
				AddHandler newCollection.CollectionChanged, AddressOf FixupVendorToVendorRiskAnalysis
				m_VendorToVendorRiskAnalysis = newCollection
			End If
			Return m_VendorToVendorRiskAnalysis
		End Get
		Set(ByVal value As ICollection(Of VendorToVendorRiskAnalysis))
			' Assigning the same instance does nothing. Otherwise the handler moves from the old
			' collection to the new one, so the old collection stops rewriting back-references to
			' this investigation.
			If Not (m_VendorToVendorRiskAnalysis Is value) Then
				Dim previousCollection = TryCast(m_VendorToVendorRiskAnalysis, FixupCollection(Of VendorToVendorRiskAnalysis))
				If previousCollection IsNot Nothing Then
					RemoveHandler previousCollection.CollectionChanged, AddressOf FixupVendorToVendorRiskAnalysis
				End If
				m_VendorToVendorRiskAnalysis = value
				' A plain ICollection that is not a FixupCollection is stored without a handler,
				' so its items get no automatic back-reference.
				Dim newCollection = TryCast(value, FixupCollection(Of VendorToVendorRiskAnalysis))
				If newCollection IsNot Nothing Then
					AddHandler newCollection.CollectionChanged, AddressOf FixupVendorToVendorRiskAnalysis
				End If
			End If
		End Set
	End Property
	Private m_VendorToVendorRiskAnalysis As ICollection(Of VendorToVendorRiskAnalysis)

	<System.Runtime.Serialization.DataMember()>
	Public Overridable Property VendorAppeals As List(Of VendorAppeal)
		Get
			If m_VendorAppeals Is Nothing Then m_VendorAppeals = New List(Of VendorAppeal)
			Return m_VendorAppeals
		End Get
		Set(ByVal value As List(Of VendorAppeal))
			m_VendorAppeals = value
		End Set
	End Property
	Private m_VendorAppeals As List(Of VendorAppeal)

	''' <summary>
	''' Keeps each item's Investigation in step with membership. Added items point here, and removed
	''' items are cleared only if they still point here, so an item already moved to another
	''' investigation keeps its new owner.
	''' </summary>
	Private Sub FixupVendorToVendorRiskAnalysis(sender As Object, e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
		If e.NewItems IsNot Nothing Then

			For Each item As VendorToVendorRiskAnalysis In e.NewItems
				item.Investigation = Me
			Next

		End If

		If e.OldItems IsNot Nothing Then

			For Each item As VendorToVendorRiskAnalysis In e.OldItems
				If item.Investigation Is Me Then
					item.Investigation = Nothing
				End If
			Next

		End If
	End Sub

	<System.Runtime.Serialization.DataMember()>
	Public Property ScannedDocuments As IList(Of InvestigationToScannedDocument)
		Get
			If Me.m_ScannedDocuments Is Nothing Then
				Me.m_ScannedDocuments = New List(Of InvestigationToScannedDocument)
			End If

			Return Me.m_ScannedDocuments

		End Get

		Private Set(ByVal value As IList(Of InvestigationToScannedDocument))
			' Copies the incoming items into a new List, so later changes to the caller's list do
			' not reach this one. The value must not be Nothing, because the List constructor
			' rejects it.
			Me.m_ScannedDocuments = New List(Of InvestigationToScannedDocument)(value)

		End Set

	End Property
	''' <summary>
	''' Protected, so subclasses can reach it without the lazy getter. ClearModelFields and
	''' RemoveScannedDocument also use it directly.
	''' </summary>
	Protected m_ScannedDocuments As IList(Of InvestigationToScannedDocument)

	Public Property ReminderTask() As Tormevo.Model.ReminderAlertTask Implements Tormevo.Model.IReminderTask.ReminderTask
		Get
			' Fetched from the common data service on first read and cached. If the service
			' returns Nothing, every later read queries again.
			If m_WICTask Is Nothing _
			   Then m_WICTask = GetReminderTask()
			Return m_WICTask
		End Get
		Set(ByVal value As Tormevo.Model.ReminderAlertTask)
			m_WICTask = value
		End Set
	End Property

	Dim m_WICTask As Tormevo.Model.ReminderAlertTask

	Private Function GetReminderTask() As ReminderAlertTask

		' The criteria combine VendorID, this investigation's ID and the fixed TaskTypeID, so
		' VendorID and ID must be set before ReminderTask is first read.
		Dim Criteria As New ReminderAlertTaskCriteria(VendorID, ID, TaskTypeID)
		Return DataServicesFactory.GetCommonDataservice.GetReminderTask(Criteria)

	End Function

	Public ReadOnly Property TaskTypeID As Integer Implements Tormevo.Model.IReminderTask.TaskTypeID
		Get
			' A fixed task type value. It is exposed through IReminderTask and reused in
			' GetReminderTask's criteria.
			Return 12
		End Get
	End Property


#End Region

#Region "Bindable Properties"

	Public Property InvestigationAssessment As Lookup.InvestigationAssessment
		Get
			If m_InvestigationAssessment Is Nothing AndAlso Me.ctInvestigationAssessmentID Then
				' Looked up once from the configured assessments and cached. Single throws unless
				' exactly one entry has the stored ID.
				m_InvestigationAssessment = (From _Item In Configuration.Current.InvestigationAssessments Where (_Item.ID = Me.ctInvestigationAssessmentID)).Single
			End If
			Return m_InvestigationAssessment
		End Get
		Set(ByVal Value As Lookup.InvestigationAssessment)
			' Setting the object also writes its ID back, so the stored ID and the cached lookup
			' stay in step.
			m_InvestigationAssessment = Value
			ctInvestigationAssessmentID = Value.ID
		End Set
	End Property
	Dim m_InvestigationAssessment As Lookup.InvestigationAssessment

	Public Property InvestigationStatus As Lookup.InvestigationStatus
		Get
			' Comparing an Integer to Nothing tests for 0. A status ID of 0 therefore skips the
			' lookup, and the property returns Nothing.
			If m_InvestigationStatus Is Nothing AndAlso Not lkInvestigationStatusID = Nothing Then
				' Single throws unless exactly one configured status has this ID.
				m_InvestigationStatus = (From _Item In Configuration.Current.InvestigationStatuses Where (_Item.ID = Me.lkInvestigationStatusID)).Single
			End If

			Return m_InvestigationStatus
		End Get
		Set(ByVal value As Lookup.InvestigationStatus)
			m_InvestigationStatus = value
			lkInvestigationStatusID = value.ID
		End Set
	End Property
	Dim m_InvestigationStatus As Lookup.InvestigationStatus

#End Region

#Region "Clone"

	''' <summary>
	''' Runs the base clear first, then drops all six child collection fields so the next getter
	''' call builds an empty one. The risk-analysis getter will attach a new fixup handler to its
	''' fresh collection.
	''' </summary>
	Public Overrides Sub ClearModelFields(Optional ByVal TreatAsNew As Boolean = True)
		MyBase.ClearModelFields(TreatAsNew)

		m_VendorAppeals = Nothing
		m_VendorToVendorRiskAnalysis = Nothing

		m_ComplianceBuys = Nothing
		m_InventoryAudits = Nothing
		m_MonitoringVisits = Nothing
		m_ScannedDocuments = Nothing

	End Sub

#End Region

#Region "Functions"

	Public Function Save() As Investigation
		' Returns the instance produced by the vendor data service rather than Me, so callers keep
		' the returned object.
		Return DataServicesFactory.GetVendorDataservice.InsertOrUpdateVendorInvestigation(Me)
	End Function

	''' <summary>
	''' Uses no state of this instance and does the same lookup as the shared GetInvestigation. The
	''' ByRef argument is only read.
	''' </summary>
	Public Function GetInvestigationVisitByID(ByRef InvestigationID As Integer) As Investigation
		Dim vendorDataService As IVendorDataService = DataServicesFactory.GetVendorDataservice
		Dim Investigation As Investigation = vendorDataService.GetInvestigation(InvestigationID)
		Return Investigation
	End Function

	Public Overridable Sub AddScannedDocument(scannedDoc As InvestigationToScannedDocument)


		' Sets the back-reference and copies the current ID before adding. A document added while
		' ID still holds an earlier value keeps that value.
		scannedDoc.Investigation = Me
		scannedDoc.InvestigationID = Me.ID
		Me.ScannedDocuments.Add(scannedDoc)

	End Sub

	Public Sub RemoveScannedDocument(scannedDoc As InvestigationToScannedDocument)

		' Reading ScannedDocuments first makes sure the list exists before m_ScannedDocuments is
		' used directly. Nothing, or a document not in the list, is ignored, and the removed
		' document's own Investigation reference is left as it is.
		If scannedDoc IsNot Nothing AndAlso Me.ScannedDocuments.Contains(scannedDoc) Then
			m_ScannedDocuments.Remove(scannedDoc)

		End If
	End Sub

	Public Function GetComments() As List(Of Comment)

		Dim paperwork As ICommonDataService = DataServicesFactory.GetCommonDataservice
		Dim Comments As New List(Of Comment)

		' Without a comment thread the method returns an empty list rather than Nothing.
		If Me.CommentThreadID.HasValue Then
			Comments = paperwork.GetComments(Me.CommentThreadID.Value)

		End If

		Return Comments

	End Function


#End Region

#Region "Shared Methods"

	''' <summary>
	''' Asks the vendor data service for the investigation linked to the given compliance buy.
	''' </summary>
	Public Shared Function GetInvestigationByComplianceBuy(ComplianceBuyID As Integer) As Investigation
		'Purpose : GetInvestigationByComplianceBuy
		'Input   : ComplianceBuyID
		'Output  : Investigation 
		'Date    : 2020-09-25

		Dim vendorDataService As IVendorDataService = DataServicesFactory.GetVendorDataservice
		Dim Investigation As Investigation = vendorDataService.GetInvestigationByComplianceBuy(ComplianceBuyID)

		Return Investigation

	End Function
	Public Shared Function GetInvestigationByInventoryAudit(InventoryAuditID As Integer) As Investigation
		'Purpose : GetInvestigationByInventoryAudit
		'Input   : InventoryAuditID
		'Output  : Investigation 
		'Date    : 2020-09-25

		Dim vendorDataService As IVendorDataService = DataServicesFactory.GetVendorDataservice
		Dim Investigation As Investigation = vendorDataService.GetInvestigationByInventoryAudit(InventoryAuditID)

		Return Investigation

	End Function

	''' <summary>
	''' GetInvestigators
	''' </summary>
	''' <returns>List(Of InvestigationPerson)</returns>
	''' <remarks></remarks>
	Public Shared Function GetInvestigators() As List(Of InvestigationPerson)
		Dim vendorDataService As IVendorDataService = DataServicesFactory.GetVendorDataservice
		GetInvestigators = vendorDataService.GetInvestigators()
	End Function

	''' <summary>
	''' Needs both the investigation ID and the action object, and passes them unchanged to the
	''' vendor data service.
	''' </summary>
	Public Shared Sub DeleteVendorInvestigationAction(InvestigationID As Integer, InvestigationAction As InvestigationAction)
		Dim vendorDataService As IVendorDataService = DataServicesFactory.GetVendorDataservice
		vendorDataService.DeleteVendorInvestigationAction(InvestigationID, InvestigationAction)
	End Sub

	Public Shared Function GetInvestigations(ByVal VendorID As Integer) As List(Of Investigation)
		Dim vendorDataService As IVendorDataService = DataServicesFactory.GetVendorDataservice
		GetInvestigations = vendorDataService.GetInvestigations(VendorID)
	End Function

	''' <summary>
	''' The data service does the open filtering here, whereas GetOpenInvestigationByVendorID
	''' filters on ClosedDate in this class.
	''' </summary>
	Public Shared Function GetOpenInvestigations(ByVal VendorID As Integer) As List(Of Investigation)
		Return DataServicesFactory.GetVendorDataservice.GetOpenInvestigations(VendorID)
	End Function

	Public Shared Function GetInvestigation(ByVal InvestigationID As Integer) As Investigation
		'Purpose : GetInvestigation
		'Input   : InvestigationID
		'Output  : Investigation 
		'Date    : 2020-09-23
		Dim vendorDataService As IVendorDataService = DataServicesFactory.GetVendorDataservice
		Dim Investigation As Investigation = vendorDataService.GetInvestigation(InvestigationID)
		Return Investigation
	End Function

	Public Shared Function GetNewInvestigationCaseNumber(ByVal VendorID As Integer) As String
		Return DataServicesFactory.GetVendorDataservice.GetNewInvestigationCaseNumber(VendorID)
	End Function

	Public Shared Function GetLatestInvestigationCaseNumber(ByVal VendorID As Integer) As String
		Return DataServicesFactory.GetVendorDataservice.GetLatestInvestigationCaseNumber(VendorID)
	End Function

	''' <summary>
	''' Loads all of the vendor's investigations, keeps those with no ClosedDate and reloads the one
	''' with the highest ID. For IDs 3 (closed), 5 and 7 (both open) it returns GetInvestigation(7).
	''' </summary>
	Public Shared Function GetOpenInvestigationByVendorID(ByRef VendorID As Integer) As Investigation
		'Purpose : GetOpenInvestigationByVendorID
		'Input   : VendorID
		'Output  : Investigation 
		'Date    : 2020-09-23
		Dim vendorDataService As IVendorDataService = DataServicesFactory.GetVendorDataservice
		Dim Investigations As List(Of Investigation) = vendorDataService.GetInvestigations(VendorID)
		Dim InvestigationID As Integer
		If Investigations.Count > 0 Then
			Dim OpenInvestigation As List(Of Investigation) = (From _Item In Investigations Where _Item.ClosedDate Is Nothing).ToList
			If OpenInvestigation IsNot Nothing AndAlso OpenInvestigation.Count > 0 Then
				InvestigationID = (From _Item In OpenInvestigation Select _Item.ID).Max
			End If

			' InvestigationID stays 0 when no open investigation was found, and then the method
			' returns Nothing. The chosen investigation is fetched again by ID rather than taken
			' from the list.
			If (InvestigationID > 0) Then
				Dim Investigation As Investigation = vendorDataService.GetInvestigation(InvestigationID)
				Return Investigation
			End If
		End If
		Return Nothing

	End Function
#Region "Paperwork"

	''' <summary>
	''' Saved the scanned documents for the ID Transfer Case
	''' </summary>
	''' <param name="ScannedDocument"></param>
	''' <remarks></remarks>
	Public Shared Sub SaveScannedFileInformation(ByVal ScannedDocument As InvestigationToScannedDocument)
		Dim vendorDataService As IVendorDataService = DataServicesFactory.GetVendorDataservice
		vendorDataService.SaveInvestigationScannedFileInformation(ScannedDocument)
	End Sub

#End Region

	''' <summary>
	''' The closed state comes from the data service, not from ClosedDate on a loaded instance.
	''' </summary>
	Public Shared Function IsInvestigationClosed(ByVal _InvestigationID As Integer) As Boolean
		Dim vendorDataService As IVendorDataService = DataServicesFactory.GetVendorDataservice
		IsInvestigationClosed = vendorDataService.IsInvestigationClosed(_InvestigationID)
	End Function

	Public Shared Function GetAppUsersAppPermission(ByVal AppPermissionCode As Integer) As List(Of AppUser)

		Return DataServicesFactory.GetSecurityDataservice.GetAppUsersByAppPermissionCode(AppPermissionCode)

	End Function

	Public Shared Function GetVendorComplaints(ByVal VendorID As Integer, ByVal InvestigationID As Integer) As List(Of CustomerServiceIssue)
		GetVendorComplaints = DataServicesFactory.GetVendorDataservice.GetVendorCompliants(VendorID, InvestigationID)
	End Function

	''' <summary>
	''' Unlike GetOpenInvestigationByVendorID, the data service chooses which open investigation is
	''' returned.
	''' </summary>
	Public Shared Function GetExistingOpenInvestigation(ByVal VendorID As Integer) As Investigation

		Return DataServicesFactory.GetVendorDataservice.GetExistingOpenInvestigation(VendorID)

	End Function

#End Region

End Class

''' <summary>
''' Carries one investigation action's type, ID, status, dates and comments.
''' DeleteVendorInvestigationAction receives it together with the investigation ID.
''' </summary>
Public Class InvestigationAction
	Inherits ModelBase


	Public Property ActionType As InvestigationActionType
	Public Property ActionID As Integer
	Public Property ActionStatus As String
	Public Property ActionOpenDate As Date
	''' <summary>
	''' Nullable, so an action can exist without a close date.
	''' </summary>
	Public Property ActionCloseDate As Nullable(Of Date)
	Public Property ActionComments As String

End Class
