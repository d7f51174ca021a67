' Holds the recorded result of one pregnancy for a child: the IDs it stores, the lookup, cached
' and measurement objects it resolves from those IDs, and wrappers over the certification and
' family data services that load, save and delete it. PregnancyBirthResult, MedicalHome,
' DeliveryType and OnlineApplicantStatus resolve lazily from Configuration.Current by their ID and
' write the ID back when set. Child and Pregnancy are re-read from Cache on every get while their
' ID is positive. Weights and lengths are kept in pairs of a plain number and a measurement
' object, and each setter refreshes its partner. Shared business methods link and unlink outcomes
' between a family's children and a mother's pregnancy, matching births within four days of the
' newest one, and Save assigns the ID that the health-condition methods and Update rely on to
' reach stored rows.
Imports System.Runtime.Serialization
Imports Tormevo.Framework.Exceptions
Imports Tormevo.Model.Lookup

<Serializable()>
<DataContract()>
Public Class PregnancyOutcome
    Inherits ModelBase
#Region "Persisted Properties (can be used for data layer)"
    <DataMember()>
    Public Property PregnancyID As Integer?
    <DataMember()>
    Public Property ChildID As Integer?
    <DataMember()>
    Public Property IsLockedAfterCertification As Boolean
    <DataMember()>
    Public Property BirthLengthInMeters As Decimal?
    <DataMember()>
    Public Property IsMeasurementStandard As Boolean = True
    <DataMember()>
    Public Property HasSmokerInHouse As Boolean?
    <DataMember()>
    Public Property DeliveryTypeID As Integer?


    ''' <summary>
    ''' Zero counts as no result: the PregnancyBirthResult getter compares this with Nothing, which
    ''' for Integer is 0, and skips its lookup.
    ''' </summary>
    <DataMember()>
    Public Property PregnancyBirthResultID() As Integer
    ''' <summary>
    ''' Starts True; ConnectWoman checks this flag, together with a missing PregnancyID, before it
    ''' links an outcome to a pregnancy.
    ''' </summary>
    Private m_CanBeAutoDYADLinked As Boolean = True
    <DataMember()>
    Public Property CanBeAutoDYADLinked As Boolean
        Get
            Return m_CanBeAutoDYADLinked
        End Get
        Set(ByVal value As Boolean)
            m_CanBeAutoDYADLinked = value
        End Set
    End Property
    <DataMember()>
    Public Property CommentThreadID() As Integer?
#End Region
#Region "Child"
    Private m_Child As Child
    Public Property Child() As Child
        Get
            ' While ChildID is positive, every read fetches the child from Cache again and
            ' overwrites m_Child, so an object given to the setter is replaced by the cached one
            ' on the next read; without a positive ChildID the assigned object is returned as is.
            If ChildID.HasValue AndAlso ChildID.Value > 0 Then
                m_Child = Cache.Retrieve(Of Child)(ChildID.Value)
                If m_Child IsNot Nothing Then
                    m_Child.PregnancyOutcome = Me  'setup lazy load - note we need only do this for an individual already in the cache 
                End If
            End If
            Return m_Child
        End Get
        Set(ByVal value As Child)
            m_Child = value
            ' Assigning Nothing keeps the old ChildID, so the getter may still return the cached
            ' child for it.
            If value IsNot Nothing Then
                ChildID = value.ID
            End If
        End Set
    End Property
#End Region
#Region "Pregnancy Birth Result"
    Private m_PregnancyBirthResult As Tormevo.Model.Lookup.PregnancyBirthResult
    <DataMember()>
    Public Property PregnancyBirthResult() As Tormevo.Model.Lookup.PregnancyBirthResult
        Get
            ' The lookup is resolved once and kept; changing PregnancyBirthResultID directly
            ' afterwards does not refresh it, and only the object setter replaces it.
            If m_PregnancyBirthResult Is Nothing Then
                If PregnancyBirthResultID <> Nothing Then
                    ' Single throws when no configured result, or more than one, has this ID, so
                    ' the ID must exist exactly once in
                    ' Configuration.Current.PregnancyBirthResults.
                    m_PregnancyBirthResult = (From _Item In Configuration.Current.PregnancyBirthResults
                                    Where _Item.ID = PregnancyBirthResultID).Single()
                End If
            End If
            Return m_PregnancyBirthResult
        End Get
        Set(ByVal value As Tormevo.Model.Lookup.PregnancyBirthResult)
            m_PregnancyBirthResult = value
            If value Is Nothing Then
                PregnancyBirthResultID = Nothing
            Else
                PregnancyBirthResultID = value.ID
            End If
        End Set
    End Property

