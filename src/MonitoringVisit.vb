' Models one vendor monitoring visit and sends its saving, loading, lookups and violation handling
' through services obtained from DataServicesFactory. Lookup properties resolve their objects
' lazily from Configuration.Current by matching the stored IDs. Shared loaders attach the first
' matching task visible to the logged-in user. Save copies the stored ID and lookup IDs back onto
' this instance, so calls that rely on ID (closing a task, adding scanned documents, stamping
' violations) should come after it. Child collections keep their items pointed at this visit
' through change handlers, and unassessed violations are cached until a save or delete clears
' them.
Imports System.Runtime.Serialization
Imports System.Web
Imports Tormevo.Common.ServiceProxies.Log
Imports Tormevo.Model.Lookup


<DataContract()>
Public Class MonitoringVisit
    Inherits ModelBase
    Implements IViolationTriggeringEvent

#Region " Scalar Properties "

    <DataMember()>
    Public Overridable Property VendorID As Integer?

    <DataMember()>
    Public Overridable Property DateOfVisit As Date?

    <DataMember()>
    Public Overridable Property CompletedByAppUserID As Integer?

    <DataMember()>
    Public Overridable Property CompletedDate As Date?

    <DataMember()>
    Public Overridable Property ctMonitoringVisitAssessmentID As Integer?

    <DataMember()>
    Public Overridable Property lkMonitoringVisitStatusID As Integer?

    <DataMember()>
    Public Overridable Property CommentThreadID As Integer?
    <DataMember()>
    Public Overridable Property lkMonitoringVisitTypeID As Integer?
    <DataMember()>
    Public Overridable Property ReopenedDate As Date?
    <DataMember()>
    Public Overridable Property ReopenedByAppUserID As Integer?
    <DataMember()>
    Public Overridable Property ClosedByAppUserID As Integer?
    Private _MonitoringVisitAssessment As MonitoringVisitAssessment

    Public Property MonitoringVisitAssessment() As MonitoringVisitAssessment

        Get
            ' The object loads on first read only when the ID has a value other than zero, because
            ' a Nothing ID counts as not true in this condition. Single throws unless exactly one
            ' configured assessment carries that ID.
            If _MonitoringVisitAssessment Is Nothing AndAlso ctMonitoringVisitAssessmentID Then
                _MonitoringVisitAssessment = (From _Item In Configuration.Current.MonitoringVisitAssessments Where _Item.ID = ctMonitoringVisitAssessmentID).Single
            End If
            Return _MonitoringVisitAssessment

        End Get
        Set(value As MonitoringVisitAssessment)
            _MonitoringVisitAssessment = value
            ' The setter reads value.ID, so it needs a value that is not Nothing. It keeps the
            ' stored ID and the cached object in step.
            ctMonitoringVisitAssessmentID = value.ID
        End Set
    End Property

    Private _MonitoringVisitStatus As MonitoringVisitStatus

    Public Property MonitoringVisitStatus() As MonitoringVisitStatus

        Get
            ' This follows the same lazy rule as the assessment lookup: the status is resolved
            ' once from the configured statuses and cached until the setter replaces it.
            If _MonitoringVisitStatus Is Nothing AndAlso lkMonitoringVisitStatusID Then
                _MonitoringVisitStatus = (From _Item In Configuration.Current.MonitoringVisitStatuses Where _Item.ID = lkMonitoringVisitStatusID).Single
            End If
            Return _MonitoringVisitStatus

        End Get
        Set(value As MonitoringVisitStatus)
            _MonitoringVisitStatus = value
            lkMonitoringVisitStatusID = value.ID
        End Set
    End Property

    Private _MonitoringVisitType As MonitoringVisitType

    Public Property MonitoringVisitType() As MonitoringVisitType

        Get
            ' This follows the same lazy rule: a Nothing or zero type ID leaves the type
            ' unresolved and returns Nothing.
            If _MonitoringVisitType Is Nothing AndAlso lkMonitoringVisitTypeID Then
                _MonitoringVisitType = (From _Item In Configuration.Current.MonitoringVisitTypes Where _Item.ID = lkMonitoringVisitTypeID).Single
            End If
            Return _MonitoringVisitType

        End Get
        Set(value As MonitoringVisitType)
            _MonitoringVisitType = value
            lkMonitoringVisitTypeID = value.ID
        End Set
    End Property


