' Models a serialisable food benefit record and the shared helpers that build, order, merge, save
' and check lists of these records. Most shared methods pass straight through to the food,
' redemption or finance data services from DataServicesFactory. The remaining methods work in
' memory on instrument lists and their FoodInstrumentDetails. Several properties load or derive a
' value on first read, cache it in a private field and keep returning it until it is set again, so
' changing an ID or date after that read does not refresh them. Save hands the instrument to the
' data service and then copies the returned IDs onto the in-memory participations and details by
' position.
Imports System.Runtime.Serialization
Imports System.Data.Entity

Imports Tormevo.Framework

''' <summary>
''' Represents the FoodInstrument a form of payment used to purchase food.
''' </summary>
<DataContract()> _
Partial Public Class FoodInstrument
    Inherits Tormevo.Model.ModelBase

    ''' <summary>
    ''' Shared, so a single list serves the whole process rather than each instrument. The auto
    ''' property starts as Nothing and stays Nothing until some caller assigns it.
    ''' </summary>
    Public Shared Property FoodInstrumentsToReplace() As List(Of FoodInstrument)

    ''' <summary>
    ''' The foster child a copied instrument is issued for; not a column of the instrument.
    ''' </summary>
    <DataMember()> <System.ComponentModel.DataAnnotations.Schema.NotMapped()>
    Public Property IndividualID As Integer?

    <DataMember()> _
    Public Property SerialNumber() As Decimal
    <DataMember()> _
    Public Property RedemptionNumber() As String
    <DataMember()> _
    Public Property IssuedDate() As Nullable(Of Date)
    <DataMember()> _
    Public Property PrintDate() As Nullable(Of Date)
    <DataMember()> _
    Public Property FirstUseDate() As Nullable(Of Date)
    <DataMember()> _
    Public Property LastUseDate() As Nullable(Of Date)
    <DataMember()> _
    Public Property ObligationAmount() As Nullable(Of Decimal)
    <DataMember()> _
    Public Property PresentmentAmount() As Nullable(Of Decimal)
    <DataMember()> _
    Public Property RequestedPurchaseAmount() As Nullable(Of Decimal)
    <DataMember()> _
    Public Property PaidAmount() As Nullable(Of Decimal)
    ''' <summary>
    ''' DetermineParticipationMonthID sets this from the first linked participation, then from the
    ''' first delayed-signature participation, and otherwise from LastUseDate.
    ''' </summary>
    <DataMember()> _
    Public Property ParticipationMonthID() As Integer
    <DataMember()> _
    Public Property Description() As String
    <DataMember()> _
    Public Property IsDebit() As Boolean
    <DataMember()> _
    Public Property PaidQuantity() As Integer
    <DataMember()> _
    Public Property UPC() As String
    <DataMember()> _
    Public Property UPCDescription() As String

    ''' <summary>
    ''' Holds either an explicitly set expiration or the value the getter derived on first read.
    ''' Once it has a value, later changes to LastUseDate do not move it.
    ''' </summary>
    Private m_ExpirationDate As Nullable(Of Date)
    <DataMember()> _
    Public Property ExpirationDate() As Nullable(Of Date)
        Get
            ' The date is derived only while nothing is cached. If FIExpiresafterDays were 30, a
            ' LastUseDate of day D would give day D plus 30 and cache it. With no LastUseDate the
            ' getter returns Nothing and tries again on the next read.
            If Not m_ExpirationDate.HasValue Then
                If LastUseDate.HasValue Then
                    m_ExpirationDate = LastUseDate.Value.AddDays(SystemConfiguration.Current.FIExpiresafterDays)
                End If
            End If
            Return m_ExpirationDate
        End Get
        Set(value As Nullable(Of Date))
            m_ExpirationDate = value
        End Set
    End Property


    <DataMember()> _
     Public Property VendorID() As Nullable(Of Integer)
    <DataMember()> _
    Public Property PeerGroupID() As Nullable(Of Integer)
    <DataMember()> _
    Public Property FoodInstrumentTypeID() As Nullable(Of Integer)
    <DataMember()> _
    Public Property FamilyID() As Nullable(Of Integer)
    <DataMember()> _
     Public Property ClinicID() As Nullable(Of Integer)
    <DataMember()> _
     Public Property CommentThreadID() As Nullable(Of Integer)
    ''' <summary>
    ''' Assigning this directly leaves any FICreationStatus already cached in m_FICreationStatus
    ''' unchanged. SetFICreationStatus updates the ID and the cached lookup together.
    ''' </summary>
    <DataMember()> _
    Public Property ctFICreationStatusID() As Integer
    'For Remote Printing 
    <DataMember()> _
    Public Property ManualTemplateID() As Nullable(Of Integer)
    'For Ability to insert stored signature ...this Signature ID will be stored in FIs and will define the signature name which will be printed on FIs
    <DataMember()> _
    Public Property SignatureID() As Nullable(Of Integer)
    <DataMember()> _
     Public Property IsSenttoBank() As Nullable(Of Boolean)
    <DataMember()> _
    Public Property PaidDate() As Nullable(Of DateTime)
    <DataMember()> _
    Public Property IsExcludedFromNTE() As Boolean


    <DataMember()> _
