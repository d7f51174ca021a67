' Represents a product code (UPC or PLU) with its subcategory, manufacturer, unit, package type
' and pricing tier. Related objects are loaded lazily from their stored IDs through Cache,
' Configuration.Current or the data services, and then kept. Shared helpers pass lookups, searches
' and saves to the food and vendor data services; save methods copy the returned positive IDs back
' onto the saved objects. Two export methods write fixed-width text files: D6 has one record per
' food subcategory, and D4 has one record per UPC returned by GetAllUpcsWithAuthorization.
#Region " Imports "

Imports System.Configuration
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Text
Imports Tormevo.Framework.Data
Imports Tormevo.Model.Configuration
Imports System.Data.SqlClient
Imports Tormevo.Framework.Entity.SqlClient
Imports Tormevo.Framework
Imports System.Data.Common

Imports Tormevo.Model.Logging
Imports Tormevo.Model.Lookup
Imports Tormevo.Model.Food

#End Region

''' <summary>
''' Defines the UPC model class for an Universal Product Code.
''' </summary>
''' <remarks>
''' Rules/Restrictions:
''' 1. A UPC code can exists only per a subcategory. Same UPC code cannot exist in multiple subcategories.
''' 2. A UPC/PLU code can only be assigned to either the aligned category type or All category types 
'''    Example:
'''        a. Wic subcat_1 cannot be assigned the UPC codes/PLUs assigned to WIC Only category type
'''        b. WIC-Only subcategory can be assigned with UPC codes/PLU assigned to SFMNP category type because it is assigned to the WIC-Only category type, as well as All category types.
''' </remarks>
<DataContract()> _
Public Class UPC
    Inherits ModelBase

#Region " Private Fields "

    ''' <summary>
    ''' Backing fields for related objects. Each getter resolves its object from the matching ID on
    ''' the first read and keeps it, so a later change to the ID does not replace an object that has
    ''' already been loaded.
    ''' </summary>
    Private m_FoodSubcategory As FoodSubcategory
    Private m_FoodSubcategoryID As Integer
    Private m_Manufacturer As Manufacturer
    Private m_ManufacturerID As Integer?
    Private m_PackageUnitOfMeasure As UnitOfMeasure
    Private m_PackageType As Lookup.PackageType
    ''' <summary>
    ''' Cache for GetNutritionAssessmentQuestions. Once filled, it is returned on every call and
    ''' never refreshed.
    ''' </summary>
    Private m_AssessmentQuestions As IList(Of UpcNutritionAssessmentQuestion)

#End Region

