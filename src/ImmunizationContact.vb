' Holds one individual's immunization contact and hands its loading, saving and status checks to
' the certification data service. The individual and the immunization status are each kept with a
' matching ID, and the setters keep the two in step. The status object is looked up from
' configuration on first read and dropped when its ID changes. Saving writes back the contact ID
' and new scanned-document IDs.
Imports System.Runtime.Serialization

<DataContract()>
Public Class ImmunizationContact
    Inherits Contact

#Region "Properties"
    Private m_Individual As Individual
    Private m_ctImmunizationStatusID As Int32
    Private m_ImmunizationStatus As Lookup.ImmunizationStatus

    <DataMember()>
    Public Property IndividualID As Int32

    Public Property Individual As Individual
        Get
            Return m_Individual
        End Get
        Set(value As Individual)
            m_Individual = value
            ' Setting Nothing keeps the old IndividualID, so clearing the object does not clear
            ' the ID.
            If m_Individual IsNot Nothing Then
                IndividualID = m_Individual.ID
            End If
        End Set
    End Property

    <DataMember()>
    Public Property ctImmunizationStatusID As Int32
        Get
            Return m_ctImmunizationStatusID
        End Get
        Set(value As Int32)
            ' Only a changed ID drops the cached status, so the next read fetches the matching
            ' lookup; assigning the same ID keeps the cache.
            If value <> m_ctImmunizationStatusID Then m_ImmunizationStatus = Nothing
            m_ctImmunizationStatusID = value
        End Set
    End Property

    Public Property ImmunizationStatus As Lookup.ImmunizationStatus
        Get
            If ctImmunizationStatusID <> 0 AndAlso m_ImmunizationStatus Is Nothing Then
                ' Single throws unless exactly one configured status has this ID; with an ID of 0
                ' no lookup happens.
                m_ImmunizationStatus = Configuration.Current.ImmunizationStatuses.Where(Function(x) x.ID = ctImmunizationStatusID).Single
            End If
            Return m_ImmunizationStatus
        End Get
        Set(value As Lookup.ImmunizationStatus)
            m_ImmunizationStatus = value
            If m_ImmunizationStatus IsNot Nothing Then
                ' Writes the backing field rather than the property, so the ID setter cannot clear
                ' the status just assigned.
                m_ctImmunizationStatusID = m_ImmunizationStatus.ID
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property CommentThreadID As Integer?

#End Region

#Region "Public Methods"

    Public Function GetImmunizationContact() As ImmunizationContact
        Dim CertificationDataService = DataServicesFactory.GetCertificationDataService
        Return (CertificationDataService.GetImmunizationContact(IndividualID, ID))
    End Function

    'Calls the method to insert scanned documents for an existing contact, if contact is null calls the method to 
    'insert contact with scanned documents
    Public Function AddOrUpdateImmunizationContact(ApplicationID As Integer) As Integer
        Dim CertificationDataService = DataServicesFactory.GetCertificationDataService

        Dim NewDocID As New List(Of Integer)
        ' The service fills NewDocID with new document IDs and returns the contact's ID, which
        ' replaces the current one.
        ID = CertificationDataService.AddOrUpdateImmunizationContact(Me, IndividualID, ApplicationID, NewDocID)

        If NewDocID.Count > 0 Then
            ' IDs go to documents by position: NewDocID(0) to ScannedDocuments(0), and so on.
            For i = 0 To ScannedDocuments.Count - 1
                ScannedDocuments.Item(i).ID = NewDocID(i)
                ScannedDocuments.Item(i).ContactID = ID
            Next
        End If

        Return ID
    End Function


    Public Function CheckImmunizationStatus(Individual As Individual, LoggedInUser As String, ClinicID As Integer) As Tuple(Of String, String)
        Dim CertificationDataService = DataServicesFactory.GetCertificationDataService
        Return CertificationDataService.CheckImmunizationStatus(Individual, LoggedInUser, ClinicID)
    End Function

#End Region

End Class

#Region "Immunization Required"
''' <summary>
''' Immunization Required.
''' </summary>
<DataContract()>
Public Class ImmunizationRequired
    Inherits ModelBase

    <DataMember()>
    Public Property ImmunizationRequired As ImmunizationRequired

    <DataMember()>
    Public Property WICCategory As Lookup.WICCategory

    <DataMember()>
    Public Property RiskAgeCategory As Lookup.RiskAgeCategory

End Class
#End Region
