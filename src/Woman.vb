' Woman is a participant record built on Individual, with lookups, a WIC category, pregnancies and
' certification data stored through data services. Lookup objects are resolved lazily from their
' stored IDs against Configuration.Current, and their setters write the ID back so the two stay
' paired. The WIC category is kept as a one-letter string for serialization and mapped to the enum
' in its accessors. Pregnancies are loaded once on first use and cached. A new or updated
' pregnancy is saved before its child records, so the children can rely on the saved parent.
Imports Tormevo.Utilities.Interfaces
Imports Tormevo.Utilities.Functions
Imports Tormevo.Utilities.Services
Imports System.Collections.ObjectModel
Imports System.Runtime.Serialization

''' <summary>
''' Because the class is a DataContract, only members marked DataMember are serialized. KnownType
''' lets the serializer accept WomanAnthropometricContactHistoryItem instances in the object graph.
''' </summary>
<Serializable(), DataContract()>
<KnownType(GetType(WomanAnthropometricContactHistoryItem))>
Public Class Woman
    Inherits Individual

    ''' <summary>
    ''' Cached enum value. The getter rebuilds it from WicCategoryData whenever that string holds a
    ''' letter it recognises.
    ''' </summary>
    Private m_WicCategory As WicCategory
    ''' <summary>
    ''' Stays Nothing until LazyLoadPregnancies or GetPregnancyHistory runs. After either one runs
    ''' it is never Nothing, because both fall back to an empty list.
    ''' </summary>
    Private m_Pregnancies As List(Of Pregnancy)