#Region " Properties "

    ''' <summary>
    ''' DownloadUPCFileD4 takes its begin and end dates from this authorization. When it is Nothing,
    ''' both dates are written as eight zeros.
    ''' </summary>
    <DataMember()> _
    Public Property UpcAuthorization() As UpcAuthorization

    ''' ****************************************************************************************************
    ''' FoodSubcategory contains a reference to the Food Subcategory that this UPC is categorized under.
    ''' </summary>
    ''' <value></value>
    ''' ****************************************************************************************************
    Public Property FoodSubcategory() As FoodSubcategory
        Get
            ' The subcategory is loaded only when no object is held and the ID is non-zero. A UPC
            ' with FoodSubcategoryID 0 therefore returns Nothing.
            If (Me.m_FoodSubcategory Is Nothing AndAlso Me.m_FoodSubcategoryID <> 0) Then _
                Me.m_FoodSubcategory = Cache.RetrieveFromList(Of FoodSubcategory)(0, Me.m_FoodSubcategoryID)

            Return Me.m_FoodSubcategory
        End Get
        Set(ByVal Value As FoodSubcategory)
            Me.m_FoodSubcategory = Value
            ' Assigning Nothing clears the object but keeps the old ID. For example, with ID 12,
            ' setting Nothing and then reading the property reloads subcategory 12.
            If Value IsNot Nothing Then Me.m_FoodSubcategoryID = Value.ID
        End Set
    End Property

    ''' <summary>
    ''' Setting only the ID leaves any subcategory already loaded in m_FoodSubcategory, so assign
    ''' the FoodSubcategory property when the object must change too.
    ''' </summary>
    <DataMember()> _
    Public Property FoodSubcategoryID() As Integer
        Get
            Return m_FoodSubcategoryID
        End Get
        Set(ByVal value As Integer)
            m_FoodSubcategoryID = value
        End Set
    End Property

    <DataMember()>
    Public Property FoodCategoryCode As String

    <DataMember()>
    Public Property FoodSubcategoryCode As String

    <DataMember()>
    Public Property Code() As String

    ''' <summary>
    ''' Number of significant characters in Code. UpcDisplay uses it to trim leading characters, and
    ''' the D4 export writes it as two zero-padded digits.
    ''' </summary>
    <DataMember()>
    Public Property CodeLength() As Integer

    <DataMember()>
    Public Property ShortDescription() As String

    <DataMember()>
    Public Property Description() As String

    <DataMember()>
    Public Overridable Property Manufacturer() As Manufacturer
        Get
            ' The lookup runs only when ManufacturerID has a non-zero value. Setting Manufacturer
            ' does not update ManufacturerID, so callers must keep both in step themselves.
            If m_Manufacturer Is Nothing AndAlso m_ManufacturerID.HasValue AndAlso m_ManufacturerID.Value <> 0 Then
                m_Manufacturer = DataServicesFactory.GetInventoryDataservice().GetManufacturer(m_ManufacturerID.Value)
            End If

            Return m_Manufacturer
        End Get
        Set(ByVal value As Manufacturer)
            Me.m_Manufacturer = value
        End Set
    End Property


    <DataMember()> _
    Public Property ManufacturerID() As Integer?
        Get
            Return m_ManufacturerID
        End Get
        Set(ByVal value As Integer?)
            m_ManufacturerID = value
        End Set
    End Property


    ''' <summary>
    ''' These flags, together with CanApplyToWildcard and CanApplyToSubcat1, are written by the D4
    ''' export as single digits, 1 for True and 0 for False.
    ''' </summary>
    <DataMember()>
    Public Property IsPLU As Boolean

    <DataMember()>
    Public Property IsGeneric As Boolean

    <DataMember()>
    Public Property IsRebateItem() As Boolean

    ''' <summary>
    ''' UPCQuantity formats this value for display, and the D4 export encodes it as five digits with
    ''' two implied decimals.
    ''' </summary>
    <DataMember()>
    Public Property BenefitQuantity As Decimal?

    <DataMember()> _
    Public Property CanApplyToWildcard As Boolean

    <DataMember()>
    Public Property CanApplyToSubcat1 As Boolean

    Public ReadOnly Property UPCAndDescription() As String
        Get
            ' Produces "code - description". A Nothing part is concatenated as an empty string.
            Return String.Concat(Me.Code, " - ", Me.Description)
        End Get
    End Property


    ''' <summary>
    ''' Cache for UPCUnitOfMeasure. Once set, it stays even if ctUnitOfMeasureID later changes.
    ''' </summary>
    Private m_UPCUnitOfMeasure As UnitOfMeasure
    Public ReadOnly Property UPCUnitOfMeasure As Lookup.UnitOfMeasure
        Get
            If m_UPCUnitOfMeasure Is Nothing Then
                ' The UPC's own unit ID wins over the subcategory's. For example, UPC unit 3 with
                ' subcategory unit 5 resolves to unit 3. Single throws when no unit, or more than
                ' one, has the ID.
                If Me.ctUnitOfMeasureID.HasValue Then
                    m_UPCUnitOfMeasure = (From i In Configuration.Current.UnitOfMeasures Where i.ID = Me.ctUnitOfMeasureID Select i).Single()
                ElseIf (Me.FoodSubcategory IsNot Nothing AndAlso Me.FoodSubcategory.ctUnitOfMeasureID.HasValue) Then
                    ' This reads m_FoodSubcategory directly; the FoodSubcategory property read in
                    ' the condition has already loaded it.
                    m_UPCUnitOfMeasure = (From i In Configuration.Current.UnitOfMeasures Where i.ID = m_FoodSubcategory.ctUnitOfMeasureID Select i).Single()
                End If
            End If

            Return m_UPCUnitOfMeasure
        End Get
    End Property

    <DataMember()> _
    Public Property PackageUnitOfMeasure() As UnitOfMeasure
        Get
            ' The order here is the reverse of UPCUnitOfMeasure: the subcategory's unit comes
            ' first. With UPC unit 3 and subcategory unit 5, this property gives unit 5 while
            ' UPCUnitOfMeasure gives unit 3.
            If m_PackageUnitOfMeasure Is Nothing Then
                If (Me.FoodSubcategory IsNot Nothing _
                    AndAlso Me.FoodSubcategory.ctUnitOfMeasureID.HasValue) Then
                    m_PackageUnitOfMeasure = (From i In Configuration.Current.UnitOfMeasures Where i.ID = m_FoodSubcategory.ctUnitOfMeasureID Select i).Single
                ElseIf (Me.ctUnitOfMeasureID) Then
                    m_PackageUnitOfMeasure = (From i In Configuration.Current.UnitOfMeasures Where i.ID = ctUnitOfMeasureID Select i).Single
                End If
            End If

            Return m_PackageUnitOfMeasure
        End Get
        Set(ByVal value As UnitOfMeasure)
            m_PackageUnitOfMeasure = value

            ' Keeps ctUnitOfMeasureID in step with the assigned unit, and clears it when Nothing
            ' is assigned. This also changes what UPCUnitOfMeasure resolves to, unless that
            ' property has already cached a unit.
            If value Is Nothing Then
                ctUnitOfMeasureID = Nothing
            Else
                ctUnitOfMeasureID = m_PackageUnitOfMeasure.ID
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unit ID shared by UPCUnitOfMeasure and PackageUnitOfMeasure. It is written by the
    ''' PackageUnitOfMeasure setter.
    ''' </summary>
    <DataMember()>
    Public Property ctUnitOfMeasureID As Integer?

    ''' <summary>
    ''' 999.99 is encoded by the D4 export as the five digits 99999.
    ''' </summary>
    <DataMember()> _
    Public Shared PackageSizeMaxValue As Decimal = 999.99D
    Public Shared BenefitQuantityMaxValue As Decimal = 999.99D
    <DataMember()> _
    Public Property PackageSize As Decimal?

    ''' <summary>
    ''' Determines if a UPC is required for price survey submission
    ''' </summary>
    ''' <remarks></remarks>
    <DataMember()> _
    Public Property IsRequiredForPriceSurvey As Boolean?

    ''' <summary>
    ''' Code and description separated by three spaces.
    ''' </summary>
    Public ReadOnly Property TextSearch As String
        Get
            Return String.Format("{0}   {1}", Me.Code, Me.Description)
        End Get
    End Property

    <DataMember()>
    Public Property lkPackageTypeID As Integer?
    <DataMember()>
    Public Overridable Property PackageType As Lookup.PackageType
        Get
            If lkPackageTypeID IsNot Nothing AndAlso (lkPackageTypeID Is Nothing OrElse lkPackageTypeID) Then
                If (m_PackageType Is Nothing AndAlso lkPackageTypeID IsNot Nothing) Then
                    ' The type is resolved once from Configuration.Current.PackageTypes and
                    ' cached. Single throws when no type, or more than one, has the ID.
                    m_PackageType = (From x In Configuration.Current.PackageTypes Where x.ID = lkPackageTypeID Select x).Single()
                End If
            End If

            Return m_PackageType
        End Get
        Set(ByVal value As Lookup.PackageType)
            m_PackageType = value
            ' Keeps lkPackageTypeID in step with the assigned type, setting it to Nothing when the
            ' type is cleared.
            lkPackageTypeID = If(m_PackageType Is Nothing, DirectCast(Nothing, Integer?), m_PackageType.ID)
        End Set
    End Property

    Public ReadOnly Property UPCPackageTypeUnitofMeasure As String
        Get
            If lkPackageTypeID IsNot Nothing Then
                ' Looked up again on every read. It uses lkPackageTypeID and not the cached
                ' m_PackageType, so the two can differ if the ID was set directly.
                Dim packageType = (From x In Configuration.Current.PackageTypes Where x.ID = lkPackageTypeID Select x.Name).Single
                Return packageType
            Else
                Return Nothing
            End If
        End Get

    End Property

    Public ReadOnly Property UPCPackageUnitOfMeasure As String
        Get
            Dim strOutput As String
            strOutput = "N/A"

            ' Reading FoodSubcategory may load it from its ID. Without a subcategory, the result
            ' stays "N/A".
            If FoodSubcategory IsNot Nothing Then
                strOutput = FoodSubcategory.GetUnitOfMeasureByCategoryCode

            End If
            Return strOutput
        End Get

    End Property
    Public ReadOnly Property UPCQuantity As String
        Get
            Dim strOutput As String
            strOutput = String.Empty
            If (BenefitQuantity IsNot Nothing) Then
                ' Formats with group separators and up to two decimals, for example 1234.5 becomes
                ' "1,234.5". Nothing gives an empty string.
                strOutput = BenefitQuantity.Value.ToString("#,###.##")
            End If
            Return strOutput
        End Get
    End Property

    ''' <summary>
    ''' The D4 export writes this ID as three digits, and UpdatePricingTier loads the matching
    ''' object from it.
    ''' </summary>
    <DataMember()>
    Public Property FoodSubcategoryPricingTierID As Integer?

    <DataMember()>
    Public Overridable Property FoodSubcategoryPricingTier As FoodSubcategoryPricingTier 

