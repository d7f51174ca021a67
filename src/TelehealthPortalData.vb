''' <summary>
''' Serves two roles: an instance carries telehealth portal data grouped by section, and its shared
''' functions are thin pass-throughs to the family data service. Each shared function fetches the
''' service from DataServicesFactory.GetFamilyDataservice on every call and returns its result
''' unchanged, so loading, saving and empty-result handling happen in the service. Filled instances
''' come back from GetTelehealthPortalData and GetTelehealthPortalDataForIndividual for a given
''' TelehealthDataType. Most sections start as empty objects or lists, but
''' DiscussionCategoryTopicsList, ParticipantDemographics, CommMessages and CommDocuments start as
''' Nothing.
''' </summary>
Public Class TelehealthPortalData

    ''' <summary>
    ''' Initialized inline so a caller can write into this section without a null check; because the
    ''' property is settable, an assigned instance replaces this default.
    ''' </summary>
    Public Property FamilyDemographic As New TelehealthFamilyDemographic

    Public Property NewFamilyMembers As New List(Of TelehealthNewFamilyMember)

    Public Property DiscussionFreeFormTopic As New TelehealthApptDiscussionTopic
    ''' <summary>
    ''' No initializer, so this stays Nothing until it is assigned; check it before enumerating,
    ''' unlike the lists around it.
    ''' </summary>
    Public Property DiscussionCategoryTopicsList As List(Of String)

    Public Property FamilyAssessmentList As New List(Of TelehealthAssessmentQA)
    ''' <summary>
    ''' Defaults to the empty string rather than Nothing, so string operations on it work before any
    ''' value is set.
    ''' </summary>
    Public Property AnthroLabSourceText As String = ""

    Public Property DietHealthList As New List(Of TelehealthAssessmentQA)

    Public Property EcoSocialList As New List(Of TelehealthAssessmentQA)
    ''' <summary>
    ''' The eco-social and health sections each carry both a question-answer list and a record
    ''' object, while the family assessment and diet sections have only lists.
    ''' </summary>
    Public Property EcoSocialRecord As New TelehealthEcoSocial

    Public Property HealthInformationRecord As New TelehealthIndividualHealth
    Public Property HealthInformationList As New List(Of TelehealthAssessmentQA)


    ''' <summary>
    ''' These three lists have no initializer and start as Nothing, like
    ''' DiscussionCategoryTopicsList.
    ''' </summary>
    Public Property ParticipantDemographics As List(Of TelehealthAssessmentQA)
    Public Property CommMessages As List(Of TelehealthCommMessage)
    Public Property CommDocuments As List(Of TelehealthCommDocument)

    ''' <summary>
    ''' Returns whatever instance the data service builds for the family; this class adds no loading
    ''' logic of its own.
    ''' </summary>
    Public Shared Function GetTelehealthPortalData(FamilyID As Integer, DataType As TelehealthDataType) As TelehealthPortalData
        Return DataServicesFactory.GetFamilyDataservice.GetTelehealthPortalData(FamilyID, DataType)
    End Function

    ''' <summary>
    ''' Plural getters take a family ID and return lists; the singular getters below take the ID of
    ''' one message or document.
    ''' </summary>
    Public Shared Function GetTelehealthFamilyCommMessages(FamilyID As Integer) As List(Of TelehealthCommMessage)
        Return DataServicesFactory.GetFamilyDataservice.GetTelehealthFamilyCommMessages(FamilyID)
    End Function

    Public Shared Function GetTelehealthFamilyCommDocs(FamilyID As Integer) As List(Of TelehealthCommDocument)
        Return DataServicesFactory.GetFamilyDataservice.GetTelehealthFamilyCommDocs(FamilyID)
    End Function

    Public Shared Function GetTelehealthFamilyCommMessage(MessageId As Integer) As TelehealthCommMessage
        Return DataServicesFactory.GetFamilyDataservice.GetTelehealthFamilyCommMessage(MessageId)
    End Function

    Public Shared Function GetTelehealthFamilyCommDoc(DocumentId As Integer) As TelehealthCommDocument
        Return DataServicesFactory.GetFamilyDataservice.GetTelehealthFamilyCommDoc(DocumentId)
    End Function

    ''' <summary>
    ''' The Boolean comes straight from the service; there is no try block here, so any exception
    ''' the service throws reaches the caller.
    ''' </summary>
    Public Shared Function UpdateTelehealthFamilyCommDocument(Document As TelehealthCommDocument) As Boolean
        Return DataServicesFactory.GetFamilyDataservice.UpdateTelehealthFamilyCommDocument(Document)
    End Function

    Public Shared Function UpdateTelehealthFamilyCommMessage(Message As TelehealthCommMessage) As Boolean
        Return DataServicesFactory.GetFamilyDataservice.UpdateTelehealthFamilyCommMessage(Message)
    End Function

    ''' <summary>
    ''' Insert and Update are separate service calls, so the caller must know whether the document
    ''' or message already exists.
    ''' </summary>
    Public Shared Function InsertTelehealthFamilyCommDocument(Document As TelehealthCommDocument) As Boolean
        Return DataServicesFactory.GetFamilyDataservice.InsertTelehealthFamilyCommDocument(Document)
    End Function

    Public Shared Function InsertTelehealthFamilyCommMessage(Message As TelehealthCommMessage) As Boolean
        Return DataServicesFactory.GetFamilyDataservice.InsertTelehealthFamilyCommMessage(Message)
    End Function

    Public Shared Function GetTelehealthDocumentContent(DocId As Integer) As TelehealthDocumentContent
        Return DataServicesFactory.GetFamilyDataservice.GetTelehealthDocumentContent(DocId)
    End Function

    ''' <summary>
    ''' Returns an Integer from the service, unlike the Boolean inserts around it.
    ''' </summary>
    Public Shared Function InsertTelehealthDocumentContent(Content As TelehealthDocumentContent) As Integer
        Return DataServicesFactory.GetFamilyDataservice.InsertTelehealthDocumentContent(Content)
    End Function

    ''' <summary>
    ''' Availability checks come in four forms: family or individual, crossed with data or
    ''' documents, each with a TelehealthDataType.
    ''' </summary>
    Public Shared Function IsTelehealthDataAvailableForFamily(FamilyID As Integer, DataType As TelehealthDataType) As Boolean
        Return DataServicesFactory.GetFamilyDataservice.IsTelehealthDataAvailableForFamily(FamilyID, DataType)
    End Function

    Public Shared Function GetTelehealthPortalDocumentResultsForFamily(FamilyID As Integer, DataType As TelehealthDataType) As List(Of TelehealthDocumentResult)
        Return DataServicesFactory.GetFamilyDataservice.GetTelehealthPortalDocumentResultsForFamily(FamilyID, DataType)
    End Function

    ''' <summary>
    ''' Returns the raw document bytes exactly as the service supplies them.
    ''' </summary>
    Public Shared Function GetTelehealthPortalDocument(TelehealthDocumentID As Integer) As Byte()
        Return DataServicesFactory.GetFamilyDataservice.GetTelehealthPortalDocument(TelehealthDocumentID)
    End Function

    Public Shared Function GetTelehealthPortalDocumentResultsForIndividual(IndividualID As Integer, DataType As TelehealthDataType) As List(Of TelehealthDocumentResult)
        Return DataServicesFactory.GetFamilyDataservice.GetTelehealthPortalDocumentResultsForIndividual(IndividualID, DataType)
    End Function

    Public Shared Function IsTelehealthDocumentsAvailableForFamily(FamilyID As Integer, DataType As TelehealthDataType) As Boolean
        Return DataServicesFactory.GetFamilyDataservice.IsTelehealthDocumentsAvailableForFamily(FamilyID, DataType)
    End Function

    Public Shared Function IsTelehealthDataAvailableForIndividual(IndividualID As Integer, DataType As TelehealthDataType) As Boolean
        Return DataServicesFactory.GetFamilyDataservice.IsTelehealthDataAvailableForIndividual(IndividualID, DataType)
    End Function

    Public Shared Function IsTelehealthDocumentsAvailableForIndividual(IndividualID As Integer, DataType As TelehealthDataType) As Boolean
        Return DataServicesFactory.GetFamilyDataservice.IsTelehealthDocumentsAvailableForIndividual(IndividualID, DataType)
    End Function

    Public Shared Function GetTelehealthPortalDataForIndividual(IndividualID As Integer, DataType As TelehealthDataType) As TelehealthPortalData
        Return DataServicesFactory.GetFamilyDataservice.GetTelehealthPortalDataForIndividual(IndividualID, DataType)
    End Function

    Public Shared Function IsTelehealthSignatureAvailable(FamilyID As Integer, SignatureTypes As List(Of TelehealthSignatureType)) As Boolean
        Return DataServicesFactory.GetFamilyDataservice.IsTelehealthSignatureAvailable(FamilyID, SignatureTypes)
    End Function

    ''' <summary>
    ''' Wraps the single type in a one-element array, turns it into a List and calls the list
    ''' overload above, so both routes end in one service call.
    ''' </summary>
    Public Shared Function IsTelehealthSignatureAvailable(FamilyID As Integer, SignatureType As TelehealthSignatureType) As Boolean
        Return TelehealthPortalData.IsTelehealthSignatureAvailable(FamilyID, {SignatureType}.ToList())
    End Function

    Public Shared Function GetLatestTelehealthSignature(FamilyID As Integer, SignatureTypes As List(Of TelehealthSignatureType)) As TelehealthSignature
        Return DataServicesFactory.GetFamilyDataservice.GetLatestTelehealthSignature(FamilyID, SignatureTypes)
    End Function

    ''' <summary>
    ''' Unlike the IsTelehealthSignatureAvailable overload, this calls the service directly instead
    ''' of going through the list overload; both reach the same service method with a one-element
    ''' list.
    ''' </summary>
    Public Shared Function GetLatestTelehealthSignature(FamilyID As Integer, SignatureType As TelehealthSignatureType) As TelehealthSignature
        Return DataServicesFactory.GetFamilyDataservice.GetLatestTelehealthSignature(FamilyID, {SignatureType}.ToList())
    End Function

    Public Shared Function GetTelehealthUserList(Criteria As TelehealthUserSearchCriteria) As List(Of TelehealthUser)
        Return DataServicesFactory.GetFamilyDataservice.GetTelehealthUserList(Criteria)
    End Function

    Public Shared Function UpdateTelehealthUserList(SelectedUserList As List(Of TelehealthUser)) As Boolean
        Return DataServicesFactory.GetFamilyDataservice.UpdateTelehealthUserList(SelectedUserList)
    End Function

    ''' <summary>
    ''' Passes the document metadata and the PDF bytes together, so the service receives both in a
    ''' single call.
    ''' </summary>
    Public Shared Function InsertTelehealthDocumentList(Selected As TelehealthCommDocument, ContentPdf As Byte()) As Boolean
        Return DataServicesFactory.GetFamilyDataservice.InsertTelehealthDocumentList(Selected, ContentPdf)
    End Function

    Public Shared Function IsFamilyInPortalDashboard(FamilyID As Integer) As Boolean
        Return DataServicesFactory.GetFamilyDataservice.IsFamilyInPortalDashboard(FamilyID)
    End Function

    ''' <summary>
    ''' Direction is an Integer forwarded as is; its meaning is defined by the service. Results are
    ''' TelehealthCommSearchResult rows for the clinics in ClinicIDList.
    ''' </summary>
    Public Shared Function GetTelehealthCommDocByLocation(ClinicIDList As List(Of Integer), Direction As Integer) As List(Of TelehealthCommSearchResult)
        Return DataServicesFactory.GetFamilyDataservice.GetTelehealthCommDocByLocation(ClinicIDList, Direction)
    End Function

    ''' <summary>
    ''' Same inputs and row type as the document search above, but for messages.
    ''' </summary>
    Public Shared Function GetTelehealthCommMessageByLocation(ClinicIDList As List(Of Integer), Direction As Integer) As List(Of TelehealthCommSearchResult)
        Return DataServicesFactory.GetFamilyDataservice.GetTelehealthCommMessageByLocation(ClinicIDList, Direction)
    End Function

    Public Shared Function InsertTelehealthGoogleMeetLink(SelectedLink As TelehealthMeetingLink) As Boolean
        Return DataServicesFactory.GetFamilyDataservice.InsertTelehealthGoogleMeetLink(SelectedLink)
    End Function

    ''' <summary>
    ''' Returns the link as a String; what comes back for an appointment with no stored link depends
    ''' on the service.
    ''' </summary>
    Public Shared Function GetTelehealthGoogleMeetLink(AppointmentID As Integer) As String
        Return DataServicesFactory.GetFamilyDataservice.GetTelehealthGoogleMeetLink(AppointmentID)
    End Function

End Class