#Region " Public Properties "

    ''' <summary>
    ''' Shadows hides the base member, so code holding an Individual reference gets the base
    ''' property instead. The lookup runs only when EducationID is set and nonzero and nothing is
    ''' cached yet. Single throws if the configured list has no match or more than one match for
    ''' that ID.
    ''' </summary>
    Public Shadows Property Education As Lookup.EducationLevel
        Get
            If EducationID.HasValue AndAlso EducationID.Value <> 0 AndAlso m_Education Is Nothing Then
                m_Education = (From x In Configuration.Current.EducationLevels
                            Where x.ID = EducationID.Value
                                    Select x).Single
            End If

            Return m_Education
        End Get
        Set(value As Lookup.EducationLevel)
            m_Education = value

            ' The CType to Integer? is needed because otherwise If would infer Integer and store 0
            ' instead of Nothing. This way, assigning Nothing clears the ID.
            EducationID = If(m_Education Is Nothing, CType(Nothing, Integer?), m_Education.ID)
        End Set
    End Property
    Private m_Education As Lookup.EducationLevel
    ''' <summary>
    ''' Same lazy lookup and ID pairing as Education, against
    ''' Configuration.Current.EmploymentStatuses.
    ''' </summary>
    Public Shadows Property EmploymentStatus As Lookup.EmploymentStatus
        Get
            If EmploymentStatusID.HasValue AndAlso EmploymentStatusID.Value <> 0 AndAlso m_EmploymentStatus Is Nothing Then
                m_EmploymentStatus = (From x In Configuration.Current.EmploymentStatuses
                                Where x.ID = EmploymentStatusID.Value
                                      Select x).Single
            End If

            Return m_EmploymentStatus
        End Get
        Set(value As Lookup.EmploymentStatus)
            m_EmploymentStatus = value

            EmploymentStatusID = If(m_EmploymentStatus Is Nothing, CType(Nothing, Integer?), m_EmploymentStatus.ID)
        End Set
    End Property
    Private m_EmploymentStatus As Lookup.EmploymentStatus
    ''' <summary>
    ''' Same lazy lookup and ID pairing as Education, against Configuration.Current.MaritalStatuses.
    ''' </summary>
    Public Shadows Property MaritalStatus As Lookup.MaritalStatus
        Get
            If MaritalStatusID.HasValue AndAlso MaritalStatusID.Value <> 0 AndAlso
                m_MaritalStatus Is Nothing Then
                m_MaritalStatus = (From x In Configuration.Current.MaritalStatuses
                                   Where x.ID = MaritalStatusID.Value
                                           Select x).Single
            End If

            Return m_MaritalStatus
        End Get
        Set(value As Lookup.MaritalStatus)
            m_MaritalStatus = value

            MaritalStatusID = If(m_MaritalStatus Is Nothing, CType(Nothing, Integer?), m_MaritalStatus.ID)
        End Set
    End Property
    Private m_MaritalStatus As Lookup.MaritalStatus
    ''' <summary>
    ''' The lookup objects above carry no DataMember. After a round trip they arrive only as these
    ''' IDs and are looked up again on first read.
    ''' </summary>
    <DataMember()>
    Public Property IsIncarceratedStatus As Boolean
    <DataMember()>
    Public Property MaidenName As String
    <DataMember()>
    Public Property EducationID As Integer?
    <DataMember()>
    Public Property MaritalStatusID As Integer?
    <DataMember()>
    Public Property EmploymentStatusID As Integer?
    ''' <summary>
    ''' Serialized form of WicCategory: "P", "B", "N", or Nothing when the category is unset.
    ''' </summary>
    <DataMember()>
    Public Property WicCategoryData As String
    Public Shadows Property WicCategory As WicCategory
        Get
            ' If the string is empty, or is a letter not listed below, the getter returns whatever
            ' m_WicCategory already holds. For a fresh object that is the enum's zero value.
            If Not String.IsNullOrEmpty(WicCategoryData) Then
                Select Case WicCategoryData
                    Case "P"
                        m_WicCategory = Model.WicCategory.P
                    Case "B"
                        m_WicCategory = Model.WicCategory.B
                    Case "N"
                        m_WicCategory = Model.WicCategory.N
                End Select
            End If

            Return m_WicCategory
        End Get
        Set(value As WicCategory)
            ' Only P, B, N and zero are handled. Any other enum value leaves both the string and
            ' the cached field unchanged.
            Select Case value
                Case Model.WicCategory.P
                    WicCategoryData = "P"
                    m_WicCategory = value
                Case Model.WicCategory.B
                    WicCategoryData = "B"
                    m_WicCategory = value
                Case Model.WicCategory.N
                    WicCategoryData = "N"
                    m_WicCategory = value
                Case CType(0, WicCategory)
                    WicCategoryData = Nothing
                    m_WicCategory = value
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Each read wraps the cached list in a new ReadOnlyCollection. The wrapper does not copy, so
    ''' it reflects pregnancies added later by AddPregnancy.
    ''' </summary>
    Public ReadOnly Property Pregnancies As ReadOnlyCollection(Of Pregnancy)
        Get
            LazyLoadPregnancies()

            Return New ReadOnlyCollection(Of Pregnancy)(m_Pregnancies)
        End Get
    End Property