#End Region

#Region "Public methods"

    ''' <summary>
    ''' TargetUpc is ByRef: when Nothing is passed, a new UPC is created and handed back to the
    ''' caller. The getters read here (FoodSubcategory, Manufacturer, PackageUnitOfMeasure) may load
    ''' objects from IDs, so the target receives loaded objects. UpcAuthorization, FoodCategoryCode
    ''' and FoodSubcategoryCode are not copied.
    ''' </summary>
    Public Sub CopyValuesTo(ByRef TargetUpc As UPC)
        If TargetUpc Is Nothing Then
            TargetUpc = New UPC
        End If
        With TargetUpc
            .ID = Me.ID
            .FoodSubcategory = Me.FoodSubcategory
            .FoodSubcategoryID = Me.FoodSubcategoryID
            .Code = Me.Code
            .CodeLength = Me.CodeLength
            .ShortDescription = Me.ShortDescription
            .Description = Me.Description
            .Manufacturer = Me.Manufacturer
            .ManufacturerID = Me.m_ManufacturerID
            .IsPLU = Me.IsPLU
            .IsGeneric = Me.IsGeneric
            .IsRebateItem = Me.IsRebateItem
            .BenefitQuantity = Me.BenefitQuantity
            .CanApplyToWildcard = Me.CanApplyToWildcard
            .CanApplyToSubcat1 = Me.CanApplyToSubcat1
            .PackageUnitOfMeasure = Me.PackageUnitOfMeasure
            ' Must follow the PackageUnitOfMeasure assignment. That setter overwrites
            ' ctUnitOfMeasureID from the unit, and this line restores the source's own ID. For
            ' example, a source with unit ID 3 whose package unit resolves from subcategory unit 5
            ' ends with ID 3 on the target as well.
            .ctUnitOfMeasureID = Me.ctUnitOfMeasureID
            .PackageSize = Me.PackageSize
            .lkPackageTypeID = Me.lkPackageTypeID
            .IsRequiredForPriceSurvey = Me.IsRequiredForPriceSurvey
            .FoodSubcategoryPricingTierID = Me.FoodSubcategoryPricingTierID
            .FoodSubcategoryPricingTier = Me.FoodSubcategoryPricingTier
        End With
    End Sub

    ''' <summary>
    ''' Code must not be Nothing, because its Length is read first.
    ''' </summary>
    Public Shared Function PadUpcCode(Code As String) As String
        ' Returns code to be 6 characters if less than 6 
        If Code.Length > 6 And Code.Length < 12 Then
            ' Codes of 7 to 11 characters are zero-padded to 12, for example "1234567" becomes
            ' "000001234567".
            Return Code.PadLeft(12, "0")
        ElseIf Code.Length < 6 Then
            Return Code.PadLeft(6, "0")
        Else
            ' Codes of exactly 6 characters, or 12 and more, are returned unchanged.
            Return Code
        End If
    End Function

    ' Returns Code and description if Code is not the requested Length
    Public Function UpcDisplay() As String
        ' Keeps only the last CodeLength characters. For example, "000012345678" with CodeLength 8
        ' gives "12345678 " followed by the description. A CodeLength of 0 leaves just a space and
        ' the description.
        If Me.Code.Length > Me.CodeLength Then
            Return Me.Code.Substring(Me.Code.Length - Me.CodeLength) & " " & Me.Description
        End If
        Return Code & " " & Description
    End Function


    ''' <summary>
    ''' Replaces FoodSubcategoryPricingTier with the tier loaded by ID. When the ID is Nothing, the
    ''' current object is left as it is.
    ''' </summary>
    Public Sub UpdatePricingTier()
        If Me.FoodSubcategoryPricingTierID IsNot Nothing Then
            Me.FoodSubcategoryPricingTier = FoodSubcategoryPricingTier.GetPricingTierByID(Me.FoodSubcategoryPricingTierID)
        End If
    End Sub

#End Region

#Region " Static Public Methods "

    ''' <summary>
    ''' Reads the UPC through the food data service, or from foodContext when one is given.
    ''' Nothing when no UPC has that ID.
    ''' </summary>
    Public Shared Function GetUpc(ByVal UpcID As Integer, Optional ByVal foodContext As FoodContext = Nothing) As UPC
        If foodContext Is Nothing Then
            Return DataServicesFactory.GetFoodDataService().GetUpc(UpcID)
        End If
        ' Uses FirstOrDefault, so a missing ID gives Nothing rather than an exception.
        Return foodContext.UPCs.FirstOrDefault(Function(u) u.ID = UpcID)
    End Function

    Public Shared Function GetUPCByCode(ByVal UPCCode As String) As UPC

        Return DataServicesFactory.GetFoodDataService().GetUPCByCode(UPCCode)

    End Function

    Public Shared Function GetUPCIDByCode(ByVal UPCCode As String) As Integer

        Return DataServicesFactory.GetFoodDataService.GetUPCIDByCode(UPCCode)

    End Function

    Public Shared Function GetAllUpcsWithAuthorization() As List(Of UPC)

        Return DataServicesFactory.GetFoodDataService().GetAllUpcsWithAuthorization()

    End Function

    Public Shared Function GetAllUpcsNotCashValue() As List(Of UPC)

        Return DataServicesFactory.GetFoodDataService().GetAllUpcsNotCashValue()

    End Function

    Public Shared Function GetFoodManufacturer(ByVal ManufacturerID As Integer) As Manufacturer

        Return DataServicesFactory.GetFoodDataService().GetFoodManufacturer(ManufacturerID)

    End Function
    Public Shared Function GetAllFoodManufacturers() As IList(Of Manufacturer)

        Return DataServicesFactory.GetFoodDataService().GetAllFoodManufacturers()

    End Function

    Public Function GetNutritionAssessmentQuestions() As IList(Of UpcNutritionAssessmentQuestion)

        ' The first call loads, links and filters the questions; later calls return the cached
        ' list. Requires FoodSubcategory and its FoodCategory to be set.
        If (Me.m_AssessmentQuestions Is Nothing) Then

            ' This reads the FoodSubcategory property, which loads the subcategory from its
            ' ID when it has not been loaded yet.
            Dim l_Questions As IList(Of UpcNutritionAssessmentQuestion) = DataServicesFactory.GetFoodDataService.GetUpcNutritionAssessmentQuestions(Me.FoodSubcategory.FoodCategory.ID)

            For Each l_Question As UpcNutritionAssessmentQuestion In l_Questions
                ' Attaches each question to the subcategory's category object, so callers get the
                ' shared instance rather than whatever the service set.
                l_Question.FoodCategory = Me.m_FoodSubcategory.FoodCategory
            Next l_Question

            ' Only active questions are kept. Inactive ones are dropped from the cache and are
            ' never returned by this instance.
            Me.m_AssessmentQuestions = (From l_UpcNutritionAqQuestion As UpcNutritionAssessmentQuestion In l_Questions Where l_UpcNutritionAqQuestion.IsActive).ToList

        End If

        Return Me.m_AssessmentQuestions

    End Function

    Public Shared Function GetAllNutritionAssessmentQuestions() As IList(Of UpcNutritionAssessmentQuestion)

        Return DataServicesFactory.GetFoodDataService.GetAllUpcNutritionAssessmentQuestions()

    End Function

    Public Function GetNutritionAssessmentAnswers() As IList(Of UpcNutritionAssessmentAnswer)

        Dim l_Answers As IList(Of UpcNutritionAssessmentAnswer)

        l_Answers = DataServicesFactory.GetFoodDataService.GetUpcNutritionAssessmentAnswers(Me.ID)

        ' Links each answer back to this UPC instance so that later saves can read answer.UPC.ID.
        For Each l_Answer As UpcNutritionAssessmentAnswer In l_Answers
            l_Answer.UPC = Me
        Next l_Answer

        Return l_Answers

    End Function

    Public Function GetUpcAuthorizations() As IList(Of UpcAuthorization)

        Dim l_Authorizations As IList(Of UpcAuthorization)

        l_Authorizations = DataServicesFactory.GetFoodDataService.GetUpcAuthorizations(Me.ID)

        For Each l_Authorization As UpcAuthorization In l_Authorizations
            ' Links each authorization back to this instance. GetUpcAuthorization below returns
            ' its result without this link.
            l_Authorization.Upc = Me
        Next l_Authorization

        Return l_Authorizations

    End Function


    Public Function GetUpcAuthorization() As UpcAuthorization
        Dim l_Authorization As UpcAuthorization = DataServicesFactory.GetFoodDataService.GetUpcAuthorization(Me.ID)
        Return l_Authorization
    End Function


    Public Function GetLatestUpcWholesalePrice() As UpcWholesalePrice

        Dim l_Price As UpcWholesalePrice = DataServicesFactory.GetFoodDataService.GetLatestUpcWholesalePrice(Me.ID)

        If l_Price IsNot Nothing Then
            ' The back-link is set only when a price exists. With no price, Nothing is returned.
            l_Price.Upc = Me
            Return l_Price
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' The service fills every ByRef argument. The Boolean result comes straight from the service.
    ''' </summary>
    Public Function GetPriceSurveyData(ByRef NumPriceSurveysSubmitted As Integer, ByRef NumPriceSurveysContainingUpcPrice As Integer, ByRef StatewideAvgUpcPrice? As Decimal, ByRef StatewideAvgPerUnitUpcPrice? As Decimal, ByRef StatewideAvgPerUnitAllOtherItemsInCategory? As Decimal, ByRef StatewideAvgPerUnitAllOtherItemsInSubcategory? As Decimal, ByRef WholesalePrice? As Decimal, ByRef NumberOfPriceSurveysWithUPC As Integer) As Boolean

        Return DataServicesFactory.GetFoodDataService().GetPriceSurveyData(Me.ID, _
                                                                           NumPriceSurveysSubmitted, _
                                                                           NumPriceSurveysContainingUpcPrice, _
                                                                           StatewideAvgUpcPrice, _
                                                                           StatewideAvgPerUnitUpcPrice, _
                                                                           StatewideAvgPerUnitAllOtherItemsInCategory, _
                                                                           StatewideAvgPerUnitAllOtherItemsInSubcategory, _
                                                                           WholesalePrice, _
                                                                           NumberOfPriceSurveysWithUPC)

    End Function

    Public Shared Function FindUpcs(ByVal FoodCategoryID As Integer, ByVal FoodSubcategoryID As Integer, ByVal UpcCode As String, ByVal Description As String, ByVal ManufacturerID As Integer) As IList(Of UPC)
        ' Builds a filter from plain arguments for callers that do not hold an UpcSearchFilter.
        Dim Filter As New UpcSearchFilter()
        Filter.ManufacturerID = ManufacturerID
        Filter.FoodCategoryID = FoodCategoryID
        Filter.FoodSubCategoryID = FoodSubcategoryID
        Filter.UPCCode = UpcCode
        Filter.Description = Description
        Filter.TakeRecordCount = -1
        Filter.StartRow = -1
        Return DataServicesFactory.GetFoodDataService.FindUpcs(Filter)

    End Function

    Public Shared Function FindUpcs(filter As UpcSearchFilter) As IList(Of UPC)
        ' Both FindUpcs and FindUpcCount set CountOnly on the caller's filter, so one filter
        ' object can be passed to both in either order.
        filter.CountOnly = False
        Return DataServicesFactory.GetFoodDataService.FindUpcs(filter)
    End Function
    Public Shared Function FindUpcCount(filter As UpcSearchFilter) As Integer
        filter.CountOnly = True
        Return DataServicesFactory.GetFoodDataService.FindUpcsCount(filter)
    End Function

    Public Shared Function SearchInSubcategoryExcludeGeneric(subcategoryID As Integer, upc As String, description As String) As List(Of UPC)

        Return DataServicesFactory.GetFoodDataService().SearchUpcsInSubcategoryExcludeGeneric(subcategoryID, upc, description)

    End Function

    Public Shared Function GetBySubcategoryID(subcategoryID As Integer) As List(Of UPC)

        Return DataServicesFactory.GetFoodDataService().GetUpcsBySubcategoryID(subcategoryID, False)

    End Function