#End Region
#Region "MedicalHome"
    Private m_MedicalHome As Tormevo.Model.Lookup.MedicalHome
    Private m_MedicalHomeID As Integer?
    <DataMember()>
    Public Property MedicalHomeID() As Integer?
        Get
            Return m_MedicalHomeID
        End Get
        Set(ByVal value As Integer?)
            m_MedicalHomeID = value
        End Set
    End Property
    Public Property MedicalHome() As Tormevo.Model.Lookup.MedicalHome
        Get
            ' GetValueOrDefault turns a missing ID into 0, so both Nothing and 0 skip the lookup;
            ' for example MedicalHomeID 7 resolves the single configured MedicalHome with ID 7,
            ' and Single throws if there is none or several.
            If m_MedicalHome Is Nothing AndAlso MedicalHomeID.GetValueOrDefault() <> 0 Then
                m_MedicalHome = (From _Item In Configuration.Current.MedicalHomes
                                Where _Item.ID = MedicalHomeID).Single()
            End If
            Return m_MedicalHome
        End Get
        Set(ByVal value As Tormevo.Model.Lookup.MedicalHome)
            ' Keeps object and ID in step: Nothing clears the ID, otherwise the object's ID is
            ' stored.
            m_MedicalHome = value
            If (value Is Nothing) Then
                MedicalHomeID = Nothing
            Else
                MedicalHomeID = value.ID
            End If
        End Set
    End Property
#End Region
#Region "DeliveryType"
    Private m_DeliveryType As Tormevo.Model.Lookup.DeliveryType
    Public Property DeliveryType() As Tormevo.Model.Lookup.DeliveryType
        Get
            ' Same rule as MedicalHome: a missing or zero DeliveryTypeID skips the lookup, and
            ' once resolved the object is kept until the object setter replaces it.
            If m_DeliveryType Is Nothing AndAlso DeliveryTypeID.GetValueOrDefault() <> 0 Then
                m_DeliveryType = (From _Item In Configuration.Current.DeliveryTypes
                                Where _Item.ID = DeliveryTypeID).Single()
            End If
            Return m_DeliveryType
        End Get
        Set(ByVal value As Tormevo.Model.Lookup.DeliveryType)
            m_DeliveryType = value
            If (value Is Nothing) Then
                DeliveryTypeID = Nothing
            Else
                DeliveryTypeID = value.ID
            End If
        End Set
    End Property
#End Region
#Region "Pregnancy"
    Private m_Pregnancy As Pregnancy
    <DataMember()>
    Public Property Pregnancy As Pregnancy
        Get
            ' Like Child, a positive PregnancyID makes every read fetch from Cache and overwrite
            ' m_Pregnancy.
            If PregnancyID.HasValue AndAlso PregnancyID.Value > 0 Then
                m_Pregnancy = Cache.Retrieve(Of Pregnancy)(PregnancyID.Value)
            End If
            Return m_Pregnancy
        End Get
        Set(ByVal value As Pregnancy)
            ' Unlike the Child setter, Nothing here also clears PregnancyID, so the getter stops
            ' reading from the cache.
            m_Pregnancy = value
            If value IsNot Nothing Then
                PregnancyID = value.ID
            Else
                PregnancyID = Nothing
            End If
        End Set
    End Property