#End Region

#Region " Navigation Properties "

    <DataMember()>
    Public ReadOnly Property Violations As List(Of Violation)
        Get
            Return New List(Of Violation)
        End Get
    End Property

    Private _ScannedDocuments As List(Of MonitoringVisitToScannedDocument)

    <DataMember()>
    Public Property ScannedDocuments() As IList(Of MonitoringVisitToScannedDocument)
        Get
            ' The list is created on first read, so AddScannedDocument and RemoveScannedDocument
            ' never see Nothing.
            If _ScannedDocuments Is Nothing Then
                _ScannedDocuments = New List(Of MonitoringVisitToScannedDocument)
            End If

            Return _ScannedDocuments
        End Get
        Private Set(value As IList(Of MonitoringVisitToScannedDocument))
            ' The private setter stores a List copy of the IList it is given, so later changes to
            ' the caller's collection are not seen here.
            _ScannedDocuments = value.ToList
        End Set
    End Property

#End Region

#Region " Properties "


    ''' <summary>
    ''' GetMonitorVisitTask fills this when a visit is loaded. SaveAndCloseTask takes its task as a
    ''' parameter instead.
    ''' </summary>
    Private m_WICTask As WICTask

    <DataMember()>
    Public Property WICTask As WICTask
        Get
            Return m_WICTask
        End Get
        Set(value As WICTask)
            m_WICTask = value
        End Set
    End Property


#End Region

