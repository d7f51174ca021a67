' Holds one customer service issue as a serializable model whose related party, assignment and
' lookup objects are loaded on first read from their ID properties and then cached in private
' fields. Parties and the assignment come from the vendor data service, while status, type and
' resolution type are picked from the lists in Configuration.Current. Scanned documents sit in a
' list created on demand, and AddScannedDocument points each new document back at this issue. The
' shared methods get a data service from DataServicesFactory and forward to it, giving callers one
' place to save, fetch, search and count issues and to read related reference data. Once a related
' object is cached it is returned as is, so changing only its ID property does not replace it.
Imports System.Runtime.Serialization
Imports Tormevo.Model.Lookup
Imports Tormevo.Framework.Extensions

''' <summary>
''' Only members marked DataMember are serialized, so the three lookup-object properties near the
''' end travel only as their ID properties. The party and assignment properties are marked, so
''' serializing reads their getters, which can fetch from the data service for any ID that is set
''' but not yet loaded.
''' </summary>
<DataContract()> _
Public Class CustomerServiceIssue
    Inherits ModelBase

    ''' <summary>
    ''' Read by the three Fixup methods to decide whether a missing related object should clear its
    ''' ID; in this class it is only ever assigned False.
    ''' </summary>
    Private _settingFK As Boolean
    ''' <summary>
    ''' Backing list for ScannedDocuments; it can be Nothing until the getter, the private setter or
    ''' ClearModelFields fills it.
    ''' </summary>
    Private m_ScannedDocuments As List(Of CustomerServiceIssueToScannedDocument)
    ''' <summary>
    ''' Caches for the lookup objects resolved from Configuration.Current; once filled they are
    ''' returned as is, even if the matching ID property is changed later.
    ''' </summary>
    Private m_CustomerServiceIssueStatus As Lookup.CustomerServiceIssueStatus
    Private m_CustomerServiceIssueType As Lookup.CustomerServiceIssueType
    Private m_CustomerServiceIssueResolutionType As Lookup.CustomerServiceIssueResolutionType

    Public Sub New()
        _settingFK = False
    End Sub

    ''' <summary> Gets or sets CustomerServieIssueRelatedID.</summary>
    <DataMember()> _
    Public Overridable Property CustomerServieIssueRelatedID As Nullable(Of Integer)
        Get
            Return _CustomerServieIssueRelatedID
        End Get
        Set(value As Nullable(Of Integer))
            _CustomerServieIssueRelatedID = value
        End Set
    End Property
    Private _CustomerServieIssueRelatedID As Nullable(Of Integer)

    ''' <summary> Gets or sets PointInsightIssueID.</summary>
    <DataMember()> _
    Public Overridable Property PointInsightIssueID As Nullable(Of Integer)
        Get
            Return _PointInsightIssueID
        End Get
        Set(value As Nullable(Of Integer))
            _PointInsightIssueID = value
        End Set
    End Property
    Private _PointInsightIssueID As Nullable(Of Integer)

    ''' <summary> Gets or sets IssueCreatedDate. </summary>
    <DataMember()> _
    Public Overridable Property IssueCreatedDate As Date
        Get
            Return Me._IssueCreatedDate
        End Get
        Set(value As Date)
            Me._IssueCreatedDate = value
        End Set
    End Property
    Private _IssueCreatedDate As Date

    ''' <summary> Gets or sets IncidentDate. </summary>
    <DataMember()> _
    Public Overridable Property IncidentDate As Date
        Get
            Return Me._IncidentDate
        End Get
        Set(value As Date)
            Me._IncidentDate = value
        End Set
    End Property
    Private _IncidentDate As Date

    ''' <summary> Gets or sets TargetResolutionDate.</summary>
    <DataMember()> _
    Public Overridable Property TargetResolutionDate As Nullable(Of DateTime)
        Get
            Return Me._TargetResolutionDate
        End Get
        Set(value As Nullable(Of DateTime))
            Me._TargetResolutionDate = value
        End Set
    End Property
    Private _TargetResolutionDate As Nullable(Of DateTime)

    ''' <summary> Gets or sets ResolutionDate.</summary>
    <DataMember()> _
    Public Overridable Property ResolutionDate As Nullable(Of DateTime)
        Get
            Return Me._ResolutionDate
        End Get
        Set(value As Nullable(Of DateTime))
            Me._ResolutionDate = value
        End Set
    End Property
    Private _ResolutionDate As Nullable(Of DateTime)

    ''' <summary> Gets or sets ctWICTaskPriorityLevelID.</summary>
    <DataMember()> _
    Public Overridable Property ctWICTaskPriorityLevelID As Nullable(Of Integer)
        Get
            Return Me._ctWICTaskPriorityLevelID
        End Get
        Set(value As Nullable(Of Integer))
            Me._ctWICTaskPriorityLevelID = value
        End Set
    End Property
    Private _ctWICTaskPriorityLevelID As Nullable(Of Integer)


    ''' <summary> Gets or sets lkCustomerServiceIssueResolutionTypeID.</summary>
    <DataMember()> _
    Public Overridable Property lkCustomerServiceIssueResolutionTypeID As Nullable(Of Integer)
        Get
            Return Me._lkCustomerServiceIssueResolutionTypeID
        End Get
        Set(value As Nullable(Of Integer))
            Me._lkCustomerServiceIssueResolutionTypeID = value
        End Set
    End Property
    Private _lkCustomerServiceIssueResolutionTypeID As Nullable(Of Integer)

    ''' <summary> Gets or sets lkCustomerServiceIssueTypeID.</summary>
    <DataMember()> _
    Public Overridable Property lkCustomerServiceIssueTypeID As Integer
        Get
            Return Me._lkCustomerServiceIssueTypeID
        End Get
        Set(value As Integer)
            Me._lkCustomerServiceIssueTypeID = value
        End Set
    End Property
    Private _lkCustomerServiceIssueTypeID As Integer


    ''' <summary> Gets or sets ctCustomerServiceIssueStatusID.</summary>
    <DataMember()> _
    Public Overridable Property ctCustomerServiceIssueStatusID As Integer
        Get
            Return Me._ctCustomerServiceIssueStatusID
        End Get
        Set(value As Integer)
            Me._ctCustomerServiceIssueStatusID = value
        End Set
    End Property
    Private _ctCustomerServiceIssueStatusID As Integer

    ''' <summary> Gets or sets IsConfidential.</summary>
    <DataMember()> _
    Public Overridable Property IsConfidential As Boolean
        Get
            Return Me._IsConfidential
        End Get
        Set(value As Boolean)
            Me._IsConfidential = value
        End Set
    End Property
    Private _IsConfidential As Boolean

    ''' <summary> Gets or sets CreateCaseFile.</summary>
    <DataMember()> _
    Public Overridable Property CreateCaseFile As Boolean
        Get
            Return Me._CreateCaseFile
        End Get
        Set(value As Boolean)
            Me._CreateCaseFile = value
        End Set
    End Property
    Private _CreateCaseFile As Boolean

    ''' <summary> Gets or sets ReportedByAnonymous.</summary>
    <DataMember()> _
    Public Overridable Property ReportedByAnonymous As Boolean
        Get
            Return Me._ReportedByAnonymous
        End Get
        Set(value As Boolean)
            Me._ReportedByAnonymous = value
        End Set
    End Property
    Private _ReportedByAnonymous As Boolean


    ''' <summary> Gets or sets Description.</summary>
    <DataMember()> _
    Public Overridable Property Description As String
        Get
            Return Me._Description
        End Get
        Set(value As String)
            Me._Description = value
        End Set
    End Property
    Private _Description As String

    ''' <summary> Gets or sets IsCivilRightsIssue.</summary>
    <DataMember()> _
    Public Overridable Property IsCivilRightsIssue As Boolean
        Get
            Return Me._IsCivilRightsIssue
        End Get
        Set(value As Boolean)
            Me._IsCivilRightsIssue = value
        End Set
    End Property
    Private _IsCivilRightsIssue As Boolean

    ''' <summary> Gets or sets CommentThreadID.</summary>
    <DataMember()> _
    Public Overridable Property CommentThreadID As Nullable(Of Integer)
        Get
            Return Me._CommentThreadID
        End Get
        Set(value As Nullable(Of Integer))
            Me._CommentThreadID = value
        End Set
    End Property
    Private _CommentThreadID As Nullable(Of Integer)


    ''' <summary> Gets or sets InvestigationID </summary>
    <DataMember()> _
    Public Overridable Property InvestigationID As Nullable(Of Integer)
        Get
            Return Me._InvestigationID
        End Get
        Set(value As Nullable(Of Integer))
            Me._InvestigationID = value
        End Set
    End Property
    Private _InvestigationID As Nullable(Of Integer)


    ''' <summary> Complainer Party Identifier </summary>
    <DataMember()> _
    Public Overridable Property CustomerServiceIssuePartyComplainerID As Nullable(Of Integer)

    ''' <summary> Complainee Party Identifier </summary>
    <DataMember()> _
    Public Overridable Property CustomerServiceIssuePartyComplainteeID As Nullable(Of Integer)

    ''' <summary> Complainer Party </summary>
    <DataMember()> _
    Public Overridable Property CustomerServiceIssueComplainer As CustomerServiceIssueParty
        Get
            ' The first read with an ID set and nothing cached fetches the party through the
            ' shared GetCustomerServiceIssuePartyByID. If that fetch returns Nothing, the next
            ' read fetches again. The setter leaves the ID alone, so assigning Nothing while the
            ' ID has a value makes the next read fetch again, and assigning a party does not
            ' change CustomerServiceIssuePartyComplainerID.
            If CustomerServiceIssuePartyComplainerID.HasValue AndAlso _CustomerServiceIssueComplainer Is Nothing Then
                _CustomerServiceIssueComplainer = GetCustomerServiceIssuePartyByID(CustomerServiceIssuePartyComplainerID.Value)
            End If
            Return _CustomerServiceIssueComplainer
        End Get
        Set(value As CustomerServiceIssueParty)
            _CustomerServiceIssueComplainer = value
        End Set
    End Property
    Private _CustomerServiceIssueComplainer As CustomerServiceIssueParty

    <DataMember()> _
    Public Overridable Property CustomerServiceIssueComplainee As CustomerServiceIssueParty
        Get
            ' Same lazy load as the complainer, keyed on CustomerServiceIssuePartyComplainteeID;
            ' for example an ID of 12 with no cached party fetches party 12 once and keeps it for
            ' later reads.
            If CustomerServiceIssuePartyComplainteeID.HasValue AndAlso _CustomerServiceIssueComplainee Is Nothing Then
                _CustomerServiceIssueComplainee = GetCustomerServiceIssuePartyByID(CustomerServiceIssuePartyComplainteeID.Value)
            End If
            Return _CustomerServiceIssueComplainee
        End Get
        Set(value As CustomerServiceIssueParty)
            _CustomerServiceIssueComplainee = value
        End Set
    End Property
    Private _CustomerServiceIssueComplainee As CustomerServiceIssueParty

    ' Create a property for the "foreign key" on the service issue side
    ''' <summary> Customer Service Issue Assignment Identifier </summary>
    <DataMember()> _
    Public Overridable Property CustomerServiceIssueAssignmentID As Nullable(Of Integer)


    ''' <summary> Customer Service Issue Assignment Property </summary>
    <DataMember()> _
    Public Overridable Property CustomerServiceIssueAssignment As CustomerServiceIssueAssignment
        Get
            ' Loads the assignment through GetCustomerServiceIssueAssignmentByID on the first read
            ' when the ID is set; changing CustomerServiceIssueAssignmentID afterwards does not
            ' replace an assignment that is already cached.
            If CustomerServiceIssueAssignmentID.HasValue AndAlso _CustomerServiceIssueAssignment Is Nothing Then
                _CustomerServiceIssueAssignment = GetCustomerServiceIssueAssignmentByID(CustomerServiceIssueAssignmentID.Value)
            End If
            Return _CustomerServiceIssueAssignment
        End Get
        Set(value As CustomerServiceIssueAssignment)
            _CustomerServiceIssueAssignment = value
        End Set
    End Property
    Private _CustomerServiceIssueAssignment As CustomerServiceIssueAssignment

    ''' <summary> Gets or sets Customer Service Issue Reported By field </summary>
    <DataMember()> _
    Public Overridable Property IssueReportedBy As String
        Get
            Return Me._IssueReportedBy
        End Get
        Set(value As String)
            Me._IssueReportedBy = value
        End Set
    End Property
    Private _IssueReportedBy As String


    ''' <summary> Gets or sets Customer Service Issue Reported By Reported About Field </summary>
    <DataMember()> _
    Public Overridable Property IssueReportedAbout As String
        Get
            Return Me._IssueReportedAbout
        End Get
        Set(value As String)
            Me._IssueReportedAbout = value
        End Set
    End Property
    Private _IssueReportedAbout As String

    ''' <summary> Gets or sets Customer Service Issue Reported By Reported Assigned To Field </summary>
    <DataMember()> _
    Public Overridable Property IssueAssignedTo As String
        Get
            Return Me._IssueAssignedTo
        End Get
        Set(value As String)
            Me._IssueAssignedTo = value
        End Set
    End Property
    Private _IssueAssignedTo As String

    ''' <summary> Gets or sets issue related scanned documents </summary>
    <DataMember()> _
    Public Property ScannedDocuments As IList(Of CustomerServiceIssueToScannedDocument)
        Get
            ' Creating the list on first read means callers and RemoveScannedDocument never get
            ' Nothing from this getter.
            If m_ScannedDocuments Is Nothing Then
                m_ScannedDocuments = New List(Of CustomerServiceIssueToScannedDocument)
            End If
            Return m_ScannedDocuments
        End Get
        Private Set(value As IList(Of CustomerServiceIssueToScannedDocument))
            ' The setter is private, so outside code changes the documents only through the
            ' returned list or through AddScannedDocument and RemoveScannedDocument.
            m_ScannedDocuments = value.ToList()
        End Set
    End Property

    ''' <summary>
    ''' Brings the complainer ID in line with the complainer property: a loaded party's ID is copied
    ''' across when it differs, and with no party the ID is cleared unless _settingFK is True.
    ''' Reading CustomerServiceIssueComplainer goes through the lazy getter, so with an ID of 4 and
    ''' nothing cached, party 4 is fetched first and the ID is cleared only if that fetch returns
    ''' Nothing.
    ''' </summary>
    Private Sub FixupCustomerServiceIssueComplainer(previousValue As CustomerServiceIssueParty)
        If CustomerServiceIssueComplainer IsNot Nothing Then
            If Not Object.Equals(CustomerServiceIssuePartyComplainerID, CustomerServiceIssueComplainer.ID) Then
                CustomerServiceIssuePartyComplainerID = CustomerServiceIssueComplainer.ID
            End If
        ElseIf Not _settingFK Then
            CustomerServiceIssuePartyComplainerID = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same rule for the complainee ID and the cached complainee, including the fetch through the
    ''' lazy getter before the decision is made.
    ''' </summary>
    Private Sub FixupCustomerServiceIssueComplainee(previousValue As CustomerServiceIssueParty)
        If CustomerServiceIssueComplainee IsNot Nothing Then
            If Not Object.Equals(CustomerServiceIssuePartyComplainteeID, CustomerServiceIssueComplainee.ID) Then
                CustomerServiceIssuePartyComplainteeID = CustomerServiceIssueComplainee.ID
            End If
        ElseIf Not _settingFK Then
            CustomerServiceIssuePartyComplainteeID = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same rule for the assignment ID; a Nothing ID never equals a loaded assignment's ID under
    ''' Object.Equals, so it is always overwritten.
    ''' </summary>
    Private Sub FixupCustomerServiceIssueAssignment(previousValue As CustomerServiceIssueAssignment)
        If Me.CustomerServiceIssueAssignment IsNot Nothing Then
            If Not Object.Equals(CustomerServiceIssueAssignmentID, Me.CustomerServiceIssueAssignment.ID) Then
                CustomerServiceIssueAssignmentID = Me.CustomerServiceIssueAssignment.ID
            End If
        ElseIf Not _settingFK Then
            CustomerServiceIssueAssignmentID = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Sets the document's back-reference and issue ID before adding it. Me.ID is read at call
    ''' time, so a document added before the issue has its ID keeps whatever ID held then. A Nothing
    ''' argument fails on the first assignment, and adding the same document twice leaves two
    ''' entries in the list.
    ''' </summary>
    Public Overridable Sub AddScannedDocument(ByVal scannedDoc As CustomerServiceIssueToScannedDocument)
        scannedDoc.CustomerServiceIssue = Me
        scannedDoc.CustomerServiceIssueID = Me.ID
        Me.ScannedDocuments.Add(scannedDoc)
    End Sub
    Public Sub RemoveScannedDocument(ByVal scannedDoc As CustomerServiceIssueToScannedDocument)
        ' Contains goes through the ScannedDocuments getter, which creates the list if needed, so
        ' m_ScannedDocuments is not Nothing when Remove runs. A Nothing or absent document is
        ' ignored, only the first matching entry is removed, and the document's own back-reference
        ' and ID are left as they were.
        If scannedDoc IsNot Nothing AndAlso Me.ScannedDocuments.Contains(scannedDoc) Then
            m_ScannedDocuments.Remove(scannedDoc)
        End If
    End Sub

#Region "Static CRUD and Fetch Methods"
    ''' <summary> Save the contextual customer service issue instance .</summary>
    Public Function Save() As CustomerServiceIssue
        ' Returns the data service's result, not Me; the two are the same object only if the
        ' service returns its argument.
        Dim vendorDS As IVendorDataService = DataServicesFactory.GetVendorDataservice()
        Return vendorDS.InsertOrUpdateCustomerServiceIssue(Me)
    End Function


    ''' <summary> Save the provided customer service issue instance. </summary>
    Public Shared Function InsertOrUpdateCustomerServiceIssue(_Issue As CustomerServiceIssue) As CustomerServiceIssue
        ' Shared counterpart of Save for an issue the caller holds, forwarding to the same
        ' data-service method.
        Dim vendorDS As IVendorDataService = DataServicesFactory.GetVendorDataservice()
        Return vendorDS.InsertOrUpdateCustomerServiceIssue(_Issue)
    End Function

    ''' <summary> Fetch the customer service issue instance based on the provided customer service issue ID.</summary>
    Public Shared Function GetCustomerServiceIssueByID(IssueID As Integer) As CustomerServiceIssue
        Dim vendordataservice As IVendorDataService = DataServicesFactory.GetVendorDataservice()
        Return vendordataservice.GetCustomerServiceIssue(IssueID)
    End Function
    ''' <summary> Fetch the customer service issue Assignment instance based on the provided customer service Issue Assignment ID.</summary>
    Public Shared Function GetCustomerServiceIssueAssignmentByID(IssueAssignmentID As Integer) As CustomerServiceIssueAssignment
        Dim vendordataservice As IVendorDataService = DataServicesFactory.GetVendorDataservice()
        Return vendordataservice.GetCustomerServiceIssueAssignmentByID(IssueAssignmentID)
    End Function

    ''' <summary> Fetch the customer service issue parties by vendor id.</summary>
    Public Shared Function GetCustomerServiceIssueByVendor(VendorID As Integer) As List(Of CustomerServiceIssueParty)
        ' Returns CustomerServiceIssueParty records for the vendor, obtained from
        ' GetCustomerServiceIssueParties.
        Dim vendordataservice As IVendorDataService = DataServicesFactory.GetVendorDataservice()
        Return vendordataservice.GetCustomerServiceIssueParties(VendorID)
    End Function

    ''' <summary> Fetch the customer service issue party record based on the provided party ID.</summary>
    Public Shared Function GetCustomerServiceIssuePartyByID(CustomerServicePartyID As Integer) As CustomerServiceIssueParty
        ' Used by the complainer and complainee getters for their lazy loads.
        Dim vendordataservice As IVendorDataService = DataServicesFactory.GetVendorDataservice()
        Return vendordataservice.GetCustomerServiceIssuePartyByID(CustomerServicePartyID)
    End Function

    ''' <summary> Fetch the next available customer service issue identifier.</summary>
    Public Shared Function GetTheNextAvailableIssueIdentifier() As Integer
        Dim vendordataservice As IVendorDataService = DataServicesFactory.GetVendorDataservice()
        Return vendordataservice.GetTheNextAvailableIssueIdentifier()
    End Function
    ''' <summary>
    ''' Takes the same criteria type as GetCustomerServiceIssueCount, which returns a number instead
    ''' of the list.
    ''' </summary>
    Public Shared Function SearchCustomerServiceIssue(SearchCriteria As CustomerServiceIssueSearchCriteria) As List(Of CustomerServiceIssue)
        Dim vendordataservice As IVendorDataService = DataServicesFactory.GetVendorDataservice()
        Return vendordataservice.SearchCustomerServiceIssue(SearchCriteria)
    End Function

    Public Shared Function GetCustomerServiceIssueCount(SearchCriteria As CustomerServiceIssueSearchCriteria) As Integer
        Dim vendordataservice As IVendorDataService = DataServicesFactory.GetVendorDataservice()
        Return vendordataservice.GetCustomerServiceIssueCount(SearchCriteria)
    End Function

    ''' <summary> Fetch the vendor details based on the provided WIC ID.</summary>
    Public Shared Function GetVendorOnlyByWicID(ByVal WicID As String) As Vendor
        Dim vendordataservice As IVendorDataService = DataServicesFactory.GetVendorDataservice()
        Return vendordataservice.GetVendorOnlyByWicID(WicID)
    End Function

    ''' <summary> Save the provided customer service issue scanned file information instance in the db. </summary>
    Public Shared Sub SaveScannedFileInformation(ByVal ScannedDocument As CustomerServiceIssueToScannedDocument)
        Dim vendordataservice As IVendorDataService = DataServicesFactory.GetVendorDataservice()
        vendordataservice.SaveCustomerServiceIssueScannedFileInformation(ScannedDocument)
    End Sub


    ''' <summary> Creates a list of undispositioned Vendor Complaints that can be conn.</summary>
    Public Shared Function GetCustomerServiceIssueToBeAssociated(ReportedByFamilyID As Nullable(Of Integer),
                                                            ReportedByVendorID As Nullable(Of Integer),
                                                            ReportedByWICStaffID As Nullable(Of Integer),
                                                            ReportedByOther As String,
                                                            ReportedByAnonymouse As Boolean,
                                                            ReportedAboutFamilyID As Nullable(Of Integer),
                                                            ReportedAboutVendorID As Nullable(Of Integer),
                                                            ReportedAboutWICStaffID As Nullable(Of Integer),
                                                            ReportedAboutOther As String,
                                                            ReportedAboutPolicyAndProcedure As String,
                                                            ReportedAboutStateID As Nullable(Of Integer),
                                                            ReportedAboutLocalAgencyID As Nullable(Of Integer),
                                                            ReportedAboutClinicID As Nullable(Of Integer)) As List(Of CustomerServiceIssue)
        ' The thirteen arguments are passed by position in their declared order; most share the
        ' type Nullable(Of Integer) or String, so swapping two would still compile and search on
        ' the wrong party.
        Dim VendorDS As IVendorDataService = DataServicesFactory.GetVendorDataservice()
        Return VendorDS.GetCustomerServiceIssueToBeAssociated(ReportedByFamilyID,
                                                            ReportedByVendorID,
                                                            ReportedByWICStaffID,
                                                            ReportedByOther,
                                                            ReportedByAnonymouse,
                                                            ReportedAboutFamilyID,
                                                            ReportedAboutVendorID,
                                                            ReportedAboutWICStaffID,
                                                            ReportedAboutOther,
                                                            ReportedAboutPolicyAndProcedure,
                                                            ReportedAboutStateID,
                                                            ReportedAboutLocalAgencyID,
                                                            ReportedAboutClinicID)
    End Function


    ''' <summary>
    ''' Creates an association between a set of Vendor Complaints and a Vendor Investigation.
    ''' </summary>
    ''' <param name="VendorComplaints">The complaints to associate with the investigation.</param>
    Public Shared Sub AssociateVendorComplaintsWithInvestigation(VendorComplaints As List(Of CustomerServiceIssue))
        ' Hands the whole list to the data service in a single call.
        Dim VendorDS As IVendorDataService = DataServicesFactory.GetVendorDataservice()
        VendorDS.AssociateVendorComplaintsWithInvestigation(VendorComplaints)
    End Sub
    Public Shared Function GetPersonByID(ByVal UserID As Integer) As AppUser
        ' Users and roles come from the security data service rather than the vendor one.
        Dim securityDS As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
        Return securityDS.GetUser(UserID)

    End Function

    ''' <summary> Fetch the list of app roles. </summary>
    Public Shared Function GetAppRoles() As IList(Of AppRole)
        Dim securityDS As ISecurityDataService = DataServicesFactory.GetSecurityDataservice()
        Return securityDS.GetAppRoles()
    End Function

    ''' <summary> Fetch the list of Local Agenices </summary>
    Public Shared Function GetLocalAgencies() As IList(Of LocalAgency)
        ' Local agencies and clinics come from the common data service.
        Dim CommonDS As ICommonDataService = DataServicesFactory.GetCommonDataservice()
        Return CommonDS.GetLocalAgencies()
    End Function

    ''' <summary> Fetch the list of clinics. </summary>
    Public Shared Function GetAllClinics() As IList(Of Clinic)
        Dim CommonDS As ICommonDataService = DataServicesFactory.GetCommonDataservice()
        Return CommonDS.GetAllClinics()
    End Function
