' Represents a serializable medical documentation record for an individual, holding its dates,
' reason, codes, physician contact and prescribed foods, plus two child collections. Lookup-backed
' properties resolve their objects from the current configuration by stored ID. Scanned documents
' are loaded from the food data service the first time they are read. Save sends the record and
' its details to that same service, copies the returned new IDs onto the surviving details, and
' then drops the details marked for deletion. The shared methods are thin queries against that
' service.
Imports System.Linq
Imports System.Runtime.Serialization

<Serializable()>
<DataContract()>
Partial Public Class MedicalDocumentation
    Inherits ModelBase

#Region "Fields"

    Private _IndividualID As Integer
    Private _EffectiveDate As Date
    Private _ExpirationDate As Date
    Private _MedicalReasonID As Integer
    Private _IcdCode As String
    Private _DiagnosisCode As String
    Private _PhysicianName As String
    Private _PhysicianPhone As String
    Private _PhysicianEmail As String
    Private _VerbalIndicator As Boolean
    Private _VerbalAlternateFormatID As Integer?
    Private _PrescribedMedicalFoods As String
    Private _PrescribedNonMedicalFoods As String

    ''' <summary>
    ''' Starts as an empty list, so Save and callers can enumerate details without a null check;
    ''' only the setter can replace it, and that includes setting it to Nothing.
    ''' </summary>
    Private _MedicalDocumentationDetails As New List(Of MedicalDocumentationDetail)

    ''' <summary>
    ''' Stays Nothing until the ScannedDocuments getter first runs; Nothing means not yet loaded,
    ''' which is how the getter decides whether to query the service.
    ''' </summary>
    Private m_ScannedDocuments As List(Of MedicalDocumentationScannedDocument)

#End Region