#End Region
#Region "Birth Weight"
    Private m_BirthWeightInGrams As Decimal?
    Private m_BirthWeight As Weight

    <DataMember()>
    Public Property BirthWeightInGrams As Decimal?
        Get
            Return m_BirthWeightInGrams
        End Get
        Set(ByVal value As Decimal?)
            ' The grams value and the Weight object are kept in step, so setting either one
            ' rebuilds or clears the other. The rebuilt Weight holds the grams as given.
            If value.HasValue Then
                m_BirthWeightInGrams = value
                m_BirthWeight = New Weight(MeasurementType.Metric, value.Value)
            Else
                m_BirthWeightInGrams = Nothing
                m_BirthWeight = Nothing
            End If
        End Set
    End Property
    Public Property BirthWeight() As Weight
        Get
            Return m_BirthWeight
        End Get
        Set(ByVal value As Weight)
            If value IsNot Nothing Then
                ' Zero is accepted and only a negative total is rejected; a Weight totalling 3400
                ' grams stores 3400 in m_BirthWeightInGrams, while a total of -1 throws
                ' InvalidDimensionException and leaves both fields unchanged.
                If value.TotalWeightInGrams >= 0 Then
                    m_BirthWeight = value
                    m_BirthWeightInGrams = value.TotalWeightInGrams
                Else
                    Throw New InvalidDimensionException
                End If
            Else
                m_BirthWeight = Nothing
                ' Clearing goes through the grams setter, which sets both fields to Nothing.
                BirthWeightInGrams = Nothing
            End If
        End Set
    End Property
#End Region
#Region "Birth Length"
    Private m_BirthLengthInCentimeters As Decimal?
    Private m_BirthLength As Length

    <DataMember()>
    Public Property BirthLengthInCentimeters As Decimal?
        Get
            Return m_BirthLengthInCentimeters
        End Get
        Set(ByVal value As Decimal?)
            ' Mirrors BirthWeightInGrams: a value rebuilds m_BirthLength from the given number
            ' with MeasurementType.Standard, and Nothing clears both fields.
            If Value.HasValue Then
                m_BirthLengthInCentimeters = value
                m_BirthLength = New Length(MeasurementType.Standard, value.Value)
            Else
                m_BirthLengthInCentimeters = Nothing
                m_BirthLength = Nothing
            End If


        End Set
    End Property
    Public Property BirthLength() As Length
        Get
            Return m_BirthLength
        End Get
        Set(ByVal value As Length)
            If value IsNot Nothing Then
                ' Same rule as BirthWeight: zero is allowed, and a negative TotalCentimeters
                ' throws InvalidDimensionException before either field changes.
                If value.TotalCentimeters >= 0 Then
                    m_BirthLength = value
                    m_BirthLengthInCentimeters = value.TotalCentimeters
                Else
                    Throw New InvalidDimensionException
                End If
            Else
                m_BirthLength = Nothing
                BirthLengthInCentimeters = Nothing
            End If
        End Set
    End Property

#End Region

    <DataMember()>
    Public Property WeeksGestation() As Integer?
        Get
            Return m_WeeksGestation
        End Get
        Set(ByVal value As Integer?)
            m_WeeksGestation = value
        End Set
    End Property
    Private m_WeeksGestation As Integer?

#Region "InfantFetusCount"
    <DataMember()>
    Public Property InfantFetusCount() As Integer?
        Get
            Return m_InfantFetusCount
        End Get
        Set(ByVal value As Integer?)
            m_InfantFetusCount = value
        End Set
    End Property
#End Region

#Region "LastSeenByPhysician"
    <DataMember()>
    Public Property LastSeenByPhysician() As Date?
        Get
            Return m_LastSeenByPhysician
        End Get
        Set(ByVal value As Date?)
            m_LastSeenByPhysician = value
        End Set
    End Property
    Private m_LastSeenByPhysician As Date?
