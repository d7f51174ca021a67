' Builds and manages vendor price surveys. The shared members read, search, save, delete and list
' surveys through the vendor data service, and they turn an uploaded CSV file into a new unsaved
' survey or produce a CSV template for a vendor. The instance members keep each survey's UPC items
' and scanned documents tied back to it. Submit sets the status, ValidateSubmit checks the survey,
' and Save then drops zero-priced items before it persists the survey. GetCascadeVendors lists the
' sibling vendors that a submitted survey can be cascaded to, and CloneAsNew copies a survey as a
' new unsaved one.
Imports System.IO
Imports Tormevo.Model.ValidationExceptions
Imports System.Data.Common
Imports Tormevo.Utility
Imports System.Data.Entity
Imports Tormevo.Framework
Imports System.Collections.Specialized

<Runtime.Serialization.DataContract()>
Partial Public Class PriceSurvey
    Inherits ModelBase

    ''' <summary>
    ''' Fills the scanned-document list at construction, because the ScannedDocuments getter copies
    ''' this field and needs a list to copy.
    ''' </summary>
    Public Sub New()
        m_ScannedDocuments = New List(Of PriceSurveyToScannedDocument)
    End Sub

#Region "ModelBase Overrides"
#Region "Properties"
    Private m_VendorID As Integer
    <Runtime.Serialization.DataMember()>
    Public Property VendorID As Integer
        Get
            Return m_VendorID
        End Get
        Set(value As Integer)
            m_VendorID = value
        End Set
    End Property

    <Runtime.Serialization.DataMember()>
    Public Property VendorPeerGroupId As Integer

    <Runtime.Serialization.DataMember()>
    Public Property VendorAuthorizationStatusId As Integer

    Private m_SurveyDate As Date
    <Runtime.Serialization.DataMember()>
    Public Property SurveyDate As Date
        Get
            ' Only the kind is stamped as UTC; the stored ticks are not converted, so the value
            ' reads back with the same clock time it was given.
            Return Date.SpecifyKind(m_SurveyDate, DateTimeKind.Utc)
        End Get
        Set(value As Date)
            m_SurveyDate = value
        End Set
    End Property

    Private m_EffectiveDate As Date
    <Runtime.Serialization.DataMember()>
    Public Property EffectiveDate As Date
        Get
            Return Date.SpecifyKind(m_EffectiveDate, DateTimeKind.Utc)
        End Get
        Set(value As Date)
            ' Only the date part is kept, so a value of 3:45 PM on a day is stored as midnight of
            ' that day, and comparisons against Date.Today work whole-day.
            m_EffectiveDate = value.Date
        End Set
    End Property

    <Runtime.Serialization.DataMember()>
    Public Property ExpirationDate As Date?

    <Runtime.Serialization.DataMember()>
    Public Property PriceSurveyStatusID As Integer

    <Runtime.Serialization.DataMember()>
    Public Property UploadFilename As String

    <Runtime.Serialization.DataMember()>
    Public Property IsVendorSubmitted As Boolean?

    <Runtime.Serialization.DataMember()>
    Public Property PostUploadMessage As String

    <Runtime.Serialization.DataMember()>
    Public Property CompletedByAppUserID As Integer

    Private m_PriceSurveyStatus As Lookup.PriceSurveyStatus
    Public Property PriceSurveyStatus As Lookup.PriceSurveyStatus
        Get
            ' Loads the lookup on first read from the configured status list. Single throws if the
            ' ID matches no entry or more than one entry. An ID of 0 leaves the property Nothing.
            If (m_PriceSurveyStatus Is Nothing AndAlso PriceSurveyStatusID <> 0) Then m_PriceSurveyStatus = (From _Item In Configuration.Current.PriceSurveyStatuses Where _Item.ID = PriceSurveyStatusID Select (_Item)).Single
            Return m_PriceSurveyStatus
        End Get
        Set(value As Lookup.PriceSurveyStatus)
            ' Keeps PriceSurveyStatusID in step with the lookup object, so both the display logic
            ' and persistence see the new status.
            m_PriceSurveyStatus = value
            PriceSurveyStatusID = value.ID
        End Set
    End Property

    Private m_PriceSurveyStatusDisplay As String
    Public ReadOnly Property PriceSurveyStatusDisplay As String
        Get
            ' Maps the stored status to display text. A Submitted survey is Expired when
            ' ExpirationDate is before today, Pending when EffectiveDate is after today, and
            ' Current otherwise. For example, a survey effective tomorrow with no expiration shows
            ' Pending. Statuses not listed here throw.
            Select Case PriceSurveyStatusID
                Case PriceSurveyStatuses.Blank
                    Return PriceSurveyStatusesDisplay.Unsubmitted.StringValue
                Case PriceSurveyStatuses.Submitted
                    If ExpirationDate IsNot Nothing AndAlso ExpirationDate < Date.Today Then Return PriceSurveyStatusesDisplay.Expired.StringValue
                    If Me.EffectiveDate > Date.Today Then Return PriceSurveyStatusesDisplay.Pending.StringValue
                    If Me.EffectiveDate <= Date.Today Then Return PriceSurveyStatusesDisplay.Current.StringValue
                Case PriceSurveyStatuses.DeniedEarlySubmission
                    Return PriceSurveyStatusesDisplay.DeniedEarlySubmission.StringValue
                Case PriceSurveyStatuses.DeniedPriceOverage
                    Return PriceSurveyStatusesDisplay.DeniedPriceOverage.StringValue
                Case PriceSurveyStatuses.DeniedResubmissionDenial
                    Return PriceSurveyStatusesDisplay.DeniedResubmissionDenial.StringValue
                ' DeletedFromSystem leaves the Select and returns the backing field, which nothing
                ' in this class assigns.
                Case PriceSurveyStatuses.DeletedFromSystem
                Case Else
                    Throw New NotImplementedException
            End Select
            Return m_PriceSurveyStatusDisplay
        End Get
    End Property

    Private m_ScannedDocuments As List(Of PriceSurveyToScannedDocument)
    <Runtime.Serialization.DataMember()>
    Public Property ScannedDocuments As List(Of PriceSurveyToScannedDocument)
        Get
            ' Returns a copy, so a caller that adds to or removes from the returned list does not
            ' change the survey. Changes must go through the setter.
            Return New List(Of PriceSurveyToScannedDocument)(m_ScannedDocuments)
        End Get
        Set(value As List(Of PriceSurveyToScannedDocument))
            If value IsNot Nothing Then
                ' Copies the incoming list and points each document back at this survey. Assigning
                ' Nothing resets the property to an empty list, so the getter always has something
                ' to copy.
                m_ScannedDocuments = value.ToList
                For Each doc As PriceSurveyToScannedDocument In m_ScannedDocuments
                    doc.PriceSurvey = Me
                Next
            Else
                m_ScannedDocuments = New List(Of PriceSurveyToScannedDocument)
            End If
        End Set
    End Property

    Private m_VendorIdsToCascade As List(Of Integer)
    <Runtime.Serialization.DataMember()>
    Public Property VendorIdsToCascade As List(Of Integer)
        Get
            Return m_VendorIdsToCascade
        End Get
        Set(value As List(Of Integer))
            m_VendorIdsToCascade = value
        End Set
    End Property

    Private m_IsACopy As Boolean
    Public Property IsACopy As Boolean
        Get
            Return m_IsACopy
        End Get
        Set(value As Boolean)
            m_IsACopy = value
        End Set
    End Property

    Private _PriceSurveyUpcs As ICollection(Of PriceSurveyUpc)
    <Runtime.Serialization.DataMember()>
    Public Overridable Property PriceSurveyUpcs As ICollection(Of PriceSurveyUpc)
        Get
            ' Created lazily as a FixupCollection wired to FixupPriceSurveyUpcs, so items added to
            ' it pick up this survey's ID.
            If _PriceSurveyUpcs Is Nothing Then
                Dim newCollection As New FixupCollection(Of PriceSurveyUpc)
                AddHandler newCollection.CollectionChanged, AddressOf FixupPriceSurveyUpcs
                _PriceSurveyUpcs = newCollection
            End If
            Return _PriceSurveyUpcs
        End Get
        Set(value As ICollection(Of PriceSurveyUpc))
            ' Moves the change handler from the old collection to the new one, so only the current
            ' collection updates item IDs. Assigning a plain List, as CreateFromStream and
            ' CloneAsNew do, attaches no handler.
            If _PriceSurveyUpcs IsNot value Then
                Dim previousFixup As FixupCollection(Of PriceSurveyUpc) = TryCast(_PriceSurveyUpcs, FixupCollection(Of PriceSurveyUpc))
                If previousFixup IsNot Nothing Then RemoveHandler previousFixup.CollectionChanged, AddressOf FixupPriceSurveyUpcs
                _PriceSurveyUpcs = value
                Dim newFixup As FixupCollection(Of PriceSurveyUpc) = TryCast(value, FixupCollection(Of PriceSurveyUpc))
                If newFixup IsNot Nothing Then AddHandler newFixup.CollectionChanged, AddressOf FixupPriceSurveyUpcs
            End If
        End Set
    End Property

