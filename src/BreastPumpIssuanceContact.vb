' Models the issuance of a breast pump to an individual: product type, issuance reason, issue and
' return signatures, reservation, issue, follow-up and return dates, secondary contact details and
' a list of question answers. Setting ProductType, IssuanceReason or either signature also updates
' the matching ID property, each with its own rule for Nothing. The answer list loads lazily from
' the care plan data service. AddBreastPumpIssuanceAnswer and RemoveBreastPumpIssuanceAnswer edit
' that list in memory and track removed IDs, and SaveBreastPumpIssuanceAnswers then writes each
' answer, deletes the tracked IDs and clears them. The shared functions pass straight through to
' the care plan, certification and inventory services.
Imports Tormevo.Model.Lookup
Imports System.Collections.ObjectModel

<Runtime.Serialization.DataContract()>
Public Class BreastPumpIssuanceContact
    Inherits Contact

    ''' <summary>
    ''' IDs of answers removed since the last save, sent for deletion by
    ''' SaveBreastPumpIssuanceAnswers and then reset. It is not a data member, and
    ''' DataContractSerializer skips field initializers when it creates an object, so after
    ''' deserialization this can be Nothing; the methods that use it check for that.
    ''' </summary>
    Private m_RemovedBreastPumpIssuanceAnswerIDs As List(Of Integer) = New List(Of Integer)()

	<Runtime.Serialization.DataMember()>
	Public Property IndividualID As Integer

	<Runtime.Serialization.DataMember()>
	Public Property IssueSignatureID As Integer?

	<Runtime.Serialization.DataMember()>
	Public Property ReturnSignatureID As Integer?

	<Runtime.Serialization.DataMember()>
	Public Property ProductTypeID As Integer

	<Runtime.Serialization.DataMember()>
	Public Property BreastPumpIssuanceReasonID As Integer?

	<Runtime.Serialization.DataMember()>
	Public Property InventoryTransactionID As Integer

    <Runtime.Serialization.DataMember()>
    Public Property Individual As Individual

    <Runtime.Serialization.DataMember()>
    Public Property InventoryTransaction As InventoryTransaction

	<Runtime.Serialization.DataMember()>
	Public Property IssuanceCommentThreadID As Integer?

	''' <summary>
	''' Setting a type also copies its ID into ProductTypeID; setting Nothing clears the object but
	''' keeps the previous ProductTypeID.
	''' </summary>
	<Runtime.Serialization.DataMember()>
	Public Property ProductType() As ProductType
		Get
			Return m_ProductType
		End Get
		Set(ByVal value As ProductType)
            m_ProductType = value
            If value IsNot Nothing Then
                Me.ProductTypeID = value.ID
            End If
		End Set
	End Property
	Private m_ProductType As ProductType

	<Runtime.Serialization.DataMember()>
	Public Property IssuanceReason() As BreastPumpIssuanceReason
		Get

			' Resolves the reason from the configured list on first read and caches it. A Nothing
			' BreastPumpIssuanceReasonID compares to 0 as Nothing, which the If treats as False,
			' so both Nothing and 0 skip the lookup. For ID 4, the single configured reason with
			' ID 4 is cached, and Single throws if none or several match.
			If m_IssuanceReason Is Nothing AndAlso
			 Me.BreastPumpIssuanceReasonID <> 0 Then
            m_IssuanceReason = Configuration.Current.BreastPumpIssuanceReasons.Where(Function(_Item) _Item.ID = Me.BreastPumpIssuanceReasonID).Single()

            End If
            Return m_IssuanceReason
		End Get
		Set(ByVal value As BreastPumpIssuanceReason)
			m_IssuanceReason = value
			' Unlike ProductType, clearing the reason also clears the ID to Nothing, so the getter
			' will not reload the old reason.
			If value IsNot Nothing _
			 Then Me.BreastPumpIssuanceReasonID = New Global.System.Nullable(Of Integer)(value.ID) _
			 Else Me.BreastPumpIssuanceReasonID = CType(Nothing, Global.System.Nullable(Of Integer))
		End Set
	End Property
	Private m_IssuanceReason As BreastPumpIssuanceReason

	<Runtime.Serialization.DataMember()>
	Public Overridable Property FollowUpDate() As Global.System.Nullable(Of Date)
		Get
			Return m_FollowUpDate
		End Get
		Set(ByVal value As Global.System.Nullable(Of Date))
			m_FollowUpDate = value
		End Set
	End Property
	Private m_FollowUpDate As Global.System.Nullable(Of Date)

	<Runtime.Serialization.DataMember()>
	Public Property FollowUpCommentThreadID As Integer?

	<Runtime.Serialization.DataMember()>
	Public Overridable Property ActualReturnDate As Global.System.Nullable(Of Date)
		Get
			Return m_ActualReturnDate
		End Get
		Set(ByVal value As Global.System.Nullable(Of Date))
			m_ActualReturnDate = value
		End Set
	End Property
	Private m_ActualReturnDate As Global.System.Nullable(Of Date)

	<Runtime.Serialization.DataMember()>
	Public Property ReturnCommentThreadID As Integer?

	<Runtime.Serialization.DataMember()>
	Public Overridable Property ExpectedReturnDate As Global.System.Nullable(Of Date)
		Get
			Return m_ExpectedReturnDate
		End Get
		Set(ByVal value As Global.System.Nullable(Of Date))
			m_ExpectedReturnDate = value
		End Set
	End Property
	Private m_ExpectedReturnDate As Global.System.Nullable(Of Date)

	<Runtime.Serialization.DataMember()>
	Public Property SecondaryContactFirstName As String
		Get
			Return m_SecondaryContactFirstName
		End Get
		Set(ByVal value As String)
			m_SecondaryContactFirstName = value
		End Set
	End Property
	Private m_SecondaryContactFirstName As String

	<Runtime.Serialization.DataMember()>
	Public Property SecondaryContactMiddleName As String
		Get
			Return m_SecondaryContactMiddleName
		End Get
		Set(ByVal value As String)
			m_SecondaryContactMiddleName = value
		End Set
	End Property
	Private m_SecondaryContactMiddleName As String

	<Runtime.Serialization.DataMember()>
	Public Property SecondaryContactLastName As String
		Get
			Return m_SecondaryContactLastName
		End Get
		Set(ByVal value As String)
			m_SecondaryContactLastName = value
		End Set
	End Property
	Private m_SecondaryContactLastName As String

	<Runtime.Serialization.DataMember()>
	Public Property SecondaryContactPhoneNumber As String
		Get
			Return m_SecondaryContactPhoneNumber
		End Get
		Set(ByVal value As String)
			m_SecondaryContactPhoneNumber = value
		End Set
	End Property
	Private m_SecondaryContactPhoneNumber As String

	<Runtime.Serialization.DataMember()>
	Public Property ParticipantsDriveLicenseID As String
		Get
			Return m_ParticipantsDriveLicenseID
		End Get
		Set(ByVal value As String)
			m_ParticipantsDriveLicenseID = value
		End Set
	End Property
	Private m_ParticipantsDriveLicenseID As String

	<Runtime.Serialization.DataMember()>
	Public Overridable Property ReservedDate As Global.System.Nullable(Of Date)
		Get
			Return m_ReservedDate
		End Get
		Set(ByVal value As Global.System.Nullable(Of Date))
			m_ReservedDate = value
		End Set
	End Property
	Private m_ReservedDate As Global.System.Nullable(Of Date)

	<Runtime.Serialization.DataMember()>
	Public Overridable Property ReserveExpirationDate As Global.System.Nullable(Of Date)
		Get
			Return m_ReserveExpirationDate
		End Get
		Set(ByVal value As Global.System.Nullable(Of Date))
			m_ReserveExpirationDate = value
		End Set
	End Property
	Private m_ReserveExpirationDate As Global.System.Nullable(Of Date)

	<Runtime.Serialization.DataMember()>
	Public Overridable Property IssuedDate As Global.System.Nullable(Of Date)
		Get
			Return m_IssuedDate
		End Get
		Set(ByVal value As Global.System.Nullable(Of Date))
			m_IssuedDate = value
		End Set
	End Property
    Private m_IssuedDate As Global.System.Nullable(Of Date)

    <Runtime.Serialization.DataMember()>
    Public Property ReturnSignature() As Signature
        Get
            Return m_ReturnSignature
        End Get
        Set(ByVal value As Signature)
            m_ReturnSignature = value
            ' A Nothing signature clears ReturnSignatureID to Nothing.
            Me.ReturnSignatureID = If(value Is Nothing, CType(Nothing, Global.System.Nullable(Of Integer)), New Global.System.Nullable(Of Integer)(value.ID))
        End Set
    End Property
    Private m_ReturnSignature As Signature

    <Runtime.Serialization.DataMember()>
    Public Property IssueSignature() As Signature
        Get
            Return m_IssueSignature
        End Get
        Set(ByVal value As Signature)
            m_IssueSignature = value
            ' Unlike ReturnSignature, a Nothing value here sets IssueSignatureID to 0 rather than
            ' Nothing, so code testing HasValue still sees a value.
            Me.IssueSignatureID = New Global.System.Nullable(Of Integer)(If(value IsNot Nothing, value.ID, 0))
        End Set
    End Property
    Private m_IssueSignature As Signature

    ''' <summary>
    ''' Each read wraps the cached list in a new ReadOnlyCollection, which wraps rather than copies,
    ''' so a view taken earlier still reflects later adds and removes; the first read may trigger
    ''' the load below.
    ''' </summary>
    Public ReadOnly Property BreastPumpIssuanceAnswers As ReadOnlyCollection(Of BreastPumpIssuanceAnswer)
        Get
            Return New ReadOnlyCollection(Of BreastPumpIssuanceAnswer)(LocalBreastPumpIssuanceAnswers)
        End Get
    End Property

    Private Property LocalBreastPumpIssuanceAnswers As IList(Of BreastPumpIssuanceAnswer)
        Get
            If m_BreastPumpIssuanceAnswers Is Nothing Then
                ' An ID of 0 marks a contact not yet saved, so it starts with an empty list
                ' instead of querying. Otherwise the stored answers are fetched once and cached,
                ' and later changes in the store are not seen unless the setter replaces the list.
                If Me.ID = 0 Then
                    m_BreastPumpIssuanceAnswers = New List(Of BreastPumpIssuanceAnswer)()
                Else
                    m_BreastPumpIssuanceAnswers = DataServicesFactory.GetCarePlanDataService. _
                        GetBreastPumpIssuanceAnswers(Me.ID).ToList()
                End If
            End If

            Return m_BreastPumpIssuanceAnswers
        End Get
        Set(ByVal value As IList(Of BreastPumpIssuanceAnswer))
            m_BreastPumpIssuanceAnswers = value
        End Set
    End Property
    Private m_BreastPumpIssuanceAnswers As IList(Of BreastPumpIssuanceAnswer)

    <Runtime.Serialization.DataMember()>
    Public Overridable Property ManufacturerBatchInformation As String

    ''' <summary>
    ''' Attaches the answer to this contact and appends it without a duplicate check. Taking its ID
    ''' off the removed list cancels a pending delete: remove answer 7 and add it back, and the next
    ''' save stores 7 instead of deleting it.
    ''' </summary>
    Public Sub AddBreastPumpIssuanceAnswer(ByVal BreastPumpIssuanceAnswer As BreastPumpIssuanceAnswer)
        BreastPumpIssuanceAnswer.BreastPumpIssuanceContact = Me
        Me.LocalBreastPumpIssuanceAnswers.Add(BreastPumpIssuanceAnswer)
        If m_RemovedBreastPumpIssuanceAnswerIDs IsNot Nothing Then
            m_RemovedBreastPumpIssuanceAnswerIDs.Remove(BreastPumpIssuanceAnswer.ID)
        End If
    End Sub

    Public Sub RemoveBreastPumpIssuanceAnswer(ByVal BreastPumpIssuanceAnswer As BreastPumpIssuanceAnswer)
        ' Answers not in the current list are ignored, so removing twice records nothing new; the
        ' ID is recorded once for the delete that SaveBreastPumpIssuanceAnswers issues.
        If BreastPumpIssuanceAnswer IsNot Nothing AndAlso Me.BreastPumpIssuanceAnswers.Contains(BreastPumpIssuanceAnswer) Then
            Me.LocalBreastPumpIssuanceAnswers.Remove(BreastPumpIssuanceAnswer)

            If m_RemovedBreastPumpIssuanceAnswerIDs Is Nothing Then
                m_RemovedBreastPumpIssuanceAnswerIDs = New List(Of Integer)()
            End If

            If Not m_RemovedBreastPumpIssuanceAnswerIDs.Contains(BreastPumpIssuanceAnswer.ID) Then
                m_RemovedBreastPumpIssuanceAnswerIDs.Add(BreastPumpIssuanceAnswer.ID)
            End If
        End If
    End Sub

    Public Function GetCurrentlyReservedFamilyID() As Integer
        ' Looks up by the item on this contact's inventory transaction, so InventoryTransaction
        ' must be set or this throws.
        Return Tormevo.Model.InventoryTransaction.GetCurrentlyReservedFamilyID(Me.InventoryTransaction.ItemID)
    End Function

    ''' <summary>
    ''' These lookups hand their argument to the care plan data service and return its result
    ''' unchanged; they add no caching of their own.
    ''' </summary>
    Public Shared Function GetBreastPumpIssuanceContact(ByVal IndividualID As Integer) As IList(Of BreastPumpIssuanceContact)
        Return DataServicesFactory.GetCarePlanDataService().GetBreastPumpIssuanceContact(IndividualID)
    End Function

    Public Shared Function GetBreastPumpIssuanceContactByProductType(ByVal ProductTypeID As Integer) As IList(Of BreastPumpIssuanceContact)
        Return DataServicesFactory.GetCarePlanDataService().GetBreastPumpIssuanceContactByProductType(ProductTypeID)
    End Function

    Public Shared Function GetBreastPumpIssuanceContactReservationsByProductType(ByVal ProductTypeID As Integer, ByVal AsOfDate As Date) As IList(Of BreastPumpIssuanceContact)
        Return DataServicesFactory.GetCarePlanDataService().GetBreastPumpIssuanceContactReservationsByProductType(ProductTypeID, AsOfDate)
    End Function

    Public Shared Function GetBreastPumpIssuanceContactByInventoryTransactionID(TransactionID As Integer) As BreastPumpIssuanceContact
        Return DataServicesFactory.GetCarePlanDataService.GetBreastPumpIssuanceContactByInventoryTransactionID(TransactionID)
    End Function

    Public Shared Function GetBreastPumpIssuanceQuestionAnswer(ByVal QuestionAnswerID As Integer) As BreastPumpIssuanceQuestionAnswer
        Return DataServicesFactory.GetCarePlanDataService.GetBreastPumpIssuanceQuestionAnswer(QuestionAnswerID)
    End Function

    Public Shared Function GetBreastPumpIssuanceQuestions(Optional ByVal activeOnly As Boolean = False) As IList(Of BreastPumpIssuanceQuestion)
        Return DataServicesFactory.GetCarePlanDataService.GetBreastPumpIssuanceQuestions(activeOnly)
    End Function

    ''' <summary>
    ''' Saves this contact through the care plan service, passing IndividualID as a separate
    ''' argument rather than reading the IndividualID property, and returns whatever integer the
    ''' service gives back.
    ''' </summary>
    Public Function AddorUpdateBreastPumpIssuanceContact(ByVal IndividualID As Integer) As Integer
        Return DataServicesFactory.GetCarePlanDataService().AddOrUpdateBreastPumpIssuanceContact(Me, IndividualID)
    End Function

    ''' <summary>
    ''' Delegates entirely to Warehouse; nothing on this contact is read or changed.
    ''' </summary>
    Public Shared Sub AdjustMultiUserPumpInventory(ProductType As ProductType, ProductID As Integer)
        Warehouse.AdjustMultiUserPumpInventory(ProductType, ProductID)
    End Sub

    ''' <summary>
    ''' Answers must be added or removed before this runs, and they are written under this contact's
    ''' ID, so the contact itself needs its stored ID first. Reading BreastPumpIssuanceAnswers loads
    ''' the list if it was never touched.
    ''' </summary>
    Public Sub SaveBreastPumpIssuanceAnswers()

        For Each Answer As BreastPumpIssuanceAnswer In Me.BreastPumpIssuanceAnswers
            ' The question and option IDs are captured before the save because Answer is replaced
            ' below by the stored copy.
            Dim QuestionID As Integer = Answer.BreastPumpIssuanceQuestionID
            Dim QuestionAnswerID As Integer = Answer.BreastPumpIssuanceQuestionAnswerID
            ' The returned ID is written onto the list item, so a newly added answer keeps its
            ' stored ID after the save.
            Answer.ID = DataServicesFactory.GetCarePlanDataService.AddOrUpdateBreastPumpIssuanceAnswer(Me.ID, Answer)
            Dim SavedAnswerID As Integer = Answer.ID
            ' From here on, Answer is the stored answer with the saved ID, not the list item. If
            ' none comes back, the comparison below throws.
            Answer = DataServicesFactory.GetCarePlanDataService().GetBreastPumpIssuanceAnswers(Me.ID).FirstOrDefault(Function(_Item) _Item.ID = SavedAnswerID)

            ' If the stored row disagrees with what was in memory, the in-memory IDs win. With
            ' question 5 in memory and 4 stored, the row is rewritten to 5, then every answer
            ' option of question 4 and question 4 itself are removed. Or evaluates both sides,
            ' which is harmless here.
            If QuestionID <> Answer.BreastPumpIssuanceQuestionID Or QuestionAnswerID <> Answer.BreastPumpIssuanceQuestionAnswerID Then
                Dim OldQuestionId = Answer.BreastPumpIssuanceQuestionID
                Dim OldQuestionAnswerId = Answer.BreastPumpIssuanceQuestionAnswerID
                Answer.BreastPumpIssuanceQuestionID = QuestionID
                Answer.BreastPumpIssuanceQuestionAnswerID = QuestionAnswerID
                DataServicesFactory.GetCarePlanDataService.AddOrUpdateBreastPumpIssuanceAnswer(Me.ID, Answer)
                ' The old question's answer options are removed before the question itself.
                Dim Answers = DataServicesFactory.GetCarePlanDataService.GetBreastPumpIssuanceQuestionAnswersForQuestion(OldQuestionId)
                For Each QAnswer In Answers
                    DataServicesFactory.GetCarePlanDataService.RemoveBreastPumpIssuanceQuestionAnswer(QAnswer.ID)
                Next
                DataServicesFactory.GetCarePlanDataService.RemoveBreastPumpIssuanceQuestion(OldQuestionId)
            End If
        Next

        ' Deletes run only after every remaining answer is saved, and only when there is something
        ' to delete.
        If m_RemovedBreastPumpIssuanceAnswerIDs IsNot Nothing AndAlso m_RemovedBreastPumpIssuanceAnswerIDs.Count > 0 Then
            DataServicesFactory.GetCarePlanDataService.DeleteBreastPumpIssuanceAnswers(Me.ID, m_RemovedBreastPumpIssuanceAnswerIDs)
        End If

        ' Resetting the list keeps the next save from deleting the same IDs again.
        m_RemovedBreastPumpIssuanceAnswerIDs = New List(Of Integer)()
    End Sub

    ''' <summary>
    ''' Both certification checks go to the certification data service rather than the care plan
    ''' one.
    ''' </summary>
    Public Shared Function CheckCertification(IndividualID As Integer) As Boolean
        Return DataServicesFactory.GetCertificationDataService.IsIndividualCertified(IndividualID)
    End Function

    Public Shared Function GetActiveCertificationDetails(IndividualID As Integer) As CertificationDetail
        Return DataServicesFactory.GetCertificationDataService.GetActiveCertificationDetails(IndividualID)
    End Function

End Class