#End Region
#Region " Overridden Properties "

    ''' <summary>
    ''' P is always eligible. B and N are eligible only while today is strictly before an end date
    ''' counted from the delivery date of Application.Pregnancy. That pregnancy must have a positive
    ''' ID and a delivery date, otherwise the result is False. Any other category also returns
    ''' False.
    ''' </summary>
    Public Overrides ReadOnly Property IsCategorilyEligible As Boolean
        Get
            'Pregnant women are always certified
            If WicCategory = Model.WicCategory.P Then Return True

            Dim BreastFeedingEndDate As Date? = Nothing
            Dim NonBreastFeedingEndDate As Date? = Nothing

            Dim WomanPregnancy As Pregnancy = Application.Pregnancy
            If WomanPregnancy IsNot Nothing AndAlso WomanPregnancy.ID > 0 AndAlso WomanPregnancy.DeliveryDate.HasValue Then
                ' Only utilizing the End-of-the-Month logic if configured.
                If SystemConfiguration.Current.UtilizeEndofTheMonthForCertEndDate = True Then
                    ' B Category = End of month of 1 yr anniversary of Delivery Date; N Category = End of month of 6 month anniversary of Delivery Date
                    If WicCategory = Model.WicCategory.B Then
                        ' Example: delivery on the 10th of a month gives an end date 12 months
                        ' later, moved to the last day of that month. Without the option, the end
                        ' date stays on the 10th.
                        BreastFeedingEndDate = GetEndOfMonth(WomanPregnancy.DeliveryDate.Value.AddMonths(12))
                    ElseIf WicCategory = Model.WicCategory.N Then
                        NonBreastFeedingEndDate = GetEndOfMonth(WomanPregnancy.DeliveryDate.Value.AddMonths(6))
                    End If
                Else
                    ' B Category = 1 yr anniversary of Delivery Date; N Category = 6 month anniversary of Delivery Date
                    If WicCategory = Model.WicCategory.B Then
                        BreastFeedingEndDate = WomanPregnancy.DeliveryDate.Value.AddMonths(12)
                    ElseIf WicCategory = Model.WicCategory.N Then
                        NonBreastFeedingEndDate = WomanPregnancy.DeliveryDate.Value.AddMonths(6)
                    End If
                End If
            End If

            ' DateDiff in days is positive only when the end date falls after today. On the end
            ' date itself, the result is False.
            If WicCategory = Model.WicCategory.B AndAlso BreastFeedingEndDate.HasValue AndAlso
                DateDiff(DateInterval.Day, TormevoDate.Today.Date, BreastFeedingEndDate.Value) > 0 Then
                Return True
            ElseIf WicCategory = Model.WicCategory.N AndAlso NonBreastFeedingEndDate.HasValue AndAlso
                DateDiff(DateInterval.Day, TormevoDate.Today.Date, NonBreastFeedingEndDate.Value) > 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

