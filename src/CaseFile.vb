' Models a case file and the records linked to it. Field-backed data-contract properties hold its
' identity, dates, family, user and closing details, next to navigation properties for the related
' Family and AppUser. Lazily created collections hold its investigations, appeals, sanctions, fair
' hearings and scanned documents, and no collection getter returns Nothing, so callers can add to
' them at once. Shared functions create, fetch, search, close and save through the family data
' service, except the sanction fine, which goes to the finance data service. Scanned documents are
' attached and detached through AddScannedDocument and RemoveScannedDocument.
Imports System.Runtime.Serialization

<DataContract()>
Partial Public Class CaseFile
   Inherits ModelBase

   Private _WICID As String
   <DataMember()>
   Public Overridable Property WICID As String
      Get
         Return _WICID
      End Get
      Set(ByVal value As String)
         _WICID = value
      End Set
   End Property

   Private _ParticipantID As Integer?
   <DataMember()>
   Public Overridable Property ParticipantID As Integer?
      Get
         Return _ParticipantID
      End Get
      Set(ByVal value As Integer?)
         _ParticipantID = value
      End Set
   End Property

   Private _AppUserID As Integer?
   <DataMember()>
   Public Overridable Property AppUserID As Integer?
      Get
         Return _AppUserID
      End Get
      Set(ByVal value As Integer?)
         _AppUserID = value
      End Set
   End Property

   Private _CaseFileNumber As String
   <DataMember()>
   Public Overridable Property CaseFileNumber As String
      Get
         Return _CaseFileNumber
      End Get
      Set(ByVal value As String)
         _CaseFileNumber = value
      End Set
   End Property

   Private _DateOpened As Date
   <DataMember()>
   Public Overridable Property DateOpened As Date
      Get
         Return _DateOpened
      End Get
      Set(ByVal value As Date)
         _DateOpened = value
      End Set
   End Property

   ''' <summary>
   ''' This date is nullable, unlike DateOpened, so a file can exist without a closing date.
   ''' </summary>
   Private _DateClosed As Date?
   <DataMember()>
   Public Overridable Property DateClosed As Date?
      Get
         Return _DateClosed
      End Get
      Set(ByVal value As Date?)
         _DateClosed = value
      End Set
   End Property

   Private _CommentThreadID As Integer?
   <DataMember()>
   Public Overridable Property CommentThreadID As Integer?
      Get
         Return _CommentThreadID
      End Get
      Set(ByVal value As Integer?)
         _CommentThreadID = value
      End Set
   End Property

   Private _FamilyID As Integer?
   <DataMember()>
   Public Overridable Property FamilyID As Integer?
      Get
         Return _FamilyID
      End Get
      Set(ByVal value As Integer?)
         ' The setter acts only on a real change. If a Family object is loaded and its ID differs
         ' from the new value, Family is cleared so the object and the ID cannot disagree. For
         ' example, with Family.ID 5, setting FamilyID to 7 drops Family, while setting 7 after
         ' assigning a Family whose ID is 7 keeps it. Setting Nothing clears any loaded Family.
         If Not Object.Equals(_FamilyID, value) Then
            If Family IsNot Nothing AndAlso Not Object.Equals(Family.ID, value) Then
               Family = Nothing
            End If
            _FamilyID = value
         End If
      End Set
   End Property

   ''' <summary>
   ''' The list is created empty on first read, so Add, Contains and Remove never meet Nothing.
   ''' </summary>
   Private m_ScannedDocuments As IList(Of CaseFileToScannedDocument)
   <DataMember()>
   Public Property ScannedDocuments As IList(Of CaseFileToScannedDocument)
      Get
         If m_ScannedDocuments Is Nothing Then
            m_ScannedDocuments = New List(Of CaseFileToScannedDocument)
         End If
         Return m_ScannedDocuments
      End Get
      Private Set(ByVal value As IList(Of CaseFileToScannedDocument))
         m_ScannedDocuments = value.ToList
      End Set
   End Property

   Private _CivilRightsIndicator As Boolean?
   <DataMember()>
   Public Overridable Property CivilRightsIndicator As Boolean?
      Get
         Return _CivilRightsIndicator
      End Get
      Set(ByVal value As Boolean?)
         _CivilRightsIndicator = value
      End Set
   End Property

   Private _FinalComments As String
   <DataMember()>
   Public Overridable Property FinalComments As String
      Get
         Return _FinalComments
      End Get
      Set(ByVal value As String)
         _FinalComments = value
      End Set
   End Property

   ''' <summary>
   ''' Nothing or 0 means no final assessment, and CaseFileFinalAssessment then returns Nothing
   ''' without a lookup.
   ''' </summary>
   Private _lkCaseFileFinalAssessmentID As Integer?
   <DataMember()>
   Public Overridable Property lkCaseFileFinalAssessmentID As Integer?
      Get
         Return _lkCaseFileFinalAssessmentID
      End Get
      Set(ByVal value As Integer?)
         _lkCaseFileFinalAssessmentID = value
      End Set
   End Property

   ''' <summary>
   ''' The assessment is cached on first read from Configuration.Current. Single throws unless
   ''' exactly one configured assessment has the ID, and a later direct change to the ID does not
   ''' refresh the cache.
   ''' </summary>
   Private m_CaseFileFinalAssessment As Lookup.CaseFileFinalAssessment
   Public Property CaseFileFinalAssessment As Lookup.CaseFileFinalAssessment
      Get
         If m_CaseFileFinalAssessment Is Nothing AndAlso lkCaseFileFinalAssessmentID <> 0 Then
            m_CaseFileFinalAssessment = Configuration.Current.CaseFileFinalAssessments.Where(Function(_Item) _Item.ID = lkCaseFileFinalAssessmentID).Single
         End If
         Return m_CaseFileFinalAssessment
      End Get
      Set(ByVal value As Lookup.CaseFileFinalAssessment)
         ' A Nothing value throws, since its ID is copied into lkCaseFileFinalAssessmentID.
         m_CaseFileFinalAssessment = value
         lkCaseFileFinalAssessmentID = value.ID
      End Set
   End Property

   Private _Family As Family
   <DataMember()>
   Public Overridable Property Family As Family
      Get
         Return _Family
      End Get
      Set(ByVal value As Family)
         ' This setter only stores the reference and never touches FamilyID, so the two can differ
         ' until FamilyID is set.
         If _Family IsNot value Then
            _Family = value
         End If
      End Set
   End Property

   Private _AppUser As AppUser
   <DataMember()>
   Public Overridable Property AppUser As AppUser
      Get
         Return _AppUser
      End Get
      Set(ByVal value As AppUser)
         If _AppUser IsNot value Then
            _AppUser = value
         End If
      End Set
   End Property

   ''' <summary>
   ''' Each child collection is created as an empty FixupCollection on first read, so its getter
   ''' never returns Nothing. The setter replaces the collection only when a different instance is
   ''' given.
   ''' </summary>
   Private _CaseInvestigations As ICollection(Of CaseInvestigation)
   <DataMember()>
   Public Overridable Property CaseInvestigations As ICollection(Of CaseInvestigation)
      Get
         If _CaseInvestigations Is Nothing Then
            Dim newCollection As New FixupCollection(Of CaseInvestigation)
            _CaseInvestigations = newCollection
         End If
         Return _CaseInvestigations
      End Get
      Set(ByVal value As ICollection(Of CaseInvestigation))
         If _CaseInvestigations IsNot value Then
            _CaseInvestigations = value
         End If
      End Set
   End Property

   Private _CaseAppeals As ICollection(Of CaseAppeal)
   <DataMember()>
   Public Overridable Property CaseAppeals As ICollection(Of CaseAppeal)
      Get
         If _CaseAppeals Is Nothing Then
            Dim newCollection As New FixupCollection(Of CaseAppeal)
            _CaseAppeals = newCollection
         End If
         Return _CaseAppeals
      End Get
      Set(ByVal value As ICollection(Of CaseAppeal))
         If _CaseAppeals IsNot value Then
            _CaseAppeals = value
         End If
      End Set
   End Property

   Private _CaseSanctions As ICollection(Of CaseSanction)
   <DataMember()>
   Public Overridable Property CaseSanctions As ICollection(Of CaseSanction)
      Get
         If _CaseSanctions Is Nothing Then
            Dim newCollection As New FixupCollection(Of CaseSanction)
            _CaseSanctions = newCollection
         End If
         Return _CaseSanctions
      End Get
      Set(ByVal value As ICollection(Of CaseSanction))
         If _CaseSanctions IsNot value Then
            _CaseSanctions = value
         End If
      End Set
   End Property

   Private _CaseFairHearings As ICollection(Of CaseFairHearing)
   <DataMember()>
   Public Overridable Property CaseFairHearings As ICollection(Of CaseFairHearing)
      Get
         If _CaseFairHearings Is Nothing Then
            Dim newCollection As New FixupCollection(Of CaseFairHearing)
            _CaseFairHearings = newCollection
         End If
         Return _CaseFairHearings
      End Get
      Set(ByVal value As ICollection(Of CaseFairHearing))
         If _CaseFairHearings IsNot value Then
            _CaseFairHearings = value
         End If
      End Set
   End Property

   Public Shared Function GetCaseFile(ByVal ID As Integer) As CaseFile
       Return DataServicesFactory.GetFamilyDataservice.GetCaseFile(ID)
   End Function

   Public Shared Function CreateCaseFile(ByVal StaffID As Integer) As CaseFile
      Return DataServicesFactory.GetFamilyDataservice.CreateStaffCaseFile(StaffID)
   End Function

   ''' <summary>
   ''' The WIC ID is upper-cased before it is sent, so input that differs only in case makes the
   ''' same request, and a Nothing WICID throws at ToUpper. This overload is told apart from the
   ''' staff version by parameter type, so an Integer argument picks the other one.
   ''' </summary>
   Public Shared Function CreateCaseFile(ByVal WICID As String) As CaseFile
      Return DataServicesFactory.GetFamilyDataservice.CreateWICCaseFile(WICID.ToUpper)
   End Function

   ''' <summary>
   ''' Every filter is passed unchanged to the service, so how Nothing or empty filters are treated
   ''' is decided there.
   ''' </summary>
   Public Shared Function GetCaseFiles(ByVal CaseFileNumber As String,
                                       ByVal CaseFileCreateDate As Date?,
                                       ByVal CaseFileStatus As String,
                                       ByVal WICID As String,
                                       ByVal SelectedStaff As Integer?) As List(Of CaseFile)
      Return DataServicesFactory.GetFamilyDataservice.GetCaseFiles(CaseFileNumber, CaseFileCreateDate, CaseFileStatus, WICID, SelectedStaff)
   End Function

   ''' <summary>
   ''' The case file number is upper-cased before sending, so a Nothing number throws. The Boolean
   ''' result comes straight from CloseCaseFile.
   ''' </summary>
   Public Shared Function CloseFile(ByVal CaseFileNumber As String, ByVal CaseFileFinalAssessmentID As Integer, ByVal Comments As String) As Boolean
      Return DataServicesFactory.GetFamilyDataservice.CloseCaseFile(CaseFileNumber.ToUpper, CaseFileFinalAssessmentID, Comments)
   End Function

   ''' <summary>
   ''' Calls GetFinanceDataService with the family ID and case number as given; the integer returned
   ''' is whatever SaveFamilySanction yields.
   ''' </summary>
   Public Shared Function SaveFamilySanctionFine(ByVal FamilyID As Integer, ByVal CaseNumber As String, ByVal SanctionAmount As Decimal, ByVal SanctionDate As Date) As Integer

      Return DataServicesFactory.GetFinanceDataService.SaveFamilySanction(FamilyID, CaseNumber, SanctionAmount, SanctionDate)

   End Function

    'Scanned Documents

    ''' <summary>
    ''' Add a ScannedDocument to this CaseFile
    ''' </summary>
    ''' <param name="scannedDoc"></param>
    ''' <remarks>We have to wire this up manually so the CaseFileID is set and audits are created properly</remarks>
    Public Overridable Sub AddScannedDocument(ByVal scannedDoc As CaseFileToScannedDocument)
        ' Stamps the owning file's ID on the document before adding it. A Nothing document throws
        ' on this line, and nothing stops the same document from being added twice.
        scannedDoc.CaseFileID = ID
        ScannedDocuments.Add(scannedDoc)
    End Sub

    ''' <summary>
    ''' Remove a ScannedDocument from this CaseFile
    ''' </summary>
    ''' <param name="scannedDoc"></param>
    ''' <remarks>We have to wire this up manually so audits are created properly</remarks>
    Public Sub RemoveScannedDocument(ByVal scannedDoc As CaseFileToScannedDocument)
        ' Reading ScannedDocuments first makes sure the backing list exists, so the removal
        ' through m_ScannedDocuments cannot hit Nothing. A Nothing or absent document is ignored,
        ' and the removed document keeps its CaseFileID.
        If scannedDoc IsNot Nothing AndAlso ScannedDocuments.Contains(scannedDoc) Then
            m_ScannedDocuments.Remove(scannedDoc)
        End If
    End Sub

    ''' <summary>
    ''' Saves one scanned document record through the family data service and returns its integer
    ''' result; the document does not have to be in this file's list.
    ''' </summary>
    Public Shared Function SaveScannedFileInformation(ByVal ScannedDocument As CaseFileToScannedDocument) As Integer
        Dim _DataService As IFamilyDataService = DataServicesFactory.GetFamilyDataservice

        Return _DataService.SaveCaseFileScannedFileInformation(ScannedDocument)
    End Function

End Class
