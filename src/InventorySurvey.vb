Imports System.IO
Imports System.Runtime.Serialization

''' <summary>
''' Header of one stock check. Only members marked DataMember cross the service boundary. Vendor,
''' SurveyStatus, InventorySurveyAssessment, InventorySurveyDetails and CommentThreadID are not
''' marked, so only the ID fields travel and the navigation objects must be rebuilt on the other
''' side.
''' </summary>
<DataContract()>
Public Class InventorySurvey
    Inherits ModelBase

#Region " Cstor "

    '''<summary>
    ''' Initializes a new instance of the <see cref="InventorySurvey" /> class.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Gets or Sets VendorID for the object
    ''' </summary>
    ''' <returns>VendorID as an Integer</returns>
    ''' <remarks>This value is Required</remarks>
    <DataMember()>
    Public Property VendorID As Integer
        Get
            Return m_VendorID
        End Get
        Set(value As Integer)
            m_VendorID = value
        End Set
    End Property
    Private m_VendorID As Integer

    ''' <summary>
    ''' Gets or Sets Vendor for the object
    ''' </summary>
    ''' <returns>Vendor as a Vendor</returns>
    ''' <remarks>This value is Required</remarks>
    Public Overridable Property Vendor As Vendor
        Get
            Return m_Vendor
        End Get
        Set(value As Vendor)
            ' The comparison is by reference, so assigning the same Vendor object again skips the
            ' fixup. The old value is kept so FixupVendor can detach this survey from it.
            If Not (m_Vendor Is value) Then
                Dim previousValue As Vendor = m_Vendor
                m_Vendor = value
                FixupVendor(previousValue)
            End If

        End Set
    End Property
    Private m_Vendor As Vendor

    ''' <summary>
    ''' Gets or Sets OpenedDate for the object
    ''' </summary>
    ''' <returns>OpenedDate as a DateTime</returns>
    ''' <remarks>This value is Required</remarks>
    <DataMember()>
    Public Property OpenedDate As DateTime
        Get
            Return m_OpenedDate
        End Get
        Set(value As DateTime)
            m_OpenedDate = value
        End Set
    End Property
    Private m_OpenedDate As DateTime

    ''' <summary>
    ''' Gets or Sets CompletedDate for the object
    ''' </summary>
    ''' <returns>CompletedDate as a Nullable(Of DateTime)</returns>
    ''' <remarks>This value is Nullable</remarks>
    <DataMember()>
    Public Property CompletedDate As Nullable(Of DateTime)
        Get
            Return m_CompletedDate
        End Get
        Set(value As Nullable(Of DateTime))
            m_CompletedDate = value
        End Set
    End Property
    Private m_CompletedDate As Nullable(Of DateTime)
    <DataMember()>
    Public Property UploadFilename As String

    <DataMember()>
    Public Property IsAuthorizationRelated As Boolean

    ''' <summary>
    ''' Gets or Sets CommentThreadID for the object
    ''' </summary>
    ''' <returns>CommentThreadID as a Nullable(Of Integer)</returns>
    ''' <remarks>This value is Nullable</remarks>
    Public Property CommentThreadID As Nullable(Of Integer)
        Get
            Return m_CommentThreadID
        End Get
        Set(value As Nullable(Of Integer))
            m_CommentThreadID = value
        End Set
    End Property
    Private m_CommentThreadID As Nullable(Of Integer)

    Private Property m_CompletedByAppUserID As Integer?
    <DataMember()>
    Public Property CompletedByAppUserID As Integer?
        Get
            Return m_CompletedByAppUserID
        End Get
        Set(value As Integer?)
            m_CompletedByAppUserID = value
        End Set
    End Property

    <DataMember()>
    Public Property InventorySurveyStatusID As Integer

    Public Property SurveyStatus As Lookup.InventorySurveyStatus
        Get
            ' The status object is loaded once from the configured list and then cached. An ID of
            ' 0 means no status and returns Nothing. Single throws unless exactly one configured
            ' status has this ID.
            If (m_SurveyStatus Is Nothing AndAlso InventorySurveyStatusID <> 0) Then
                ' Once cached, this object is returned even if InventorySurveyStatusID is later
                ' changed directly.
                m_SurveyStatus = Configuration.Current.InventorySurveyStatuses.Where(Function(_Item) _Item.ID = InventorySurveyStatusID).Single()
            End If
            Return m_SurveyStatus
        End Get
        Set(value As Lookup.InventorySurveyStatus)
            ' Assigning Nothing clears the cache but keeps the ID. With an ID of 3 still set, the
            ' next read loads status 3 again.
            If Not value Is Nothing Then
                InventorySurveyStatusID = value.ID
            End If
            m_SurveyStatus = value
        End Set
    End Property
    Private m_SurveyStatus As Lookup.InventorySurveyStatus

    <DataMember()>
    Public Property InventorySurveyAssessmentID As Integer?

    Public Property InventorySurveyAssessment As Lookup.InventorySurveyAssessment
        Get
            ' The nullable ID is used as a condition here, so the lookup is skipped when it is
            ' Nothing or 0. Single throws unless exactly one configured assessment matches.
            If m_InventorySurveyAssessment Is Nothing AndAlso InventorySurveyAssessmentID Then
                m_InventorySurveyAssessment = Configuration.Current.InventorySurveyAssessments.Where(Function(_Item) _Item.ID = InventorySurveyAssessmentID).Single()
            End If
            Return m_InventorySurveyAssessment
        End Get
        Set(value As Lookup.InventorySurveyAssessment)
            ' As with SurveyStatus, assigning Nothing leaves InventorySurveyAssessmentID
            ' unchanged, so the next read reloads from it.
            If value IsNot Nothing Then
                InventorySurveyAssessmentID = value.ID
            End If
            m_InventorySurveyAssessment = value
        End Set
    End Property

    Private m_InventorySurveyAssessment As Lookup.InventorySurveyAssessment

    <DataMember()>
    Public Property ScannedDocuments As List(Of InventorySurveyToScannedDocument)
        Get
            If m_ScannedDocuments Is Nothing Then
                m_ScannedDocuments = New List(Of InventorySurveyToScannedDocument)
            End If
            Return m_ScannedDocuments
        End Get
        Set(value As List(Of InventorySurveyToScannedDocument))
            If Not value Is m_ScannedDocuments Then
                m_ScannedDocuments = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Starts empty so AddScannedDocument and the copying InventorySurveyToScannedDocuments getter have a list to work on.
    ''' </summary>
    Private m_ScannedDocuments As List(Of InventorySurveyToScannedDocument) = New List(Of InventorySurveyToScannedDocument)

    ''' <summary>
    ''' This member shares its storage with ScannedDocuments. Both are serialized, and on
    ''' deserialization whichever setter runs last decides the list.
    ''' </summary>
    <DataMember()>
    Public Property InventorySurveyToScannedDocuments As List(Of InventorySurveyToScannedDocument)
        Get
            ' Returns a copy, so adding to or removing from the result does not change the survey.
            Return New List(Of InventorySurveyToScannedDocument)(m_ScannedDocuments)
        End Get
        Set(value As List(Of InventorySurveyToScannedDocument))
            If Not value Is Nothing Then
                ' The incoming list is copied, and each item gets the survey's current ID. Set ID
                ' before assigning, because items are not stamped again if ID changes later.
                m_ScannedDocuments = value.ToList()
                For Each item As InventorySurveyToScannedDocument In m_ScannedDocuments
                    item.InventorySurveyID = ID
                Next
            Else
                ' Assigning Nothing leaves an empty list rather than Nothing.
                m_ScannedDocuments = New List(Of InventorySurveyToScannedDocument)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or Sets the Survey Details for the object
    ''' </summary>
    ''' <returns>Related InventorySurveyDetail records as a List(of InventorySurveyDetail)</returns>
    ''' <remarks>This value is Required - 0 or more record(s)</remarks>
    Public Overridable Property InventorySurveyDetails As List(Of InventorySurveyDetail)
        Get
            Return m_InventorySurveyDetails
        End Get
        Set(value As List(Of InventorySurveyDetail))
            m_InventorySurveyDetails = value
        End Set
    End Property
    Private m_InventorySurveyDetails As List(Of InventorySurveyDetail) = New List(Of InventorySurveyDetail)


#End Region

#Region "Reopen Survey Audit"
    <DataMember()>
    Public Overridable Property ReopenedDate As Nullable(Of Date)
    <DataMember()>
    Public Overridable Property ReopenedByAppUserID As Nullable(Of Integer)
#End Region

#Region " Methods "

    ''' <summary>
    ''' Called by the framework to handle children properties FixUp logic when they are
    ''' set.  This logic applies to 1:M relationships to ensure automatic FixUp is maintained
    ''' of this object and relevant children.
    ''' </summary>
    Private Sub FixupInventorySurveyDetails(sender As Object, e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
        If Not e.NewItems Is Nothing Then
            For Each item As InventorySurveyDetail In e.NewItems
                item.ID = ID
            Next
        End If

        If Not e.OldItems Is Nothing Then
            For Each item As InventorySurveyDetail In e.OldItems
            Next
        End If
    End Sub

    ''' <summary>
    ''' Called by the framework to handle 1:M and 1:1 parent object property FixUp logic when the parent object is
    ''' set.  This logic applies to 1:M relationships to ensure automatic FixUp is maintained
    ''' of this object and relevant children.
    ''' </summary>
    Private Sub FixupVendor(previousValue As Vendor)
        ' The survey is removed from the previous vendor's list before it is added to the new one,
        ' so it sits in at most one vendor's InventorySurveys through this setter.
        If Not previousValue Is Nothing AndAlso previousValue.InventorySurveys.Contains(Me) Then
            previousValue.InventorySurveys.Remove(Me)
        End If
        ' Setting Vendor to Nothing only detaches it. VendorID keeps its last value.
        If Not Me.Vendor Is Nothing Then
            If Not Me.Vendor.InventorySurveys.Contains(Me) Then
                Me.Vendor.InventorySurveys.Add(Me)
            End If
            ' VendorID is written only when it differs from the vendor's ID.
            If Not Equals(Me.VendorID, Me.Vendor.ID) Then
                Me.VendorID = Me.Vendor.ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the back-reference and appends to the stored list. InventorySurveyID on the document is
    ''' not set here, and a Nothing argument throws.
    ''' </summary>
    Public Overridable Sub AddScannedDocument(scannedDoc As InventorySurveyToScannedDocument)
        scannedDoc.InventorySurvey = Me
        m_ScannedDocuments.Add(scannedDoc)
    End Sub

    ''' <summary>
    ''' Gets the data for the corresponding InventorySurvey object
    ''' All Completed InventorySurveys for a given Vendor
    ''' </summary>
    ''' <returns>Populated List(of InventorySurvey) object</returns>
    Public Shared Function GetAllCompletedInventorySurveys(VendorID As Integer) As List(Of InventorySurvey)
        Return DataServicesFactory.GetVendorDataservice().GetAllCompletedInventorySurveys(VendorID)
    End Function

    ''' <summary>
    ''' Gets the data for the corresponding InventorySurveyItem object
    ''' </summary>
    ''' <returns>Populated List(of InventorySurveyDetail) object</returns>
    Public Shared Function GetInventorySurveyItems(InventorySurveyID As Integer) As List(Of InventorySurveyDetail)
        Return DataServicesFactory.GetVendorDataservice().GetInventorySurveyItems(InventorySurveyID)
    End Function

    ''' <summary>
    ''' Gets the contact person data for the logged on user's Vendor record
    ''' </summary>
    ''' <returns>List of AppUser objects</returns>
    Public Shared Function GetAppUsersByRole(RoleID As Integer) As List(Of AppUser)
        Return DataServicesFactory.GetSecurityDataservice.GetAppUsersByRole(RoleID)
    End Function

    Public Shared Function GetPersonByID(UserID As Integer) As Person
        Return DataServicesFactory.GetSecurityDataservice.GetPersonByID(UserID)
    End Function

    ''' <summary>
    ''' Gets the corresponding InventorySurvey object
    ''' </summary>
    ''' <returns>Populated InventorySurvey object</returns>
    Public Shared Function GetCurrentInventorySurvey(VendorID As Integer) As InventorySurvey
        Return DataServicesFactory.GetVendorDataservice().GetCurrentInventorySurvey(VendorID)
    End Function

    ''' <summary>
    ''' Gets the corresponding InventorySurvey object
    ''' </summary>
    ''' <returns>Populated InventorySurvey object</returns>
    Public Shared Function GetInventorySurvey(InventorySurveyID As Integer) As InventorySurvey
        Return DataServicesFactory.GetVendorDataservice().GetInventorySurvey(InventorySurveyID)
    End Function

    Public Shared Function IsCategoryMinimum(PeerGroupID As Integer, FoodSubCategoryID As Integer) As Boolean
        Return DataServicesFactory.GetVendorDataservice().IsCategoryMinimum(PeerGroupID, FoodSubCategoryID)
    End Function

    ''' <summary>
    ''' Inserts or updates the item in the database
    ''' </summary>
    ''' <param name="InventorySurvey">InventorySurvey (Header + Details) object with the new/updated values</param>
    Public Shared Function Save(InventorySurvey As InventorySurvey) As InventorySurvey
        ' Returns the survey produced by the data service. Callers should use that returned
        ' object, for example to pick up an ID assigned on insert.
        Return DataServicesFactory.GetVendorDataservice().InsertOrUpdateInventorySurvey(InventorySurvey)
    End Function

    ''' <summary>
    ''' Deletes the item in the database
    ''' </summary>
    ''' <returns>The number of items deleted from the database</returns>
    Public Shared Function DeleteCurrentInventorySurvey(InventorySurveyID As Integer) As Boolean
        Return DataServicesFactory.GetVendorDataservice().DeleteInventorySurvey(InventorySurveyID)
    End Function

    ''' <summary>
    ''' Gets the list of new Inventory Survey Detail for a Survey
    ''' </summary>
    Public Shared Function GetNewInventorySurveyItems(PeerGroupID As Integer, EffectiveDate As Nullable(Of DateTime)) As List(Of InventorySurveyDetail)
        Return DataServicesFactory.GetVendorDataservice().GetNewInventorySurveyItems(PeerGroupID, EffectiveDate, Nothing)
    End Function

    Public Shared Function ConvertUploadedFileToInventorySurvey(UploadedFileFileStream As FileStream) As InventorySurvey
        Dim Survey As InventorySurvey = Nothing

        Return Survey
    End Function

#End Region
End Class

''' <summary>
''' One row per food subcategory in a survey: minimum, acceptable and unacceptable counts, and
''' requirement flags. The InventorySurvey back-reference and CommentThreadID are not serialized, so
''' only InventorySurveyID links a row to its header after transfer.
''' </summary>
<DataContract()>
Public Class InventorySurveyDetail
    Inherits ModelBase

#Region " Cstor "

    '''<summary>
    ''' Initializes a new instance of the <see cref="InventorySurveyDetail" /> class.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Gets or Sets InventorySurveyID for the object
    ''' </summary>
    ''' <returns>InventorySurveyID as an Integer</returns>
    ''' <remarks>This value is Required</remarks>
    <DataMember()>
    Public Property InventorySurveyID As Integer

    ''' <summary>
    ''' Gets or Sets the FoodSubcategoryID for the object
    ''' </summary>
    ''' <returns>FoodSubcategoryID as an Integer</returns>
    ''' <remarks>This value is Required</remarks>
    <DataMember()>
    Public Property FoodSubCategoryID As Integer
    ''' <summary>
    ''' Gets or Sets the Minimum Required Quantity on Hand for the object
    ''' </summary>
    ''' <returns>MinimumRequiredQty as an Integer</returns>
    <DataMember()>
    Public Property MinimumRequiredQty As Integer

    ''' <summary>
    ''' Gets or Sets AcceptableQty for the object
    ''' </summary>
    ''' <returns>AcceptableQty as an Integer</returns>
    ''' <remarks>This value is Required</remarks>
    <DataMember()>
    Public Property AcceptableQty As Integer

    ''' <summary>
    ''' Gets or Sets UnacceptableQty for the object
    ''' </summary>
    ''' <returns>UnacceptableQty as an Integer</returns>
    ''' <remarks>This value is Required</remarks>
    <DataMember()>
    Public Property UnacceptableQty As Integer

    ''' <summary>
    ''' Gets or Sets PriceMissing for the object
    ''' </summary>
    ''' <returns>True if Price Missing for an Item in the Survey</returns>
    ''' <remarks>This value is Required</remarks>
    <DataMember()>
    Public Property PriceMissing As Boolean

    <DataMember()>
    Public Property MeetRequirement As Boolean

    ''' <summary>
    ''' Nullable, so a variety requirement can be left unset as well as met or not met.
    ''' </summary>
    <DataMember()>
    Public Property MeetVarietyRequirement As Boolean?

    ''' <summary>
    ''' Gets or Sets CommentThreadID for the object
    ''' </summary>
    ''' <returns>CommentThreadID as a Nullable(Of Integer)</returns>
    ''' <remarks>This value is Nullable</remarks>
    Public Property CommentThreadID As Nullable(Of Integer)
        Get
            Return m_CommentThreadID
        End Get
        Set(value As Nullable(Of Integer))
            m_CommentThreadID = value
        End Set
    End Property
    Private m_CommentThreadID As Nullable(Of Integer)

    <DataMember()>
    Public Property lkPackageTypeID As Integer?

    <DataMember()>
    Public Property IsCategoryMinimum As Boolean

    'properties added for Varieties
    <DataMember()>
    Public Property IsVariety As Boolean

    <DataMember()>
    Public Property VarietyComment As String

    ''' <summary>
    ''' Gets or Sets the InventorySurvey for the object
    ''' </summary>
    ''' <returns>.InventorySurvey as a InventorySurvey</returns>
    ''' <remarks>This object is Required</remarks>
    Public Property InventorySurvey As InventorySurvey
        Get
            Return m_InventorySurvey
        End Get
        Set(value As InventorySurvey)
            m_InventorySurvey = value
        End Set
    End Property
    Private m_InventorySurvey As InventorySurvey

#End Region

#Region " Methods "

    Public Function GetUnitOfMeasureString() As String
        Dim val As String = String.Empty

        ' A package type takes precedence over the subcategory's unit of measure. If no configured
        ' package type matches, FirstOrDefault leaves Nothing rather than an empty string.
        If lkPackageTypeID.IsNotEmpty Then
            val = Configuration.Current.PackageTypes.Where(Function(m) m.ID = lkPackageTypeID.Value).Select(Function(m) m.Name).FirstOrDefault
        Else
            ' Only positive subcategory IDs are looked up. With neither a package type nor a known
            ' subcategory, the result stays empty.
            If Me.FoodSubCategoryID > 0 Then
                Dim FoodSubCat As FoodSubCategory = FoodSubcategory.GetFoodSubcategory(Me.FoodSubCategoryID)
                If Not FoodSubCat Is Nothing Then
                    val = FoodSubCat.GetUnitOfMeasureByCategoryCode
                End If
            End If
        End If

        Return val
    End Function

#End Region

End Class

''' <summary>
''' Links a scanned document to a survey. Only InventorySurveyID is serialized, and the
''' InventorySurvey reference has to be set again after transfer, for example through
''' AddScannedDocument.
''' </summary>
<DataContract()>
Public Class InventorySurveyToScannedDocument
    Inherits ScannedDocument

#Region " Cstor "

    '''<summary>
    ''' Initializes a new instance of the <see cref="InventorySurveyToScannedDocument" /> class.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Gets or Sets InventorySurveyID for the object
    ''' </summary>
    ''' <returns>InventorySurveyID as an Integer</returns>
    ''' <remarks>This value is Required</remarks>
    <DataMember()>
    Public Property InventorySurveyID As Integer

    ''' <summary>
    ''' Gets or Sets InventorySurvey for the object
    ''' </summary>
    ''' <returns>InventorySurvey as a InventorySurvey</returns>
    ''' <remarks>This value is Required</remarks>
    Public Property InventorySurvey As InventorySurvey
        Get
            Return m_InventorySurvey
        End Get
        Set(value As InventorySurvey)
            m_InventorySurvey = value
        End Set
    End Property
    Private m_InventorySurvey As InventorySurvey

    Public Property Dummy As Boolean

#End Region

End Class