#End Region
#Region " Public Methods "

    ''' <summary>
    ''' The list is loaded first so that the Add below never hits Nothing. Loading it afterwards
    ''' could also fetch the new pregnancy from storage a second time.
    ''' </summary>
    Public Sub AddPregnancy(PregnancyObj As Pregnancy)
        LazyLoadPregnancies()

        Dim DocumentIDList As New List(Of Integer)

        ' The data service returns the new pregnancy ID and fills DocumentIDList with the stored
        ' scanned-document IDs.
        PregnancyObj.ID = DataServicesFactory.GetFamilyDataservice.AddPregnancy(ID, PregnancyObj, DocumentIDList)
        PregnancyObj.Woman = Me
        m_Pregnancies.Add(PregnancyObj)

        ' For new pregnancy, add related objects
        For Each WomanPregnancyInducedHealthConditionObj As WomanPregnancyInducedHealthCondition In PregnancyObj.WomanPregnancyInducedHealthConditions

            ' Only children with ID 0 are treated as unsaved. They are added after the parent has
            ' its ID.
            If WomanPregnancyInducedHealthConditionObj.ID = 0 Then
                PregnancyObj.AddWomanPregnancyInducedHealthCondition(WomanPregnancyInducedHealthConditionObj, True)
            End If
        Next

        For Each WomanMedicalHealthConditionObj As WomanMedicalHealthCondition In PregnancyObj.WomanMedicalHealthConditions

            If WomanMedicalHealthConditionObj.ID = 0 Then
                PregnancyObj.AddWomanMedicalHealthCondition(WomanMedicalHealthConditionObj, True)
            End If
        Next

        For Each PregnancyOutcomeObj As PregnancyOutcome In PregnancyObj.PregnancyOutcomes

            If PregnancyOutcomeObj.ID = 0 Then
                PregnancyObj.AddPregnancyOutcome(PregnancyOutcomeObj, True)
            End If
        Next

        For Each PregnancyLaborMedicationObj As PregnancyLaborMedication In PregnancyObj.PregnancyLaborMedications

            If PregnancyLaborMedicationObj.ID = 0 Then
                PregnancyObj.AddPregnancyLaborMedication(PregnancyLaborMedicationObj, True)
            End If
        Next

        ' IDs are matched to documents by position. DocumentIDList must hold at least as many
        ' entries as ScannedDocuments, or the indexer throws.
        For Rec As Integer = 0 To PregnancyObj.ScannedDocuments.Count - 1
            PregnancyObj.ScannedDocuments(Rec).ID = DocumentIDList(Rec)
        Next

    End Sub

    ''' <summary>
    ''' Writes directly to storage. A cached Pregnancy object in m_Pregnancies keeps its old BMI
    ''' value.
    ''' </summary>
    Public Sub UpdatePrePregnancyBMI(PregnancyID As Integer, PrePregnancyBMI As Decimal)

        DataServicesFactory.GetFamilyDataservice().UpdatePrePregnancyBMI(PregnancyID, PrePregnancyBMI)

    End Sub

    ''' <summary>
    ''' The given object is saved but not placed into or swapped within m_Pregnancies. The cached
    ''' list keeps whatever instance it already held.
    ''' </summary>
    Public Sub UpdatePregnancy(PregnancyObj As Pregnancy)

        LazyLoadPregnancies()

        Dim DocumentIDList As New List(Of Integer)

        ' The owner is set from this woman before saving, whatever WomanID the caller supplied.
        PregnancyObj.WomanID = Me.ID
        DataServicesFactory.GetFamilyDataservice.UpdatePregnancy(PregnancyObj, DocumentIDList)

        For Each WomanPregnancyInducedHealthConditionObj As WomanPregnancyInducedHealthCondition In PregnancyObj.WomanPregnancyInducedHealthConditions

            If WomanPregnancyInducedHealthConditionObj.ID = 0 Then
                PregnancyObj.AddWomanPregnancyInducedHealthCondition(WomanPregnancyInducedHealthConditionObj, True)
            End If
        Next

        For Each WomanMedicalHealthConditionObj As WomanMedicalHealthCondition In PregnancyObj.WomanMedicalHealthConditions

            If WomanMedicalHealthConditionObj.ID = 0 Then
                PregnancyObj.AddWomanMedicalHealthCondition(WomanMedicalHealthConditionObj, True)
            End If
        Next

        For Each PregnancyOutcomeObj As PregnancyOutcome In PregnancyObj.PregnancyOutcomes

            If PregnancyOutcomeObj.ID = 0 Then
                PregnancyObj.AddPregnancyOutcome(PregnancyOutcomeObj, True)
            Else
                ' Outcomes are the only existing children that get updated here. Existing health
                ' conditions and labor medications are left as they are.
                PregnancyOutcomeObj.Update()
            End If
        Next

        For Each PregnancyLaborMedicationObj As PregnancyLaborMedication In PregnancyObj.PregnancyLaborMedications

            If PregnancyLaborMedicationObj.ID = 0 Then
                PregnancyObj.AddPregnancyLaborMedication(PregnancyLaborMedicationObj, True)
            End If
        Next

        For Rec As Integer = 0 To PregnancyObj.ScannedDocuments.Count - 1
            PregnancyObj.ScannedDocuments(Rec).ID = DocumentIDList(Rec)
        Next

    End Sub

    Public Function GetPregnancyHistory() As List(Of Pregnancy)
        ' Always reloads, replacing the cache. Later reads of Pregnancies see this fresh list.
        m_Pregnancies = DataServicesFactory.GetFamilyDataservice.GetAllPregnancies(ID)
        If m_Pregnancies Is Nothing Then
            m_Pregnancies = New List(Of Pregnancy)
        End If

        ' Only delivered pregnancies are returned, while the cache keeps all of them.
        Return (From _Item In m_Pregnancies
                Where _Item.DeliveryDate.HasValue).ToList

    End Function

    Public Shared Function GetAllWomanWithPregnancyOutcomesOnDeliveryDateWithNoChildren(ByVal DeliveryDate As Date) As List(Of Woman)
        Return DataServicesFactory.GetFamilyDataservice.GetAllWomanWithPregnancyOutcomesOnDeliveryDateWithNoChildren(DeliveryDate)
    End Function

    ''' <summary>
    ''' Queries storage directly and leaves every instance's cache untouched.
    ''' </summary>
    Public Shared Function GetAllPregnancies(ByVal IndividualID As Integer) As List(Of Pregnancy)
        Return DataServicesFactory.GetFamilyDataservice.GetAllPregnancies(IndividualID)
    End Function

    Public Function WasEverPresumptivelyCertified() As Boolean
        Return DataServicesFactory.GetCertificationDataService.WasEverPresumptivelyCertified(Me.ID)
    End Function


    ''' <summary>
    ''' ByRef lets the caller receive the new Woman created when Nothing is passed. Most members are
    ''' copied by reference. IndividualRaces gets a new list holding the same items. Pregnancies are
    ''' not copied.
    ''' </summary>
    Public Sub CopyValuesTo(ByRef WomanObj As Woman)

        If WomanObj Is Nothing Then WomanObj = New Woman

        With WomanObj
            .ID = ID
            .AliasName = AliasName
            .CommentThreadID = CommentThreadID
            .CreatedByAppUserID = CreatedByAppUserID
            .CreatedByAppUser = CreatedByAppUser
            .CreatedByUser = CreatedByUser
            .CreatedDate = CreatedDate
            .DateOfBirth = DateOfBirth
            .DeceasedDate = DeceasedDate
            ' Each ID is copied before its lookup object. The setter then rewrites the ID from
            ' that object. For example, a source EducationID of 0 skips the lookup, so Education
            ' is Nothing and the target's EducationID ends up Nothing. Reading the source lookups
            ' may also run their Configuration query.
            .EducationID = EducationID
            .Education = Education
            .EmploymentStatusID = EmploymentStatusID
            .EmploymentStatus = EmploymentStatus
            .EthnicityID = EthnicityID
            .Ethnicity = Ethnicity
            .FamilyID = FamilyID
            .FirstName = FirstName
            .IndividualRaces = New List(Of IndividualRace)(From _IR As IndividualRace In IndividualRaces
                Select _IR)
            .InitialApplicationDate = InitialApplicationDate
            .InitialContactDate = InitialContactDate
            .IsDisqualified = IsDisqualified
            .IsIncarceratedStatus = IsIncarceratedStatus
            .IsImmunizationConsent = IsImmunizationConsent
            .IsOnlineApplicant = IsOnlineApplicant
            .IsPhysicalPresence = IsPhysicalPresence
            .IsRaceObserved = IsRaceObserved
            .LastModifiedByAppUserID = LastModifiedByAppUserID
            .LastModifiedByAppUser = LastModifiedByAppUser
            .LastModifiedByUser = LastModifiedByUser
            .LastModifiedDate = LastModifiedDate
            .LastName = LastName
            .lkProofOfFosterCareID = lkProofOfFosterCareID
            .lkSpecialNeedID = lkSpecialNeedID
            .MaidenName = MaidenName
            .MedicaidNumber = MedicaidNumber
            .MiddleName = MiddleName
            .MaritalStatusID = MaritalStatusID
            .MaritalStatus = MaritalStatus
            .OnlineApplicantStatusID = OnlineApplicantStatusID
            .OnlineApplicantStatus = Me.OnlineApplicantStatus
            .ParticipantID = ParticipantID
            .PhysicalPresencelkExceptionReasonID = PhysicalPresencelkExceptionReasonID
            .PhysicalPresenceExReason = PhysicalPresenceExReason
            .SSNE = SSNE
            .Suffix = Suffix
            .SpecialNeed = SpecialNeed
            .WicCategoryData = WicCategoryData
            ' Setting the enum after the string means a zero category clears the target's
            ' WicCategoryData.
            .WicCategory = Me.WicCategory
        End With
    End Sub