#End Region

#Region " Public Methods "

    Public Function AddOrUpdateUpc() As Boolean

        ' Only a positive ID counts as success and is stored. Otherwise ID keeps its earlier value
        ' and False is returned.
        Dim newID = DataServicesFactory.GetFoodDataService().AddOrUpdateUpc(Me)
        If newID > 0 Then
            Me.ID = newID
        End If
        Return newID > 0

    End Function

    Public Shared Function AddOrUpdateNutritionAssessmentQuestion(NutritionAssessionQuestion As UpcNutritionAssessmentQuestion) As Boolean

        Dim NewId As Integer
        ' The question's FoodCategory must be set, because its ID is sent as the parent key.
        NewId = DataServicesFactory.GetFoodDataService.AddOrUpdateUpcNutritionAssessmentQuestion(NutritionAssessionQuestion, NutritionAssessionQuestion.FoodCategory.ID)

        If (NewId > 0) Then
            NutritionAssessionQuestion.ID = NewId
            Return True
        Else
            Return False
        End If

    End Function

    Public Shared Function AddOrUpdateNutritionAssessmentQuestions(NutritionAssessmentQuestions As IList(Of UpcNutritionAssessmentQuestion)) As Boolean

        ' Each question needs a FoodCategory. Its ID is sent in a list parallel to the questions.
        Dim ids = DataServicesFactory.GetFoodDataService.AddOrUpdateUpcNutritionAssessmentQuestions(NutritionAssessmentQuestions, NutritionAssessmentQuestions.Select(Function(nq) nq.FoodCategory.ID).ToList())
        For i = 0 To ids.Count - 1
            ' The returned IDs match the input by position. At the first zero the loop stops, so
            ' earlier questions have their new IDs and later ones keep their old values. For
            ' example, results 5, 0, 7 set only the first question and return False.
            If (ids(i) = 0) Then Return False
            NutritionAssessmentQuestions(i).ID = ids(i)
        Next
        Return True

    End Function

    Public Shared Function AddOrUpdateNutritionAssessmentAnswer(NutritionAssessionAnswer As UpcNutritionAssessmentAnswer) As Boolean

        Dim NewId As Integer
        ' The answer's UPC must be set, because its ID is sent as the parent key.
        NewId = DataServicesFactory.GetFoodDataService.AddOrUpdateUpcNutritionAssessmentAnswer(NutritionAssessionAnswer, NutritionAssessionAnswer.UPC.ID)

        If (NewId > 0) Then
            NutritionAssessionAnswer.ID = NewId
            Return True
        Else
            Return False
        End If

    End Function

    Public Shared Function AddOrUpdateNutritionAssessmentAnswers(NutritionAssessmentAnswers As IList(Of UpcNutritionAssessmentAnswer)) As Boolean

        Dim ids = DataServicesFactory.GetFoodDataService.AddOrUpdateUpcNutritionAssessmentAnswers(NutritionAssessmentAnswers, NutritionAssessmentAnswers.Select(Function(na) na.UPC.ID).ToList())
        For i = 0 To ids.Count - 1
            ' As with the question batch, IDs are applied by position and the loop stops at the
            ' first zero, returning False.
            If (ids(i) = 0) Then Return False
            NutritionAssessmentAnswers(i).ID = ids(i)
        Next
        Return True

    End Function

    Public Function AddOrUpdateWholesalePrice(WholesalePrice As UpcWholesalePrice) As Boolean

        Dim NewId As Integer

        ' Links the price to this UPC before saving, and uses this UPC's current ID as the parent
        ' key.
        WholesalePrice.Upc = Me
        NewId = DataServicesFactory.GetFoodDataService.AddOrUpdateUpcWholesalePrice(WholesalePrice, Me.ID)

        If (NewId > 0) Then
            WholesalePrice.ID = NewId
            Return True
        Else
            Return False
        End If

    End Function


    Public Function AddOrUpdateAuthorization(Authorization As UpcAuthorization) As Boolean

        Dim NewId As Integer

        ' Links the authorization to this UPC before saving, and uses this UPC's current ID as the
        ' parent key.
        Authorization.Upc = Me
        NewId = DataServicesFactory.GetFoodDataService.AddOrUpdateUpcAuthorization(Authorization, Me.ID)

        If (NewId > 0) Then
            Authorization.ID = NewId
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Chooses the export: True writes D4 records per UPC, False writes D6 records per subcategory.
    ''' </summary>
    Public Function DownloadUPCFile(ByVal DownloadPath As String, ByVal D4Fileformat As Boolean) As Boolean
        If D4Fileformat = True Then
            Return DownloadUPCFileD4(DownloadPath)
        Else
            Return DownloadUPCFileD6(DownloadPath)
        End If
    End Function

    Public Function DownloadUPCFileD6(ByVal DownloadPath As String) As Boolean

        Dim ReturnValue As Boolean
        Dim Result As New StringBuilder

        Dim SubCategories As List(Of FoodSubcategory)

        ' Every food subcategory becomes one record. An empty or Nothing list still produces a
        ' file, with no content.
        SubCategories = FoodSubcategory.GetAllFoodSubCategories()

        If SubCategories IsNot Nothing AndAlso SubCategories.Count <> 0 Then

            Dim LineNumber As Integer
            LineNumber = 0

            Dim StateCountyCode As String
            StateCountyCode = "1344"

            Dim CategoryDesc As String
            CategoryDesc = ""

            Dim SubcategoryDesc As String
            SubcategoryDesc = ""

            Dim PackageUnits As String
            PackageUnits = String.Empty

            Dim ShortDescription As String
            ShortDescription = String.Empty

            Dim BeginDate As String
            BeginDate = String.Empty.PadRight(8, " "c)

            Dim EndDate As String
            EndDate = String.Empty.PadRight(8, " "c)

            For Each Subcategory In SubCategories
                ' Numbering starts at 1 and is written as six zero-padded digits, for example
                ' 000001.
                LineNumber += 1
                ShortDescription = String.Empty
                CategoryDesc = String.Empty
                SubcategoryDesc = String.Empty
                PackageUnits = String.Empty
                ' A missing authorization date is written as eight zeros. A present one is written
                ' as yyyyMMdd.
                If Subcategory.AuthorizationStartDate Is Nothing Then
                    BeginDate = String.Empty.PadRight(8, "0"c)
                Else
                    BeginDate = CType(Subcategory.AuthorizationStartDate, DateTime).ToString("yyyyMMdd")
                End If

                If Subcategory.AuthorizationEndDate Is Nothing Then
                    EndDate = String.Empty.PadRight(8, "0"c)
                Else
                    EndDate = CType(Subcategory.AuthorizationEndDate, DateTime).ToString("yyyyMMdd")
                End If

                ' Must be 50 characters
                If Subcategory.UnitOfMeasure IsNot Nothing Then
                    ' Padding only lengthens. A ShortName over 50 characters is later cut to its
                    ' rightmost 50 by PadLeftSpaceAndTruncate.
                    PackageUnits = Subcategory.UnitOfMeasure.ShortName.PadRight(50, " "c)
                Else
                    PackageUnits = PackageUnits.PadRight(50, " "c)
                End If

                Dim len As Integer
                len = If(SystemConfiguration.Current.IsEBTEnabled, 20, 24) 'change to 20 characters for phase 3 EBT
                If Not String.IsNullOrEmpty(Subcategory.ShortDescription) Then
                    ' With EBT the cut is at 20 characters, but the field is still padded to 24.
                    ' For example, a 22-character description becomes its first 20 characters plus
                    ' four spaces.
                    If Subcategory.ShortDescription.Length > len Then
                        ShortDescription = Subcategory.ShortDescription.Substring(0, len).PadRight(24, " "c)
                    Else
                        ShortDescription = Subcategory.ShortDescription.PadRight(24, " "c) ' Must be 24 characters
                    End If
                Else
                    ShortDescription = ShortDescription.PadRight(24, " "c)  ' Must be 24 characters
                End If

                If Not String.IsNullOrEmpty(Subcategory.Description) Then
                    If Subcategory.Description.Length > 50 Then
                        ' Longer descriptions keep their first 50 characters here. Shorter ones
                        ' are padded on the right.
                        SubcategoryDesc = Subcategory.Description.Substring(0, 50) ' Must be 50 characters
                    Else
                        SubcategoryDesc = Subcategory.Description.PadRight(50, " "c) ' Must be 50 characters
                    End If
                Else
                    SubcategoryDesc = SubcategoryDesc.PadRight(50, " "c)  ' Must be 50 characters
                End If

                ' FoodCategory and its Description must not be Nothing; unlike the subcategory
                ' text, this value is not checked.
                If Subcategory.FoodCategory.Description.Length > 50 Then
                    CategoryDesc = Subcategory.FoodCategory.Description.Substring(0, 50) ' Must be 50 characters
                Else
                    CategoryDesc = Subcategory.FoodCategory.Description.PadRight(50) ' Must be 50 characters
                End If

                ' Each record is D6, line number (6), the four-character code (4), category code
                ' (2), category description (50), subcategory code (3), subcategory description
                ' (50), short description (24), units (50), begin date (8) and end date (8): 207
                ' characters in all, then a line break.
                Result.Append("D6") '2
                Result.Append(LineNumber.ToString("D6"))
                Result.Append(StateCountyCode)
                ' Codes are right-aligned: category "5" becomes " 5". The text fields were already
                ' padded to their widths, so the helper leaves them unchanged.
                Result.Append(PadLeftSpaceAndTruncate(Subcategory.FoodCategory.CategoryCode, 2))
                Result.Append(PadLeftSpaceAndTruncate(CategoryDesc, 50))
                Result.Append(PadLeftSpaceAndTruncate(Subcategory.SubcategoryCode, 3))
                Result.Append(PadLeftSpaceAndTruncate(SubcategoryDesc, 50))
                Result.Append(PadLeftSpaceAndTruncate(ShortDescription, 24))
                Result.Append(PadLeftSpaceAndTruncate(PackageUnits, 50))
                Result.Append(BeginDate)
                Result.AppendLine(EndDate)
            Next
        End If

        ' The returned value only becomes True here. An I/O error from StreamWriter surfaces as an
        ' exception instead of a False result.
        Using SW As New StreamWriter(DownloadPath)
            SW.Write(Result.ToString())
            ReturnValue = True
        End Using

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Fits text to an exact width. Nothing is treated as empty, short text is padded with spaces
    ''' on the left, and long text keeps its rightmost characters.
    ''' </summary>
    Private Function PadLeftSpaceAndTruncate(ByVal text As String, ByVal length As Integer) As String
        If text Is Nothing Then
            text = ""
        End If
        If text.Length > length Then
            ' Keeps the tail: "ABCDE" at length 3 becomes "CDE".
            Return Microsoft.VisualBasic.Right(text, length)
        ElseIf text.Length < length Then
            Return text.PadLeft(length, Convert.ToChar(" "))
        Else
            Return text
        End If
    End Function


    Public Function DownloadUPCFileD4(ByVal DownloadPath As String) As Boolean
        Dim ReturnValue As Boolean
        Dim Result As New StringBuilder

        Dim upcs As List(Of UPC)

        ' Only UPCs returned with authorization data are exported, one record each. An empty
        ' result still writes an empty file.
        upcs = GetAllUpcsWithAuthorization()

        If upcs IsNot Nothing AndAlso upcs.Count <> 0 Then

            Dim LineNumber As Integer
            LineNumber = 0

            Dim StateCountyCode As String
            StateCountyCode = "1344"

            Dim CategoryDesc As String
            CategoryDesc = ""

            Dim SubcategoryDesc As String
            SubcategoryDesc = ""

            Dim UPCUnits As String
            UPCUnits = ""

            Dim PackageUnits As String
            Dim QuantityAvailable As String
            Dim RebateUnits As String
            Dim PackageUom As String
            Dim Agency As String
            Dim AgencyID As String
            Dim BeginDate As String
            Dim EndDate As String
            Dim CodeLength As String
            Dim Wildcard As String
            Dim IsRebate As String
            Dim ShortDescription As String
            Dim Subcategory1 As String
            Dim PriceTier As String

            PackageUnits = String.Empty
            QuantityAvailable = String.Empty
            RebateUnits = String.Empty
            PackageUom = String.Empty
            Agency = String.Empty
            AgencyID = String.Empty
            BeginDate = String.Empty
            EndDate = String.Empty
            CodeLength = String.Empty
            Wildcard = String.Empty
            IsRebate = String.Empty
            ShortDescription = String.Empty
            Subcategory1 = String.Empty
            PriceTier = String.Empty

            For Each UPC As UPC In upcs
                LineNumber += 1

                ' Each UPC must have a FoodSubcategory with a FoodCategory, because they are read
                ' here and below without checks.
                If UPC.FoodSubcategory.UnitOfMeasure IsNot Nothing Then
                    If UPC.FoodSubcategory.UnitOfMeasure.ShortName.Length > 10 Then
                        UPCUnits = UPC.FoodSubcategory.UnitOfMeasure.ShortName.Substring(0, 10).PadRight(10, " "c)
                    Else
                        UPCUnits = UPC.FoodSubcategory.UnitOfMeasure.ShortName.PadRight(10, " "c)
                    End If
                Else
                    UPCUnits = String.Empty.PadRight(10, " "c)
                End If

                ' PACKAGE SIZE
                If UPC.PackageSize IsNot Nothing Then
                    ' Two implied decimals: 12.5 is formatted as "12.50", becomes "1250" without
                    ' the point, and is padded to "01250". Nothing gives "00000".
                    PackageUnits = UPC.PackageSize.Value.ToString("#0.00").Replace(".", String.Empty).PadLeft(5, "0"c)
                Else
                    PackageUnits = String.Empty.PadRight(5, "0"c)
                End If

                If UPC.BenefitQuantity IsNot Nothing Then
                    ' Same five-digit encoding as package size. A benefit quantity of 3 becomes
                    ' "00300".
                    QuantityAvailable = UPC.BenefitQuantity.Value.ToString("#0.00").Replace(".", String.Empty).PadLeft(5, "0"c)
                Else
                    QuantityAvailable = String.Empty.PadRight(5, "0"c)
                End If

                ' PACKAGE Unit
                If UPC.UPCUnitOfMeasure IsNot Nothing Then
                    ' Uses UPCUnitOfMeasure, which prefers the UPC's own unit ID. Padding to 50
                    ' does not shorten longer names.
                    RebateUnits = UPC.UPCUnitOfMeasure.ShortName.PadRight(50, " "c)
                Else
                    RebateUnits = String.Empty.PadRight(50, " "c)
                End If

                'Checks for category code 19; if yes then Agency = "03", otherwise Agency = "00"
                'Note: category 19 is fruit & vegetable checks

                Agency = If(String.Equals(UPC.FoodSubcategory.FoodCategory.CategoryCode, "19"), "03", "00")

                ' AgencyID starts empty and is never given a value, so every record carries 15
                ' spaces here.
                AgencyID = AgencyID.PadRight(15, " "c)

                ' With an authorization, the start date is always written. An open-ended
                ' authorization gets eight zeros as its end date.
                If UPC.UpcAuthorization IsNot Nothing Then
                    BeginDate = UPC.UpcAuthorization.StartDate.ToString("yyyyMMdd")
                    If UPC.UpcAuthorization.EndDate.HasValue Then
                        EndDate = UPC.UpcAuthorization.EndDate.Value.ToString("yyyyMMdd")
                    Else
                        EndDate = String.Empty.PadRight(8, "0"c)
                    End If

                Else
                    BeginDate = String.Empty.PadRight(8, "0"c)
                    EndDate = String.Empty.PadRight(8, "0"c)
                End If


                'Code Length
                CodeLength = UPC.CodeLength.ToString.PadLeft(2, "0"c)

                ' Converts the Boolean to "1" or "0".
                Wildcard = Convert.ToInt32(UPC.CanApplyToWildcard).ToString()

                IsRebate = Convert.ToInt32(UPC.IsRebateItem).ToString()

                'Short Description
                If Not String.IsNullOrEmpty(UPC.ShortDescription) Then
                    If UPC.ShortDescription.Length > 24 Then
                        ShortDescription = UPC.ShortDescription.Substring(0, 24)
                    Else
                        ShortDescription = UPC.ShortDescription.PadRight(24, " "c)
                    End If
                Else
                    ShortDescription = String.Empty.PadRight(24, " "c)
                End If

                Subcategory1 = Convert.ToInt32(UPC.CanApplyToSubcat1).ToString()

                CategoryDesc = UPC.FoodSubcategory.FoodCategory.Description
                ' Right-aligns the subcategory description in 50 characters, or keeps its
                ' rightmost 50. The later PadLeft(50) then has no effect.
                SubcategoryDesc = PadLeftSpaceAndTruncate(UPC.FoodSubcategory.Description, 50)
                'Price Tier
                If UPC.FoodSubcategoryPricingTierID Is Nothing Then
                    PriceTier = "000"
                Else
                    ' The tier ID is written as three zero-padded digits, for example 7 becomes
                    ' "007". Without a tier, "000" is written.
                    PriceTier = UPC.FoodSubcategoryPricingTierID.Value.ToString("D3")
                End If

                ' Field order: D4, line number, four-character code, Code zero-padded to 17,
                ' description, category code and description, subcategory code and description,
                ' units, package size, quantity, rebate units, six blank characters, agency,
                ' agency ID, dates, code length, flags, short description, subcategory-1 flag and
                ' price tier. PadLeft and PadRight only lengthen text, so the fixed widths hold
                ' only when the values fit them.
                Result.AppendLine(String.Concat("D4", _
                                                   LineNumber.ToString("D6"), _
                                                   StateCountyCode, _
                                                   UPC.Code.PadLeft(17, "0"c), _
                                                   UPC.Description.PadRight(50, " "c), _
                                                   UPC.FoodSubcategory.FoodCategory.CategoryCode, _
                                                   CategoryDesc.PadLeft(50, " "c), _
                                                   UPC.FoodSubcategory.SubcategoryCode, _
                                                   SubcategoryDesc.PadLeft(50, " "c), _
                                                   UPCUnits, _
                                                   PackageUnits, _
                                                   QuantityAvailable, _
                                                   RebateUnits, _
                                                   PackageUom.PadLeft(6, " "c), _
                                                   Agency, _
                                                   AgencyID, _
                                                   BeginDate, _
                                                   EndDate, _
                                                   CodeLength, _
                                                   Wildcard, _
                                                   IsRebate, _
                                                   ShortDescription, _
                                                   Subcategory1, _
                                                   PriceTier))
            Next
        End If

        ' As in the D6 export, the result is True once the file is written. I/O errors are thrown
        ' rather than returned as False.
        Using SW As New StreamWriter(DownloadPath)
            SW.Write(Result.ToString())
            ReturnValue = True
        End Using
        Return ReturnValue
    End Function
    Public Shared Function UPCPLUExist(ByVal Code As String) As Boolean
        ' Passes the code to the food data service, which reports whether it already exists.
        Return DataServicesFactory.GetFoodDataService().UPCPLUExist(Code)
    End Function

    Public Shared Function UPCExistsInPriceSurvey(UPCID As Integer) As Boolean
        ' Checked through the vendor data service, not the food data service.
        Return DataServicesFactory.GetVendorDataservice.UPCExistsInPriceSurvey(UPCID)
    End Function

    ''' <summary>
    ''' Upc is used in at least one minimum inventory definition
    ''' </summary>
    ''' <param name="UPCID"></param>
    ''' <returns></returns>
    Public Shared Function UPCExistsInMinimumInventoryDefinition(UPCID As Integer) As Boolean
        Return DataServicesFactory.GetVendorDataservice.UPCExistsInMinimumInventoryDefinition(UPCID)
    End Function
#End Region

End Class
