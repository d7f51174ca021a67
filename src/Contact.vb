' Defines the shared shape of a dated staff contact, which holds its scanned documents and an
' online applicant status. Two related records sit alongside it: the scanned-document link and a
' certification termination. Related objects such as the staff user, status, termination reason
' and certification load lazily from their stored IDs on first read and are cached; lookups come
' from Configuration.Current. CertificationTermination also passes itself to the certification and
' food data services to save the termination and to create, inactivate or reactivate EBA records.
Imports System.Runtime.Serialization

<DataContract()>
Public MustInherit Class Contact
  Inherits ModelBase

  Private m_ContactDate As Date
  Private m_ContactStaffAppUserID As Integer
  Private _IsLockedAfterCertification As Boolean
  Private m_ScannedDocuments As List(Of ContactScannedDocument)
  Private m_ContactStaffAppUser As AppUser
  Private _OnlineApplicantStatusID As Integer?
  Private m_OnlineApplicantStatus As Lookup.OnlineApplicantStatus

  Protected Sub New()
    ' A new contact is dated today as given by TormevoDate, unless ContactDate is set later.
    Me.m_ContactDate = TormevoDate.Today
  End Sub

  <DataMember()>
  Public Property ContactDate As Date
    Get
      Return Me.m_ContactDate
    End Get
    Set(ByVal value As Date)
      Me.m_ContactDate = value
    End Set
  End Property

  <DataMember()>
  Public Property ContactStaffAppUserID() As Integer
    Get
      Return Me.m_ContactStaffAppUserID
    End Get
    Set(ByVal value As Integer)
      Me.m_ContactStaffAppUserID = value
    End Set
  End Property

  <DataMember()>
  Public Property IsLockedAfterCertification() As Boolean
    Get
      Return _IsLockedAfterCertification
    End Get
    Set(ByVal value As Boolean)
      _IsLockedAfterCertification = value
    End Set
  End Property

  <DataMember()>
  Public Property ScannedDocuments As IList(Of ContactScannedDocument)
    Get
      ' Because of the lazy creation, a fresh or deserialized contact never returns Nothing here,
      ' and callers can add straight away.
      If (Me.m_ScannedDocuments Is Nothing) Then
        Me.m_ScannedDocuments = New List(Of ContactScannedDocument)
      End If
      Return Me.m_ScannedDocuments
    End Get
    Private Set(ByVal value As IList(Of ContactScannedDocument))
      ' ToList puts the items into a new List, so later changes to the passed collection don't
      ' reach this contact. A Nothing value throws.
      Me.m_ScannedDocuments = value.ToList()
    End Set
  End Property

  Public Property ContactStaffAppUser() As AppUser
    Get
      ' An ID of 0 means no user, so no lookup is made. Setting the user to Nothing clears only
      ' the cache, not the ID, so the next read fetches the same user again through
      ' AppUser.GetUser.
      If (Me.m_ContactStaffAppUser Is Nothing) AndAlso (Me.m_ContactStaffAppUserID <> 0) Then
        Me.m_ContactStaffAppUser = AppUser.GetUser(Me.m_ContactStaffAppUserID)
      End If
      Return Me.m_ContactStaffAppUser
    End Get
    Set(ByVal value As AppUser)
      Me.m_ContactStaffAppUser = value
      If value IsNot Nothing Then
        Me.m_ContactStaffAppUserID = value.ID
      End If
    End Set
  End Property

  <DataMember()>
  Public Property OnlineApplicantStatusID() As Integer?
    Get
      Return _OnlineApplicantStatusID
    End Get
    Set(ByVal value As Integer?)
      _OnlineApplicantStatusID = value
    End Set
  End Property

  Public Property OnlineApplicantStatus() As Lookup.OnlineApplicantStatus
    Get
      If (Me.m_OnlineApplicantStatus Is Nothing) AndAlso (Me.OnlineApplicantStatusID.HasValue) AndAlso (Me.OnlineApplicantStatusID.Value <> 0) Then
        ' First throws if no configured status has this ID. The setter below does not touch
        ' OnlineApplicantStatusID, so clearing the object with Nothing makes the next read reload
        ' it from the ID.
        Me.m_OnlineApplicantStatus = Configuration.Current.OnlineApplicantStatus.First(Function(Status As Lookup.OnlineApplicantStatus) Status.ID = Me.OnlineApplicantStatusID.Value)
      End If
      Return Me.m_OnlineApplicantStatus
    End Get
    Set(ByVal value As Lookup.OnlineApplicantStatus)
      Me.m_OnlineApplicantStatus = value
    End Set
  End Property

  Public Overridable Sub AddScannedDocument(ByVal scannedDoc As ContactScannedDocument)
    ' Sets both the back-reference and the key. The key is the contact's ID at the time of the
    ' call, so a document added before the contact is saved carries whatever ID the contact held
    ' then.
    scannedDoc.Contact = Me
    scannedDoc.ContactID = Me.ID
    Me.ScannedDocuments.Add(scannedDoc)
  End Sub

  Public Sub RemoveScannedDocument(ByVal scannedDoc As ContactScannedDocument)
    ' Contains goes through the ScannedDocuments getter, which creates the list if needed, so the
    ' direct field access on the next line never sees Nothing.
    If (scannedDoc IsNot Nothing) AndAlso (Me.ScannedDocuments.Contains(scannedDoc) = True) Then
      Me.m_ScannedDocuments.Remove(scannedDoc)
    End If
  End Sub

