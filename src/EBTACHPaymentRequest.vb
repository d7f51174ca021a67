' Models one EBT ACH payment request with its payee banking details and the scanned documents
' attached to it. Requests are loaded in bulk and saved through the food data service, and Save
' writes the returned ID back onto the object. Scanned documents sit in a lazily created list,
' where AddScannedDocument links each one back to this request. SaveScannedFileInformation stores
' a single document on its own, stamped with the logged-in user.
Imports System.Runtime.Serialization

<DataContract()>
Public Class EBTACHPaymentRequest
    Inherits ModelBase

    <DataMember> Public Overridable Property PaymentTraceNumber As Integer
    <DataMember> Public Overridable Property PayorVendorID As String
    <DataMember> Public Overridable Property PaymentEffectiveDate As Date
    <DataMember> Public Overridable Property CreditDebitIndicator As Short
    <DataMember> Public Overridable Property PaymentAmount As Decimal
    <DataMember> Public Overridable Property DescriptivePurpose As String
    <DataMember> Public Overridable Property SystemTraceAuditNumber As String
    <DataMember> Public Overridable Property BankingAccountTypeID As Short
    <DataMember> Public Overridable Property EBTACHPaymentRequestFileID As Integer?
    <DataMember> Public Overridable Property BankName As String
    <DataMember> Public Overridable Property RoutingNumber As String
    <DataMember> Public Overridable Property AccountNumber As String
    <DataMember> Public Overridable Property VendorFlag As String
    <DataMember> Public Overridable Property PaymentReason As String
    Private m_ScannedDocuments As IList(Of ACHPaymentRequestToScannedDocument)
    Public Property ScannedDocuments() As IList(Of ACHPaymentRequestToScannedDocument)
        Get
            If m_ScannedDocuments Is Nothing Then
                m_ScannedDocuments = New List(Of ACHPaymentRequestToScannedDocument)
            End If

            Return m_ScannedDocuments
        End Get
        Set(ByVal value As IList(Of ACHPaymentRequestToScannedDocument))
            ' ToList stores a new list, so later changes to the caller's collection do not show
            ' here; assigning Nothing throws because ToList needs a source.
            m_ScannedDocuments = value.ToList
        End Set
    End Property

    Public Shared Function GetAllEBTACHPaymentsRequest() As List(Of EBTACHPaymentRequest)
        Return DataServicesFactory.GetFoodDataService.GetAllEBTACHPaymentsRequest.ToList
    End Function

    Public Function Save() As Integer
        Me.ID = DataServicesFactory.GetFoodDataService.SaveEBTACHPaymentRequest(Me)
        Return Me.ID
    End Function

    ''' <summary>
    ''' Sets the back reference before adding; there is no duplicate check, so adding the same
    ''' document twice lists it twice.
    ''' </summary>
    Public Overridable Sub AddScannedDocument(scannedDoc As ACHPaymentRequestToScannedDocument)
        scannedDoc.ACHPaymentRequest = Me
        ScannedDocuments.Add(scannedDoc)
    End Sub

    Public Sub RemoveScannedDocument(scannedDoc As ACHPaymentRequestToScannedDocument)
        ' Reading ScannedDocuments first makes sure the backing list exists before the field is
        ' used directly; matching uses the list's equality comparison.
        If scannedDoc IsNot Nothing AndAlso ScannedDocuments.Contains(scannedDoc) Then
            m_ScannedDocuments.Remove(scannedDoc)
        End If
    End Sub
    Public Shared Function SaveScannedFileInformation(ScannedDocument As ACHPaymentRequestToScannedDocument) As Integer
        ' Copies only the listed fields into a new object, so ScannedBy is always replaced with
        ' the logged-in user's ID as text and the ACHPaymentRequest reference is not carried, only
        ' its ID.
        Dim entityToSave As ACHPaymentRequestToScannedDocument = New ACHPaymentRequestToScannedDocument With {
            .Comment = ScannedDocument.Comment,
            .ID = ScannedDocument.ID,
            .ACHPaymentRequestID = ScannedDocument.ACHPaymentRequestID,
            .DocumentKey = ScannedDocument.DocumentKey,
            .ScannedBy = Tormevo.Model.AppUser.LoggedInUserID.ToString(),
            .ServerFilePath = ScannedDocument.ServerFilePath,
            .CreatedByAppUserID = ScannedDocument.CreatedByAppUserID,
            .CreatedByUser = ScannedDocument.CreatedByUser,
            .Title = ScannedDocument.Title,
            .DateTimeScanned = ScannedDocument.DateTimeScanned,
            .FileType = ScannedDocument.FileType,
            .LastModifiedByAppUser = ScannedDocument.LastModifiedByAppUser,
            .LastModifiedByUser = ScannedDocument.LastModifiedByUser,
            .LastModifiedDate = ScannedDocument.LastModifiedDate
        }
        Return DataServicesFactory.GetFoodDataService.SaveScannedFileInformation(entityToSave)
    End Function
End Class