#End Region
#Region " Private Methods "

    ''' <summary>
    ''' Called before every read or write of m_Pregnancies, so data is fetched only once per
    ''' instance unless GetPregnancyHistory reloads it.
    ''' </summary>
    Private Sub LazyLoadPregnancies()
        If m_Pregnancies Is Nothing Then
            m_Pregnancies = DataServicesFactory.GetFamilyDataservice.GetAllPregnancies(ID)

            If m_Pregnancies Is Nothing Then m_Pregnancies = New List(Of Pregnancy)
        End If
    End Sub

    ''' <summary>
    ''' Moving forward a month and then back by that month's day number lands on the last day of the
    ''' original month. For example, the 15th of March becomes the 15th of April, minus 15 days
    ''' gives 31 March. The 31st of January becomes the 28th of February in a non-leap year, minus
    ''' 28 days gives 31 January.
    ''' </summary>
    Private Function GetEndOfMonth(ByVal CurrentDate As Date) As Date
        Dim A As Date = CurrentDate

        A = A.AddMonths(1)

        Return A.AddDays(-A.Day)
    End Function

#End Region
#Region " Old Methods "

    Public Function UpdateWoman() As Boolean
        ' Family must be loaded, since its ID is read here.
        Return DataServicesFactory.GetFamilyDataservice.UpdateWoman(Me, Me.Family.ID)
    End Function

    Public Sub SaveWomanAnthropometricContact(WomanAnthropometricContact As WomanAnthropometricContact)
        Dim DocumentIDList As New List(Of Integer)
        ' The returned ID covers both insert and update. Scanned-document IDs are mapped by
        ' position only when the service returned any.
        WomanAnthropometricContact.ID = DataServicesFactory.GetCertificationDataService() _
            .AddOrUpdateWomanAnthropometricContact(WomanAnthropometricContact, DocumentIDList)

        If DocumentIDList.Count > 0 Then
            For Rec As Integer = 0 To WomanAnthropometricContact.ScannedDocuments.Count - 1
                WomanAnthropometricContact.ScannedDocuments(Rec).ID = DocumentIDList(Rec)
            Next
        End If
    End Sub

    Public Sub UpdateWomanAnthropometricContactWeight(ByVal AnthropometricContactID As Integer, ByVal TotalWeightInGrams As Decimal)
        DataServicesFactory.GetCertificationDataService().UpdateWomanAnthropometricContactWeight(AnthropometricContactID, TotalWeightInGrams)
    End Sub

    ''' <summary>
    ''' The parameter ID shadows the woman's own ID, so the record deleted is the one passed in. The
    ''' same applies to the two methods below.
    ''' </summary>
    Public Sub DeleteAnthropometricContactHistoryItem(ByVal ID As Integer)
        DataServicesFactory.GetCertificationDataService().DeleteAnthropometricContactHistoryItem(ID)
    End Sub

    Public Sub DeleteBloodworkContact(ByVal ID As Integer)
        DataServicesFactory.GetCertificationDataService().DeleteBloodworkContact(ID)
    End Sub

    Public Sub DeleteLeadTestContact(ByVal ID As Integer)
        DataServicesFactory.GetCertificationDataService().DeleteLeadTestContact(ID)
    End Sub

    ''' <summary>
    ''' Combines this woman's ID with the given pregnancy ID in one certification query.
    ''' </summary>
    Public Function FindWicParticipationDuringPregnancy(ByVal PregnancyID As Integer) As Boolean
        Return DataServicesFactory.GetCertificationDataService().FindWicParticipationDuringPregnancy(Me.ID, PregnancyID)
    End Function

    Public Function GetAnthropometricContactHistoryForWoman() As List(Of WomanAnthropometricContactHistoryItem)
        Return DataServicesFactory.GetCertificationDataService().GetAnthropometricContactHistoryForWoman(Me.ID)
    End Function

    ''' <summary>
    ''' Shared factory. The returned Woman has no pregnancies cached until they are first used.
    ''' </summary>
    Public Shared Function LoadWoman(ID As Integer) As Woman
        Return DataServicesFactory.GetFamilyDataservice.GetWoman(ID)
    End Function

#End Region
End Class
