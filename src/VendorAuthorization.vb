' Models one vendor authorization: its dates, status, foreign keys, steps, assessment answers and
' scanned documents. Assigning either VendorOperation or VendorOperationID updates the other, and
' a private flag stops the ID from being cleared while the ID setter is running. The steps
' collection is created lazily and stamps this record's ID onto each added step. Most shared
' methods get a data service from DataServicesFactory and pass the call on to it. The
' UpdateVendorAuthorizationStep overloads chain from a vendor to an authorization, then to an ID,
' then to a single step, and each returns a success flag and a message.
Imports System.Collections.Specialized
Imports System.Runtime.Serialization
Imports System.Web.UI.WebControls
Imports Tormevo.Framework
Imports Tormevo.Framework.Utilities

Partial Public Class VendorAuthorization
    Inherits ModelBase

    ''' <summary>
    ''' The constructor creates this list empty, so AddAssessmentAnswer works on a new instance, but
    ''' the AssessmentAnswers setter can replace it with any list, including Nothing.
    ''' </summary>
    Private m_AssessmentAnswers As List(Of AssessmentAnswer)
    ''' <summary>
    ''' True only while the VendorOperationID setter is running; FixupVendorOperation reads it so
    ''' that clearing the navigation object from inside that setter does not also clear the ID being
    ''' assigned.
    ''' </summary>
    Private _settingFK As Boolean
    Private m_VendorOperationID As Integer?
    Private m_ScannedDocuments As List(Of VendorAuthorizationToScannedDocument)
    Private m_VendorOperation As VendorOperation
    Private m_VendorAuthorizationSteps As ICollection(Of VendorAuthorizationStep)
    Private m_VendorAuthorizationStatus As Lookup.VendorAuthorizationStatus

    Public Sub New()
        m_AssessmentAnswers = New List(Of AssessmentAnswer)
        _settingFK = False
    End Sub

    Public Overridable Property ApplicationDate As Date

    Public Overridable Property EffectiveDate As Date?

    Public Overridable Property ExpirationDate As Date?

    Public Overridable Property VendorAuthorizationStatusID As Integer

    Public Overridable Property VendorID As Integer

    Public Overridable Property VendorOperationID As Integer?
        Get
            Return m_VendorOperationID
        End Get
        Set(value As Integer?)
            ' Example: VendorOperation has ID 5 and the ID is set to 7. The IDs differ, so
            ' VendorOperation becomes Nothing and its fixup runs, but _settingFK is True, so the
            ' ID is not nulled; then 7 is stored. The Finally block resets the flag even if a step
            ' throws.
            Try
                _settingFK = True
                ' Equals treats two Nothing values as equal, so assigning the current value,
                ' including Nothing over Nothing, changes nothing.
                If Not Equals(m_VendorOperationID, value) Then
                    If VendorOperation IsNot Nothing AndAlso Not Equals(VendorOperation.ID, value) Then
                        VendorOperation = Nothing
                    End If
                    m_VendorOperationID = value
                End If
            Finally
                _settingFK = False
            End Try
        End Set
    End Property

    Public Overridable Property VendorMonitoringVisitID As Integer?

    Public Overridable Property PriceSurveyID As Integer?

    Public Overridable Property InventorySurveyID As Integer?

    Public Overridable Property PriceSurveyAnalysisID As Integer?

    Public Overridable Property VendorBankingID As Integer?

    <DataMember()>
    Public Overridable Property SlotOverrideRequired As Boolean?

    <DataMember()>
    Public Overridable Property SlotOverrideAuthorized As Boolean?

    Public Property ScannedDocuments As IList(Of VendorAuthorizationToScannedDocument)
        Get
            ' The list is created on first read, so callers never get Nothing here while the field
            ' is unset.
            If m_ScannedDocuments Is Nothing Then m_ScannedDocuments = New List(Of VendorAuthorizationToScannedDocument)
            Return m_ScannedDocuments
        End Get
        Set(value As IList(Of VendorAuthorizationToScannedDocument))
            ' ToList copies the given items into a new list, so later changes to the caller's list
            ' are not seen by this object.
            m_ScannedDocuments = value.ToList()
        End Set
    End Property

    <DataMember()>
    Public Property AssessmentAnswers As List(Of AssessmentAnswer)
        Get
            Return m_AssessmentAnswers
        End Get
        Set(value As List(Of AssessmentAnswer))
            m_AssessmentAnswers = value
        End Set
    End Property

    Public ReadOnly Property IsApplicationReceivedCompleted As Boolean
        Get
            ' Returns False only when the status ID is 3 or 6 and the step whose system-defined
            ' step ID is 1 is missing or has no completing user; every other status returns True.
            ' Reading VendorAuthorizationSteps creates an empty collection if none exists, so an
            ' instance with no loaded steps returns False for those statuses.
            If VendorAuthorizationStatusID.IsIn(3, 6) Then
                Dim [step] = VendorAuthorizationSteps.Where(Function(_Item) _Item.SystemDefinedVendorAuthorizationStepID = 1).FirstOrDefault
                If [step] Is Nothing OrElse [step].CompletedByAppUserID.IsEmpty() Then : Return False : End If
            End If

            Return True
        End Get
    End Property

    Public Overridable Property VendorOperation As VendorOperation
        Get
            Return m_VendorOperation
        End Get
        Set(value As VendorOperation)
            ' Compares references, so assigning the same instance again skips the fixup.
            If Not m_VendorOperation Is value Then
                Dim previousValue As VendorOperation = m_VendorOperation
                m_VendorOperation = value
                FixupVendorOperation(previousValue)
            End If
        End Set
    End Property

    Public Overridable Property VendorAuthorizationSteps As ICollection(Of VendorAuthorizationStep)
        Get
            If m_VendorAuthorizationSteps Is Nothing Then
                ' Wiring CollectionChanged here makes every step added to the lazily created
                ' collection receive this authorization's ID.
                Dim newCollection As New FixupCollection(Of VendorAuthorizationStep)
                AddHandler newCollection.CollectionChanged, AddressOf FixupVendorAuthorizationSteps
                m_VendorAuthorizationSteps = newCollection
            End If
            Return m_VendorAuthorizationSteps
        End Get
        Set(value As ICollection(Of VendorAuthorizationStep))
            If Not m_VendorAuthorizationSteps Is value Then
                ' The handler is moved only when the old or new collection is a FixupCollection; a
                ' plain ICollection assigned here gets no ID stamping on later adds.
                Dim previousValue As FixupCollection(Of VendorAuthorizationStep) = TryCast(m_VendorAuthorizationSteps, FixupCollection(Of VendorAuthorizationStep))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupVendorAuthorizationSteps
                End If
                m_VendorAuthorizationSteps = value
                Dim newValue As FixupCollection(Of VendorAuthorizationStep) = TryCast(value, FixupCollection(Of VendorAuthorizationStep))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupVendorAuthorizationSteps
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' When an operation is attached, its ID is copied through the VendorOperationID setter. That
    ''' setter sees the IDs match and keeps the object: for example, attaching an operation with ID
    ''' 9 while the ID is Nothing stores 9. When the operation is detached outside the ID setter,
    ''' the ID is cleared.
    ''' </summary>
    Private Sub FixupVendorOperation(previousValue As VendorOperation)
        If VendorOperation IsNot Nothing Then
            If Not Equals(VendorOperationID, VendorOperation.ID) Then
                VendorOperationID = VendorOperation.ID
            End If
        ElseIf Not _settingFK Then
            VendorOperationID = Nothing
        End If
    End Sub

    Private Sub FixupVendorAuthorizationSteps(sender As Object, e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As VendorAuthorizationStep In e.NewItems
                ' Uses the ID this authorization holds at the moment the step is added; a later
                ' change to ID is not pushed to steps already in the collection.
                item.VendorAuthorizationID = ID
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As VendorAuthorizationStep In e.OldItems
            Next
        End If
    End Sub

    Public Sub InsertOrUpdateVendorOperation(VendorOperation As VendorOperation)

    End Sub

    Public Sub InsertOrUpdatePriceSurvey()

    End Sub

    Public Sub InsertOrUpdateBankingInformation()

    End Sub

    ''' <summary>
    ''' This and most shared methods below ask DataServicesFactory for a vendor data service on
    ''' every call and return its result directly, holding no state here.
    ''' </summary>
    Public Shared Function SaveScannedFileInformation(ScannedDocument As VendorAuthorizationToScannedDocument) As Integer
        Dim DataService = DataServicesFactory.GetVendorDataservice()
        Return DataService.SaveScannedFileInformation(ScannedDocument)
    End Function

    Public Shared Function CreateNewVendorAuthorization(VendorID As Integer, VendorOperationID As Integer, AssessmentAnswers As List(Of AssessmentAnswer), IsReAuthorization As Boolean, SlotOverrideRequired As Boolean, SlotOverrideAuthorized As Boolean, Address As Address) As VendorAuthorization
        Dim DataService = DataServicesFactory.GetVendorDataservice()
        Return DataService.CreateNewVendorAuthorization(VendorID, VendorOperationID, AssessmentAnswers, IsReAuthorization, SlotOverrideRequired, SlotOverrideAuthorized, Address)
    End Function

    Public Shared Function GetVendorAuthorization(VendorAuthorizationID As Integer) As VendorAuthorization
        Dim DataService = DataServicesFactory.GetVendorDataservice()
        Return DataService.GetVendorAuthorization(VendorAuthorizationID)
    End Function

    Public Shared Sub UpdateVendorAuthorization(VendorAuthorization As VendorAuthorization)
        Dim DataService = DataServicesFactory.GetVendorDataservice()
        DataService.UpdateVendorAuthorization(VendorAuthorization)
    End Sub

    Public Shared Function GetVendorAuthorizationHistory(VendorID As Integer) As List(Of VendorAuthorization)
        Dim DataService = DataServicesFactory.GetVendorDataservice()
        Return DataService.GetVendorAuthorizationHistory(VendorID)
    End Function

    Public Shared Function GetVendorAssessmentQuestions() As List(Of AssessmentQuestion)
        Dim DataService = DataServicesFactory.GetCertificationDataService()
        ' Uses the certification data service rather than the vendor one, passing Nothing, Nothing
        ' and 4, then orders the result with Queries.OrderAssessmentQuestions and materializes it
        ' into a new list.
        Dim AssessmentQuestions As List(Of AssessmentQuestion) = DataService.GetAssessmentQuestions(Nothing, Nothing, 4)
        Return Queries.OrderAssessmentQuestions(AssessmentQuestions).ToList()
    End Function

    Public Property VendorAuthorizationStatus As Lookup.VendorAuthorizationStatus
        Get
            ' A status ID of 0 means no status, so Nothing is returned. Otherwise Single needs
            ' exactly one configured status with that ID and throws if there are none or several.
            ' The resolved object is cached and is not looked up again if
            ' VendorAuthorizationStatusID is later set directly.
            If m_VendorAuthorizationStatus Is Nothing AndAlso VendorAuthorizationStatusID <> 0 Then
                m_VendorAuthorizationStatus = (From _Item In Configuration.Current.VendorAuthorizationStatuses Where _Item.ID = Me.VendorAuthorizationStatusID).Single
            End If
            Return m_VendorAuthorizationStatus
        End Get
        Set(value As Lookup.VendorAuthorizationStatus)
            ' Setting Nothing clears the cached object but keeps the ID, so the next read resolves
            ' it again from the ID.
            m_VendorAuthorizationStatus = value
            If value IsNot Nothing Then VendorAuthorizationStatusID = value.ID
        End Set
    End Property

    Public Overridable Sub AddScannedDocument(scannedDoc As VendorAuthorizationToScannedDocument)
        ' Sets the back reference before adding, so the document points at this authorization once
        ' it is in the list.
        scannedDoc.VendorAuthorization = Me
        ScannedDocuments.Add(scannedDoc)
    End Sub
    Public Sub RemoveScannedDocument(scannedDoc As VendorAuthorizationToScannedDocument)

        ' Calling Contains through the property creates the list if needed, so m_ScannedDocuments
        ' is not Nothing when Remove runs; a Nothing or absent document is ignored.
        If Not scannedDoc Is Nothing AndAlso Me.ScannedDocuments.Contains(scannedDoc) Then
            m_ScannedDocuments.Remove(scannedDoc)
        End If
    End Sub


    Public Shared Function GetVendorAuthorizationSteps(VendorAuthorizationID As Integer) As List(Of VendorAuthorizationStep)
        Dim DataService = DataServicesFactory.GetVendorDataservice()
        Return DataService.GetVendorAuthorizationSteps(VendorAuthorizationID)
    End Function

    Public Shared Function GetVendorAuthorizationStep(VendorAuthorizationStepID As Integer) As VendorAuthorizationStep
        Dim DataService = DataServicesFactory.GetVendorDataservice()
        Return DataService.GetVendorAuthorizationStep(VendorAuthorizationStepID)
    End Function

    Public Shared Function GetVendor(VendorID As Integer) As Vendor
        Dim DataService = DataServicesFactory.GetVendorDataservice()
        Return DataService.GetVendor(VendorID)
    End Function

    Public Shared Function BeginReauthorization(VendorID As Integer, CurrentExpirationDate As Date, Address As Address) As VendorAuthorization
        Dim DataService = DataServicesFactory.GetVendorDataservice()
        Return DataService.BeginReauthorization(VendorID, CurrentExpirationDate, Address)
    End Function

    Public Shared Function GetCurrentVendorAuthorization(VendorID As Integer) As VendorAuthorization
        Dim DataService = DataServicesFactory.GetVendorDataservice()
        Return DataService.GetCurrentVendorAuthorization(VendorID)
    End Function

    Public Sub AddAssessmentAnswer(AssessmentAnswer As AssessmentAnswer)
        ' Copies this authorization's current ID onto the answer; an answer added before the ID is
        ' set keeps the value held at that time.
        AssessmentAnswer.VendorAuthorizationID = Me.ID
        Me.AssessmentAnswers.Add(AssessmentAnswer)
    End Sub

    Public Shared Function UpdateVendorAuthorizationStep(Vendor As Vendor, AuthorizationStep As SystemVendorAuthorizationSteps, Optional Comment As String = Nothing) As Tuple(Of Boolean, String)
        If Vendor Is Nothing Then
            Return New Tuple(Of Boolean, String)(False, "The vendor for the vendor authorization step cannot be null.")
        End If

        ' Prefers a pending reauthorization over the current authorization, so the step is
        ' recorded against the newer record when both exist.
        If Vendor.ReauthorizationVendorAuthorization IsNot Nothing Then
            Return UpdateVendorAuthorizationStep(Vendor.ReauthorizationVendorAuthorization, AuthorizationStep, Comment)
        ElseIf Vendor.CurrentVendorAuthorization IsNot Nothing Then
            Return UpdateVendorAuthorizationStep(Vendor.CurrentVendorAuthorization, AuthorizationStep, Comment)
        Else
            Return New Tuple(Of Boolean, String)(False, "The vendor authorization for the vendor authorization step cannot be null.")
        End If
    End Function

    Public Shared Function UpdateVendorAuthorizationStep(VendorAuthorization As VendorAuthorization, AuthorizationStep As SystemVendorAuthorizationSteps, Optional Comment As String = Nothing) As Tuple(Of Boolean, String)
        If VendorAuthorization Is Nothing Then
            ' A missing authorization is passed on as a Nothing ID, so the failure message comes
            ' from the ID overload.
            Return UpdateVendorAuthorizationStep(CType(Nothing, Integer?), AuthorizationStep, Comment)
        Else
            Return UpdateVendorAuthorizationStep(VendorAuthorization.ID, AuthorizationStep, Comment)
        End If
    End Function

    Public Shared Function UpdateVendorAuthorizationStep(VendorAuthorizationID As Integer?, AuthorizationStep As SystemVendorAuthorizationSteps, Optional Comment As String = Nothing) As Tuple(Of Boolean, String)
        ' GetValueOrDefault(0) > 0 rejects Nothing, zero and negative IDs alike.
        If VendorAuthorizationID.GetValueOrDefault(0) > 0 Then
            Dim steps As List(Of VendorAuthorizationStep) = GetVendorAuthorizationSteps(VendorAuthorizationID.Value)
            ' Picks the first loaded step whose system-defined step ID equals the requested value;
            ' if none matches, Nothing is passed on and the step overload reports failure.
            Dim [step] As VendorAuthorizationStep = steps.Where(Function(_AuthStep As VendorAuthorizationStep) _AuthStep.SystemDefinedVendorAuthorizationStepID.HasValue AndAlso _AuthStep.SystemDefinedVendorAuthorizationStepID.Value = AuthorizationStep).FirstOrDefault
            Return UpdateVendorAuthorizationStep([step], Comment)
        Else
            Return New Tuple(Of Boolean, String)(False, "The vendor authorization id for the vendor authorization step cannot be null or zero.")
        End If
    End Function

    Public Shared Function UpdateVendorAuthorizationStep(VendorAuthorizationStep As VendorAuthorizationStep, Optional Comment As String = Nothing) As Tuple(Of Boolean, String)
        If VendorAuthorizationStep IsNot Nothing AndAlso VendorAuthorizationStep.ID > 0 Then
            ' The comment is always overwritten, even with Nothing, on every call.
            VendorAuthorizationStep.Comment = Comment
            ' The completing user and time are set only the first time, so later calls keep the
            ' original completer and timestamp.
            If Not VendorAuthorizationStep.CompletedByAppUserID.HasValue Then
                VendorAuthorizationStep.CompletedByAppUserID = AppUser.LoggedInUserID
                VendorAuthorizationStep.CompletedDatetime = TormevoDateTime.Now
            End If
            ' The step returned by the data service is discarded; success is reported once this
            ' call returns without throwing.
            Model.VendorAuthorizationStep.UpdateVendorAuthorizationStep(VendorAuthorizationStep)
            Return New Tuple(Of Boolean, String)(True, "The vendor authorization step saved successfully.")
        Else
            Return New Tuple(Of Boolean, String)(False, "The id for the vendor authorization cannot be null or zero.")
        End If
    End Function

End Class