#End Region
#End Region

    ''' <summary>
    ''' Handler for the FixupCollection. Each newly added item is given the survey's current ID,
    ''' which is 0 while the survey is unsaved.
    ''' </summary>
    Private Sub FixupPriceSurveyUpcs(sender As Object, e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As PriceSurveyUpc In e.NewItems
                item.PriceSurveyID = ID
            Next
        End If
        If e.OldItems IsNot Nothing Then
            For Each item As PriceSurveyUpc In e.OldItems
            Next
        End If
    End Sub

    Public Shared Function GetPriceSurvey(PriceSurveyId As Integer) As PriceSurvey
        Return DataServicesFactory.GetVendorDataservice().GetPriceSurvey(PriceSurveyId)
    End Function

    ''' <summary>
    ''' Returns Nothing when the survey belongs to another vendor, so the caller cannot tell a
    ''' foreign survey from a missing one.
    ''' </summary>
    Public Shared Function GetPriceSurvey(PriceSurveyId As Integer, VendorId As Integer) As PriceSurvey
        Dim Dat As PriceSurvey = GetPriceSurvey(PriceSurveyId)
        If (Dat IsNot Nothing AndAlso Dat.VendorID <> VendorId) Then Dat = Nothing
        Return Dat
    End Function

    Public Shared Function GetUnsubmittedPriceSurvey(AnyVendorID As Integer) As PriceSurvey
        Return DataServicesFactory.GetVendorDataservice().GetUnsubmittedPriceSurvey(AnyVendorID)
    End Function

    Public Shared Function GetPriceSurveysByVendor(AnyVendorID As Integer) As List(Of PriceSurveySearchResult)
        Return DataServicesFactory.GetVendorDataservice().GetPriceSurveysByVendor(AnyVendorID)
    End Function

    Public Shared Function SearchPriceSurveys(PriceSurveySearch As PriceSurveySearch) As List(Of PriceSurveySearchResult)
        Return DataServicesFactory.GetVendorDataservice().SearchPriceSurveys(PriceSurveySearch)
    End Function

    Public Shared Function GetSubmittedPriceSurveysByVendor(AnyVendorID As Integer) As List(Of PriceSurveySearchResult)
        Return DataServicesFactory.GetVendorDataservice().GetSubmittedPriceSurveysByVendor(AnyVendorID)
    End Function
    Public Shared Function GetUpcByUpcCode(UpcCode As String) As UPC
        Return DataServicesFactory.GetFoodDataService.GetUPCByCode(UpcCode)
    End Function
    Public Shared Function GetLocalAgencies() As List(Of LocalAgency)
        Return DataServicesFactory.GetCommonDataservice.GetLocalAgencies
    End Function
    Public Function GetRequiredFoodCategories(PeerGroupId As Integer) As List(Of FoodCategory)
        Return DataServicesFactory.GetVendorDataservice.GetRequiredFoodCategories(PeerGroupId)
    End Function
    Public Function GetRequiredFoodSubcategories(PeerGroupId As Integer) As List(Of FoodSubcategory)
        Return DataServicesFactory.GetVendorDataservice.GetRequiredFoodSubcategories(PeerGroupId)
    End Function
    Public Shared Function GetCurrentPeerGroupAssignment(VendorID As Integer) As PeerGroupAssignment
        Return DataServicesFactory.GetVendorDataservice.GetCurrentPeerGroupAssignment(VendorID)
    End Function
    Public Shared Function GetPriceSurveyID(VendorID As Integer, Optional EffectiveDate As Date? = Nothing) As Integer?
        Return DataServicesFactory.GetVendorDataservice.GetPriceSurveyID(VendorID, EffectiveDate)
    End Function
    ''' <summary>
    ''' The vendor's price survey that GetPriceSurveyID picks for EffectiveDate, or Nothing when
    ''' there is none.
    ''' </summary>
    Public Shared Function GetCurrentPriceSurvey(VendorID As Integer, Optional EffectiveDate As Date? = Nothing) As PriceSurvey
        ' Resolves the ID first and then loads the survey, so the two lookups use the same vendor
        ' and date.
        Dim PriceSurveyID As Integer? = GetPriceSurveyID(VendorID, EffectiveDate)
        Return If(PriceSurveyID.HasValue, GetPriceSurvey(PriceSurveyID.Value), Nothing)
    End Function
    Public Shared Function GetPriceSurveyStatusID(VendorID As Integer, Optional EffectiveDate As Date? = Nothing) As PriceSurveyStatuses?
        Dim iStatusId As Integer? = DataServicesFactory.GetVendorDataservice.GetPriceSurveyStatusID(VendorID, EffectiveDate)
        ' Converts the data service's nullable integer to the nullable enum, keeping Nothing as
        ' Nothing.
        Return If(iStatusId Is Nothing, CType(Nothing, PriceSurveyStatuses?), CType(iStatusId.Value, PriceSurveyStatuses))
    End Function

    ''' <summary>
    ''' Before saving, every item whose SurveyPrice is 0 is removed from PriceSurveyUpcs when
    ''' RemoveZeroPricedItems is set. Removed items that already have a database ID (non-zero) are
    ''' passed on so the data service can delete those rows. Returns the data service's integer
    ''' result, which Submit stores as the survey ID.
    ''' </summary>
    Public Function Save(CascadeToSelectedVendors As Boolean, ExcludeMainPriceSurveySave As Boolean, Optional RemoveZeroPricedItems As Boolean = True) As Integer
        Dim deletedUpcs As New List(Of PriceSurveyUpc)
        Dim zeroPricedUpcs As New List(Of PriceSurveyUpc)
        Dim deletedUpcIds As New List(Of Integer)
        If RemoveZeroPricedItems Then
            For Each psu As PriceSurveyUpc In PriceSurveyUpcs
                If psu.SurveyPrice = 0D OrElse psu.SurveyPrice = Nothing Then
                    zeroPricedUpcs.Add(psu)
                    If psu.ID <> 0 Then deletedUpcs.Add(psu)
                End If
            Next
            ' Removals happen in a second loop because removing items while enumerating the same
            ' collection would invalidate the enumerator.
            For Each psu As PriceSurveyUpc In zeroPricedUpcs
                PriceSurveyUpcs.Remove(psu)
            Next
            For Each psu As PriceSurveyUpc In deletedUpcs
                deletedUpcIds.Add(psu.ID)
            Next
        End If
        ' Passes the configured new-applicant price acceptance method along with the cascade and
        ' exclude flags, so the data service decides how to treat the main survey and the cascaded
        ' copies.
        Return DataServicesFactory.GetVendorDataservice.InsertOrUpdatePriceSurveyAndTrimUpcs(Me, deletedUpcIds, CascadeToSelectedVendors, SystemConfiguration.Current.NewApplicantPriceAcceptanceMethodId, ExcludeMainPriceSurveySave)
    End Function

    ''' <summary>
    ''' Builds one line per missing required UPC in the form "key - value price is a required
    ''' field." and falls back to a generic message when the result has no missing-UPC details.
    ''' </summary>
    Private Function GetMissingUPCsMessage(Vendor As PriceSurveyValidationSearchResult) As String
        Dim MissingUPCsMessage As New Text.StringBuilder
        If Vendor IsNot Nothing AndAlso Vendor.MissingMinimumInventoryUPCs IsNot Nothing Then
            For Each MissingUpc As KeyValuePair(Of String, String) In Vendor.MissingMinimumInventoryUPCs
                If MissingUPCsMessage.Length > 0 Then MissingUPCsMessage.AppendLine()
                MissingUPCsMessage.AppendFormat("{0} - {1} price is a required field.", MissingUpc.Key, MissingUpc.Value)
            Next
        End If
        Return If(MissingUPCsMessage.Length > 0, MissingUPCsMessage.ToString, "There are missing UPCs.")
    End Function
    ''' <summary>
    ''' Runs the data service's validation for this survey. It finds this vendor's row in the
    ''' results and takes the status that the row computes. It then throws in a fixed order: missing
    ''' minimum inventory, then too many future surveys, then a duplicate effective date on any row,
    ''' then a status left Blank. With no results, or no row for this vendor, the status is left
    ''' unchanged. The return value is True whenever the status is not Blank.
    ''' </summary>
    Private Function ValidateSubmit() As Boolean
        Dim VSF As New PriceSurveyValidationFilter(Me)
        Dim PriceSurveyValidationResults As List(Of PriceSurveyValidationSearchResult) = DataServicesFactory.GetVendorDataservice.GetPriceSurveyValidationResults(VSF)
        If PriceSurveyValidationResults IsNot Nothing AndAlso PriceSurveyValidationResults.Any Then
            Dim currentVendorId As Integer = Me.VendorID
            Dim Vendor As PriceSurveyValidationSearchResult = PriceSurveyValidationResults.FirstOrDefault(Function(m) m.VendorID = currentVendorId)
            If Vendor IsNot Nothing Then
                ' The status is overwritten before the checks below, so a denial status set here
                ' is the one that Submit then saves.
                Me.PriceSurveyStatusID = Vendor.GetPriceSurveyStatusID
                If Vendor.IsMissingMinimumInventoryItems Then Throw New PriceSurveyValidationException(PriceSurveySubmissionRule.MinimumInventoryViolated, GetMissingUPCsMessage(Vendor))
                If Vendor.IsFutureSubmissionLimitExceeded Then Throw New PriceSurveyValidationException(PriceSurveySubmissionRule.ExceededMaximumActivePriceSurveys)
                If PriceSurveyValidationResults.Any(Function(m) m.IsDuplicateEffectiveDateFound) Then Throw New PriceSurveyValidationException(PriceSurveySubmissionRule.DuplicateEffectiveDates)
                If PriceSurveyStatusID = PriceSurveyStatuses.Blank Then Throw New PriceSurveyValidationException("An unhandled price survey submission rule was violated.")
            End If
        End If
        Return PriceSurveyStatusID <> PriceSurveyStatuses.Blank
    End Function
    Public Sub Submit(BypassValidation As Boolean, DontSaveOnDenial As Boolean)
        ' Without bypass, any status at or below Submitted is raised to Submitted, and higher
        ' statuses are left alone. ValidateSubmit then starts from Submitted, and if the
        ' validation returns no row for this vendor the survey still counts as submittable.
        If Not BypassValidation Then
            'Still needed to display to user when displaying future Price Survey Submission options
            If Me.PriceSurveyStatusID <= PriceSurveyStatuses.Submitted Then Me.PriceSurveyStatusID = PriceSurveyStatuses.Submitted
        End If

        If BypassValidation OrElse ValidateSubmit() Then
            ' Cascading to other vendors happens only when the survey ends up Submitted. A survey
            ' that validation moved to a denied status is still saved, but only for this vendor.
            Dim IsSuccessfulSubmission As Boolean = PriceSurveyStatusID = PriceSurveyStatuses.Submitted
            ID = Save(IsSuccessfulSubmission, False)
        End If
    End Sub

    Public Shared Sub SoftDeletePriceSurvey(PriceSurveyId As Integer)
        DataServicesFactory.GetVendorDataservice.SoftDeletePriceSurvey(PriceSurveyId)
    End Sub
    Public Shared Sub DeletePriceSurvey(PriceSurveyId As Integer)
        DataServicesFactory.GetVendorDataservice.DeletePriceSurvey(PriceSurveyId)
    End Sub

    ''' <summary>
    ''' Returns status IDs as integers for callers that filter by status groups.
    ''' </summary>
    Public Shared Function GetActiveStatuses() As List(Of Integer)
        ' 2) Active/Approved
        Dim List As New List(Of Integer)
        List.Add(PriceSurveyStatuses.Submitted)
        Return List
    End Function

    ' 3,4,5) DeniedEarlySubmission, DeniedPriceOverage, DeniedResubmissionDenial
    Public Shared Function GetDeniedStatuses() As List(Of Integer)
        Dim List As New List(Of Integer)
        List.Add(PriceSurveyStatuses.DeniedEarlySubmission)
        List.Add(PriceSurveyStatuses.DeniedPriceOverage)
        List.Add(PriceSurveyStatuses.DeniedResubmissionDenial)
        Return List
    End Function

    ' 6) DeletedFromSystem
    Public Shared Function GetDeletedStatuses() As List(Of Integer)
        Dim List As New List(Of Integer)
        List.Add(PriceSurveyStatuses.DeletedFromSystem)
        Return List
    End Function

    ''' <summary>
    ''' Parses an uploaded CSV into a new unsaved survey dated today. Row 1 holds the state code and
    ''' vendor WIC ID, row 2 holds column headers, and each later row is one item. Vendor and column
    ''' problems are collected and thrown together before any item is read. Duplicate UPCs, or a
    ''' file that yields no usable items, are logged as failed uploads and thrown. Otherwise the
    ''' per-category counts become PostUploadMessage.
    ''' </summary>
    Private Shared Function CreateFromStream(inStream As Stream, UploadFileName As String, VendorID As Integer) As PriceSurvey
        Dim sbError As String = String.Empty

        Dim newSurvey As New PriceSurvey
        newSurvey.CreatedDate = TormevoDateTime.Now
        ' Subtracting TimeOfDay leaves midnight of the creation day for both the survey and
        ' effective dates.
        newSurvey.SurveyDate = newSurvey.CreatedDate.Subtract(newSurvey.CreatedDate.TimeOfDay)
        newSurvey.EffectiveDate = newSurvey.CreatedDate.Subtract(newSurvey.CreatedDate.TimeOfDay)
        newSurvey.UploadFilename = UploadFileName
        newSurvey.PriceSurveyStatusID = PriceSurveyStatuses.Blank

        Dim strWicId As String = String.Empty
        Dim lstPriceSurveyUpc As New List(Of PriceSurveyUpc)
        Dim iTotalRecords As Integer = 0
        Dim iZeroPriceRecords As Integer = 0
        Dim iZeroQuantityRecords As Integer = 0
        Dim iMissingPkgTypeRecords As Integer = 0
        Dim iInvalidPkgTypeRecords As Integer = 0
        If inStream IsNot Nothing Then
            ' Rewinds the stream when it can, so a stream that has already been read is parsed
            ' from its start.
            If inStream.CanSeek Then inStream.Seek(0, SeekOrigin.Begin)
            ' Copies into memory so the parser reads its own buffer and disposing it leaves the
            ' caller's stream open.
            Using buffer As New MemoryStream
                inStream.CopyTo(buffer)
                buffer.Seek(0, SeekOrigin.Begin)
                Using csvReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(buffer)
                    csvReader.TextFieldType = FileIO.FieldType.Delimited
                    csvReader.SetDelimiters(",")

                    'GET Header Row (State Code, Vendor WIC ID)
                    Dim headRow As String() = If(csvReader.EndOfData, New String() {}, csvReader.ReadFields())

                    'GET Column Names
                    Dim colRow As String() = If(csvReader.EndOfData, New String() {}, csvReader.ReadFields())

                    'GET Vendor WIC ID
                    strWicId = If(headRow.Count < 2, String.Empty, headRow(1))

                    ' A position of -1 marks a column that was not found. The checks further down
                    ' rely on this value.
                    Dim iColPosition_Product_UpcCode As Integer = -1
                    Dim iColPosition_Price As Integer = -1
                    Dim iColPosition_Quantity As Integer = -1
                    Dim iColPosition_PkgType As Integer = -1
                    Dim iColPosition_Required As Integer = -1
                    ' Headers are matched by lower-cased substring, checked in this order: upc,
                    ' price, quan, req, then uom or package. A later matching column overwrites an
                    ' earlier one. The template's headers "UPC Code", "Price", "Quantity",
                    ' "Required" and "Package Type/UOM" each match exactly one test, and its Food
                    ' Category, Food Subcategory and Product headers match none.
                    For i As Integer = 0 To colRow.Count - 1
                        Dim colName As String = String.Concat(String.Empty, colRow(i)).ToLower
                        If colName.Contains("upc") Then
                            iColPosition_Product_UpcCode = i
                        ElseIf colName.Contains("price") Then
                            iColPosition_Price = i
                        ElseIf colName.Contains("quan") Then
                            iColPosition_Quantity = i
                        ElseIf colName.Contains("req") Then
                            iColPosition_Required = i
                        ElseIf colName.Contains("uom") OrElse colName.Contains("package") Then
                            iColPosition_PkgType = i
                        End If
                    Next

                    'Vendor Validation
                    Dim sVendorWicId As String = strWicId
                    ' Drops one leading A or V (either case), so "V12345" is looked up as "12345".
                    If sVendorWicId.IsNotEmpty AndAlso (sVendorWicId.ToUpper.StartsWith("A") OrElse sVendorWicId.ToUpper.StartsWith("V")) Then sVendorWicId = sVendorWicId.Substring(1)
                    Dim currentVendor As Vendor = Vendor.GetVendorByWicID(sVendorWicId)
                    ' The vendor passed in is used only when the file gives no WIC ID. A WIC ID
                    ' that matches no vendor is not replaced.
                    If currentVendor Is Nothing AndAlso String.IsNullOrWhiteSpace(sVendorWicId) AndAlso VendorID > 0 Then currentVendor = Vendor.GetVendor(VendorID)
                    If currentVendor IsNot Nothing Then
                        newSurvey.VendorID = currentVendor.ID
                        Dim pga As PeerGroupAssignment = Vendor.GetCurrentPeerGroupAssignment(currentVendor.ID)
                        If pga IsNot Nothing Then newSurvey.VendorPeerGroupId = pga.PeerGroupID
                    End If
                    ' Without a WIC ID and without a vendor the message is "Vendor not found".
                    ' Otherwise the file's vendor must be the VendorID passed in; any mismatch
                    ' reports the WIC ID as not valid.
                    If currentVendor Is Nothing AndAlso String.IsNullOrWhiteSpace(strWicId) Then
                        sbError &= "Vendor not found." & Environment.NewLine
                    ElseIf currentVendor Is Nothing OrElse Not currentVendor.ID = VendorID Then
                        sbError &= "WIC ID of " & strWicId & " is not valid." & Environment.NewLine
                    End If

                    If iColPosition_Product_UpcCode < 0 Then sbError &= "UPC Code column is a required field." & Environment.NewLine
                    If iColPosition_Price < 0 Then sbError &= "Price column is a required field." & Environment.NewLine
                    If iColPosition_Quantity < 0 Then sbError &= "Quantity column is a required field." & Environment.NewLine
                    If iColPosition_Required < 0 Then sbError &= "Required column is a required field." & Environment.NewLine
                    If iColPosition_PkgType < 0 Then sbError &= "Package Type/UoM column is a required field." & Environment.NewLine

                    'Throw error if items are incorrect
                    If sbError.IsNotEmpty Then Throw New PriceSurveyValidationException(sbError)

                    ' Candidate items come from the vendor's peer group. With no vendor found,
                    ' VendorPeerGroupId is still 0, but the error thrown above stops execution
                    ' before this point in that case.
                    Dim UPCs As List(Of PriceSurveyUpc) = PriceSurveyVM.GetUPCs(newSurvey.VendorPeerGroupId, Nothing, Nothing)

                    'GET Data Rows
                    'READ every line of the file
                    While Not csvReader.EndOfData
                        Dim dataRow As PriceSurveyUpc
                        Dim currentRow As String() = Nothing
                        ' A line the parser cannot read becomes an empty row. Every field then
                        ' reads as empty, so the row is counted as an unrecognized UPC.
                        Try
                            currentRow = csvReader.ReadFields()
                        Catch malFormedLine As Exception
                            currentRow = (New List(Of String)).ToArray
                        End Try
                        ' Strips quotes, = and #, which reverses the ="#code" form that
                        ' DownloadTemplate writes. For example, a cell read as ="#0123" becomes
                        ' 0123, keeping its leading zero.
                        Dim strUpcCode As String = If(iColPosition_Product_UpcCode < currentRow.Count, currentRow(iColPosition_Product_UpcCode), String.Empty) _
                                                     .Replace("""", "").Replace("=", "").Replace("#", "")
                        Dim strPrice As String = If(iColPosition_Price < currentRow.Count, currentRow(iColPosition_Price), String.Empty)
                        Dim strQuantity As String = If(iColPosition_Quantity < currentRow.Count, currentRow(iColPosition_Quantity), String.Empty)
                        Dim strRequired As String = If(iColPosition_Required < currentRow.Count, currentRow(iColPosition_Required), String.Empty)
                        Dim strPkgType As String = If(iColPosition_PkgType < currentRow.Count, currentRow(iColPosition_PkgType), String.Empty)

                        Dim decPrice As Decimal? = Nothing
                        Dim decBenefitQuantity As Decimal? = Nothing
                        Try
                            ' Unparseable or empty text leaves the value Nothing. Price then
                            ' counts as 0 and quantity as 1 in the checks and math below.
                            decPrice = Convert.ToDecimal(strPrice)
                        Catch
                        End Try
                        Try
                            decBenefitQuantity = Convert.ToDecimal(strQuantity)
                        Catch
                        End Try

                        'Validate before adding
                        Dim bIsValidRecord As Boolean = True

                        'Add UPC
                        Dim sUpcCode As List(Of String) = strUpcCode.ToPaddedList(20, "0", True)
                        ' The padded variants of the code are joined against the peer group's UPC
                        ' codes, and the match with the shortest code wins. The matched entry is
                        ' the very PriceSurveyUpc object from UPCs; it is later modified and added
                        ' directly.
                        dataRow = (From upccode In sUpcCode
                                   Join u In UPCs On upccode Equals If(u.UPC Is Nothing, String.Empty, u.UPC.Code)
                                   Select u).OrderBy(Function(u) u.UPC.Code.Length).FirstOrDefault
                        Dim matchedUpc As UPC = Nothing
                        If dataRow Is Nothing OrElse dataRow.UPC Is Nothing Then
                            'UPC Code not found!
                            bIsValidRecord = False
                            ' Despite its name, iTotalRecords counts only rows whose UPC was not
                            ' matched. The log reports it as Unrecognized Survey Items.
                            iTotalRecords += 1
                        Else
                            matchedUpc = dataRow.UPC
                        End If

                        'Price
                        If Not decPrice.GetValueOrDefault(0D) > 0 Then
                            'Price is less than or equal to zero!
                            iZeroPriceRecords += 1
                        End If

                        'Quantity
                        If Not decBenefitQuantity.GetValueOrDefault(1D) > 0 Then
                            'Quantity is less than or equal to zero!
                            bIsValidRecord = False
                            ' A zero or negative price is only counted and the row stays valid, so
                            ' Save later drops the item. A zero or negative quantity, or a missing
                            ' package type, makes the row invalid.
                            iZeroQuantityRecords += 1
                        End If

                        'PackageType/UOM
                        If String.IsNullOrWhiteSpace(strPkgType) Then
                            'PackageType/UOM is required!
                            bIsValidRecord = False
                            iMissingPkgTypeRecords += 1
                        End If

                        ' The row's package type is compared, case-sensitively, with two names:
                        ' the UPC's package type name (or a category-based guess when the UPC has
                        ' none), and the unit of measure from the UPC or its subcategory. A match
                        ' on the package name divides by quantity times the UPC's benefit
                        ' quantity, so price 6.00, quantity 2 and benefit quantity 3 give 1.00. A
                        ' match on the unit of measure divides by quantity only, giving 3.00. Any
                        ' other value counts as an invalid package type and the row is skipped.
                        If bIsValidRecord Then
                            'UnitOfMeasureName
                            Dim ItemUoM As Lookup.UnitOfMeasure = (From i In Configuration.Current.UnitOfMeasures Where i.ID = If(dataRow.UPC.ctUnitOfMeasureID, If(dataRow.UPC.FoodSubcategory.ctUnitOfMeasureID, -1)) Select i).FirstOrDefault
                            Dim sUnitOfMeasureNameFromUpcConfig As String = If(ItemUoM Is Nothing, String.Empty, ItemUoM.Name)

                            'If Guessed, GuessPkgType
                            Dim sGuess_PkgTypeOldFormat As String = Nothing
                            If matchedUpc.lkPackageTypeID.IsEmpty Then
                                'Guess
                                sGuess_PkgTypeOldFormat = dataRow.UPC.FoodSubcategory.GetUnitOfMeasureByCategoryCode
                            Else
                                Dim iPackageTypeID As Integer = If(matchedUpc.lkPackageTypeID, -1)
                                sGuess_PkgTypeOldFormat = (From m In Configuration.Current.PackageTypes Where m.ID = iPackageTypeID Select m.Name).FirstOrDefault
                            End If

                            'is PriceSurveyUpc.UOM = UPC.PkgType or UOM
                            If sGuess_PkgTypeOldFormat.IsNotEmpty AndAlso Object.Equals(sGuess_PkgTypeOldFormat, strPkgType) AndAlso Not Object.Equals(sUnitOfMeasureNameFromUpcConfig, sGuess_PkgTypeOldFormat) Then
                                '...price = Price/(Quantity*BenefitQuantity)
                                dataRow.SurveyPrice = decPrice.GetValueOrDefault(0D) / (decBenefitQuantity.GetValueOrDefault(1D) * dataRow.UPC.BenefitQuantity.GetValueOrDefault(1D))
                                lstPriceSurveyUpc.Add(dataRow)
                            ElseIf sUnitOfMeasureNameFromUpcConfig.IsNotEmpty AndAlso Object.Equals(sUnitOfMeasureNameFromUpcConfig, strPkgType) Then
                                '...price = Price/Quantity of the package or UnitOfMeasure Summed
                                dataRow.SurveyPrice = decPrice.GetValueOrDefault(0D) / decBenefitQuantity.GetValueOrDefault(1D)
                                lstPriceSurveyUpc.Add(dataRow)
                            Else
                                'Validation issue: PkgType different from known conversions
                                iInvalidPkgTypeRecords += 1
                            End If
                        End If
                    End While

                    ' Assigned only when items were kept. Otherwise the getter later creates an
                    ' empty collection, and the logged item count is 0.
                    If lstPriceSurveyUpc IsNot Nothing AndAlso lstPriceSurveyUpc.Count > 0 Then
                        newSurvey.PriceSurveyUpcs = lstPriceSurveyUpc
                    End If
                End Using
            End Using
        End If

        'Check for duplicate UPCs
        Dim DupUpcsCheck As IEnumerable(Of Integer) = (From u In lstPriceSurveyUpc Select u.UpcID).GroupBy(Function(x) x).Where(Function(y) y.Count > 1).Select(Function(y) y.Key)

        If DupUpcsCheck.Count > 0 Then
            Dim sErrMsg As String = "Duplicate UPC's found in upload file."
            WritePriceSurveyUploadLog(False, sErrMsg)
            Throw New PriceSurveyValidationException(sErrMsg)
        End If

        ' Placeholder {0} is the line break. The other placeholders are filled by position, so the
        ' printed order differs from the argument order. The message is used both as the failure
        ' text and as the success summary.
        Dim sLogMsg As String = String.Format("Price Survey File uploaded ({1}) contains:{0}" &
                                          "{2} Survey Items{0}" &
                                          "{4} Unrecognized Survey Items{0}" &
                                          "{3} Zero Priced Survey Items{0}" &
                                          "{5} Zero Quantity Survey Items{0}" &
                                          "{6} Survey Items Missing Package Type/UOM{0}" &
                                          "{7} Survey Items With An Invalid Package Type/UOM",
                                          vbCrLf,
                                          UploadFileName,
                                          newSurvey.PriceSurveyUpcs.Count,
                                          iZeroPriceRecords,
                                          iTotalRecords,
                                          iZeroQuantityRecords,
                                          iMissingPkgTypeRecords,
                                          iInvalidPkgTypeRecords
                                          )
        ' Only failures are written to the upload log here. A file with usable items returns the
        ' survey unsaved, carrying the summary.
        If (lstPriceSurveyUpc Is Nothing OrElse lstPriceSurveyUpc.Count = 0) Then
            WritePriceSurveyUploadLog(False, sLogMsg)
            Throw New PriceSurveyValidationException(sLogMsg)
        Else
            newSurvey.PostUploadMessage = sLogMsg
        End If
        Return newSurvey
    End Function

    Public Shared Function ConvertUploadedFileToPriceSurvey(UploadedFileFileStream As IO.FileStream, VendorID As Integer) As PriceSurvey
        ' Uses only the file-name part of the stream's path as the upload name.
        Return CreateFromStream(UploadedFileFileStream, Path.GetFileName(UploadedFileFileStream.Name), VendorID)
    End Function
    Public Shared Function ConvertUploadedFileToPriceSurvey(UploadedFileFileStream As IO.Stream, FileName As String, VendorID As Integer) As PriceSurvey
        Return CreateFromStream(UploadedFileFileStream, FileName, VendorID)
    End Function

    ''' <summary>
    ''' Logging errors are swallowed, so a logging failure never replaces the validation exception
    ''' the caller throws next.
    ''' </summary>
    Private Shared Sub WritePriceSurveyUploadLog(IsSuccessfulUpload As Boolean, LogMessage As String)
        Try
            Dim psul As New PriceSurveyUploadLog
            psul.IsSuccessful = IsSuccessfulUpload
            psul.Message = LogMessage
            DataServicesFactory.GetVendorDataservice.InsertOrUpdatePriceSurveyUploadLog(psul)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds a CSV that CreateFromStream can read back. Row 1 holds the state code and WIC ID, row
    ''' 2 holds the headers, and each item row has price "0" and quantity shown with up to four
    ''' decimals. Returns Nothing when the vendor does not exist. Every cell is quoted, and the
    ''' result is returned as UTF-8 bytes.
    ''' </summary>
    Public Shared Function DownloadTemplate(VendorId As Integer) As Byte()
        Dim Vendor As Vendor = Vendor.GetVendor(VendorId)
        If Vendor Is Nothing Then Return Nothing
        Dim VendorWicID As String = Vendor.WicId
        Dim StateCode As String = String.Empty
        If Vendor.CurrentPhysicalAddress IsNot Nothing AndAlso Vendor.CurrentPhysicalAddress.State IsNot Nothing Then StateCode = Vendor.CurrentPhysicalAddress.State.Abbreviation
        Dim PSVM As PriceSurveyVM = PriceSurveyVM.GetNewPriceSurvey(VendorId, True)

        Dim s As New Text.StringBuilder
        'State Code
        s.Append(String.Format("""{0}"",", StateCode))
        'Vendor WicId
        s.Append(String.Format("""{0}""" & vbCrLf, VendorWicID))

        s.Append(String.Format("""{0}"",", "Food Category"))
        s.Append(String.Format("""{0}"",", "Food Subcategory"))
        s.Append(String.Format("""{0}"",", "Product"))
        s.Append(String.Format("""{0}"",", "UPC Code"))
        s.Append(String.Format("""{0}"",", "Price"))
        s.Append(String.Format("""{0}"",", "Required"))
        s.Append(String.Format("""{0}"",", "Quantity"))
        s.Append(String.Format("""{0}""" & vbCrLf, "Package Type/UOM"))

        If PSVM.Items IsNot Nothing Then
            For Each itm As PriceSurveyItemVM In PSVM.Items
                s.Append(String.Format("""{0}"",", itm.FoodCategoryDescription))
                s.Append(String.Format("""{0}"",", itm.FoodSubCategoryDescription))
                s.Append(String.Format("""{0}"",", itm.UpcDescription))
                ' The UPC is written as ="#code" so a spreadsheet keeps its leading zeros.
                ' CreateFromStream strips these characters on upload.
                s.Append("=")
                s.Append(String.Format("""{0}"",", String.Concat("#", itm.UpcCode)))
                s.Append(String.Format("""{0}"",", "0"))
                s.Append(String.Format("""{0}"",", If(itm.IsRequired, "Yes", "No")))
                s.Append(String.Format("""{0}"",", NullableExtensions.ToString(itm.AdjustedPackageSize, "0.####")))
                s.Append(String.Format("""{0}""" & vbCrLf, itm.UnitOfMeasureDescription))
            Next
        End If

        Dim encoding As New System.Text.UTF8Encoding
        Return encoding.GetBytes(s.ToString)
    End Function

    ''' <summary>
    ''' Lists the other vendors that share this vendor's parent and peer group, marking each one's
    ''' cascade eligibility from the validation results. A vendor with no parent or no peer group
    ''' yields an empty list. Vendors missing from the validation results keep their default
    ''' eligibility flag.
    ''' </summary>
    Public Shared Function GetCascadeVendors(PeerGroupID As Integer, VendorID As Integer, EffectiveDate As Date?) As List(Of VendorSearchResult)
        Dim VendorList As New List(Of VendorSearchResult)
        Dim vendorResult As VendorSearchResult = Vendor.GetVendorSearchResult(VendorID)
        If vendorResult IsNot Nothing AndAlso vendorResult.ParentID IsNot Nothing AndAlso Not vendorResult.PeerGroupID Is Nothing Then
            Dim SearchFilter As VendorSearchFilter = VendorSearchFilter.CreateNonPagingFilter
            SearchFilter.VendorParentID = vendorResult.ParentID
            SearchFilter.PeerGroupIDs = (New Integer() {vendorResult.PeerGroupID.Value}).ToList
            VendorList = (From _vsr In Vendor.SearchVendors(SearchFilter) Where _vsr.ID <> VendorID).ToList

            Dim PSVF As New PriceSurveyValidationFilter
            PSVF.PeerGroupID = vendorResult.PeerGroupID.Value
            PSVF.VendorID = VendorID
            PSVF.EffectiveDate = EffectiveDate
            PSVF.CascadeVendorIDs = (From v In VendorList Select v.ID).Distinct.ToList
            Dim PriceSurveyValidationResults As List(Of PriceSurveyValidationSearchResult) = DataServicesFactory.GetVendorDataservice.GetPriceSurveyValidationResults(PSVF)
            For Each vsr As VendorSearchResult In VendorList
                Dim Val As PriceSurveyValidationSearchResult = (From v In PriceSurveyValidationResults Where v.VendorID = vsr.ID).FirstOrDefault
                If Val IsNot Nothing Then
                    vsr.IsEligibleForPriceSurveyCascade = Val.IsValid
                End If
            Next
        End If

        Dim GAs As List(Of GeographicArea) = (From g In GeographicArea.GetAllGeographicArea Select g).ToList


        ' Joining with geographic areas drops any vendor whose area ID matches no area, then sorts
        ' by area ID, WIC ID and name.
        Dim returnValue As List(Of VendorSearchResult) = (From v In VendorList
                                                          Join g In GAs On v.GeographicAreaID Equals g.ID
                                                          Select v, g Order By v.GeographicAreaID, v.WicID, v.Name).Select(Function(a) a.v).ToList
        Return returnValue
    End Function

#Region "IsACopy"
    ''' <summary>
    ''' Copies the survey's dates, file name, status and completing user into a new unsaved survey
    ''' marked IsACopy. Peer group, authorization status, scanned documents and cascade vendor IDs
    ''' are not copied. Each item becomes a new row with ID and PriceSurveyID 0 and keeps the same
    ''' UpcID, price and exclusion flag. The UPC object itself is shared with the original, not
    ''' copied.
    ''' </summary>
    Public Function CloneAsNew() As PriceSurvey
        Dim ps As New PriceSurvey
        ps.IsACopy = True
        ps.ID = 0
        ps.VendorID = Me.VendorID

        ps.SurveyDate = Me.SurveyDate
        ps.EffectiveDate = Me.EffectiveDate
        ps.ExpirationDate = Me.ExpirationDate
        ps.UploadFilename = Me.UploadFilename
        ps.PriceSurveyStatusID = Me.PriceSurveyStatusID
        ps.CompletedByAppUserID = Me.CompletedByAppUserID

        If Me.PriceSurveyUpcs IsNot Nothing AndAlso Me.PriceSurveyUpcs.Count > 0 Then
            ps.PriceSurveyUpcs = New List(Of PriceSurveyUpc)
            For Each psu As PriceSurveyUpc In Me.PriceSurveyUpcs
                Dim p As New PriceSurveyUpc
                p.ID = 0
                p.PriceSurveyID = 0

                p.IsExcluded = psu.IsExcluded
                p.SurveyPrice = psu.SurveyPrice
                p.UpcID = psu.UpcID
                If psu.UPC IsNot Nothing Then p.UPC = psu.UPC
                ps.PriceSurveyUpcs.Add(p)
            Next
        End If

        Return ps
    End Function
#End Region

    ''' <summary>
    ''' Both ends of the date range are inclusive, and a missing ExpirationDate leaves the
    ''' survey open-ended. This uses TormevoDate.Today, while PriceSurveyStatusDisplay uses
    ''' Date.Today.
    ''' </summary>
    Public Function IsActive() As Boolean
        ' An unsaved survey (ID 0) is never active, whatever its dates or status.
        Return (ID > 0 AndAlso PriceSurveyStatusID = PriceSurveyStatuses.Submitted AndAlso EffectiveDate <= TormevoDate.Today AndAlso TormevoDate.Today <= If(ExpirationDate, Date.MaxValue))
    End Function


End Class