Public Property MockParticipantID() As Nullable(Of Integer)

    <DataMember()> _
   Public Property StatusatRedemption() As Nullable(Of Integer)

    ''' <summary>
    ''' Caches the Clinic loaded for ClinicID. Changing ClinicID after the first read keeps
    ''' returning the old clinic until the property is set to Nothing or to a new value.
    ''' </summary>
    Private m_Clinic As Clinic
    Public Property Clinic() As Clinic
        Get
            ' The getter loads a clinic only for a positive ClinicID. A missing ID or an ID of
            ' zero or below gives Nothing, and IssuedFormat then falls back to the system-wide EBT
            ' setting.
            If m_Clinic Is Nothing AndAlso (ClinicID.HasValue AndAlso ClinicID.Value > 0) Then
                m_Clinic = Tormevo.Model.Clinic.GetClinic(ClinicID.Value)
            End If
            Return m_Clinic
        End Get
        Set(value As Clinic)
            m_Clinic = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the lookup row for ctFICreationStatusID. Nothing is stored when no configured status
    ''' matches, so every read repeats the search until one is found.
    ''' </summary>
    Private m_FICreationStatus As Lookup.FICreationStatus
    Public ReadOnly Property FICreationStatus() As Lookup.FICreationStatus
        Get
            ' SingleOrDefault returns Nothing when no configured status has this ID and throws
            ' when more than one does. The non-short-circuit And still evaluates both sides, which
            ' costs nothing here because both are plain field reads.
            If m_FICreationStatus Is Nothing And ctFICreationStatusID > 0 Then
                m_FICreationStatus = (From _cs As Tormevo.Model.Lookup.FICreationStatus In Tormevo.Model.Configuration.Current.FICreationStatuses _
                                     Where _cs.ID = ctFICreationStatusID).SingleOrDefault()
            End If
            Return m_FICreationStatus
        End Get
    End Property
    ''' <summary>
    ''' Decides whether the instrument was issued as EBT or paper, or has not been issued yet. It
    ''' reads IssuedDate and the Clinic property, which may load the clinic on first use.
    ''' </summary>
    Public ReadOnly Property IssuedFormat As FoodInstrumentIssuedFormat
        Get
            If IssuedDate Is Nothing Then
                Return FoodInstrumentIssuedFormat.NotIssuedYet
            Else
                ' With no clinic available, the single system-wide IsEBTEnabled flag decides the
                ' format regardless of the issue date.
                If (Me.Clinic Is Nothing) Then
                    If SystemConfiguration.Current.IsEBTEnabled Then Return FoodInstrumentIssuedFormat.EBT Else Return FoodInstrumentIssuedFormat.Paper
                Else
                    Dim isEBTEnabled As Boolean? = Me.Clinic.IsEBTEnabled
                    ' The comparison yields a nullable Boolean. A missing EBTStartDate makes it
                    ' Nothing rather than False.
                    Dim isEBTStartDateEarlierThanIssueDate As Boolean? = (Me.Clinic.EBTStartDate <= IssuedDate.Value)
                    Dim useEBT As Boolean? = (isEBTEnabled AndAlso isEBTStartDateEarlierThanIssueDate)
                    ' VB treats a Nothing condition as False. When the clinic flag or the
                    ' start-date check is False or Nothing, the code skips to Paper.
                    If (useEBT) Then
                        ' Both EBT bounds are inclusive. The start bound is compared with the
                        ' full IssuedDate timestamp and the end bound with its date part.
                        ' IssuedDate carries the time of day when it comes from
                        ' CreateFoodInstrument. If EBTEndDate holds midnight, an issue later
                        ' that same day is still treated as EBT.
                        If (Me.Clinic.EBTEndDate IsNot Nothing AndAlso Me.Clinic.EBTEndDate.Value >= IssuedDate.Value.Date) OrElse Me.Clinic.EBTEndDate Is Nothing Then
                            Return FoodInstrumentIssuedFormat.EBT
                        End If
                    End If
                    Return FoodInstrumentIssuedFormat.Paper
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Cached like Clinic, keyed on ManualTemplateID. Because this property is a DataMember,
    ''' serialising the instrument calls the getter, which can trigger a load.
    ''' </summary>
    Private m_ManualTemplate As ManualTemplate
    <DataMember()> _
    Public Property ManualTemplate() As ManualTemplate
        Get
            If m_ManualTemplate Is Nothing AndAlso (ManualTemplateID.HasValue AndAlso ManualTemplateID.Value > 0) Then
                m_ManualTemplate = FoodIssuance.GetManualTemplate(ManualTemplateID.Value)
            End If
            Return m_ManualTemplate
        End Get
        Set(value As ManualTemplate)
            m_ManualTemplate = value
        End Set
    End Property

    Private m_FoodInstrumentParticipations As List(Of FoodInstrumentParticipation)
    <DataMember()> _
     Public Overridable Property FoodInstrumentParticipations() As List(Of FoodInstrumentParticipation)
        Get
            ' The getter never hands back Nothing. Assigning Nothing through the setter only makes
            ' the next read create a fresh empty list, and nothing is loaded from storage here.
            If m_FoodInstrumentParticipations Is Nothing Then
                m_FoodInstrumentParticipations = New List(Of FoodInstrumentParticipation)
            End If
            Return m_FoodInstrumentParticipations
        End Get
        Set(ByVal value As List(Of FoodInstrumentParticipation))
            m_FoodInstrumentParticipations = value
        End Set
    End Property


    ''' <summary>
    ''' Unlike the participations list, the details list loads from storage on first read once the
    ''' instrument has a positive ID.
    ''' </summary>
    Private m_FoodInstrumentDetails As List(Of FoodInstrumentDetail)
    <DataMember()> _
    Public Overridable Property FoodInstrumentDetails() As List(Of FoodInstrumentDetail)
        Get
            If m_FoodInstrumentDetails Is Nothing Then
                m_FoodInstrumentDetails = New List(Of FoodInstrumentDetail)
                ' An unsaved instrument with an ID of zero or below keeps the empty list, so
                ' details added by CreateFoodInstrument are not overwritten by a load. For a saved
                ' instrument the loaded list replaces the empty one and is cached.
                If ID > 0 Then m_FoodInstrumentDetails = FoodIssuance.GetFoodInstrumentDetails(ID)
            End If
            Return m_FoodInstrumentDetails
        End Get
        Set(ByVal value As List(Of FoodInstrumentDetail))
            m_FoodInstrumentDetails = value
        End Set
    End Property

    ''' <summary>
    ''' Carries no DataMember attribute, so DataContract serialisation leaves it out, as it also
    ''' leaves out Clinic, FICreationStatus and the delayed-signature participations.
    ''' </summary>
    Private _ComplianceBuyDetail As List(Of ComplianceBuyDetail)
    Public Overridable Property ComplianceBuyDetails() As List(Of ComplianceBuyDetail)
        Get
            If _ComplianceBuyDetail Is Nothing Then
                _ComplianceBuyDetail = New List(Of ComplianceBuyDetail)
            End If
            Return _ComplianceBuyDetail
        End Get
        Set(ByVal value As List(Of ComplianceBuyDetail))
            _ComplianceBuyDetail = value
        End Set
    End Property


    <DataMember()> _
    Public Property PrintName() As String
    <DataMember()> _
    Public Property LastName() As String
    <DataMember()> _
    Public Property FirstName() As String

    ''' <summary>
    ''' Starts as an empty list created on first read, never loaded here. CopyTo fills it from
    ''' storage when a saved source has no regular participations.
    ''' </summary>
    Private m_DelayedSignatureFoodInstrumentParticipations As List(Of DelayedSignatureFoodInstrumentParticipation)
    Public Overridable Property DelayedSignatureFoodInstrumentParticipations() As List(Of DelayedSignatureFoodInstrumentParticipation)
        Get
            If m_DelayedSignatureFoodInstrumentParticipations Is Nothing Then
                m_DelayedSignatureFoodInstrumentParticipations = New List(Of DelayedSignatureFoodInstrumentParticipation)
            End If
            Return m_DelayedSignatureFoodInstrumentParticipations
        End Get
        Set(ByVal value As List(Of DelayedSignatureFoodInstrumentParticipation))
            m_DelayedSignatureFoodInstrumentParticipations = value
        End Set
    End Property

    'To Retrieve max First Use Date along with FirstUseDate
    <DataMember()> _
    Public Property MaxFirstUseDate() As Nullable(Of Date)

    ''' <summary>
    ''' The shared Get and Update wrappers from here on forward their arguments unchanged to the
    ''' data service named in each call and return its result as is.
    ''' </summary>
    Public Shared Function GetFoodInstrumentsByIds(ByVal FoodInstrumentIDs As List(Of Integer)) As List(Of FoodInstrument)
        Return DataServicesFactory.GetFoodDataService().GetFoodInstrumentsByIds(FoodInstrumentIDs)
    End Function

    Public Shared Function GetAllFoodInstrumentsBySearchCriteria(ByVal FamilyID As Integer, ByVal SerialNumber As Integer?, ByVal StartingSerialNumber As Integer?, ByVal EndingSerialNumber As Integer?, ByVal StartingPrintedDate As DateTime?, ByVal EndingPrintedDate As DateTime?) As List(Of FoodInstrument)
        Return DataServicesFactory.GetFoodDataService.GetAllFoodInstrumentsBySearchCriteria(FamilyID, SerialNumber, StartingSerialNumber, EndingSerialNumber, StartingPrintedDate, EndingPrintedDate)
    End Function

    Public Shared Function GetFoodInstrument(ByVal ID As Integer) As FoodInstrument
        Return DataServicesFactory.GetFoodDataService().GetFoodInstrument(ID)
    End Function

    Public Shared Function GetFoodInstrumentBySerialNumber(ByVal SerialNumber As Decimal) As FoodInstrument
        Return DataServicesFactory.GetFoodDataService().GetFoodInstrumentBySerialNumber(SerialNumber)
    End Function

    Public Shared Function GetOverrideHistory(ByVal foodInstrumentID As Integer) As List(Of FoodInstrumentOverrideWithVendor)
        Return DataServicesFactory.GetRedemptionDataService().GetOverrideHistory(foodInstrumentID)
    End Function

    Public Shared Function GetAllFoodInstrumentTypes() As IList(Of Integer)
        Return DataServicesFactory.GetFoodDataService().GetAllFoodInstrumentTypes()
    End Function
    ''' <summary>
    ''' Gets the most recent food last use date for a family
    ''' </summary>
    ''' <param name="FamilyId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetLastUseDateForFamily(ByVal familyId As Integer, Optional ByRef foodContext As FoodContext = Nothing) As DateTime
        ' Two query paths. Without a context the default food data service answers. With a context
        ' the query runs against that context's FoodInstruments set.
        If foodContext Is Nothing Then
            'use default data service
            Return DataServicesFactory.GetFoodDataService().GetFoodLastUseDateForFamily(familyId)
        End If

        ' Only the context path excludes Voided and VoidedNotInHand instruments here. The other path
        ' leaves that to the data service.
        Dim query = From foodInst In foodContext.FoodInstruments _
                    Where (foodInst.FamilyID = familyId) And (foodInst.ctFICreationStatusID <> Lookup.FICreationStatusEnum.Voided) And (foodInst.ctFICreationStatusID <> Lookup.FICreationStatusEnum.VoidedNotInHand)

        ' DefaultIfEmpty makes an empty set yield a single Nothing, and Max over nullable dates
        ' ignores Nothing, so an empty set or a set with no LastUseDate values gives Nothing.
        Dim maxDate = (From foodInst In query Select foodInst.LastUseDate).DefaultIfEmpty().Max()
        If (maxDate.HasValue) Then Return maxDate.Value
        ' Returning Nothing from a function typed DateTime yields the default date, Date.MinValue,
        ' so callers receive MinValue when no matching instrument has a LastUseDate.
        Return Nothing


    End Function

    ''' <summary>
    ''' Builds a human-readable range list of serial numbers. Runs of consecutive serials collapse
    ''' to "first - last" and separate runs are joined with " and ".
    ''' </summary>
    Public Shared Function CreateFINumberString(ByVal FoodInstrumentList As List(Of FoodInstrument)) As String
        Dim FoodInstruments As List(Of FoodInstrument)
        Dim FINumberString As String
        ' A Nothing list is reported as the text "0", while an empty list yields an empty string.
        If FoodInstrumentList Is Nothing Then Return 0.ToString()

        ' A single instrument is returned as its bare serial number with no range dash.
        If FoodInstrumentList.Count = 1 Then
            Return FoodInstrumentList(0).SerialNumber.ToString()
        End If
        ' An empty list gives an empty string.
        FoodInstruments = (From _fI As FoodInstrument In FoodInstrumentList _
                            Order By _fI.SerialNumber).ToList()
        FINumberString = ""
        ' Opens the first range with the lowest serial number. Each break in the sequence then
        ' closes one range and opens the next.
        If FoodInstruments.Count > 0 Then FINumberString = FoodInstruments(0).SerialNumber.ToString() & " - "
        Dim i As Integer = 0
        Do While i < FoodInstruments.Count

            If i > 0 AndAlso FoodInstruments(i).SerialNumber <> FoodInstruments(i - 1).SerialNumber + 1 Then
                FINumberString = FINumberString & FoodInstruments(i - 1).SerialNumber.ToString() & " and " & FoodInstruments(i).SerialNumber.ToString() & " - "
            End If

            i += 1
        Loop
        ' Closes the last open range with the highest serial number. When the sorted list is
        ' empty, i stays 0 and this step is skipped.
        If i > 0 Then FINumberString = FINumberString & FoodInstruments(i - 1).SerialNumber.ToString()
        Return FINumberString
    End Function

    'To get Local Inventory Message
    Public Shared Function CreateLocalInventoryString(ByVal FIs As List(Of FoodInstrument), ByVal IsLocalInventory As Boolean) As String
        ' Produces the formula part of a message: one line per formula subcategory, showing its
        ' total converted to cans. The text begins with a clause that depends on IsLocalInventory.
        ' It returns "" when no formula detail exists.
        Dim LocalInventoryString As String = String.Empty
        Dim sBuilder As New System.Text.StringBuilder
        Dim FoodInstrumentDetailsList As New List(Of FoodInstrumentDetail)()
        ' Reading FoodInstrumentDetails can load details from storage for each saved instrument in
        ' the list.
        For Each FI In FIs
            FoodInstrumentDetailsList.AddRange(FI.FoodInstrumentDetails)
        Next

        Dim FromDate As Date = TormevoDate.Today
        ' Uses the FirstUseDate of the first instrument in list order that has one, not the
        ' earliest date. Today's date is used when none has a FirstUseDate.
        Dim FI_FDTU = FIs.Where(Function(_FI) _FI.FirstUseDate.HasValue).Select(Function(_FI) _FI.FirstUseDate).FirstOrDefault()
        If (FI_FDTU.HasValue) Then
            FromDate = FI_FDTU.Value
        End If

        Dim ToDate As Date = TormevoDateTime.Now
        ' Similarly takes the first IssuedDate in list order, falling back to the current date and
        ' time. Together with FromDate it is passed to ConvertToCans.
        Dim FI_Issued = FIs.Where(Function(_FI) _FI.IssuedDate.HasValue).Select(Function(_FI) _FI.IssuedDate).FirstOrDefault()
        If (FI_Issued.HasValue) Then
            ToDate = FI_Issued.Value
        End If

        ' Only details whose subcategory reports IsFormula take part. Quantities are summed per
        ' FoodSubcategoryID across all given instruments, so two instruments with 4 and 2 of the
        ' same formula become one line with a total of 6.
        Dim query = From _Item In FoodInstrumentDetailsList _
                    Where _Item.FoodSubcategory.IsFormula() _
                    Group By FoodSubcategoryID = _Item.FoodSubcategoryID Into FormulaGroup = Group _
                    Select FoodSubcategoryID, TotalQuantity = FormulaGroup.Sum(Function(e) e.Quantity)

        ' Count and each positional query(i) enumerate the grouped query again. The first line has
        ' no leading newline, and each later line starts with one.
        If (query.Count > 0) Then
            Dim subcat As FoodSubcategory = FoodSubcategory.GetFoodSubcategory(query(0).FoodSubcategoryID)
            ' The subcategory is looked up again by ID to get its Description and its
            ' ConvertToCans conversion for the chosen date range.
            sBuilder.Append(subcat.Description & vbTab & subcat.ConvertToCans(query(0).TotalQuantity, FromDate, ToDate).ToString() & " Cans")

            If (query.Count > 1) Then
                For i = 1 To query.Count() - 1
                    subcat = FoodSubcategory.GetFoodSubcategory(query(i).FoodSubcategoryID)
                    sBuilder.Append(ControlChars.NewLine & subcat.Description & vbTab & subcat.ConvertToCans(query(i).TotalQuantity, FromDate, ToDate).ToString() & " Cans")
                Next
            End If
        End If

        Dim Inventorymessage = String.Empty
        If Not String.IsNullOrEmpty(sBuilder.ToString()) Then
            Inventorymessage = sBuilder.ToString()
        End If

        ' An empty builder means no formula lines, so the whole message collapses to "" rather
        ' than an introduction with nothing after it.
        If String.IsNullOrEmpty(Inventorymessage) Then
            LocalInventoryString = ""
        Else
            ' The two branches differ only in the introductory clause. Both wrap the formula lines
            ' in two blank-line separators on each side.
            If IsLocalInventory Then
                LocalInventoryString = String.Format(" and for the following Formula issued from Local Inventory. " & ControlChars.NewLine & ControlChars.NewLine & Inventorymessage & ControlChars.NewLine & ControlChars.NewLine)
            Else
                LocalInventoryString = String.Format(" and for the following Formula now on order. " & ControlChars.NewLine & ControlChars.NewLine & Inventorymessage & ControlChars.NewLine & ControlChars.NewLine)
            End If
        End If
        Return LocalInventoryString
    End Function

    Public Shared Function GetRedemptionAmountByIDs(ByVal IDs As List(Of Integer)) As Dictionary(Of Integer, Decimal)
        Return DataServicesFactory.GetFoodDataService().GetFoodInstrumentRedemptionAmountByIDs(IDs)
    End Function

    Public Shared Function GetAllFoodInstrumentParticipantsForCurrentMonth(ByVal FoodInstrumentIDs As List(Of Integer)) As List(Of Individual)
        Return DataServicesFactory.GetFoodDataService().GetAllFoodInstrumentParticipantsForCurrentMonth(FoodInstrumentIDs)
    End Function

    Public Shared Function GetFoodInstrumentDetailsForMultipleFoodInstruments(ByVal FIIDs As List(Of Integer)) As List(Of FoodInstrumentDetail)
        Return DataServicesFactory.GetFoodDataService().GetFoodInstrumentDetailsForMultipleFoodInstruments(FIIDs)
    End Function

    Public Shared Function GetWasFoodInstrumentIssuedAsEBT(ByVal FoodInstrumentID As Integer) As Boolean
        Return DataServicesFactory.GetFoodDataService().GetWasFoodInstrumentIssuedAsEBT(FoodInstrumentID)
    End Function

    ''' <summary>
    ''' Builds an unsaved instrument whose IssuedDate is the current date and time, so
    ''' IssuedFormat's end-date check compares against a timestamp that includes the time of day.
    ''' </summary>
    Public Shared Function CreateFoodInstrument(ByVal FDTU As Date, ByVal LDTU As Date, ByVal FamilyID As Integer, _
                                            ByVal ClinicID As Integer, ByVal FICreationStatusID As Integer, _
                                            ByVal PrintName As String, ByVal FirstName As String, ByVal LastName As String,
                                            ByVal FoodBenefits As List(Of FoodIssuanceAggregation)) As FoodInstrument
        Dim FoodInstrument As New FoodInstrument() With {.FirstUseDate = New Date?(FDTU), .LastUseDate = New Date?(LDTU), .IssuedDate = New Date?(TormevoDateTime.Now), _
            .FamilyID = New Integer?(FamilyID), .ClinicID = New Integer?(ClinicID), .ctFICreationStatusID = FICreationStatusID, _
                .PrintName = PrintName, .FirstName = FirstName, .LastName = LastName}

        For Each foodBenefit As FoodIssuanceAggregation In FoodBenefits
            ' Each aggregation becomes one detail carrying its subcategory, quantity, alternate
            ' funding source and or-option choice. The new instance has no positive ID, so the
            ' details getter supplies an empty list without loading.
            FoodInstrument.FoodInstrumentDetails.Add(New FoodInstrumentDetail() With {.FoodSubcategoryID = foodBenefit.FoodSubCategory.ID, .AlternateFundingSourceID = foodBenefit.AlternateFundingSourceID, .IsOrOptionSelected = New Boolean?(foodBenefit.IsOrOptionSelected), .Quantity = foodBenefit.Quantity})
        Next

        Return FoodInstrument
    End Function

    ''' <summary>
    ''' Same construction as the overload above, except the details come from prescription lines.
    ''' </summary>
    Public Shared Function CreateFoodInstrument(ByVal FDTU As Date, ByVal LDTU As Date, ByVal FamilyID As Integer, _
                                            ByVal ClinicID As Integer, ByVal FICreationStatusID As Integer, _
                                            ByVal PrintName As String, ByVal FirstName As String, ByVal LastName As String,
                                            ByVal FoodBenefits As List(Of FoodPrescriptionDetail)) As FoodInstrument
        Dim FoodInstrument As New FoodInstrument() With {.FirstUseDate = New Date?(FDTU), .LastUseDate = New Date?(LDTU), .IssuedDate = New Date?(TormevoDateTime.Now), _
            .FamilyID = New Integer?(FamilyID), .ClinicID = New Integer?(ClinicID), .ctFICreationStatusID = FICreationStatusID, _
                .PrintName = PrintName, .FirstName = FirstName, .LastName = LastName}

        For Each foodBenefit As FoodPrescriptionDetail In FoodBenefits
            ' Unlike the aggregation overload, no AlternateFundingSourceID is copied here, so
            ' these details have none.
            FoodInstrument.FoodInstrumentDetails.Add(New FoodInstrumentDetail() With {.FoodSubcategoryID = foodBenefit.FoodSubcategoryID, .Quantity = foodBenefit.Quantity, .IsOrOptionSelected = foodBenefit.IsOrOptionSelected})
        Next

        Return FoodInstrument
    End Function

    ''' <summary>
    ''' Chooses the participation month in a fixed order. The first regular participation wins, then
    ''' the first delayed-signature participation, and only then the month containing LastUseDate.
    ''' </summary>
    Public Sub DetermineParticipationMonthID()
        ' Only the first linked row is checked. A row whose Participation is Nothing does not stop
        ' the search, which then moves on to the delayed-signature list.
        Dim FI2P As FoodInstrumentParticipation = (From _FI2P In FoodInstrumentParticipations).FirstOrDefault()
        If (FI2P IsNot Nothing) Then
            If (FI2P.Participation IsNot Nothing) Then
                ParticipationMonthID = FI2P.Participation.ParticipationMonthID
                Return
            End If
        End If

        Dim dsFI2P As DelayedSignatureFoodInstrumentParticipation = (From _dsFI2P In DelayedSignatureFoodInstrumentParticipations).FirstOrDefault()
        If (dsFI2P IsNot Nothing) Then
            If (dsFI2P.DelayedSignatureParticipation IsNot Nothing) Then
                ParticipationMonthID = dsFI2P.DelayedSignatureParticipation.ParticipationMonthID
                Return
            End If
        End If
        ' The fallback needs LastUseDate to be set. Reading .Value on an empty nullable date
        ' throws InvalidOperationException.
        ParticipationMonthID = ParticipationMonth.GetParticipationMonth(LastUseDate.Value).ID
        Return
    End Sub

    ''' <summary>
    ''' Saves with server ID 1. A GivenSerialNumber of 0 means keep the current SerialNumber.
    ''' </summary>
    Public Sub Save(Optional ByVal GivenSerialNumber As Decimal = 0)
        Save(1, GivenSerialNumber)
    End Sub

    Public Sub Save(ByVal ServerID As Integer, Optional ByVal GivenSerialNumber As Decimal = 0)
        Dim FoodInstrumentParticipationIDList As List(Of Integer) = New List(Of Integer)
        Dim ParticipationIDList As List(Of Integer) = New List(Of Integer)
        Dim FoodInstrumentDetailIDList As List(Of Integer) = New List(Of Integer)

        ' Any non-zero value overrides SerialNumber before the save, so it is this value that the
        ' data service receives.
        If Not GivenSerialNumber = 0 Then
            SerialNumber = GivenSerialNumber
        End If
        ' The three empty ID lists are handed to the data service, which fills them for the writes
        ' that follow.
        DataServicesFactory.GetFoodDataService.AddOrUpdateFoodInstrumentByServerID(ServerID, Me, ID, SerialNumber, FoodInstrumentParticipationIDList, ParticipationIDList, FoodInstrumentDetailIDList)
        If Not FoodInstrumentParticipations Is Nothing AndAlso FoodInstrumentParticipations.Count <> 0 Then
            ' Positional write-back: the i-th returned ID goes to the i-th in-memory participation
            ' and its Participation. Each returned list must therefore line up with the in-memory
            ' list by order and be no longer than it.
            For i As Integer = 0 To FoodInstrumentParticipationIDList.Count - 1
                FoodInstrumentParticipations(i).ID = FoodInstrumentParticipationIDList(i)
                FoodInstrumentParticipations(i).Participation.ID = ParticipationIDList(i)
                FoodInstrumentParticipations(i).ParticipationID = ParticipationIDList(i)
            Next
        End If
        ' Detail IDs are written back the same way, matching the FoodInstrumentDetails list by
        ' index.
        If Not FoodInstrumentDetailIDList Is Nothing AndAlso FoodInstrumentDetailIDList.Count <> 0 Then
            For i As Integer = 0 To FoodInstrumentDetailIDList.Count - 1
                FoodInstrumentDetails(i).ID = FoodInstrumentDetailIDList(i)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Saves a list of FoodInstruments
    ''' </summary>
    ''' <param name="FoodInstruments"></param>
    ''' <remarks></remarks>
    Public Shared Sub Save(ByVal FoodInstruments As List(Of FoodInstrument))
        ' Each instrument is saved on its own through the single-argument overload, so all use
        ' server ID 1 and keep their existing serial numbers.
        For Each foodInstrument As FoodInstrument In FoodInstruments
            foodInstrument.Save()
        Next
    End Sub

    ''' <summary>
    ''' Only the IDs reach the data service, so the PrintDate values on these in-memory objects are
    ''' not changed here.
    ''' </summary>
    Public Shared Sub UpdatePrintDates(ByVal FoodInstruments As List(Of FoodInstrument))
        Dim FIIDs As List(Of Integer) = (From _i In FoodInstruments _
                                        Select _i.ID).ToList()

        DataServicesFactory.GetFoodDataService().UpdateFoodInstrumentPrintDate(FIIDs)
    End Sub

    ''' <summary>
    ''' Sends the IDs together with the signature, status and paid flag. As with UpdatePrintDates,
    ''' the in-memory instruments keep their old SignatureID and status.
    ''' </summary>
    Public Shared Sub UpdateSignature(ByVal FoodInstruments As List(Of FoodInstrument), ByVal SignatureID As Integer, ByVal ctFIStatus As Integer, ByVal MarkAsPaid As Boolean)
        Dim FIIDs As List(Of Integer) = (From _i In FoodInstruments
                                        Select _i.ID).ToList()

        DataServicesFactory.GetFoodDataService().UpdateFoodInstrumentSignature(FIIDs, SignatureID, ctFIStatus, MarkAsPaid)
    End Sub

    Public Shared Function GetFoodInstrumentIssuanceByDateRangeAndClinicIDList(StartDate As Date, EndDate As Date, ClinicIDs As List(Of Integer)) As List(Of FoodInstrument)
        Return DataServicesFactory.GetFoodDataService().GetFoodInstrumentIssuanceByDateRangeAndClinicIDList(StartDate, EndDate, ClinicIDs)
    End Function

    ''' <summary>
    ''' Clones this food instrument to another
    ''' </summary>
    ''' <param name="foodinstrument"></param>
    ''' <remarks></remarks>
    Public Sub CopyTo(ByRef foodinstrument As FoodInstrument)
        ' Header fields are copied only when the source has a value, so a Nothing on the source
        ' never clears a value already on the target. SerialNumber, status and the amounts are not
        ' copied.
        With foodinstrument
            If Me.FamilyID IsNot Nothing Then .FamilyID = Me.FamilyID
            If Me.ClinicID IsNot Nothing Then .ClinicID = Me.ClinicID
            If Me.FirstUseDate IsNot Nothing Then .FirstUseDate = Me.FirstUseDate
            If Me.LastUseDate IsNot Nothing Then .LastUseDate = Me.LastUseDate
            If Me.IssuedDate IsNot Nothing Then .IssuedDate = Me.IssuedDate
            If Me.PrintName IsNot Nothing Then .PrintName = Me.PrintName
            If Me.FirstName IsNot Nothing Then .FirstName = Me.FirstName
            If Me.LastName IsNot Nothing Then .LastName = Me.LastName


            ' Reading FoodInstrumentDetails on a saved source can load its details first. The
            ' target receives a fresh list, so any details it had are replaced.
            If Me.FoodInstrumentDetails IsNot Nothing Then
                foodinstrument.FoodInstrumentDetails = New List(Of Model.FoodInstrumentDetail)
                For Each foodInstrumentDetail As FoodInstrumentDetail In Me.FoodInstrumentDetails
                    ' Only subcategory and quantity are copied. IsOrOptionSelected and
                    ' AlternateFundingSourceID are left unset on the copies.
                    Dim toFoodInstrumentDetail As New FoodInstrumentDetail() With {.FoodSubcategoryID = foodInstrumentDetail.FoodSubcategoryID, .Quantity = foodInstrumentDetail.Quantity}
                    foodinstrument.FoodInstrumentDetails.Add(toFoodInstrumentDetail)
                Next
            End If

            ' A saved source with no participations in memory loads them from storage first, so
            ' the copy reflects stored links.
            If Me.ID <> 0 Then
                If Me.FoodInstrumentParticipations.Count = 0 Then
                    Me.FoodInstrumentParticipations = FoodInstrumentParticipation.GetFoodInstrumentParticipationsByFoodInstrumentID(Me.ID)
                End If
            End If

            ' The delayed-signature list is loaded only when the source still has no regular
            ' participations after the load above. A source with both kinds in storage therefore
            ' copies only the regular ones, unless delayed ones were already in memory.
            If Me.ID <> 0 Then
                If Me.FoodInstrumentParticipations.Count = 0 Then
                    Me.DelayedSignatureFoodInstrumentParticipations = DelayedSignatureFoodInstrumentParticipation.GetDelayedSignatureFoodInstrumenttoParticipationsbyFoodInstrumentId(Me.ID)
                End If
            End If

            ' New Participation objects carry only IndividualID and
            ' OperationalParticipationMonthID, and each is wrapped in a new link row. These rows
            ' are appended to the target's existing list rather than replacing it.
            If (Me.FoodInstrumentParticipations.Count <> 0) Then
                For Each _participant As FoodInstrumentParticipation In Me.FoodInstrumentParticipations
                    Dim _part As New Participation With {.IndividualID = _participant.Participation.IndividualID, .OperationalParticipationMonthID = _participant.Participation.OperationalParticipationMonthID}
                    .FoodInstrumentParticipations.Add(New FoodInstrumentParticipation With {.Participation = _part})
                Next
                ' Only the first participation is checked. When it is foster, the target's
                ' IndividualID names that child, and that property is not mapped to a column.
                If Me.FoodInstrumentParticipations(0).Participation.IsFoster Then
                    .IndividualID = Me.FoodInstrumentParticipations(0).Participation.IndividualID
                End If
            End If

            ' Each delayed-signature row is copied according to which side it holds. A
            ' DelayedSignatureParticipation takes precedence over a regular Participation, and
            ' rows with neither are skipped.
            If (Me.DelayedSignatureFoodInstrumentParticipations.Count <> 0) Then
                For Each _delayedSignParticipant As DelayedSignatureFoodInstrumentParticipation In Me.DelayedSignatureFoodInstrumentParticipations
                    If (_delayedSignParticipant.DelayedSignatureParticipation IsNot Nothing) Then
                        Dim _part As New DelayedSignatureParticipation With {.IndividualID = _delayedSignParticipant.DelayedSignatureParticipation.IndividualID, .OperationalParticipationMonthID = _delayedSignParticipant.DelayedSignatureParticipation.OperationalParticipationMonthID}
                        .DelayedSignatureFoodInstrumentParticipations.Add(New DelayedSignatureFoodInstrumentParticipation With {.DelayedSignatureParticipation = _part})
                    ElseIf (_delayedSignParticipant.Participation IsNot Nothing) Then
                        Dim _part As New Participation With {.IndividualID = _delayedSignParticipant.Participation.IndividualID, .OperationalParticipationMonthID = _delayedSignParticipant.Participation.OperationalParticipationMonthID}
                        .DelayedSignatureFoodInstrumentParticipations.Add(New DelayedSignatureFoodInstrumentParticipation With {.Participation = _part})
                    End If
                Next
                ' The foster check again looks only at the first row, trying its delayed-signature
                ' participation before its regular one.
                If Me.DelayedSignatureFoodInstrumentParticipations(0).DelayedSignatureParticipation IsNot Nothing AndAlso Me.DelayedSignatureFoodInstrumentParticipations(0).DelayedSignatureParticipation.IsFoster Then
                    .IndividualID = Me.DelayedSignatureFoodInstrumentParticipations(0).DelayedSignatureParticipation.IndividualID
                ElseIf Me.DelayedSignatureFoodInstrumentParticipations(0).Participation IsNot Nothing AndAlso Me.DelayedSignatureFoodInstrumentParticipations(0).Participation.IsFoster Then
                    .IndividualID = Me.DelayedSignatureFoodInstrumentParticipations(0).Participation.IndividualID
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Clones this Model.FoodInstrument to a Utilities.FoodInstrumentHelper object
    ''' </summary>
    ''' <param name="foodInstrumentHelper"></param>
    ''' <remarks></remarks>
    Public Sub CopyTo(ByRef foodInstrumentHelper As FoodInstrumentHelper)
        ' Copies a flatter view into the helper object. Unlike the other CopyTo, ID is always
        ' copied, and each detail keeps its IsOrOptionSelected.
        With foodInstrumentHelper

            .ID = Me.ID
            If Me.FamilyID IsNot Nothing Then .FamilyID = Me.FamilyID
            If Me.ClinicID IsNot Nothing Then .ClinicID = Me.ClinicID
            If Me.FirstUseDate IsNot Nothing Then .FirstUseDate = Me.FirstUseDate
            If Me.LastUseDate IsNot Nothing Then .LastUseDate = Me.LastUseDate
            If Me.IssuedDate IsNot Nothing Then .IssuedDate = Me.IssuedDate
            ' Reading FoodInstrumentDetails may load details from storage. The helper's existing
            ' details list is replaced, not appended to.
            If Me.FoodInstrumentDetails IsNot Nothing Then
                foodInstrumentHelper.FoodInstrumentDetails = New List(Of FoodInstrumentDetailHelper)
                For Each foodInstrumentDetail As FoodInstrumentDetail In Me.FoodInstrumentDetails
                    Dim toFoodInstrumentDetail As New FoodInstrumentDetailHelper() With {.FoodSubCategoryID = foodInstrumentDetail.FoodSubcategoryID, .Quantity = foodInstrumentDetail.Quantity, .IsOrOptionSelected = foodInstrumentDetail.IsOrOptionSelected}
                    foodInstrumentHelper.FoodInstrumentDetails.Add(toFoodInstrumentDetail)
                Next
            End If
        End With
    End Sub


    Public Shared Function GetAllIndividualsFoodInstrumentIssuancesByCertificationDateRangeAndClinicIDList(StartDate As Date, EndDate As Date, ClinicIDs As List(Of Integer)) As List(Of Tuple(Of Certification, List(Of Tuple(Of FoodInstrument, Signature))))
        Return DataServicesFactory.GetFoodDataService().GetAllIndividualsFoodInstrumentIssuancesByCertificationDateRangeAndClinicIDList(StartDate, EndDate, ClinicIDs)
    End Function

    ''' <summary>
    '''     Aggregates/Groups the Given list of FoodInstruments by LastUseDate
    ''' </summary>
    ''' <param name="FoodInstruments"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetAggregatedFoodInstrumentsByLDTU(ByVal FoodInstruments As List(Of FoodInstrument)) As List(Of FoodInstrument)
        ' Merges the given instruments into one synthetic, unsaved instrument per distinct
        ' LastUseDate, ordered by that date ascending. Instruments with no LastUseDate form their
        ' own group, which comes first.
        Dim returnFIs As New List(Of FoodInstrument)

        Dim query = From _Item In FoodInstruments _
                    Group By LastUseDate = _Item.LastUseDate Into FoodInstrumentsByLDTU = Group _
                    Order By LastUseDate _
                    Select LastUseDate, FoodInstrumentsByLDTU

        For Each _FIGroupByLDTU In query
            ' FirstUseDate becomes the earliest in the group and MaxFirstUseDate the latest.
            ' Example: two instruments ending on day 30 that start on day 1 and day 15 give
            ' FirstUseDate day 1 and MaxFirstUseDate day 15.
            Dim FoodInstrument As New FoodInstrument() With {.FirstUseDate = (From _Item In _FIGroupByLDTU.FoodInstrumentsByLDTU Select _Item.FirstUseDate).Min(), _
                                                             .MaxFirstUseDate = (From _Item In _FIGroupByLDTU.FoodInstrumentsByLDTU Select _Item.FirstUseDate).Max(), _
                                                             .LastUseDate = _FIGroupByLDTU.LastUseDate _
                                                             }
            Dim FIdetailsList As New List(Of FoodInstrumentDetail)
            For Each _fi As FoodInstrument In _FIGroupByLDTU.FoodInstrumentsByLDTU
                ' Reading each instrument's FoodInstrumentDetails can load them from storage for
                ' saved instruments.
                FIdetailsList.AddRange(_fi.FoodInstrumentDetails)
            Next

            ' Quantities are summed by subcategory only. Milk 2 and milk 3 from the same group
            ' become one detail of 5, while or-option and funding source are dropped.
            Dim _query = From _Detail In FIdetailsList _
                            Group By FoodSubcategoryID = _Detail.FoodSubcategoryID Into FoodSubcategoryGroup = Group _
                            Select FoodSubcategoryID, Quantity = FoodSubcategoryGroup.Sum(Function(e) e.Quantity)

            For Each _FIDetail In _query
                FoodInstrument.FoodInstrumentDetails.Add(New FoodInstrumentDetail() With {.FoodSubcategoryID = _FIDetail.FoodSubcategoryID, .Quantity = _FIDetail.Quantity})
            Next
            returnFIs.Add(FoodInstrument)
        Next

        Return returnFIs
    End Function

    ''' <summary>
    ''' Sets the header fields in one call. Assigning ctFICreationStatusID here bypasses
    ''' SetFICreationStatus, so a previously cached FICreationStatus is not refreshed.
    ''' </summary>
    Public Sub SetValues(ByVal FamilyID As Integer, ByVal ClinicID As Integer, ByVal IssuedDate As DateTime, ByVal FirstUseDate As DateTime, _
                         ByVal LastUseDate As DateTime, ByVal ctFICreationStatusID As Integer, _
                         ByVal PrintName As String, ByVal FirstName As String, ByVal LastName As String)
        Me.FamilyID = FamilyID
        Me.ClinicID = ClinicID
        Me.SerialNumber = Me.SerialNumber
        Me.IssuedDate = IssuedDate
        Me.FirstUseDate = FirstUseDate
        Me.LastUseDate = LastUseDate
        Me.ctFICreationStatusID = ctFICreationStatusID
        Me.PrintName = PrintName
        Me.FirstName = FirstName
        Me.LastName = LastName
    End Sub

    ''' <summary>
    ''' Keeps the ID and the cached lookup consistent. For a value of zero or below the ID changes
    ''' but the cached status keeps whatever it held.
    ''' </summary>
    Public Sub SetFICreationStatus(ByVal Value As Integer)
        ctFICreationStatusID = Value
        If ctFICreationStatusID > 0 Then
            m_FICreationStatus = (From _cs As Tormevo.Model.Lookup.FICreationStatus In Tormevo.Model.Configuration.Current.FICreationStatuses _
                                 Where _cs.ID = ctFICreationStatusID).SingleOrDefault()
        End If
    End Sub

    Public Shared Function GetCurrentMonthFoodInstrument(ByVal FIList As List(Of FoodInstrument)) As FoodInstrument
        ' Returns the first instrument in list order whose inclusive range FirstUseDate to
        ' LastUseDate contains today. Each instrument that gets tested needs both dates set, since
        ' .Value throws on an empty nullable.
        Return (From _Item In FIList _
                Where _Item.FirstUseDate.Value <= TormevoDate.Today.Date _
                    AndAlso Not (TormevoDate.Today.Date > _Item.LastUseDate.Value)).FirstOrDefault()
    End Function

    Public Shared Function GetEBTAggregatedCurrentMonthBenefitBalance(ByVal FamilyID As Integer, ByVal FamilyWICID As String) As FoodInstrument
        Return DataServicesFactory.GetFoodDataService().GetEBTCurrentMonthAggregatedBenefitBalanceFoodInstrument(FamilyID, FamilyWICID)
    End Function
    ''' <summary>
    ''' The result is limited to the clinic in Clinic.Current, which must therefore be set when this
    ''' runs.
    ''' </summary>
    Public Shared Function GetDelayedSignatureFoodInstrumentsbyFamilyId(ByVal familyId As Integer) As List(Of FoodInstrument)
        Return DataServicesFactory.GetFoodDataService().GetDealyedSignatureFoodInstrumentsbyFamilyId(familyId, Tormevo.Model.Clinic.Current.ID)
    End Function

    Public Shared Function GetCountByTypeAndStatus(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer) As Dictionary(Of Tuple(Of Integer, Integer), Integer)
        Return DataServicesFactory.GetFoodDataService().GetFoodInstrumentCountByTypeAndStatus(stateAgencyID, participationMonthID)
    End Function

    Public Shared Function IssueEBTFoodBenefitsForFosterChild(ByVal DisconnectedServerID As Integer, ByVal SelectedClinicId As Integer, ByVal ParticipantID As String, ByVal FoodInstrument As FoodInstrument, ByVal FoodInstrumentType As FoodInstrumentTypeEnum) As FoodIssuanceReturnObject
        Return DataServicesFactory.GetFoodDataService().IssueEBTFoodBenefitsForFosterChild(DisconnectedServerID, SelectedClinicId, ParticipantID, FoodInstrument, FoodInstrumentType)
    End Function

    Public Shared Function IssueEBTFoodBenefitsByFamilyIdentifier(ByVal DisconnectedServerID As Integer, ByVal SelectedClinicId As Integer, ByVal FamilyIdentifier As String, ByVal FoodInstrument As FoodInstrument, ByVal FoodInstrumentType As FoodInstrumentTypeEnum) As FoodIssuanceReturnObject
        Return DataServicesFactory.GetFoodDataService().IssueEBTFoodBenefitsByFamilyIdentifier(DisconnectedServerID, SelectedClinicId, FamilyIdentifier, FoodInstrument, FoodInstrumentType)
    End Function

    ''' <summary>
    ''' Callers pass the family identifier before the clinic ID here, unlike the neighbouring Issue
    ''' methods, and the call puts them in the data service's order.
    ''' </summary>
    Public Shared Function IssueFMEBTFoodBenefitsByFamilyIdentifier(ByVal DisconnectedServerID As Integer, ByVal FamilyIdentifier As String, ByVal SelectedClinicId As Integer, ByVal FMFoodInstrument As FarmersMarketFoodInstrument, ByVal FoodInstrumentType As FoodInstrumentTypeEnum) As FoodIssuanceReturnObject
        Return DataServicesFactory.GetFoodDataService().IssueFMEBTFoodBenefitsByFamilyIdentifier(DisconnectedServerID, SelectedClinicId, FamilyIdentifier, FMFoodInstrument, FoodInstrumentType)
    End Function

    Public Sub CorrectErrorInUniqueIssuanceID(ByVal ServerID As Integer)
        ' The data service answers 0 when it has no corrected identifier to give, and in that case
        ' SerialNumber stays as it is.
        Dim UniqueFIId As Decimal = DataServicesFactory.GetFoodDataService().CorrectErrorInUniqueIssuanceID(ServerID, Me.ID)
        If Not UniqueFIId = 0 Then
            'Update Serial number
            SerialNumber = UniqueFIId
        End If
    End Sub
    ''' <summary>
    ''' Issues each instrument in turn through IssueEBTFoodBenefitsByFamilyIdentifier and merges
    ''' every result into one return object with Combine. A Nothing list yields an empty return
    ''' object.
    ''' </summary>
    Public Shared Function IssueEBTFoodBenefitsByMockParticipantIdentifier(ByVal DisconnectedServerID As Integer, ByVal SelectedClinicId As Integer, ByVal FamilyIdentifier As String, ByVal FoodInstruments As List(Of FoodInstrument), ByVal FoodInstrumentType As FoodInstrumentTypeEnum) As FoodIssuanceReturnObject
        Dim FIReturnObject As New FoodIssuanceReturnObject
        If FoodInstruments IsNot Nothing Then
            For Each FI As FoodInstrument In FoodInstruments
                Dim ReturnObject As FoodIssuanceReturnObject = IssueEBTFoodBenefitsByFamilyIdentifier(DisconnectedServerID, SelectedClinicId, FamilyIdentifier, FI, FoodInstrumentType)
                FIReturnObject.Combine(ReturnObject)
            Next
        End If
        Return FIReturnObject
    End Function

    Public Shared Function GetFosterChildCurrentMonthEBTAggregatedBenefitBalance(ByVal IndividualID As Integer, ByVal FamilyIdentifier As String) As FoodInstrument
        Return DataServicesFactory.GetFoodDataService().GetFosterChildCurrentMonthEBTAggregatedBenefitBalanceFoodInstrument(IndividualID, FamilyIdentifier)
    End Function

    Public Shared Function GetAverageFoodCostByStateMonthFoodClassification(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer, ByVal foodClassificationID As Integer) As Decimal
        Return DataServicesFactory.GetFoodDataService().GetAverageFoodCostByStateMonthFoodClassification(stateAgencyID, participationMonthID, foodClassificationID)
    End Function

    Public Shared Function GetEbtFoodCategoryCounts(ByVal stateAgencyID As Integer, ByVal participationMonthID As Integer) As Dictionary(Of Integer, Integer)
        Return DataServicesFactory.GetFinanceDataService().GetEbtFoodCategoryCounts(stateAgencyID, participationMonthID)
    End Function

    Public Shared Function GetCurrentParticipationMonthFDTUList(ByVal IndividualIDList As List(Of Integer)) As List(Of Tuple(Of Integer, Date))
        Return DataServicesFactory.GetFoodDataService().GetCurrentParticipationMonthFDTUList(IndividualIDList)
    End Function
    ''' <summary>
    ''' An IndividualID of 0 is the default and is passed on to the data service unchanged.
    ''' </summary>
    Public Shared Function GetCurrentMonthFoodInstrumentsByFamilyID(ByVal FamilyID As Integer, Optional ByVal IndividualID As Integer = 0) As List(Of FoodInstrument)
        Dim ServiceContext As IFoodDataService
        ServiceContext = DataServicesFactory.GetFoodDataService()
        Return ServiceContext.GetCurrentMonthFoodInstrumentsByFamilyId(FamilyID, IndividualID)
    End Function
    Public Shared Function GetCurrentMonthFoodInstrumentLastUseDateByFamilyID(ByVal FamilyID As Integer) As Nullable(Of Date)
        Dim ServiceContext As IFoodDataService
        ServiceContext = DataServicesFactory.GetFoodDataService()
        Return ServiceContext.GetCurrentMonthFoodInstrumentLastUseDateByFamilyID(FamilyID)
    End Function
    Public Shared Function GetCurrentMonthFoodInstrumentsAssociatedToAnIndividual(ByVal IndividualID As Integer) As List(Of FoodInstrument)
        Dim ServiceContext As IFoodDataService
        ServiceContext = DataServicesFactory.GetFoodDataService()
        Return ServiceContext.GetCurrentMonthFoodInstrumentsByFosterIndividualID(IndividualID)
    End Function

    Public Shared Function GetEBTAggregatedBenefitBalanceFIListForFosterChild(ByVal IndividualID As Integer, ByVal FamilyIdentifier As String) As List(Of FoodInstrument)
        Return DataServicesFactory.GetFoodDataService().GetFosterChildEBTAggregatedBenefitBalanceFIList(IndividualID, FamilyIdentifier)
    End Function

    Public Shared Function GetEBTAggregatedBenefitBalanceFIList(ByVal FamilyID As Integer, ByVal FamilyWICID As String) As List(Of FoodInstrument)
        Return DataServicesFactory.GetFoodDataService().GetEBTFamilyAggregatedBenefitBalanceFIList(FamilyID, FamilyWICID)
    End Function

    Public Shared Function GetIssuedOrPreviouslyIssuedFoodInstrumentCount(ByVal FamilyID As Integer) As Integer
        Return DataServicesFactory.GetFoodDataService().GetIssuedOrPreviouslyIssuedFoodInstrumentCount(FamilyID)
    End Function

    Public Shared Function HasBenefitsIssuedForSelectedIndividualsForFutureMonths(ByVal SelectedIndividuals As List(Of Integer)) As Boolean
        Return DataServicesFactory.GetFoodDataService().HasBenefitsIssuedForSelectedIndividualsForFutureMonths(SelectedIndividuals)
    End Function

    ''' <summary>
    ''' Uses server ID 1, matching the default used by Save.
    ''' </summary>
    Public Shared Function IssueFoodInstruments(FoodInstruments As IList(Of FoodInstrument), FamilyIssuanceDay As Integer, isDisconnected As Boolean) As List(Of FoodInstrument)
        Return IssueFoodInstruments(1, FoodInstruments, FamilyIssuanceDay, isDisconnected)
    End Function

    Public Shared Function IssueFoodInstruments(ServerID As Integer, FoodInstruments As IList(Of FoodInstrument), FamilyIssuanceDay As Integer, isDisconnected As Boolean) As List(Of FoodInstrument)
        Dim ServiceContext As IFoodDataService
        ServiceContext = DataServicesFactory.GetFoodDataService()
        Return ServiceContext.IssueFoodInstrumentsByServerID(ServerID, FoodInstruments, FamilyIssuanceDay, isDisconnected)
    End Function

    ''' <summary>
    ''' Computes what is left of CurrentBenefits after BenefitsBeingTransferred. The result is a new
    ''' unsaved instrument holding only details.
    ''' </summary>
    Public Shared Function GetRemainingBenefits(ByVal CurrentBenefits As FoodInstrument, ByVal BenefitsBeingTransferred As FoodInstrument) As FoodInstrument

        ' Left join from current details to transferred ones on subcategory and or-option. Both
        ' IsOrOptionSelected values are read with .Value, so every detail compared must have one
        ' set.
        Dim query = From _Current In CurrentBenefits.FoodInstrumentDetails _
                    Group Join _Transfer In BenefitsBeingTransferred.FoodInstrumentDetails _
                    On _Current.FoodSubcategoryID Equals _Transfer.FoodSubcategoryID _
                    And _Current.IsOrOptionSelected.Value Equals _Transfer.IsOrOptionSelected.Value _
                    Into BenefitsGroup = Where(Not _Current.AlternateFundingSourceID.HasValue OrElse _
                                               (_Transfer.AlternateFundingSourceID.HasValue AndAlso _Current.AlternateFundingSourceID.Value = _Transfer.AlternateFundingSourceID.Value)) _
                    From _Transfer In BenefitsGroup.DefaultIfEmpty() _
                    Select New FoodInstrumentDetail With {.FoodSubcategoryID = _Current.FoodSubcategoryID, _
                                                          .Quantity = If(_Transfer Is Nothing, _Current.Quantity, _Current.Quantity - _Transfer.Quantity), _
                                                          .IsOrOptionSelected = _Current.IsOrOptionSelected, _
                                                          .AlternateFundingSourceID = _Current.AlternateFundingSourceID _
                                                          }

        Dim RemainingFIDetails As List(Of FoodInstrumentDetail) = query.ToList()

        Dim RemainingBenefits As New FoodInstrument() With {.FoodInstrumentDetails = RemainingFIDetails}
        Return RemainingBenefits
    End Function

    ''' <summary>
    ''' Matches Manual/Pending FoodInstruments to Participants.
    ''' </summary>
    ''' <param name="Parameter">Object containing the Manual/Pending FoodInstruments, Participants and other required arguments.
    ''' </param><returns>A FoodIssuanceReturnObject containing the updated serial number and family ID.</returns>
    ''' <remarks>
    ''' </remarks>
    Public Shared Function MatchPendingManualFoodInstrumentsToParticipants(ByVal Parameter As FoodIssuanceParameter) As FoodIssuanceReturnObject
        Return DataServicesFactory.GetFoodDataService().MatchPendingManualFoodInstrumentsToParticipants(Parameter)
    End Function

    Public Shared Function ReplaceFoodInstrumentDetails(ByVal FoodInstrumentID As Integer, FoodInstrumentDetails As List(Of FoodInstrumentDetail), UpdatedFoodInstrumentDetails As List(Of FoodInstrumentDetail)) As FoodIssuanceReturnObject
        Return DataServicesFactory.GetFoodDataService().ReplaceFoodInstrumentDetails(FoodInstrumentID, FoodInstrumentDetails, UpdatedFoodInstrumentDetails)
    End Function

    ''' <summary>
    ''' Joins reasons into a sentence fragment. A Nothing or empty list gives an empty string.
    ''' </summary>
    Public Shared Function AppendReasons(ByVal Reasons As List(Of String)) As String
        If Reasons Is Nothing OrElse Reasons.Count = 0 Then Return String.Empty
        Dim Message As System.Text.StringBuilder = New System.Text.StringBuilder()
        ' One reason is returned on its own, and two are joined with " or ". With three or more,
        ' the last comes after " or " and the rest are separated by commas, so a, b, c gives "a, b
        ' or c".
        If Reasons.Count = 1 Then
            Message.Append(Reasons(0))
        Else
            If Reasons.Count = 2 Then
                Message.Append(String.Format("{0} or {1}", Reasons(0), Reasons(1)))
            Else
                Message.Append(Reasons(0))
                'append middle items with comma
                'for ex. 3 reasons => (r1),(r2),(r3)
                For i As Integer = 1 To Reasons.Count - 2
                    Message.Append(", " & Reasons(i))
                Next
                Message.Append(" or " & Reasons(Reasons.Count - 1))
            End If
        End If

        Return Message.ToString()
    End Function

    Public Shared Function GetReasonsWhichPreventsVoidFoodInstruments(ByVal FoodInstruments As List(Of FoodInstrument), ByVal FoodInstrumentIDListWithCAPOrdersSent As List(Of Integer)) As List(Of String)
        Dim Reasons As New List(Of String)
        Dim AllFoodInstrumentIDs As List(Of Integer) = (From fi As FoodInstrument In FoodInstruments Select fi.ID).ToList()
        ' Find returns the first matching instrument or Nothing. Despite its name, redeemedFICount
        ' holds an instrument, and only whether it is Nothing is used.
        Dim redeemedFICount As FoodInstrument = FoodInstruments.Find(Function(e As FoodInstrument) As Boolean
                                                                         Return e.ctFICreationStatusID = Lookup.FICreationStatusEnum.Redeemed Or e.ctFICreationStatusID = Lookup.FICreationStatusEnum.RedeemedAfterExpiration Or e.ctFICreationStatusID = Lookup.FICreationStatusEnum.RedeemedAfterLDTS
                                                                     End Function)

        Dim voidedFICount As FoodInstrument = FoodInstruments.Find(Function(e As FoodInstrument) As Boolean
                                                                       Return e.ctFICreationStatusID = Lookup.FICreationStatusEnum.VoidedNotInHand Or e.ctFICreationStatusID = Lookup.FICreationStatusEnum.Voided
                                                                   End Function)

        ' Any instrument whose LastUseDate is in the past, as judged by IsExpired, adds the
        ' expired reason.
        Dim expiredFICount As Boolean = FoodInstruments.Where(Function(e As FoodInstrument) As Boolean
                                                                  Return e.IsExpired()
                                                              End Function).Any()

        ' True when any ID in the CAP list belongs to one of the given instruments. A Nothing or
        ' empty list counts as no orders.
        Dim CAPOrdersFound As Boolean = Not FoodInstrumentIDListWithCAPOrdersSent Is Nothing AndAlso FoodInstrumentIDListWithCAPOrdersSent.Count <> 0 AndAlso FoodInstrumentIDListWithCAPOrdersSent.Any(Function(e As Integer) As Boolean
                                                                                                                                                                                                         Return AllFoodInstrumentIDs.Contains(e)
                                                                                                                                                                                                     End Function)

        ' Each reason appears at most once, always in this order, so the result read through
        ' AppendReasons looks like "redeemed, expired or CAP Order has been placed".
        If Not redeemedFICount Is Nothing Then
            Reasons.Add("redeemed")
        End If
        If Not voidedFICount Is Nothing Then
            Reasons.Add("voided")
        End If
        If expiredFICount Then
            Reasons.Add("expired")
        End If
        If CAPOrdersFound Then
            Reasons.Add("CAP Order has been placed")
        End If
        Return Reasons
    End Function

    ''' <summary>
    ''' An instrument counts as expired only once today is strictly after LastUseDate. On the last
    ''' use day itself it is not expired, and without a LastUseDate it never is.
    ''' </summary>
    Public Function IsExpired() As Boolean
        If Me.LastUseDate IsNot Nothing AndAlso TormevoDate.Today > Me.LastUseDate Then
            Return True
        End If
        Return False
    End Function

    Public Shared Function FindFoodInstrumentsCanBeVoided(ByVal FoodInstruments As List(Of FoodInstrument), ByVal CAPOrdersSent As List(Of Integer)) As List(Of FoodInstrument)
        Dim ListOfVoidableFoodInstrument As List(Of FoodInstrument) = FoodInstruments.FindAll(Function(e As FoodInstrument) As Boolean
                                                                                                  ' Keeps instruments that have no CAP order and are
                                                                                                  ' in neither voided nor redeemed status. Expired
                                                                                                  ' instruments are not filtered here, though
                                                                                                  ' GetReasonsWhichPreventsVoidFoodInstruments lists
                                                                                                  ' expiry as a reason.
                                                                                                  Return (CAPOrdersSent Is Nothing OrElse CAPOrdersSent.Count = 0 OrElse Not CAPOrdersSent.Contains(e.ID)) AndAlso (e.ctFICreationStatusID <> Lookup.FICreationStatusEnum.VoidedNotInHand AndAlso e.ctFICreationStatusID <> Lookup.FICreationStatusEnum.Voided AndAlso e.ctFICreationStatusID <> Lookup.FICreationStatusEnum.Redeemed AndAlso e.ctFICreationStatusID <> Lookup.FICreationStatusEnum.RedeemedAfterLDTS AndAlso e.ctFICreationStatusID <> Lookup.FICreationStatusEnum.RedeemedAfterExpiration)
                                                                                              End Function
                                                                                              )
        Return ListOfVoidableFoodInstrument
    End Function

    ''' <summary>
    ''' Returns the order in which FoodInstruments are issued/Replaced/Transferred
    ''' </summary>
    ''' <param name="foodInstruments">List of FoodInstruments to be sorted</param>
    ''' <param name="FoodInstrumentIDs">(Optional) List of FoodInstrument IDs. This list determines the order in which the FoodInstruments should be issued</param>
    ''' <returns></returns>
    ''' <remarks>
    '''     When second argument is not provided, returns a list of sorted FoodInstruments using LDTU, FDTU and SerialNumber
    '''     When second argument (FoodInstrumentIDs) is provided, return a list of FoodInstruments in the order specified by FoodInstrumentIDs
    ''' </remarks>
    Public Shared Function GetOrderedFoodInstrumentsForIssuance(foodInstruments As IEnumerable(Of FoodInstrument), Optional FoodInstrumentIDs As IEnumerable(Of Integer) = Nothing) As List(Of FoodInstrument)
        ' Without an ID list, the newest instruments come first. A missing LastUseDate is treated
        ' as Date.MaxValue, so those instruments lead. A missing FirstUseDate is treated as
        ' Date.MinValue, so those trail among instruments with the same LastUseDate. Higher serial
        ' numbers break the remaining ties.
        If FoodInstrumentIDs Is Nothing Then
            'sort in a descending order by LUDT,FUDT,SerialNumber
            Return (From fi In foodInstruments Order By
                        If(fi.LastUseDate, Date.MaxValue) Descending,
                        If(fi.FirstUseDate, Date.MinValue) Descending,
                        fi.SerialNumber Descending Select fi).ToList()
        Else
            ' The instruments come in the order of FoodInstrumentIDs. IDs with no matching
            ' instrument are ignored, and repeating an ID does not repeat the instrument.
            Return (From fi In foodInstruments
                    Where FoodInstrumentIDs.Contains(fi.ID) Order By
                    FoodInstrumentIDs.ToList().IndexOf(fi.ID) Select fi).ToList()
        End If
    End Function

    ''' <summary>
    ''' Returns the IDs of the FoodInstruments sorted in the order they were issued
    ''' </summary>
    ''' <param name="foodInstruments">FoodInstruments to be sorted</param>
    ''' <param name="FoodInstrumentIDs">(Optional) List of FoodInstrument IDs. This list determines the order in which the FoodInstruments should be issued</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetOrderedFoodInstrumentIDsForIssuance(foodInstruments As IEnumerable(Of FoodInstrument), Optional FoodInstrumentIDs As IEnumerable(Of Integer) = Nothing) As List(Of Integer)
        ' Same ordering rules as GetOrderedFoodInstrumentsForIssuance, but returns only the IDs.
        If FoodInstrumentIDs Is Nothing Then
            'sort in a descending order by LUDT,FUDT,SerialNumber
            Return (From fi In foodInstruments Order By
                        If(fi.LastUseDate, Date.MaxValue) Descending,
                        If(fi.FirstUseDate, Date.MinValue) Descending,
                        fi.SerialNumber Descending Select fi.ID).ToList()
        Else
            ' With an ID list, IDs that match no instrument are dropped and repeated IDs do not
            ' repeat an instrument. Each comparison copies the list with ToList before looking up
            ' the position.
            Return (From fi In foodInstruments
                    Where FoodInstrumentIDs.Contains(fi.ID) Order By
                    FoodInstrumentIDs.ToList().IndexOf(fi.ID) Select fi.ID).ToList()
        End If
    End Function
End Class