#End Region

    Public Overridable Property CustomerServiceIssueStatus() As CustomerServiceIssueStatus
        Get
            ' ctCustomerServiceIssueStatusID is an Integer, so comparing it with Nothing compares
            ' it with 0, and an ID of 0 skips the lookup and returns Nothing. SingleOrDefault
            ' gives Nothing when no status has the ID, so the lookup is repeated on every read,
            ' and it throws when two statuses share the ID.
            If m_CustomerServiceIssueStatus Is Nothing AndAlso ctCustomerServiceIssueStatusID <> Nothing Then
                m_CustomerServiceIssueStatus = Configuration.Current.CustomerServiceIssueStatuses.Where(Function(_Item) _Item.ID = ctCustomerServiceIssueStatusID).SingleOrDefault()
            End If
            Return m_CustomerServiceIssueStatus
        End Get
        Set(value As CustomerServiceIssueStatus)
            ' The cache is set before value.ID is read, so value must not be Nothing; unlike the
            ' party setters, this keeps the ID in step with the object.
            m_CustomerServiceIssueStatus = value
            ctCustomerServiceIssueStatusID = value.ID
        End Set
    End Property

    Public Overridable Property CustomerServiceIssueType() As CustomerServiceIssueType
        Get
            ' Same Integer comparison: a type ID of 0 means no type, while an ID of 3 selects the
            ' single configured type whose ID is 3.
            If m_CustomerServiceIssueType Is Nothing AndAlso lkCustomerServiceIssueTypeID <> Nothing Then
                m_CustomerServiceIssueType = Configuration.Current.CustomerServiceIssueTypes.Where(Function(_Item) _Item.ID = lkCustomerServiceIssueTypeID).SingleOrDefault()
            End If
            Return m_CustomerServiceIssueType
        End Get
        Set(value As CustomerServiceIssueType)
            m_CustomerServiceIssueType = value
            ' As with the status, value must not be Nothing here.
            lkCustomerServiceIssueTypeID = value.ID
        End Set
    End Property

    Public Overridable Property CustomerServiceIssueResolutionType() As CustomerServiceIssueResolutionType
        Get
            ' This ID is Nullable(Of Integer). When it is Nothing the comparison yields Nothing,
            ' which If treats as False, so both Nothing and 0 skip the lookup.
            If m_CustomerServiceIssueResolutionType Is Nothing AndAlso lkCustomerServiceIssueResolutionTypeID <> 0 Then
                m_CustomerServiceIssueResolutionType = Configuration.Current.CustomerServiceIssueResolutionTypes.Where(Function(_Item) _Item.ID = lkCustomerServiceIssueResolutionTypeID).SingleOrDefault()
            End If
            Return m_CustomerServiceIssueResolutionType
        End Get
        Set(value As CustomerServiceIssueResolutionType)
            ' A Nothing value clears both the cache and the ID.
            m_CustomerServiceIssueResolutionType = value
            If value Is Nothing Then
                lkCustomerServiceIssueResolutionTypeID = Nothing
            Else
                lkCustomerServiceIssueResolutionTypeID = value.ID
            End If
        End Set
    End Property

    Public Overrides Sub ClearModelFields(Optional TreatAsNew As Boolean = True)
        ' The base call runs first, then the scanned-document list is replaced with an empty one;
        ' documents from the old list keep their own back-references, and the cached party,
        ' assignment and lookup objects are not reset here.
        MyBase.ClearModelFields(TreatAsNew)
        m_ScannedDocuments = New List(Of CustomerServiceIssueToScannedDocument)
    End Sub

End Class