End Class

''' <summary>
''' Join record between a contact and a scanned document, serialized with both keys. The Contact
''' reference is not a data member and exists only in memory.
''' </summary>
<DataContract()>
Public Class ContactScannedDocument
  Inherits ScannedDocument

  Private m_ScannedDocumentID As Integer
  Private m_ContactID As Integer
  Private m_Contact As Contact

  <DataMember()>
  Public Property ScannedDocumentID As Integer
    Get
      Return m_ScannedDocumentID
    End Get
    Set(ByVal value As Integer)
      m_ScannedDocumentID = value
    End Set
  End Property
  <DataMember()>
  Public Property ContactID As Integer
    Get
      Return m_ContactID
    End Get
    Set(ByVal value As Integer)
      m_ContactID = value
    End Set
  End Property
  Public Property Contact As Contact
    Get
      Return m_Contact
    End Get
    Set(ByVal value As Contact)
      m_Contact = value
    End Set
  End Property

End Class

''' <summary>
''' Termination of a certification, with the reinstatement reason, date and user kept as nullable
''' values alongside the required termination fields.
''' </summary>
<DataContract()>
Public Class CertificationTermination
  Inherits ModelBase

  Private _CertificationID As Integer
  Private _TerminationDate As Date
  Private _TerminationReasonID As Integer
  Private _TerminatedByAppUserID As Integer
  Private _ReinstatementReasonID As Integer?
  Private _ReinstationDate As Date?
  Private _ReinstatedByAppUserID As Integer?
  Private m_TerminationReason As Lookup.CertificationTerminationReason
  Private m_ReinstatementReason As Lookup.CertificationReinstatementReason
  Private m_Certification As Certification

  <DataMember()>
  Public Property CertificationID() As Integer
    Get
      Return _CertificationID
    End Get
    Set(ByVal value As Integer)
      _CertificationID = value
    End Set
  End Property

  <DataMember()>
  Public Property TerminationDate() As Date
    Get
      Return _TerminationDate
    End Get
    Set(ByVal value As Date)
      _TerminationDate = value
    End Set
  End Property

  <DataMember()>
  Public Property TerminationReasonID() As Integer
    Get
      Return _TerminationReasonID
    End Get
    Set(ByVal value As Integer)
      _TerminationReasonID = value
    End Set
  End Property

  <DataMember()>
  Public Property TerminatedByAppUserID() As Integer
    Get
      Return _TerminatedByAppUserID
    End Get
    Set(ByVal value As Integer)
      _TerminatedByAppUserID = value
    End Set
  End Property

  <DataMember()>
  Public Property ReinstatementReasonID() As Integer?
    Get
      Return _ReinstatementReasonID
    End Get
    Set(ByVal value As Integer?)
      _ReinstatementReasonID = value
    End Set
  End Property

  <DataMember()>
  Public Property ReinstationDate() As Date?
    Get
      Return _ReinstationDate
    End Get
    Set(ByVal value As Date?)
      _ReinstationDate = value
    End Set
  End Property

  <DataMember()>
  Public Property ReinstatedByAppUserID() As Integer?
    Get
      Return _ReinstatedByAppUserID
    End Get
    Set(ByVal value As Integer?)
      _ReinstatedByAppUserID = value
    End Set
  End Property

  Public Property TerminationReason() As Lookup.CertificationTerminationReason
    Get
      ' TerminationReasonID <> Nothing is a test for nonzero. Single throws when the configured
      ' reasons hold no match, or several.
      If (Me.TerminationReasonID <> Nothing) AndAlso (Me.m_TerminationReason Is Nothing) Then
        Me.m_TerminationReason = (From x As Lookup.CertificationTerminationReason In Configuration.Current.CertificationTerminationReasons
                                  Where x.ID = Me.TerminationReasonID).Single
      End If
      Return Me.m_TerminationReason
    End Get
    Set(ByVal value As Lookup.CertificationTerminationReason)
      Me.m_TerminationReason = value
      If (Me.m_TerminationReason IsNot Nothing) Then
        Me.TerminationReasonID = Me.m_TerminationReason.ID
      End If
    End Set
  End Property

  Public Property ReinstatementReason() As Lookup.CertificationReinstatementReason
    Get
      ' With a nullable ID, <> 0 yields Nothing when the ID is Nothing, and AndAlso treats that as
      ' False. The lookup therefore runs only for a set, nonzero ID.
      If (Me.ReinstatementReasonID <> 0) AndAlso (Me.m_ReinstatementReason Is Nothing) Then
        Me.m_ReinstatementReason = (From x As Lookup.CertificationReinstatementReason In Configuration.Current.CertificationReinstatementReasons
                                    Where x.ID = Me.ReinstatementReasonID).Single
      End If
      Return Me.m_ReinstatementReason
    End Get
    Set(ByVal value As Lookup.CertificationReinstatementReason)
      Me.m_ReinstatementReason = value
      ' Unlike the termination reason, clearing this reason with Nothing also clears
      ' ReinstatementReasonID.
      Me.ReinstatementReasonID = If(Me.m_ReinstatementReason Is Nothing, CType(Nothing, Integer?), Me.m_ReinstatementReason.ID)
    End Set
  End Property

  Public Property Certification() As Certification
    Get
      ' Only a positive ID triggers a load through Certification.GetCertificationByID. The result
      ' stays cached until the setter replaces it.
      If (Me.m_Certification Is Nothing) AndAlso (Me.CertificationID > 0) Then
        Me.m_Certification = Model.Certification.GetCertificationByID(Me.CertificationID)
      End If
      Return Me.m_Certification
    End Get
    Set(value As Certification)
      Me.m_Certification = value
    End Set
  End Property

  Public Function AddOrUpdateCertificationTermination() As Integer

    Return DataServicesFactory.GetCertificationDataService().AddOrUpdateCertificationTermination(Me)

  End Function

  Public Sub AddOrUpdateEBTEBAAsychronously(DisconnectedServerID As Integer)
    ' Runs AddOrUpdateEBTEBA on a thread-pool task and returns at once. The response and any
    ' exception stay on the task, which is neither kept nor awaited here.
    System.Threading.Tasks.Task.Factory.StartNew(Sub() Me.AddOrUpdateEBTEBA(DisconnectedServerID))

  End Sub

  Public Function AddOrUpdateEBTEBA(DisconnectedServerID As Integer) As EBTUpdateCertificationResponse
    ' The request is built from the current clinic and this termination, and the food data
    ' service's response is returned unchanged.
    Dim Req As New EBTUpdateCertificationEBARequest(DisconnectedServerID, Model.Clinic.Current, Me)
    Return DataServicesFactory.GetFoodDataService().CreateOrUpdateCertificationEBA(Req)
  End Function
  Public Shared Function InactivateEBA(family As Family, individual As Individual, DisconnectedServerID As Integer) As EBTUpdateCertificationResponse
    ' Shared, so it needs no termination instance; the request carries the family and individual
    ' along with the current clinic.
    Dim Req As New EBTUpdateInactiveEBARequest(DisconnectedServerID, Clinic.Current, family, individual)

    Return DataServicesFactory.GetFoodDataService().InactivateEBA(Req)
  End Function
  Public Function ReactivateEBA(family As Family, individual As Individual, DisconnectedServerID As Integer) As EBTUpdateCertificationResponse
    Dim Req As New EBTUpdateReactivateEBARequest(Model.Clinic.Current, family, individual)

    Return DataServicesFactory.GetFoodDataService().ReactivateEBA(Req)
  End Function

End Class
