' Models a lead blood-test contact, extends the biochemical contact with a lead level and a
' screening flag, and adds bounds, copying and persistence. AddOrUpdateLeadTestContact saves
' through the certification data service and then writes the returned IDs back onto the object and
' its scanned documents. Copy produces a field-by-field duplicate, and GetLeadTestAuditFields
' reads audit details only for a record that already has an ID.
Imports System.Runtime.Serialization

<DataContract()>
Public Class LeadTestContact
    Inherits BioChemicalContact


    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Reads SystemConfiguration.Current on every access and does no caching, so a configuration
    ''' change is seen on the next read.
    ''' </summary>
    Public Shared ReadOnly Property CollectLeadTest As Boolean
        Get
            Return SystemConfiguration.Current.CollectLeadTest
        End Get
    End Property

    ''' <summary>
    ''' Bounds are published as shared read-only values; the LeadLevel setter does not check them,
    ''' so any range or remark check has to be made by the caller using these numbers.
    ''' </summary>
    Public Shared ReadOnly LeadLevelMaxValue As Decimal = 99D
    ''' <summary>
    ''' Minimum value for Lead Level must be 1 or greater.
    ''' </summary>
    Public Shared ReadOnly LeadLevelMinValue As Decimal = 1D
    Public Shared ReadOnly LeadLevelMaxValueForRemark As Decimal = 10D
    ''' <summary>
    ''' Remark thresholds differ by group: 3.5 for children and 5 for women and infants, with 10 as
    ''' the common upper value.
    ''' </summary>
    Public Shared ReadOnly LeadLevelMinValueChildForRemark As Decimal = 3.5D
    Public Shared ReadOnly LeadLevelMinValueWomanInfantForRemark As Decimal = 5D

    <DataMember()>
    Public Property LeadLevel As Nullable(Of Decimal)
        Get
            Return m_LeadLevel
        End Get
        Set(value As Nullable(Of Decimal))
            m_LeadLevel = value
        End Set
    End Property
    Private m_LeadLevel As Nullable(Of Decimal)

    <DataMember()>
    Public Property LeadTestScreeningIndicator As Boolean
        Get
            Return m_LeadTestScreeningIndicator
        End Get
        Set(value As Boolean)
            m_LeadTestScreeningIndicator = value
        End Set
    End Property
    Private m_LeadTestScreeningIndicator As Boolean

    ''' <summary>
    ''' Builds a new contact and copies the listed inherited and lead fields one by one, so a field
    ''' added to the base class is not copied unless it is added here. Scanned documents are added
    ''' to the new contact's list as the same objects, not duplicated.
    ''' </summary>
    Public Function Copy() As LeadTestContact
        Dim leadtestcontact As New LeadTestContact
        With leadtestcontact
            .ID = Me.ID
            .ContactStaffAppUserID = Me.ContactStaffAppUserID
            .ContactDate = Me.ContactDate
            .IsLockedAfterCertification = Me.IsLockedAfterCertification
            .CreatedByAppUserID = Me.CreatedByAppUserID
            .CreatedDate = Me.CreatedDate
            .LastModifiedByAppUserID = Me.LastModifiedByAppUserID
            .LastModifiedDate = Me.LastModifiedDate
            .IndividualID = Me.IndividualID
            .CollectedByAppUserID = Me.CollectedByAppUserID
            .CollectedDate = Me.CollectedDate
            .CommentThreadID = Me.CommentThreadID
            .lkBioChemicalReferralSourceID = Me.lkBioChemicalReferralSourceID
            .LeadLevel = Me.LeadLevel
            .LeadTestScreeningIndicator = Me.LeadTestScreeningIndicator
            If Me.ScannedDocuments IsNot Nothing Then
                For Each csd As ContactScannedDocument In ScannedDocuments
                    .ScannedDocuments.Add(csd)
                Next
            End If
        End With
        Return leadtestcontact
    End Function

    Public Shared Function GetAllLeadTestContacts(ByVal IndividualID As Integer) As IList(Of LeadTestContact)
        Dim _DataService As ICertificationDataService = DataServicesFactory.GetCertificationDataService()
        Return _DataService.GetAllLeadTestContacts(IndividualID)
    End Function

    ''' <summary>
    ''' Passes an empty list that the service is expected to fill with the stored IDs of the scanned
    ''' documents. On a result of 42, ID becomes 42 and True is returned; on 0 or less, nothing is
    ''' changed and False is returned.
    ''' </summary>
    Public Function AddOrUpdateLeadTestContact() As Boolean
        Dim DocumentIDs As New List(Of Integer)
        Dim _DataService As ICertificationDataService = DataServicesFactory.GetCertificationDataService()
        Dim currID As Integer = _DataService.AddOrUpdateLeadTestContact(Me, Me.IndividualID, DocumentIDs)
        If currID > 0 Then
            Me.ID = currID
            If DocumentIDs.Count > 0 Then
                ' IDs are matched to documents by position, so DocumentIDs must come back in the
                ' same order as ScannedDocuments.
                For index As Integer = 0 To Me.ScannedDocuments.Count - 1
                    Me.ScannedDocuments(index).ID = DocumentIDs(index)
                Next
            End If
            Return True
        Else
            Return False
        End If
    End Function

    Public Function TestDate() As Date
        ' New DateTime() is DateTime.MinValue (midnight, 1 January 0001), not the current date.
        Return New DateTime()
    End Function

    Public Function GetLeadTestAuditFields() As Tuple(Of DateTime, String)
        ' An ID of 0 or less means the record has not been saved, so there is nothing to audit and
        ' Nothing is returned instead of calling the service.
        If ID > 0 Then
            Return DataServicesFactory.GetCertificationDataService().GetLeadTestAuditDetails(ID)
        End If
        Return Nothing
    End Function

End Class