#End Region

    ''' <summary>
    ''' Backing field for InfantFetusCount; the property stores any value with no range check.
    ''' </summary>
    Private m_InfantFetusCount As Integer?
    Private m_HospitalDischargeWeightInGrams As Decimal?
    Private m_HospitalDischargeWeight As Weight
    <DataMember()>
    Public Property HospitalDischargeWeightInGrams() As Decimal?
        Get
            Return m_HospitalDischargeWeightInGrams
        End Get
        Set(ByVal Value As Decimal?)
            ' Same pairing as BirthWeightInGrams, except that the rebuilt Weight is created with
            ' MeasurementType.Standard.
            If Value.HasValue Then
                m_HospitalDischargeWeightInGrams = Value
                m_HospitalDischargeWeight = New Weight(MeasurementType.Standard, Value.Value)
            Else
                m_HospitalDischargeWeightInGrams = Nothing
                m_HospitalDischargeWeight = Nothing
            End If
        End Set
    End Property
    Public Property HospitalDischargeWeight() As Weight
        Get
            Return m_HospitalDischargeWeight
        End Get
        Set(ByVal Value As Weight)
            If Value IsNot Nothing Then
                ' Negative totals throw InvalidDimensionException; zero and above set both the
                ' object and its gram total.
                If Value.TotalWeightInGrams >= 0 Then
                    m_HospitalDischargeWeight = Value
                    m_HospitalDischargeWeightInGrams = Value.TotalWeightInGrams
                Else
                    Throw New InvalidDimensionException
                End If
            Else
                m_HospitalDischargeWeight = Nothing
                HospitalDischargeWeightInGrams = Nothing
            End If
        End Set
    End Property

#Region "HospitalDischargeDate"
    <DataMember()>
    Public Property HospitalDischargeDate() As Date?
        Get
            Return m_HospitalDischargeDate
        End Get
        Set(ByVal value As Date?)
            m_HospitalDischargeDate = value
        End Set
    End Property
    Private m_HospitalDischargeDate As Date?
#End Region


#Region "ChildMedicalHealthConditions"
    ''' <summary>
    ''' Created eagerly, yet the setter accepts Nothing, so the getter creates a new empty list
    ''' whenever the field has been cleared.
    ''' </summary>
    Private m_ChildMedicalHealthConditions As New List(Of ChildMedicalHealthCondition)
    <DataMember()>
    Public Property ChildMedicalHealthConditions() As List(Of ChildMedicalHealthCondition)
        Get
            If m_ChildMedicalHealthConditions Is Nothing Then
                m_ChildMedicalHealthConditions = New List(Of ChildMedicalHealthCondition)
            End If
            Return m_ChildMedicalHealthConditions
        End Get
        Set(ByVal value As List(Of ChildMedicalHealthCondition))
            m_ChildMedicalHealthConditions = value
        End Set
    End Property

    Public Sub AddChildMedicalHealthCondition(ByVal ChildMedicalHealthCondition As ChildMedicalHealthCondition, ByVal IsUpdatingPersistanceOnly As Boolean)
        ' Stores the condition only once this outcome has an ID, for example after Save, and
        ' writes the new stored ID back onto the condition; HealthCondition must then be set,
        ' since its ID is read.
        If ID <> Nothing Then
            Dim service = DataServicesFactory.GetFamilyDataservice
            ChildMedicalHealthCondition.ID = service.AddChildMedicalHealthCondition(ID,
                ChildMedicalHealthCondition.HealthCondition.ID, ChildMedicalHealthCondition.CommentThreadID)
        End If
        ' Update passes True so conditions already in the list are stored without being added a
        ' second time, and without changing the list while Update is enumerating it.
        If IsUpdatingPersistanceOnly Then
            'do nothing
        Else
            ChildMedicalHealthCondition.PregnancyOutcome = Me
            ChildMedicalHealthConditions.Add(ChildMedicalHealthCondition)
        End If
    End Sub

    Public Sub ClearChildMedicalHealthConditions()
        ' Stored rows are deleted only when this outcome has an ID; the in-memory list is emptied
        ' either way, through the getter, which also replaces a Nothing field with a new list.
        If ID <> Nothing Then
            Dim service = DataServicesFactory.GetFamilyDataservice
            service.DeleteAllChildMedicalHealthConditions(ID)
        End If
        ChildMedicalHealthConditions.Clear()
    End Sub

#End Region

#Region "OnlineApplicantStatus"
    <DataMember()>
    Public Property OnlineApplicantStatusID As Integer?
    Private m_OnlineApplicantStatus As Tormevo.Model.Lookup.OnlineApplicantStatus
    Public Property OnlineApplicantStatus() As Tormevo.Model.Lookup.OnlineApplicantStatus
        Get
            If m_OnlineApplicantStatus Is Nothing Then
                If OnlineApplicantStatusID.HasValue Then
                    ' Both HasValue and a non-zero Value are needed; First throws if no configured
                    ' status has this ID and takes the earliest one if several match.
                    If OnlineApplicantStatusID.Value <> Nothing Then
                        m_OnlineApplicantStatus = Configuration.Current.OnlineApplicantStatus.First(Function(Status) Status.ID = OnlineApplicantStatusID.Value)
                    End If
                End If
            End If
            Return m_OnlineApplicantStatus
        End Get
        Set(value As Tormevo.Model.Lookup.OnlineApplicantStatus)
            m_OnlineApplicantStatus = value
            If value Is Nothing Then
                OnlineApplicantStatusID = Nothing
            Else
                OnlineApplicantStatusID = value.ID
            End If
        End Set
    End Property
#End Region

#Region "Scanned Documents"
    Private m_ScannedDocuments As IList(Of ChildScannedDocument)
    <DataMember()>
    Public Property ScannedDocuments As IList(Of ChildScannedDocument)
        Get
            If m_ScannedDocuments Is Nothing Then
                m_ScannedDocuments = New List(Of ChildScannedDocument)
            End If
            Return m_ScannedDocuments
        End Get
        Private Set(ByVal value As IList(Of ChildScannedDocument))
            ' The private setter stores a copy made by ToList, so later changes to the passed list
            ' don't reach this one, and Nothing becomes an empty list.
            If value IsNot Nothing Then
                m_ScannedDocuments = value.ToList
            Else
                m_ScannedDocuments = New List(Of ChildScannedDocument)
            End If
        End Set
    End Property

#End Region
#Region "Statics"

    ''' <summary>
    ''' Each shared member in this group and the ones after it passes its argument straight to the
    ''' certification data service and returns that service's result.
    ''' </summary>
    Public Shared Function GetPregnancyOutcomesByPregnancyID(ByVal PregnancyID As Integer) As List(Of PregnancyOutcome)
        Return DataServicesFactory.GetCertificationDataService.GetPregnancyOutcomesByPregnancyID(PregnancyID)
    End Function

    Public Shared Function GetChild(ByVal PregnancyOutcomeID As Integer) As Child
        Return DataServicesFactory.GetCertificationDataService.GetChild(PregnancyOutcomeID)
    End Function

    Public Shared Sub DeletePregnancyOutcome(ByVal _ID As Integer)
        DataServicesFactory.GetCertificationDataService.DeletePregnancyOutcome(_ID)
    End Sub

    Public Shared Function GetScannedDocuments(ByVal ChildID As Integer) As List(Of ChildScannedDocument)
        Return DataServicesFactory.GetCertificationDataService.GetChildScannedDocuments(ChildID)
    End Function

#End Region

    Public Shared Function GetLinkedChildrenByFamilyID(ByVal FamilyID As Integer) As List(Of Individual)
        Return DataServicesFactory.GetCertificationDataService.GetLinkedChildrenByFamilyID(FamilyID)
    End Function

    Public Shared Function GetLinkedChildrenIDsLessThanOneYearOld(ByVal FamilyID As Integer) As List(Of Integer)
        Return DataServicesFactory.GetCertificationDataService.GetLinkedChildrenIDsLessThanOneYearOld(FamilyID)
    End Function


    Public Shared Function GetPregnancyOutcomesForLinkedChildrenLessThanOneYearOld(ByVal FamilyID As Integer) As List(Of PregnancyOutcome)
        Return DataServicesFactory.GetCertificationDataService.GetPregnancyOutcomeForLinkedChildrenIDsLessThanOneYearOld(FamilyID)
    End Function

    Public Shared Function GetChildIDsOfMultiples(ByVal WomanID As Integer) As List(Of Integer)
        Return DataServicesFactory.GetCertificationDataService.GetChildIDsOfMultiples(WomanID)
    End Function

#Region "Business Methods"
    ''' <summary>
    ''' Looks for a single mother and links the child to her only unlinked outcome.
    ''' True when the child was linked.
    ''' </summary>
    Public Shared Function ConnectChild(ByVal Child As Child, ByVal Family As Family) As Boolean
        ' Foster children are never linked; falling past any check reaches the end of the
        ' function, which in Visual Basic returns False.
        If Not Child.IsFosterChild Then
            ' A family with no woman, or with more than one, gives no single mother, and no
            ' link is made.
            Dim women As List(Of Woman) = (From _Individual In Family.AllIndividuals
                                   Where _Individual.IsWoman).Cast(Of Woman)().ToList()
            Dim mother As Woman = If(women.Count = 1, women(0), Nothing)
            If mother IsNot Nothing Then
                Dim _Pregnancy As Pregnancy = mother.Application.Pregnancy
                If _Pregnancy IsNot Nothing Then
                    Dim _PregnancyOutcomes As List(Of PregnancyOutcome) = _Pregnancy.GetUnlinkedOutcomes()
                    ' Zero or several unlinked outcomes are treated as ambiguous and leave the
                    ' child unlinked.
                    If _PregnancyOutcomes.Count = 1 Then
                        Child.LinkPregnancyOutcome(_PregnancyOutcomes(0))
                        Return True
                    End If
                End If
            End If
        End If
    End Function
    Public Shared Sub ConnectWoman(ByRef Pregnancy As Pregnancy, ByVal Family As Family, ByVal Woman As Woman)
        ' Runs only for a pregnancy with no outcomes yet and a woman whose category is not P; the
        ' pregnancy is changed in place, and the ByRef parameter is never reassigned.
        If Pregnancy IsNot Nothing AndAlso Pregnancy.PregnancyOutcomes.Count = 0 Then
            If Not Woman.WicCategory = WICCategory.P Then
                Dim _DeliveryDate As Date?
                Dim _ChildrenOut = (From _Infant In Family.LivingIndividuals
                                    Where _Infant.IsChild AndAlso _Infant.GetWICCategory() = WICCategory.I AndAlso Not CType(_Infant, Child).IsFosterChild AndAlso (CType(_Infant, Child).PregnancyOutcome Is Nothing OrElse (CType(_Infant, Child).PregnancyOutcome IsNot Nothing AndAlso CType(_Infant, Child).PregnancyOutcome.Pregnancy Is Nothing))
                                    Order By _Infant.DateOfBirth Descending).ToList()

                _DeliveryDate = Nothing
                If _ChildrenOut.Count > 0 Then
                    _DeliveryDate = _ChildrenOut(0).DateOfBirth
                End If
                If _DeliveryDate IsNot Nothing Then
                    Pregnancy.DeliveryDate = _DeliveryDate
                    ' Counts candidates born within four days either side of the newest birth;
                    ' births on the 10th, 7th and 5th give differences of 0, 3 and 5 days, so the
                    ' count is 2. Children with no outcome are counted here, although the loop
                    ' below cannot link them.
                    Pregnancy.InfantFetusCount = (From _Infant In _ChildrenOut
                                                    Where Math.Abs(DateDiff(DateInterval.Day, _Infant.DateOfBirth, _DeliveryDate.Value)) <= 4).Count()
                    'Update Delivery Date and Infant Count
                    If Pregnancy.InfantFetusCount > 0 Then
                        For Each _Infant In _ChildrenOut
                            Dim _Child As Child = _Infant
                            If Math.Abs(DateDiff(DateInterval.Day, _Infant.DateOfBirth, _DeliveryDate.Value)) <= 4 Then
                                Dim _PregnancyOutcome As PregnancyOutcome = _Child.PregnancyOutcome
                                ' An outcome is linked only if it has a stored ID above 0 and
                                ' passes the PregnancyID checks; setting CanBeAutoDYADLinked to
                                ' False blocks the branch that requires PregnancyID Is Nothing.
                                If _PregnancyOutcome IsNot Nothing AndAlso _PregnancyOutcome.ID > 0 AndAlso ((_PregnancyOutcome.CanBeAutoDYADLinked AndAlso _PregnancyOutcome.PregnancyID Is Nothing) OrElse _PregnancyOutcome.PregnancyID = Nothing) Then
                                    Pregnancy.LinkPregnancyOutcome(_PregnancyOutcome)
                                End If
                            End If
                        Next
                    End If
                End If
            End If
        End If
    End Sub

    Public Shared Sub DisConnectWoman(ByRef Pregnancy As Pregnancy, ByVal Family As Family, ByVal CanBeAutoDYADLinked As Boolean)
        ' Takes living non-foster children of any category whose outcome is missing or has no
        ' PregnancyID, newest first, uses the newest birth as the delivery date, and passes each
        ' outcome within four days of it to UnlinkPregnancyOutcome with the caller's
        ' CanBeAutoDYADLinked flag.
        If Pregnancy IsNot Nothing Then
            Dim _ChildrenIn = (From _Infant In Family.LivingIndividuals
                                Where _Infant.IsChild AndAlso Not CType(_Infant, Child).IsFosterChild AndAlso (CType(_Infant, Child).PregnancyOutcome Is Nothing OrElse CType(_Infant, Child).PregnancyOutcome.PregnancyID Is Nothing OrElse CType(_Infant, Child).PregnancyOutcome.PregnancyID = Nothing)
                                Order By _Infant.DateOfBirth Descending).ToList()

            Dim _DeliveryDate As Date? = Nothing
            If _ChildrenIn.Count > 0 Then
                _DeliveryDate = _ChildrenIn(0).DateOfBirth
            End If

            If _DeliveryDate IsNot Nothing Then
                ' Nothing is unlinked when the pregnancy's InfantFetusCount is not above zero.
                If Pregnancy.InfantFetusCount > 0 Then
                    For Each _Infant In _ChildrenIn
                        If Math.Abs(DateDiff(DateInterval.Day, _Infant.DateOfBirth, _DeliveryDate.Value)) <= 4 Then
                            ' Children with no outcome are skipped here, though they can still set
                            ' the delivery date above.
                            If CType(_Infant, Child).PregnancyOutcome IsNot Nothing AndAlso (CType(_Infant, Child).PregnancyOutcome.PregnancyID Is Nothing OrElse CType(_Infant, Child).PregnancyOutcome.PregnancyID = Nothing) Then
                                Pregnancy.UnlinkPregnancyOutcome(CType(_Infant, Child).PregnancyOutcome, CanBeAutoDYADLinked)
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Sub
#End Region

    Public Sub Update()
        ' Conditions without an ID are stored first, then the outcome itself; those inserts happen
        ' only when this outcome already has an ID.
        For Each x In ChildMedicalHealthConditions
            If x.ID = Nothing Then
                AddChildMedicalHealthCondition(x, True)
            End If
        Next


        DataServicesFactory.GetCertificationDataService.UpdatePregnancyOutcome(Me)
    End Sub

    Public Sub Save()
        ' The ID returned by the service becomes this outcome's ID, which the condition methods
        ' then use to reach stored rows.
        Me.ID = DataServicesFactory.GetCertificationDataService.SavePregnancyOutcome(Me)
    End Sub

    Public Shared Function CreatePregnancyOutcome(ByVal PregnancyBirthResult As Tormevo.Model.Lookup.PregnancyBirthResult, ByVal ChildID As Integer) As PregnancyOutcome
        ' PregnancyBirthResult must not be Nothing, because its ID is read before the call.
        Return DataServicesFactory.GetCertificationDataService().CreatePregnancyOutcome(PregnancyBirthResult.ID, ChildID)
    End Function

    Public Sub CopyValues(ByVal Desination As PregnancyOutcome)
        ' Copies onto Desination through its property setters, so ChildID is set both by the Child
        ' setter and directly, and BirthLength and BirthWeight also fill the centimetre and gram
        ' fields. IsLockedAfterCertification, CanBeAutoDYADLinked, OnlineApplicantStatusID and
        ' BirthLengthInMeters are not copied.
        With Desination
            .ID = Me.ID
            ' Reading Me.Child re-reads the cache while ChildID is positive, so the destination
            ' receives the cached child.
            .Child = Me.Child
            .ChildID = Me.ChildID
            .PregnancyID = Me.PregnancyID

            .PregnancyBirthResultID = Me.PregnancyBirthResultID
            .MedicalHomeID = Me.MedicalHomeID
            .DeliveryTypeID = Me.DeliveryTypeID
            .BirthLength = Me.BirthLength
            .BirthWeight = Me.BirthWeight
            .IsMeasurementStandard = Me.IsMeasurementStandard
            .CommentThreadID = Me.CommentThreadID
            .WeeksGestation = Me.WeeksGestation


            .InfantFetusCount = Me.InfantFetusCount
            .HasSmokerInHouse = Me.HasSmokerInHouse
            .HospitalDischargeDate = Me.HospitalDischargeDate
            .HospitalDischargeWeight = Me.HospitalDischargeWeight

            .LastSeenByPhysician = Me.LastSeenByPhysician

            ' The destination's list is emptied first so that it ends empty when the source has
            ' none, and the source field is read directly so that its getter does not create a
            ' list. The new list holds the same condition objects, not copies, and their
            ' PregnancyOutcome still refers to this instance.
            .ChildMedicalHealthConditions.Clear()
            If Me.m_ChildMedicalHealthConditions IsNot Nothing Then
                .ChildMedicalHealthConditions = New List(Of ChildMedicalHealthCondition)
                For Each _ChildMedicalHealthCondition In Me.m_ChildMedicalHealthConditions
                    .ChildMedicalHealthConditions.Add(_ChildMedicalHealthCondition)
                Next
            End If
        End With
    End Sub

End Class