#Region " Code "

    ''' <summary>
    ''' Sends the given visit to the vendor data service and copies the returned ID, status ID and
    ''' type ID onto this instance. The argument need not be this same object; Close passes Me.
    ''' </summary>
    Public Sub Save(ByRef MonitoringVisit As MonitoringVisit)
        Dim result As MonitoringVisit = DataServicesFactory.GetVendorDataservice().InsertOrUpdateVendorMonitoringVisit(MonitoringVisit)
        ID = result.ID
        lkMonitoringVisitStatusID = result.lkMonitoringVisitStatusID
        lkMonitoringVisitTypeID = result.lkMonitoringVisitTypeID
    End Sub

    Public Sub SaveAndCloseTask(ByRef MonitoringVisit As MonitoringVisit, WICTask As WICTask)
        ' Save runs first so that Me.ID holds the stored ID when it is compared with the task's
        ' VendorRelatedID.
        Save(MonitoringVisit)
        With WICTask
            'check if task matches a unique vendor
            Dim VendorMatches As Boolean? = WICTask IsNot Nothing AndAlso .VendorID = Me.VendorID

            ' check IF a specific relatedID for the task is specified, it matches
            Dim UniqueRelatedIDMatches As Boolean? = VendorMatches AndAlso .VendorRelatedID = Me.ID

            'task matches on both vendor and relatedID
            Dim TaskMatchesAndOtherIDsDontMind As Boolean? = UniqueRelatedIDMatches

            'Task matches this document return true
            Dim TaskMatchesThisScan As Boolean? = TaskMatchesAndOtherIDsDontMind AndAlso (.WICTaskTypeID = 9)

            ' Each step is a Boolean?, so a Nothing task or a Nothing VendorID yields False or
            ' Nothing, which If treats as not true, and the task stays open. Example: a task with
            ' VendorID 5, VendorRelatedID 12 and type 9, checked against a visit with VendorID 5
            ' saved as ID 12, is closed. Any one differing value leaves it untouched.
            If TaskMatchesThisScan Then
                ' TAsk is valid, close it now.
                .AppUserID = AppUser.LoggedInUser.ID
                .WICTaskStatusID = Tormevo.Model.Lookup.WICTask.WICTaskStatuses.Complete
                .CompletionDate = TormevoDate.Today
                ' The completed task is sent to UpdateVendorTask as a one-item list.
                WICTask.UpdateVendorTask(New List(Of WICTask)({WICTask}))
            End If
        End With
    End Sub

    ''' <summary>
    ''' Loads the vendor's visits, keeps the first one (Nothing when the vendor has none) and passes
    ''' it to GetMonitorVisitTask to attach a task.
    ''' </summary>
    Public Shared Function GetMonitoringVisitByVendorID(ByRef VendorID As Integer) As MonitoringVisit
        Dim MonitoringVisits = DataServicesFactory.GetVendorDataservice().GetMonitoringVisits(VendorID)
        Dim mv As New MonitoringVisit
        mv = (From _monitoringVisit In MonitoringVisits Select _monitoringVisit).FirstOrDefault
        Return GetMonitorVisitTask(mv)
    End Function

    ''' <summary>
    ''' Persists the scanned file record directly through the vendor service and does not touch any
    ''' visit's ScannedDocuments list.
    ''' </summary>
    Public Shared Sub SaveScannedFileInformation(ScannedDocument As MonitoringVisitToScannedDocument)
        DataServicesFactory.GetVendorDataservice().SaveMonitoringVisitScannedFileInformation(ScannedDocument)
    End Sub

    ''' <summary>
    ''' Points the document at this visit both by reference and by ID. The ID is whatever this visit
    ''' holds at the time, so for a new visit call this after Save.
    ''' </summary>
    Public Overridable Sub AddScannedDocument(scannedDoc As MonitoringVisitToScannedDocument)
        scannedDoc.MonitoringVisit = Me
        scannedDoc.MonitoringVisitID = ID
        ScannedDocuments.Add(scannedDoc)
    End Sub

    Public Sub RemoveScannedDocument(scannedDoc As MonitoringVisitToScannedDocument)
        ' Reading ScannedDocuments here creates the backing list if needed, so the Remove on the
        ' field below never meets Nothing. A document that is Nothing or not in the list is
        ' ignored.
        If scannedDoc IsNot Nothing _
            AndAlso ScannedDocuments.Contains(scannedDoc) Then

            _ScannedDocuments.Remove(scannedDoc)
        End If

    End Sub

    Private _VendorViolations As ICollection(Of VendorViolation)

    Public Overridable Property VendorViolations As ICollection(Of VendorViolation)
        Get
            ' This collection is created lazily with no change handler, unlike the link collection
            ' below, so adding items here sets no back-reference.
            If _VendorViolations Is Nothing Then
                _VendorViolations = New FixupCollection(Of VendorViolation)
            End If
            Return _VendorViolations
        End Get
        Set(value As ICollection(Of VendorViolation))
            _VendorViolations = value
        End Set
    End Property

    Private _MonitoringVisitToVendorViolations As IList(Of MonitoringVisitToVendorViolation)

    Public Overridable Property MonitoringVisitToVendorViolations As IList(Of MonitoringVisitToVendorViolation)
        Get
            ' A lazily created list gets the fixup handler, so every item added or removed keeps
            ' its MonitoringVisit reference in step.
            If _MonitoringVisitToVendorViolations Is Nothing Then
                Dim newCollection As New FixupCollection(Of MonitoringVisitToVendorViolation)
                AddHandler newCollection.CollectionChanged, AddressOf FixupMonitoringVisitToVendorViolations
                _MonitoringVisitToVendorViolations = newCollection
            End If
            Return _MonitoringVisitToVendorViolations
        End Get
        Set(value As IList(Of MonitoringVisitToVendorViolation))
            ' Assigning the same instance does nothing. Otherwise the handler moves from the old
            ' collection to the new one, and only FixupCollection instances receive it, so a plain
            ' IList assigned here gets no fixup.
            If Not (_MonitoringVisitToVendorViolations Is value) Then
                Dim oldCollection As FixupCollection(Of MonitoringVisitToVendorViolation) = TryCast(_MonitoringVisitToVendorViolations, FixupCollection(Of MonitoringVisitToVendorViolation))
                If Not (oldCollection Is Nothing) Then
                    RemoveHandler oldCollection.CollectionChanged, AddressOf FixupMonitoringVisitToVendorViolations
                End If

                _MonitoringVisitToVendorViolations = value

                Dim newCollection = TryCast(value, FixupCollection(Of MonitoringVisitToVendorViolation))
                If Not (newCollection Is Nothing) Then
                    AddHandler newCollection.CollectionChanged, AddressOf FixupMonitoringVisitToVendorViolations
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting the back-reference runs MonitoringVisitToVendorViolation's own fixup, which finds
    ''' the item already in this collection and does not add it again. Removed items are detached
    ''' only while they still point at this visit, so an item moved to another visit keeps its new
    ''' owner.
    ''' </summary>
    Private Sub FixupMonitoringVisitToVendorViolations(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each _item As MonitoringVisitToVendorViolation In e.NewItems
                _item.MonitoringVisit = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each _item As MonitoringVisitToVendorViolation In e.OldItems
                If ReferenceEquals(_item.MonitoringVisit, Me) Then
                    _item.MonitoringVisit = Nothing
                End If
            Next
        End If
    End Sub

    Private _MonitoringVisitObservations As IList(Of MonitoringVisitObservation)

    <DataMember()>
    Public Overridable Property MonitoringVisitObservations As IList(Of MonitoringVisitObservation)
        Get
            ' Same lazy pattern as the link collection, but the handler here stamps IDs instead of
            ' object references.
            If _MonitoringVisitObservations Is Nothing Then
                Dim newCollection As New FixupCollection(Of MonitoringVisitObservation)
                AddHandler newCollection.CollectionChanged, AddressOf FixupMonitoringVisitObservations
                _MonitoringVisitObservations = newCollection
            End If
            Return _MonitoringVisitObservations
        End Get
        Set(value As IList(Of MonitoringVisitObservation))
            If Not (_MonitoringVisitObservations Is value) Then
                Dim oldCollection As FixupCollection(Of MonitoringVisitObservation) = TryCast(_MonitoringVisitObservations, FixupCollection(Of MonitoringVisitObservation))
                If Not (oldCollection Is Nothing) Then
                    RemoveHandler oldCollection.CollectionChanged, AddressOf FixupMonitoringVisitObservations
                End If

                _MonitoringVisitObservations = value

                Dim newCollection = TryCast(value, FixupCollection(Of MonitoringVisitObservation))
                If Not (newCollection Is Nothing) Then
                    AddHandler newCollection.CollectionChanged, AddressOf FixupMonitoringVisitObservations
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' New observations take this visit's ID as it stands at the moment they are added. If the
    ''' visit is saved afterwards, observations added earlier keep the earlier ID value.
    ''' </summary>
    Private Sub FixupMonitoringVisitObservations(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each _item As MonitoringVisitObservation In e.NewItems
                _item.MonitoringVisitID = ID
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each _item As MonitoringVisitObservation In e.OldItems
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the service's list as it is, without attaching tasks, unlike GetMonitoringVisitByID
    ''' and GetMonitoringVisitByVendorID.
    ''' </summary>
    Public Shared Function GetMonitoringVisits(VendorID As Integer) As List(Of MonitoringVisit)
        Dim service As IVendorDataService = DataServicesFactory.GetVendorDataservice()
        Return service.GetMonitoringVisits(VendorID)
    End Function


    Public Shared Function GetViolations() As List(Of Violation)
        Dim service As IVendorDataService = DataServicesFactory.GetVendorDataservice()
        Return service.GetViolations(True)
    End Function

    Public Shared Function GetMonitoringVisitObservations(MonitoringVisitID As Integer) As List(Of MonitoringVisitObservation)
        Dim service As IVendorDataService = DataServicesFactory.GetVendorDataservice()
        Return service.GetMonitoringVisitObservationsByMonitoringVisit(MonitoringVisitID)
    End Function

    ''' <summary>
    ''' Loads one visit by ID and attaches its task through GetMonitorVisitTask. A visit that is
    ''' Nothing comes back as Nothing.
    ''' </summary>
    Public Shared Function GetMonitoringVisitByID(ByRef MonitoringVisitID As Integer) As MonitoringVisit
        Dim MonitoringVisit As MonitoringVisit = DataServicesFactory.GetVendorDataservice().GetMonitoringVisit(MonitoringVisitID)
        Return GetMonitorVisitTask(MonitoringVisit)
    End Function

    Public Shared Function GetMonitorVisitTask(_MonitoringVisit As MonitoringVisit) As MonitoringVisit
        If _MonitoringVisit IsNot Nothing Then
            ' Picks the first task visible to the logged-in user that has the same VendorID and
            ' task type ID 9, and leaves WICTask as Nothing when none matches. The match uses the
            ' vendor only, so a vendor with several visits gets the same task on each.
            _MonitoringVisit.WICTask = (From _Item In WICTask.GetTasksVisibleToUserByID(AppUser.LoggedInUser.ID) Where _Item.VendorID = _MonitoringVisit.VendorID AndAlso _Item.WICTaskTypeID = 9).Select(Function(_Item) _Item).FirstOrDefault
        End If
        Return _MonitoringVisit
    End Function

    Public Shared Function GetAppUser(AppUserID As Integer) As AppUser
        Return DataServicesFactory.GetSecurityDataservice.GetUser(AppUserID)
    End Function


    Public Shared Function Execute_VendorBatch_MonitoringVisitRoutineNotification() As Integer


        Dim service As IVendorDataService = DataServicesFactory.GetVendorDataservice()
        ' The service's integer result is returned unchanged.
        Return service.VendorBatch_MonitoringVisitRoutineNotification()
    End Function


    ''' <summary>
    ''' Closing this visit as a triggering event means saving it. Because Me is passed, the saved
    ''' values are copied back onto this same instance.
    ''' </summary>
    Public Sub Close() Implements IViolationTriggeringEvent.Close
        Save(Me)
    End Sub


    Public Sub SaveViolations(VendorViolations As List(Of VendorViolation))
        ' Each violation gets a new TriggeringEvent of type MonitoringVisit carrying this visit's
        ' ID before it is saved, so ID should already be the stored one.
        For Each Violation In VendorViolations
            Violation.TriggeringEvent = New TriggeringEvent
            Violation.TriggeringEvent.TriggeringEventTypeId = TriggeringEvent.TriggeringEventType.MonitoringVisit
            Violation.TriggeringEvent.TriggeringEventId = ID
            Violation = Violation.Save()
        Next
        'We have just saved assessed violations for this MonitoringVisit. Let's 
        'reset m_UnassessedVendorViolations so that it gets refreshed the next time 
        'it's used. 
        m_UnassessedVendorViolations = Nothing
    End Sub

    ''' <summary>
    ''' Queries the service on every call; nothing is cached, unlike UnassessedVendorViolations.
    ''' </summary>
    Public Function GetAssessedVendorViolations() As List(Of VendorViolation)
        Return VendorViolation.GetAssessedVendorViolationsForMonitorVisit(ID)
    End Function

    Public Function GetUnassessedVendorViolations() As List(Of VendorViolation)
        Return VendorViolation.GetUnassessedVendorViolationsForMonitorVisit(ID)
    End Function


    Public Sub DeleteUnassessedVendorViolations(VendorViolations As List(Of VendorViolation))
        ' Deletes by this visit's ID, then clears the cache so that the next read of
        ' UnassessedVendorViolations reloads from the service.
        VendorViolation.DeleteUnassessedVendorViolationsForMonitorVisit(ID)
        m_UnassessedVendorViolations = Nothing
    End Sub


    Public Function GetComments() As List(Of Comment)
        Dim _service As ICommonDataService = DataServicesFactory.GetCommonDataservice()
        ' CommentThreadID.Value throws InvalidOperationException when the visit has no comment
        ' thread, so a thread ID must be set first.
        Dim comments As List(Of Comment) = _service.GetComments(CommentThreadID.Value)
        Return comments
    End Function

    ''' <summary>
    ''' Together with TriggeringEventTypeId, this identifies the visit in the same way
    ''' SaveViolations stamps each violation's TriggeringEvent.
    ''' </summary>
    Public ReadOnly Property TriggeringEventId As Integer
        Get
            Return ID
        End Get
    End Property

    Public ReadOnly Property TriggeringEventTypeId As TriggeringEvent.TriggeringEventType
        Get
            Return TriggeringEvent.TriggeringEventType.MonitoringVisit
        End Get
    End Property

    ''' <summary>
    ''' Backing cache for UnassessedVendorViolations; Nothing means the next read queries the
    ''' service.
    ''' </summary>
    Private m_UnassessedVendorViolations As List(Of VendorViolation)

    Public ReadOnly Property UnassessedVendorViolations As List(Of VendorViolation)
        Get
            'Only retrieve VendorViolations if they haven't already been retrieved, and are 
            'not cached. This is similar to a lazy loaded EDM navigation property. 
            If m_UnassessedVendorViolations Is Nothing Then
                ' The cache is tied to the ID at first read. Only SaveViolations and
                ' DeleteUnassessedVendorViolations clear it.
                m_UnassessedVendorViolations = VendorViolation.GetUnassessedVendorViolationsForMonitorVisit(ID)
            End If
            Return m_UnassessedVendorViolations
        End Get
    End Property


#End Region
End Class