#Region "Properties"

    <DataMember()>
    Public Property IndividualID As Integer
        Get
            Return _IndividualID
        End Get
        Set(ByVal value As Integer)
            _IndividualID = value
        End Set
    End Property

    <DataMember()>
    Public Property EffectiveDate As Date
        Get
            Return _EffectiveDate
        End Get
        Set(ByVal value As Date)
            _EffectiveDate = value
        End Set
    End Property

    <DataMember()>
    Public Property ExpirationDate As Date
        Get
            Return _ExpirationDate
        End Get
        Set(ByVal value As Date)
            _ExpirationDate = value
        End Set
    End Property

    <DataMember()>
    Public Property MedicalReasonID As Integer
        Get
            Return _MedicalReasonID
        End Get
        Set(ByVal value As Integer)
            _MedicalReasonID = value
        End Set
    End Property

    <DataMember()>
    Public Property IcdCode As String
        Get
            Return _IcdCode
        End Get
        Set(ByVal value As String)
            _IcdCode = value
        End Set
    End Property

    <DataMember()>
    Public Property DiagnosisCode As String
        Get
            Return _DiagnosisCode
        End Get
        Set(ByVal value As String)
            _DiagnosisCode = value
        End Set
    End Property

    <DataMember()>
    Public Property PhysicianName As String
        Get
            Return _PhysicianName
        End Get
        Set(ByVal value As String)
            _PhysicianName = value
        End Set
    End Property

    <DataMember()>
    Public Property PhysicianPhone As String
        Get
            Return _PhysicianPhone
        End Get
        Set(ByVal value As String)
            _PhysicianPhone = value
        End Set
    End Property

    <DataMember()>
    Public Property PhysicianEmail As String
        Get
            Return _PhysicianEmail
        End Get
        Set(ByVal value As String)
            _PhysicianEmail = value
        End Set
    End Property

    <DataMember()>
    Public Property VerbalIndicator As Boolean
        Get
            Return _VerbalIndicator
        End Get
        Set(ByVal value As Boolean)
            _VerbalIndicator = value
        End Set
    End Property

    <DataMember()>
    Public Property VerbalAlternateFormatID As Integer?
        Get
            Return _VerbalAlternateFormatID
        End Get
        Set(ByVal value As Integer?)
            _VerbalAlternateFormatID = value
        End Set
    End Property

    <DataMember()>
    Public Property PrescribedMedicalFoods As String
        Get
            Return _PrescribedMedicalFoods
        End Get
        Set(ByVal value As String)
            _PrescribedMedicalFoods = value
        End Set
    End Property

    <DataMember()>
    Public Property PrescribedNonMedicalFoods As String
        Get
            Return _PrescribedNonMedicalFoods
        End Get
        Set(ByVal value As String)
            _PrescribedNonMedicalFoods = value
        End Set
    End Property

    <DataMember()>
    Public Property MedicalDocumentationDetails As List(Of MedicalDocumentationDetail)
        Get
            Return _MedicalDocumentationDetails
        End Get
        Set(ByVal value As List(Of MedicalDocumentationDetail))
            _MedicalDocumentationDetails = value
        End Set
    End Property

    ''' <summary>
    ''' Not a data member, so only VerbalAlternateFormatID is serialized, and this object is looked
    ''' up again from Configuration.Current on every read. SingleOrDefault gives Nothing when no
    ''' configured format has the ID and throws if more than one does; assigning Nothing clears the
    ''' ID.
    ''' </summary>
    Public Property VerbalAlternateFormat As Lookup.VerbalAlternateFormat
        Get
            If VerbalAlternateFormatID.HasValue = True Then
                Return Configuration.Current.VerbalAlternateFormats.Where(Function(o) o.ID = VerbalAlternateFormatID.Value).SingleOrDefault
            Else
                Return Nothing
            End If

        End Get
        Set(ByVal value As Lookup.VerbalAlternateFormat)
            If value IsNot Nothing Then
                Me.VerbalAlternateFormatID = value.ID
            Else
                Me.VerbalAlternateFormatID = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Loads on first read: a saved record (ID not 0) fetches its documents from the food data
    ''' service, while an unsaved one gets an empty list. The result is cached, so later reads never
    ''' fetch again. Because this is a data member, serializing the object can trigger that fetch.
    ''' The private setter stores a copy made by ToList rather than the caller's list.
    ''' </summary>
    <DataMember()> _
    Public Property ScannedDocuments As IList(Of MedicalDocumentationScannedDocument)
        Get
            If m_ScannedDocuments Is Nothing AndAlso ID <> 0 Then
                m_ScannedDocuments = New List(Of MedicalDocumentationScannedDocument)(
                    DataServicesFactory.GetFoodDataService().GetMedicalDocumentationScannedDocuments(ID))
            ElseIf m_ScannedDocuments Is Nothing Then
                m_ScannedDocuments = New List(Of MedicalDocumentationScannedDocument)
            End If

            Return m_ScannedDocuments
        End Get
        Private Set(ByVal value As IList(Of MedicalDocumentationScannedDocument))
            m_ScannedDocuments = value.ToList()
        End Set
    End Property

    Public Property MedicalReason As Lookup.MedicalReason
        Get
            ' A MedicalReasonID of 0 or below means no reason; the setter writes 0 for Nothing, so
            ' the ID and the object round-trip.
            If (MedicalReasonID > 0) Then
                Return Configuration.Current.MedicalReasons.Where(Function(x) x.ID = Me.MedicalReasonID).SingleOrDefault
            Else
                Return Nothing
            End If
        End Get
        Set(value As Lookup.MedicalReason)
            If (value IsNot Nothing) Then
                Me.MedicalReasonID = value.ID
            Else
                Me.MedicalReasonID = 0
            End If
        End Set

    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Links the document back to this record before adding it. On an unsaved record Me.ID is 0, so
    ''' the document's MedicalDocumentationID is 0 too. Reading ScannedDocuments here may first load
    ''' the existing documents from the service.
    ''' </summary>
    Public Overridable Sub AddScannedDocument(ByVal scannedDoc As MedicalDocumentationScannedDocument)
        scannedDoc.MedicalDocumentation = Me
        scannedDoc.MedicalDocumentationID = Me.ID
        ScannedDocuments.Add(scannedDoc)
    End Sub

    Public Sub RemoveScannedDocument(ByVal scannedDoc As MedicalDocumentationScannedDocument)
        ' Going through the property forces m_ScannedDocuments to be created or loaded, so the
        ' Remove on the field below runs on a real list; a Nothing argument is ignored by the
        ' short-circuiting AndAlso.
        If (scannedDoc IsNot Nothing AndAlso ScannedDocuments.Contains(scannedDoc)) Then
            Me.m_ScannedDocuments.Remove(scannedDoc)
        End If
    End Sub

    Public Function Save() As Integer
        Dim lstNewIDs As New List(Of Integer)
        ' The service returns this record's ID and fills lstNewIDs with IDs for the details it
        ' saved.
        Me.ID = DataServicesFactory.GetFoodDataService().AddOrUpdateMedicalDocumentation(Me, lstNewIDs)

        If (lstNewIDs IsNot Nothing AndAlso lstNewIDs.Count <> 0) Then
            ' New IDs are matched by position to the details not marked for delete, in list order.
            ' For example, with details A (marked), B and C and lstNewIDs of 10 and 11, B gets 10
            ' and C gets 11.
            Dim foodRequests = (From e In Me.MedicalDocumentationDetails Where Not e.MarkedForDelete)
            For index As Integer = 0 To lstNewIDs.Count - 1
                foodRequests(index).ID = lstNewIDs(index)
            Next
        End If

        ' Marked details are dropped only after the service call, so they are still in the list
        ' the service receives; removing them earlier would hide them from the service.
        Me.MedicalDocumentationDetails.RemoveAll(Function(e) e.MarkedForDelete)

        Return Me.ID
    End Function

    ''' <summary>
    ''' Saves only the details list, not the record itself, and returns whatever integer the service
    ''' reports.
    ''' </summary>
    Public Function SaveMedicalDocumentationDetails() As Integer
        Return DataServicesFactory.GetFoodDataService().AddOrUpdateMedicalDocumentationDetails(Me.MedicalDocumentationDetails)
    End Function

    ''' <summary>
    ''' This and the shared methods below delegate straight to the food data service with no local
    ''' filtering; for example, which records count as active on asOfDate is decided there.
    ''' </summary>
    Public Shared Function GetAllMedicalDocumentations(ByVal individualID As Integer) As List(Of MedicalDocumentation)
        Return DataServicesFactory.GetFoodDataService().GetAllMedicalDocumentations(individualID)
    End Function

    Public Shared Function GetActiveMedicalDocumentations(ByVal individualID As Integer, ByVal asOfDate As Date) As List(Of MedicalDocumentation)
        Return DataServicesFactory.GetFoodDataService().GetActiveMedicalDocumentations(individualID, asOfDate)
    End Function

    Public Shared Function IsInExistingMedicalDocumentation(ByVal individualID As Integer, ByVal prescriptionDate As Date, ByVal foodSubcategoryID As Integer) As ContainsSubcategory
        Return DataServicesFactory.GetFoodDataService().IsInExistingMedicalDocumentation(individualID, prescriptionDate, foodSubcategoryID)
    End Function

    Public Shared Function GetMedicalDocumentation(ByVal ID As Integer) As MedicalDocumentation
        Return DataServicesFactory.GetFoodDataService().GetMedicalDocumentation(ID)
    End Function


#End Region


End Class
